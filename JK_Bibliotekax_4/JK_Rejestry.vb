''' <summary>
''' Stores and reads string settings as named values under the program's own registry key. Each call
''' opens that key afresh and closes it through Using, so no key handle stays open between calls.
''' Writing a name that already exists replaces its value.
''' </summary>
Public Module JK_Rejestry
    ' The program's settings: HKEY_CURRENT_USER\Software\<program> (Mono keeps the registry in files).
    Private Function Klucz_Programu() As Microsoft.Win32.RegistryKey
        Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & Application.ProductName)
    End Function

    Public Sub Rejestr_Zapisz(ByVal klucz As String, ByVal wartosc As String, ByVal opcja As Boolean)
        Using rejestr As Microsoft.Win32.RegistryKey = Klucz_Programu()
            rejestr.SetValue(klucz, wartosc)
        End Using
    End Sub

    ' "" for a value never stored.
    Public Function Rejestr_Odczytaj(ByVal klucz As String, ByVal opcja As Boolean) As String
        Using rejestr As Microsoft.Win32.RegistryKey = Klucz_Programu()
            ' GetValue returns an Object, which is converted to the String result implicitly; the
            ' default "" covers a name that was never written.
            Return rejestr.GetValue(klucz, "")
        End Using
    End Function
End Module
