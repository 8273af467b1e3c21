Public Module JK_CDN
    ' Logs into the company chosen in bazy; on failure a red message tells why and it gives False.
    Public Function JK_CDN_Logowanie_OPT(ByVal moduly As String, ByVal bazy As ComboBox, ByVal aplikacja As CDNBase.ApplicationClass, ByRef login As CDNBase.Login, ByVal opcja As Boolean, ByVal obiekt As Object, ByVal opcja2 As Boolean) As Boolean
        Try
            login = aplikacja.Login("ADMIN", "", bazy.Text)
            Return True
        Catch ex As Exception
            JK_Komunikat(_Tlo.Czerwony, _Ikona.Wykrzyknik, "Błąd logowania do Optimy", ex.Message, "", _Button_Ikona.OK)
            Return False
        End Try
    End Function
End Module
