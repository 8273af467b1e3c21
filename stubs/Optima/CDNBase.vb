' Stand-in for Comarch ERP Optima's COM API (CDNBase), the host ERP that can't be had here: each
' company is one file in the folder that the environment variable OPTIMA_DANE names.
Namespace CDNBase
    Public Class ApplicationClass
        ' The company names: the files in OPTIMA_DANE.
        Public Function Bazy() As String()
            Return Directory.GetFiles(Environ("OPTIMA_DANE"), "*.xml").Select(Function(p) Path.GetFileNameWithoutExtension(p)).ToArray
        End Function

        ' Sign-in isn't rebuilt: operator and password are taken as given.
        Public Function Login(ByVal operatorNazwa As String, ByVal haslo As String, ByVal firma As String) As CDNBase.Login
            If Not File.Exists(Dane_Firmy.Plik(firma)) Then Throw New Exception("Brak firmy: " & firma)
            Return New CDNBase.Login With {.Firma = firma}
        End Function
    End Class

    Public Class Login
        Friend Firma As String

        Public Function CreateSession() As AdoSession
            Return New AdoSession With {.Firma = Firma}
        End Function
    End Class

    Public Class AdoSession
        Friend Firma As String
        Private ReadOnly Nowe As New List(Of KeyValuePair(Of String, Object))

        Public Function CreateObject(ByVal progId As String) As Object
            Select Case progId
                Case "CDN.Kontrahenci" : Return New Kolekcja(Me, "Kontrahenci", GetType(CDNHeal.Kontrahent))
                Case "CDN.RejestryVat" : Return New Kolekcja(Me, "RejestryVat", GetType(CDNRVAT.VATClass))
                Case "CDN.Waluty" : Return New Kolekcja(Me, "Waluty", GetType(CDNHeal.Waluta))
                Case "CDN.FormyPlatnosci" : Return New Kolekcja(Me, "FormyPlatnosci", GetType(CDNHeal.FormaPlatnosci))
            End Select
            Throw New ArgumentException("Nieznany obiekt: " & progId)
        End Function

        Friend Sub Dodaj(ByVal lista As String, ByVal obiekt As Object)
            Nowe.Add(New KeyValuePair(Of String, Object)(lista, obiekt))
        End Sub

        ' Stores what AddNew made in this session into the file as it is now.
        Public Sub Save()
            Dim dane As Dane_Firmy = Dane_Firmy.Wczytaj(Firma)
            For Each nowy In Nowe
                CallByName(dane, nowy.Key, CallType.Get).Add(nowy.Value)
            Next
            Nowe.Clear()
            dane.Zapisz(Firma)
        End Sub
    End Class

    ' One list of a company: Item reads it afresh, so what it gives is a copy.
    Public Class Kolekcja
        Private Shared ReadOnly Kolumny As New Dictionary(Of String, String) From {{"Knt_Kod", "Akronim"}, {"Knt_Nip", "NipE"}, {"WNa_Symbol", "Symbol"}, {"FPl_Nazwa", "Nazwa"}}
        Private ReadOnly Sesja As AdoSession, Lista As String, Typ As Type

        Friend Sub New(ByVal sesja As AdoSession, ByVal lista As String, ByVal typ As Type)
            Me.Sesja = sesja
            Me.Lista = lista
            Me.Typ = typ
        End Sub

        Public Function AddNew() As Object
            Dim nowy As Object = Activator.CreateInstance(Typ)
            If TypeOf nowy Is CDNRVAT.VATClass Then CType(nowy, CDNRVAT.VATClass).Firma = Sesja.Firma
            Sesja.Dodaj(Lista, nowy)
            Return nowy
        End Function

        ' filtr: Column='value', with '' standing for '.
        Public Function Item(ByVal filtr As String) As Object
            Dim m As Match = Regex.Match(filtr, "^(\w+)='(.*)'$")
            Dim pole As String = Kolumny(m.Groups(1).Value)
            For Each obiekt In CallByName(Dane_Firmy.Wczytaj(Sesja.Firma), Lista, CallType.Get)
                If CallByName(obiekt, pole, CallType.Get) = m.Groups(2).Value.Replace("''", "'") Then Return obiekt
            Next
            Throw New Exception("Nie znaleziono: " & filtr)
        End Function
    End Class

    ' A company's lists, as stored in its file.
    Public Class Dane_Firmy
        Public Kontrahenci As New List(Of CDNHeal.Kontrahent)
        Public RejestryVat As New List(Of CDNRVAT.VATClass)
        Public Waluty As New List(Of CDNHeal.Waluta)
        Public FormyPlatnosci As New List(Of CDNHeal.FormaPlatnosci)
        Private Shared ReadOnly Serializer As New XmlSerializer(GetType(Dane_Firmy))

        Public Shared Function Plik(ByVal firma As String) As String
            Return Path.Combine(Environ("OPTIMA_DANE"), firma & ".xml")
        End Function

        Public Shared Function Wczytaj(ByVal firma As String) As Dane_Firmy
            Using plik As FileStream = File.OpenRead(Dane_Firmy.Plik(firma))
                Return Serializer.Deserialize(plik)
            End Using
        End Function

        Friend Sub Zapisz(ByVal firma As String)
            Using plik As FileStream = File.Create(Dane_Firmy.Plik(firma))
                Serializer.Serialize(plik, Me)
            End Using
        End Sub
    End Class
End Namespace
