<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LogForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TBD = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'TBD
        '
        Me.TBD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TBD.Multiline = True
        Me.TBD.Name = "TBD"
        Me.TBD.ReadOnly = True
        Me.TBD.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TBD.WordWrap = False
        '
        'LogForm
        '
        Me.ClientSize = New System.Drawing.Size(400, 600)
        Me.Controls.Add(Me.TBD)
        Me.Name = "LogForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Log"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TBD As System.Windows.Forms.TextBox
End Class
