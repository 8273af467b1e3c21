Public Module Module_Komunikat
    Public Enum _Tlo
        Czerwony
    End Enum

    Public Enum _Ikona
        Wykrzyknik = MessageBoxIcon.Exclamation
    End Enum

    Public Enum _Button_Ikona
        OK = MessageBoxButtons.OK
    End Enum

    ' A modal message with its title, text, icon and buttons; MessageBox has no use for the rest.
    Public Function JK_Komunikat(ByVal tlo As _Tlo, ByVal ikona As _Ikona, ByVal tytul As String, ByVal tresc As String, ByVal opis As String, ByVal przyciski As _Button_Ikona, ByVal ParamArray pozostale() As Object) As DialogResult
        Return MessageBox.Show(tresc, tytul, CType(przyciski, MessageBoxButtons), CType(ikona, MessageBoxIcon))
    End Function
End Module
