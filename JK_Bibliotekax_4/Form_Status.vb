' The status window: what the program does, line by line (Module_Form_Status writes it).
Public Class Form_Status
End Class
