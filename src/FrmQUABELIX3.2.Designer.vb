Partial Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents DG1 As System.Windows.Forms.DataGridView
    Friend WithEvents SumNum As System.Windows.Forms.TextBox
    Friend WithEvents Total As System.Windows.Forms.TextBox
    Friend WithEvents CmdFind As System.Windows.Forms.Button
    Friend WithEvents CmdRight As System.Windows.Forms.Button
    Friend WithEvents CmdDel As System.Windows.Forms.Button
    Friend WithEvents CmdLeft As System.Windows.Forms.Button
    Friend WithEvents CmdUp As System.Windows.Forms.Button
    Friend WithEvents CmdDown As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumInv As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SolNet As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Customer As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents SalesMan As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents SolH As System.Windows.Forms.TextBox
    Friend WithEvents Note As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdPrint3 As System.Windows.Forms.Button
    Friend WithEvents CmdPrint2 As System.Windows.Forms.Button
    Friend WithEvents CmdPrint1 As System.Windows.Forms.Button
    Friend WithEvents CmdAccount As System.Windows.Forms.Button
    Friend WithEvents CmdCredit As System.Windows.Forms.Button
    Friend WithEvents CmdCash As System.Windows.Forms.Button
    Friend WithEvents CmdCustomer As System.Windows.Forms.Button
    Friend WithEvents CmdAddNote As System.Windows.Forms.Button
    Friend WithEvents CmdDraftSave As System.Windows.Forms.Button
    Friend WithEvents PayTime As System.Windows.Forms.TextBox
    Friend WithEvents OldDG As System.Windows.Forms.DataGridView
    Friend WithEvents SolOther As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MVAT As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TPay As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox

End Class
