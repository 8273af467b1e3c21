' The options dialog: a drop-down of its choices for each option of MyApp_Par_Dodatkowe (E_Wybor,
' the only kind), showing the stored value or the default; OK stores each under its name.
Public Class Form_Opcje
    Private Sub Form_Opcje_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        For Each par As MyApp_Par_Dodatkowe_Class.Par_Dodatkowy In MyApp_Par_Dodatkowe.Values
            Dim wybor As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Tag = par.Nazwa}
            wybor.Items.AddRange(par.Wybory)
            Dim zapisana As String = Rejestr_Odczytaj(par.Nazwa, False)
            wybor.SelectedItem = If(zapisana = "", par.Domyslna, zapisana)
            TLP_Opcje.Controls.Add(New Label With {.Text = par.Nazwa, .AutoSize = True})
            TLP_Opcje.Controls.Add(wybor)
        Next
    End Sub

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OK.Click
        For Each wybor As ComboBox In TLP_Opcje.Controls.OfType(Of ComboBox)()
            Rejestr_Zapisz(wybor.Tag, wybor.SelectedItem, False)
        Next
    End Sub
End Class
