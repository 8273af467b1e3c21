Public Module JK_Struktury
    ' The program's additional options: the options dialog shows them, the registry keeps their values.
    Public MyApp_Par_Dodatkowe As New MyApp_Par_Dodatkowe_Class

    Public Class MyApp_Par_Dodatkowe_Class
        Inherits Dictionary(Of String, Par_Dodatkowy)

        Public Class Par_Dodatkowy
            Public Enum MyApp_Par_Dodatkowe_Enum_Typ_Elementow
                E_Wybor
            End Enum

            Public Nazwa, Domyslna As String
            Public Wybory As String()
        End Class

        ' Registers the option under its name, once however often its form is created.
        Public Sub AddNew(ByVal nazwa As String, ByVal domyslna As String, ByVal opis As String, ByVal typ As Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow, ByVal wybory As String())
            Me(nazwa) = New Par_Dodatkowy With {.Nazwa = nazwa, .Domyslna = domyslna, .Wybory = wybory}
        End Sub
    End Class
End Module
