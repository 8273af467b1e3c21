<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Opcje
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TLP_Opcje = New System.Windows.Forms.TableLayoutPanel()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TLP_Opcje
        '
        Me.TLP_Opcje.AutoSize = True
        Me.TLP_Opcje.ColumnCount = 2
        Me.TLP_Opcje.Dock = System.Windows.Forms.DockStyle.Top
        Me.TLP_Opcje.Name = "TLP_Opcje"
        '
        'Button_OK
        '
        Me.Button_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_OK.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Text = "OK"
        '
        'Form_Opcje
        '
        Me.AcceptButton = Me.Button_OK
        Me.ClientSize = New System.Drawing.Size(480, 70)
        Me.Controls.Add(Me.TLP_Opcje)
        Me.Controls.Add(Me.Button_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_Opcje"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Opcje"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents TLP_Opcje As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button_OK As System.Windows.Forms.Button
End Class
