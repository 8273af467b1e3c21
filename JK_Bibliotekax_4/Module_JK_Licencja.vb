Public Module Module_JK_Licencja
    Private Const Klucz_Biblioteki As String = "JK_Bibliotekax_4"

    ' No licence is issued for this program, so it is the demo version; setting this changes nothing.
    Public Property _Czy_Wersja_Demo As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ' Encrypts tekst (AES under the SHA-256 of klucz, "" for the library's own key; the IV leads) into Base64.
    Public Function JK_Kr(ByVal tekst As String, ByVal szyfruj As Boolean, ByVal klucz As String) As String
        Using aes As Aes = Aes.Create(), sha As SHA256 = SHA256.Create()
            aes.Key = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(If(klucz = "", Klucz_Biblioteki, klucz)))
            Dim dane As Byte() = Text.Encoding.UTF8.GetBytes(tekst)
            Return Convert.ToBase64String(aes.IV.Concat(aes.CreateEncryptor().TransformFinalBlock(dane, 0, dane.Length)).ToArray)
        End Using
    End Function
End Module
