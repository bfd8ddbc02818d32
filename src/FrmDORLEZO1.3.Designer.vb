Partial Class FrmDORLEZO1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
End Class
