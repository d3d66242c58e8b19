Partial Class ctlGet
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Button1 As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        '
        'ctlGet
        '
        Me.SuspendLayout()
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Name = "ctlGet"
        Me.ResumeLayout(False)

    End Sub

End Class
