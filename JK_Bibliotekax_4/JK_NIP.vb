Public Module JK_NIP
    ' The EU member states: ISO code (Greece as EL) and Polish name.
    Private ReadOnly Kraje_UE As New Dictionary(Of String, String) From {
        {"AT", "Austria"}, {"BE", "Belgia"}, {"BG", "Bułgaria"}, {"HR", "Chorwacja"}, {"CY", "Cypr"},
        {"CZ", "Czechy"}, {"DK", "Dania"}, {"EE", "Estonia"}, {"FI", "Finlandia"}, {"FR", "Francja"},
        {"EL", "Grecja"}, {"ES", "Hiszpania"}, {"NL", "Holandia"}, {"IE", "Irlandia"}, {"LT", "Litwa"},
        {"LU", "Luksemburg"}, {"LV", "Łotwa"}, {"MT", "Malta"}, {"DE", "Niemcy"}, {"PL", "Polska"},
        {"PT", "Portugalia"}, {"RO", "Rumunia"}, {"SK", "Słowacja"}, {"SI", "Słowenia"}, {"SE", "Szwecja"},
        {"HU", "Węgry"}, {"IT", "Włochy"}}

    ' The country letters at the front of a NIP, in upper case.
    Public Function JK_NIP_oddaj_Kraj(ByVal nip As String) As String
        Return Regex.Match(nip, "^[A-Za-z]*").Value.ToUpper
    End Function

    ' The Polish name of an EU member state, "" for any other code.
    Public Function JK_Oddaj_Kraj_UE_Nazwa(ByVal iso As String) As String
        Return If(Kraje_UE.ContainsKey(iso), Kraje_UE(iso), "")
    End Function

    ' The ISO code of an EU member state named in Polish, in any case; "" for any other name.
    Public Function JK_Oddaj_Kraj_UE_ISO(ByVal nazwa As String) As String
        Return Kraje_UE.FirstOrDefault(Function(kraj) kraj.Value.ToUpper = nazwa.ToUpper).Key & ""
    End Function
End Module
