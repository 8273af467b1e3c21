<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Status
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RTB_Opis = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'RTB_Opis
        '
        Me.RTB_Opis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTB_Opis.Name = "RTB_Opis"
        Me.RTB_Opis.ReadOnly = True
        '
        'Form_Status
        '
        Me.ClientSize = New System.Drawing.Size(500, 300)
        Me.Controls.Add(Me.RTB_Opis)
        Me.Name = "Form_Status"
        Me.Text = "Status"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents RTB_Opis As System.Windows.Forms.RichTextBox
End Class
