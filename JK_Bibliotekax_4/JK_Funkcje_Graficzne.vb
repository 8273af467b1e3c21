Public Module JK_Funkcje_Graficzne
    ' For every button of kontrolka, nested ones too: the mouse over it shows its FlatAppearance border.
    Public Sub JK_Dodaj_Handler_MouseEnter_Leave(ByVal kontrolka As Control)
        For Each element As Control In kontrolka.Controls
            If TypeOf element Is Button Then
                AddHandler element.MouseEnter, Sub(s, e) CType(s, Button).FlatStyle = FlatStyle.Flat
                AddHandler element.MouseLeave, Sub(s, e) CType(s, Button).FlatStyle = FlatStyle.Standard
            End If
            JK_Dodaj_Handler_MouseEnter_Leave(element)
        Next
    End Sub
End Module
