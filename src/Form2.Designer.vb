<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.RTB = New System.Windows.Forms.RichTextBox()
        Me.RTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Controls.Add(Me.RTB)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "DallaRa - Config"
    End Sub

    Friend WithEvents RTB As System.Windows.Forms.RichTextBox

End Class
