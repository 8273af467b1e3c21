<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Pusta
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SS_Gorny = New System.Windows.Forms.StatusStrip()
        Me.SS_Dolny = New System.Windows.Forms.StatusStrip()
        Me.TSL_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me._Form_Opcje = New System.Windows.Forms.Button()
        Me.SS_Dolny.SuspendLayout()
        Me.SuspendLayout()
        '
        'SS_Gorny
        '
        Me.SS_Gorny.Dock = System.Windows.Forms.DockStyle.Top
        Me.SS_Gorny.Name = "SS_Gorny"
        '
        'SS_Dolny
        '
        Me.SS_Dolny.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSL_Status})
        Me.SS_Dolny.Name = "SS_Dolny"
        '
        'TSL_Status
        '
        Me.TSL_Status.Name = "TSL_Status"
        Me.TSL_Status.Spring = True
        '
        '_Form_Opcje
        '
        Me._Form_Opcje.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me._Form_Opcje.Name = "_Form_Opcje"
        Me._Form_Opcje.Size = New System.Drawing.Size(40, 11)
        Me._Form_Opcje.Text = "Opcje"
        '
        'Form_Pusta
        '
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me._Form_Opcje)
        Me.Controls.Add(Me.SS_Dolny)
        Me.Controls.Add(Me.SS_Gorny)
        Me.Name = "Form_Pusta"
        Me.SS_Dolny.ResumeLayout(False)
        Me.SS_Dolny.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Public WithEvents SS_Gorny As System.Windows.Forms.StatusStrip
    Public WithEvents SS_Dolny As System.Windows.Forms.StatusStrip
    Public WithEvents TSL_Status As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents _Form_Opcje As System.Windows.Forms.Button
End Class
