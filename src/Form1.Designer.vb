<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Button_Config = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button_Config.Location = New System.Drawing.Point(10, 10)
        Me.Button_Config.Size = New System.Drawing.Size(100, 25)
        Me.Button_Config.Text = "Config"
        Me.Timer1.Interval = 1
        Me.Timer1.Enabled = True
        Me.ClientSize = New System.Drawing.Size(260, 125)
        Me.Controls.Add(Me.Button_Config)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "DallaRa"
    End Sub

    Friend WithEvents Button_Config As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
