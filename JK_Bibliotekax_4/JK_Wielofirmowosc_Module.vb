Public Module JK_Wielofirmowosc_Module
    ' Fills the form's ComboBox_Bazy_Wielofirmowosc with Optima's companies and selects the first.
    Public Sub JK_OPT_Wielofirmowosc(ByVal form As Form, ByVal opcja As Boolean)
        Dim bazy As ComboBox = form.Controls("ComboBox_Bazy_Wielofirmowosc")
        bazy.Items.AddRange(New CDNBase.ApplicationClass().Bazy())
        If bazy.Items.Count > 0 Then bazy.SelectedIndex = 0
    End Sub
End Module
