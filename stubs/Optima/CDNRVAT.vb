' Stand-in for Comarch ERP Optima's COM API (CDNRVAT): a record of a VAT register and its elements.
Namespace CDNRVAT
    Public Class VATClass
        Friend Firma As String
        Private _Podmiot As CDNHeal.Kontrahent

        ' Setting the customer copies its address and NIP onto the record.
        Public Property Podmiot As CDNHeal.Kontrahent
            Get
                Return _Podmiot
            End Get
            Set(ByVal value As CDNHeal.Kontrahent)
                _Podmiot = value
                PodAdres = value.Adres
                KntNumerNIP = value.NumerNIP
            End Set
        End Property
        Public Property PodAdres As CDNHeal.Adres
        Public Property KntNumerNIP As CDNHeal.NumerNIP
        Public Property WalutaOSS As CDNHeal.Waluta
        Public Property KodKrajuOSS As String
        Public Property Export As Integer
        Public Property Dokument As String
        Public Property Typ As Integer
        Public Property Rejestr As String
        Public Property DataWys As Date
        Public Property DataZap As Date
        Public Property DataOpe As Date
        Public Property FormaPlatnosci As CDNHeal.FormaPlatnosci
        Public Property Korekta As Integer
        Public Property Elementy As New VATElementy

        ' The numbers of the stored records of the same register, document and customer.
        Public Function SprawdzDuplikatVATEx(ByVal tryb As Integer) As String
            Return String.Join(", ", From zapis In CDNBase.Dane_Firmy.Wczytaj(Firma).RejestryVat
                                     Where zapis.Rejestr = Rejestr And zapis.Dokument = Dokument And zapis.Podmiot.Akronim = Podmiot.Akronim
                                     Select zapis.Dokument)
        End Function

        Public Sub PrzeliczAgregatyOSS()
            If WalutaOSS Is Nothing Or KodKrajuOSS = "" Then Throw New InvalidOperationException("Najpierw waluta i kod kraju OSS")
        End Sub
    End Class

    Public Class VATElementy
        Inherits List(Of VATElement)

        Public Function AddNew() As VATElement
            AddNew = New VATElement
            Add(AddNew)
        End Function
    End Class

    Public Class VATElement
        Public Property Flaga As Integer
        Public Property Stawka As Decimal
        Public Property Netto As Decimal
        Public Property VAT As Decimal
    End Class
End Namespace
