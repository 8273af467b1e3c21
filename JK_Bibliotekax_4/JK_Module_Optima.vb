Public Module JK_Module_Optima
    Public JK_OPT_Login As CDNBase.Login
    Public JK_OPT_Sesja As CDNBase.AdoSession

    ' With _Wspolpraca_z_Optima, checks that Optima's companies can be read: form.Tag is True when
    ' they can, else a red message tells why and form.Tag is False.
    Public Sub Ustal_Connection(ByVal form As Form, ByVal opcja As Boolean, ByVal moduly As String, ByVal opcja2 As Boolean)
        form.Tag = True
        If Not _Wspolpraca_z_Optima Then Return
        Try
            Call New CDNBase.ApplicationClass().Bazy()
        Catch ex As Exception
            JK_Komunikat(_Tlo.Czerwony, _Ikona.Wykrzyknik, "Brak połączenia z Optimą", ex.Message, "", _Button_Ikona.OK)
            form.Tag = False
        End Try
    End Sub

    Public Sub Wylogowanie(ByVal obiekt As Object, ByVal opcja As Boolean)
        JK_OPT_Sesja = Nothing
        JK_OPT_Login = Nothing
    End Sub
End Module
