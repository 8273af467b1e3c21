Public Module Module_Form_Status
    Private Okno As Form_Status

    Private Function Okno_Statusu() As Form_Status
        If Okno Is Nothing OrElse Okno.IsDisposed Then Okno = New Form_Status
        Return Okno
    End Function

    ' Adds opis as a line of the status window, shown when hidden: a leading "#C" makes it red,
    ' "#P" bold, "#S" grey; "|" starts a new line.
    Public Sub Form_Status_Dodaj_Opis(ByVal opis As String, ByVal opcja As Boolean, ByVal tekst As String, ByVal opcja2 As Boolean, ByVal opcja3 As Boolean)
        Dim kolor As Color = Color.Black, styl As FontStyle = FontStyle.Regular
        Select Case Left(opis, 2)
            Case "#C" : kolor = Color.Red
            Case "#P" : styl = FontStyle.Bold
            Case "#S" : kolor = Color.Gray
        End Select
        If kolor <> Color.Black Or styl <> FontStyle.Regular Then opis = Mid(opis, 3)
        With Okno_Statusu().RTB_Opis
            .SelectionStart = .TextLength
            .SelectionColor = kolor
            .SelectionFont = New Font(.Font, styl)
            .SelectedText = opis.Replace("|", vbNewLine) & vbNewLine
        End With
        If Not Okno.Visible Then Okno.Show()
    End Sub

    ' True: clears the status window, shows it and sets the wait cursor; False: restores the cursor.
    Public Sub JK_Powiedz(ByVal poczatek As Boolean)
        Application.UseWaitCursor = poczatek
        If poczatek Then
            Okno_Statusu().RTB_Opis.Clear()
            Okno.Show()
        End If
    End Sub
End Module
