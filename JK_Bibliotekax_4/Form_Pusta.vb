' The base form of the programs: status strips and the "Opcje" button.
Public Class Form_Pusta
    Private Sub _Form_Opcje_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _Form_Opcje.Click
        Using opcje As New Form_Opcje
            opcje.ShowDialog(Me)
        End Using
    End Sub
End Class
