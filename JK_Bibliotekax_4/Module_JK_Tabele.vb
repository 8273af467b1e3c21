''' <summary>
''' Shared switches; when _Wspolpraca_z_Optima is False, Ustal_Connection returns without contacting
''' Optima.
''' </summary>
Public Module Module_JK_Tabele
    Public _Sprawdzac_Wersje As Boolean
    Public _Wspolpraca_z_Optima As Boolean
End Module
