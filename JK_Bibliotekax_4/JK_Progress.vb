' A small window with a marquee progress bar, shown while a file loads.
Public Class JK_Progress
    Public Shared Sub JK_Progres_Pokaz_Center_Form(ByVal form As Form, ByVal progres As JK_Progress)
        progres.Location = New Point(form.Left + (form.Width - progres.Width) \ 2, form.Top + (form.Height - progres.Height) \ 2)
        progres.Show()
        progres.Refresh()
    End Sub

    Public Shared Sub JK_Progres_Ukryj(ByVal progres As JK_Progress)
        progres.Hide()
    End Sub
End Class
