Public Module Module_JK_Funkcje
    ' Nothing is to be done.
    Public Sub oo()
    End Sub
End Module
