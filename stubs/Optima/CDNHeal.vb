' Stand-in for Comarch ERP Optima's COM API (CDNHeal): the customer with its address and NIP, the
' currency and the payment form.
Namespace CDNHeal
    Public Class Kontrahent
        Public Property Akronim As String
        Public Property NipE As String
        Public Property Nazwa1 As String
        Public Property Nazwa2 As String
        Public Property Nazwa3 As String
        Public Property Export As Integer
        Public Property Finalny As Integer
        Public Property Adres As New Adres
        Public Property NumerNIP As New NumerNIP
    End Class

    Public Class Adres
        Public Property Ulica As String
        Public Property NrDomu As String
        Public Property NrLokalu As String
        Public Property KodPocztowyZKreska As String
        Public Property Miasto As String
        Public Property Kraj As String = ""
    End Class

    Public Class NumerNIP
        Public Property NIPKraj As String
        Public Property NipE As String

        ' 1 for a valid number, 0 for an invalid one. Polish: ten digits, the weighted sum of the
        ' first nine modulo 11 is the last; another country: letters and digits.
        Public Function SprawdzNIP(ByVal kraj As String, ByVal nip As String) As Integer
            If kraj <> "" And kraj <> "PL" Then Return If(Regex.IsMatch(nip, "^[A-Za-z0-9]+$"), 1, 0)
            If Not Regex.IsMatch(nip, "^[0-9]{10}$") Then Return 0
            Dim suma As Integer = 0
            For i As Integer = 0 To 8
                suma += Val(nip(i)) * Val("657234567"(i))
            Next
            Return If(suma Mod 11 = Val(nip(9)), 1, 0)
        End Function
    End Class

    Public Class Waluta
        Public Property Symbol As String
    End Class

    Public Class FormaPlatnosci
        Public Property Nazwa As String
    End Class
End Namespace
