Partial Class FrmDORLEZO1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDORLEZO1))
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.lblColumnsToPrint = New System.Windows.Forms.Label()
        Me.Users_List = New System.Windows.Forms.ListBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Check99 = New System.Windows.Forms.CheckBox()
        Me.ACC_T_Num7 = New System.Windows.Forms.ComboBox()
        Me.txtUsers_ACC_T_ACC_A = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_Part = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Check15 = New System.Windows.Forms.CheckBox()
        Me.txtUsers_ACC_T_InvDigit = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_Year = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Check6 = New System.Windows.Forms.CheckBox()
        Me.Check8 = New System.Windows.Forms.CheckBox()
        Me.Check22 = New System.Windows.Forms.CheckBox()
        Me.Check33 = New System.Windows.Forms.CheckBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Check4 = New System.Windows.Forms.CheckBox()
        Me.Digits = New System.Windows.Forms.ComboBox()
        Me.Money1 = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Kind = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Check21 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PurPrice = New System.Windows.Forms.ComboBox()
        Me.SalePrice = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Stock = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SGroup = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Check10 = New System.Windows.Forms.CheckBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Check0 = New System.Windows.Forms.CheckBox()
        Me.Money = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.List1 = New System.Windows.Forms.CheckedListBox()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ACC_T_Note6 = New System.Windows.Forms.CheckBox()
        Me.ACC_T_Num6 = New System.Windows.Forms.CheckBox()
        Me.ACC_T_NumDoc6 = New System.Windows.Forms.TextBox()
        Me.Check5 = New System.Windows.Forms.CheckBox()
        Me.ACC_T_Amount6 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ACC_T_Note5 = New System.Windows.Forms.CheckBox()
        Me.ACC_T_Num5 = New System.Windows.Forms.CheckBox()
        Me.Check7 = New System.Windows.Forms.CheckBox()
        Me.ACC_T_Amount5 = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ACC_T_Num1 = New System.Windows.Forms.CheckBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.ACC_T_Note2 = New System.Windows.Forms.TextBox()
        Me.Check26 = New System.Windows.Forms.CheckBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.ACC_T_NumDoc2 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Note3 = New System.Windows.Forms.TextBox()
        Me.ACC_T_NumDoc3 = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.ACC_T_Note4 = New System.Windows.Forms.TextBox()
        Me.ACC_T_NumDoc4 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Amount1 = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.txtUsers_ACC_T_BaudRate = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Name3 = New System.Windows.Forms.TextBox()
        Me.Code3 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Name13 = New System.Windows.Forms.TextBox()
        Me.Code13 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Text06 = New System.Windows.Forms.TextBox()
        Me.Name1 = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_Currency = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_ChangeText = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_TotalText = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_AmountDueText = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_WelcomeText = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_ComPort = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_MaxChar = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_Pole = New System.Windows.Forms.CheckBox()
        Me.Text05 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Code1 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ACC_T_Amount2 = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Option2 = New System.Windows.Forms.RadioButton()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_ToEmail = New System.Windows.Forms.TextBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_FromPassword = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_FromEmail = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ACC_T_NumDoc1 = New System.Windows.Forms.TextBox()
        Me.Text03 = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Text02 = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Title3 = New System.Windows.Forms.TextBox()
        Me.Title2 = New System.Windows.Forms.TextBox()
        Me.Title1 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Check29 = New System.Windows.Forms.CheckBox()
        Me.Check28 = New System.Windows.Forms.CheckBox()
        Me.Text01 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Text04 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Footer4 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.ACC_T_Users_Footer3 = New System.Windows.Forms.TextBox()
        Me.CmdEdit1 = New System.Windows.Forms.Button()
        Me.ACC_T_Users_Footer2 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Footer1 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Footer0 = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.ACC_T_Users_Header4 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Header3 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Header2 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Header1 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Header0 = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_BarCode7 = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_BarCode6 = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_BarCode5 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_BarCode4 = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_BarCode3 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_BarCode2 = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_BarCode1 = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_Scale_Type2 = New System.Windows.Forms.RadioButton()
        Me.txtUsers_ACC_T_Scale_Type1 = New System.Windows.Forms.RadioButton()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ScreenType2 = New System.Windows.Forms.RadioButton()
        Me.ScreenType1 = New System.Windows.Forms.RadioButton()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdExit
        '
        Me.CmdExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdExit.Image = CType(resources.GetObject("CmdExit.Image"), System.Drawing.Image)
        Me.CmdExit.Location = New System.Drawing.Point(12, 455)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(104, 28)
        Me.CmdExit.TabIndex = 3
        Me.CmdExit.Text = "إغلاق"
        Me.CmdExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdExit.UseVisualStyleBackColor = True
        '
        'CmdSave
        '
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdSave.Image = CType(resources.GetObject("CmdSave.Image"), System.Drawing.Image)
        Me.CmdSave.Location = New System.Drawing.Point(709, 455)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.Size = New System.Drawing.Size(104, 28)
        Me.CmdSave.TabIndex = 2
        Me.CmdSave.Text = "حفظ"
        Me.CmdSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'lblColumnsToPrint
        '
        Me.lblColumnsToPrint.AutoSize = True
        Me.lblColumnsToPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColumnsToPrint.ForeColor = System.Drawing.Color.Purple
        Me.lblColumnsToPrint.Location = New System.Drawing.Point(18, 9)
        Me.lblColumnsToPrint.Name = "lblColumnsToPrint"
        Me.lblColumnsToPrint.Size = New System.Drawing.Size(134, 16)
        Me.lblColumnsToPrint.TabIndex = 16
        Me.lblColumnsToPrint.Text = "قائمة المستثمرين ..."
        '
        'Users_List
        '
        Me.Users_List.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Users_List.ForeColor = System.Drawing.Color.Navy
        Me.Users_List.FormattingEnabled = True
        Me.Users_List.ItemHeight = 16
        Me.Users_List.Location = New System.Drawing.Point(15, 28)
        Me.Users_List.Name = "Users_List"
        Me.Users_List.Size = New System.Drawing.Size(215, 420)
        Me.Users_List.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(248, 12)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.RightToLeftLayout = True
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = True
        Me.TabControl1.Size = New System.Drawing.Size(565, 436)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.Check99)
        Me.TabPage1.Controls.Add(Me.ACC_T_Num7)
        Me.TabPage1.Controls.Add(Me.txtUsers_ACC_T_ACC_A)
        Me.TabPage1.Controls.Add(Me.txtUsers_ACC_T_Part)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Check15)
        Me.TabPage1.Controls.Add(Me.txtUsers_ACC_T_InvDigit)
        Me.TabPage1.Controls.Add(Me.txtUsers_ACC_T_Year)
        Me.TabPage1.Controls.Add(Me.Label64)
        Me.TabPage1.Controls.Add(Me.Check6)
        Me.TabPage1.Controls.Add(Me.Check8)
        Me.TabPage1.Controls.Add(Me.Check22)
        Me.TabPage1.Controls.Add(Me.Check33)
        Me.TabPage1.Controls.Add(Me.Check2)
        Me.TabPage1.Controls.Add(Me.Check4)
        Me.TabPage1.Controls.Add(Me.Digits)
        Me.TabPage1.Controls.Add(Me.Money1)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Kind)
        Me.TabPage1.Controls.Add(Me.Label26)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Check21)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.PurPrice)
        Me.TabPage1.Controls.Add(Me.SalePrice)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Stock)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.SGroup)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Check10)
        Me.TabPage1.Controls.Add(Me.Check3)
        Me.TabPage1.Controls.Add(Me.Check1)
        Me.TabPage1.Controls.Add(Me.Check0)
        Me.TabPage1.Controls.Add(Me.Money)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.ForeColor = System.Drawing.Color.Purple
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(557, 410)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "العامة"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Check99
        '
        Me.Check99.AutoSize = True
        Me.Check99.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check99.ForeColor = System.Drawing.Color.Purple
        Me.Check99.Location = New System.Drawing.Point(22, 376)
        Me.Check99.Name = "Check99"
        Me.Check99.Size = New System.Drawing.Size(192, 18)
        Me.Check99.TabIndex = 25
        Me.Check99.Text = "حذف بعد حفظ التقرير النهائي"
        Me.Check99.UseVisualStyleBackColor = True
        Me.Check99.Visible = False
        '
        'ACC_T_Num7
        '
        Me.ACC_T_Num7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ACC_T_Num7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Num7.FormattingEnabled = True
        Me.ACC_T_Num7.Items.AddRange(New Object() {"1", "10", "100", "1000"})
        Me.ACC_T_Num7.Location = New System.Drawing.Point(308, 85)
        Me.ACC_T_Num7.Name = "ACC_T_Num7"
        Me.ACC_T_Num7.Size = New System.Drawing.Size(59, 24)
        Me.ACC_T_Num7.TabIndex = 3
        '
        'txtUsers_ACC_T_ACC_A
        '
        Me.txtUsers_ACC_T_ACC_A.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ACC_A.Location = New System.Drawing.Point(22, 145)
        Me.txtUsers_ACC_T_ACC_A.MaxLength = 2
        Me.txtUsers_ACC_T_ACC_A.Name = "txtUsers_ACC_T_ACC_A"
        Me.txtUsers_ACC_T_ACC_A.Size = New System.Drawing.Size(43, 23)
        Me.txtUsers_ACC_T_ACC_A.TabIndex = 12
        '
        'txtUsers_ACC_T_Part
        '
        Me.txtUsers_ACC_T_Part.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_Part.Location = New System.Drawing.Point(71, 145)
        Me.txtUsers_ACC_T_Part.MaxLength = 5
        Me.txtUsers_ACC_T_Part.Name = "txtUsers_ACC_T_Part"
        Me.txtUsers_ACC_T_Part.Size = New System.Drawing.Size(71, 23)
        Me.txtUsers_ACC_T_Part.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(145, 149)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(122, 14)
        Me.Label6.TabIndex = 67
        Me.Label6.Text = "رمز الفـــــــــــــــــرع : "
        '
        'Check15
        '
        Me.Check15.AutoSize = True
        Me.Check15.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check15.ForeColor = System.Drawing.Color.Purple
        Me.Check15.Location = New System.Drawing.Point(25, 352)
        Me.Check15.Name = "Check15"
        Me.Check15.Size = New System.Drawing.Size(117, 18)
        Me.Check15.TabIndex = 24
        Me.Check15.Text = "جدول نقاط البيع"
        Me.Check15.UseVisualStyleBackColor = True
        '
        'txtUsers_ACC_T_InvDigit
        '
        Me.txtUsers_ACC_T_InvDigit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_InvDigit.Location = New System.Drawing.Point(308, 145)
        Me.txtUsers_ACC_T_InvDigit.MaxLength = 9
        Me.txtUsers_ACC_T_InvDigit.Name = "txtUsers_ACC_T_InvDigit"
        Me.txtUsers_ACC_T_InvDigit.Size = New System.Drawing.Size(59, 23)
        Me.txtUsers_ACC_T_InvDigit.TabIndex = 10
        '
        'txtUsers_ACC_T_Year
        '
        Me.txtUsers_ACC_T_Year.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_Year.Location = New System.Drawing.Point(373, 145)
        Me.txtUsers_ACC_T_Year.MaxLength = 3
        Me.txtUsers_ACC_T_Year.Name = "txtUsers_ACC_T_Year"
        Me.txtUsers_ACC_T_Year.Size = New System.Drawing.Size(55, 23)
        Me.txtUsers_ACC_T_Year.TabIndex = 9
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.ForeColor = System.Drawing.Color.Navy
        Me.Label64.Location = New System.Drawing.Point(431, 149)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(110, 14)
        Me.Label64.TabIndex = 64
        Me.Label64.Text = "الســـنة المــالية : "
        '
        'Check6
        '
        Me.Check6.AutoSize = True
        Me.Check6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check6.ForeColor = System.Drawing.Color.Purple
        Me.Check6.Location = New System.Drawing.Point(260, 376)
        Me.Check6.Name = "Check6"
        Me.Check6.Size = New System.Drawing.Size(76, 18)
        Me.Check6.TabIndex = 22
        Me.Check6.Text = "نقطة بيع"
        Me.Check6.UseVisualStyleBackColor = True
        '
        'Check8
        '
        Me.Check8.AutoSize = True
        Me.Check8.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check8.ForeColor = System.Drawing.Color.Purple
        Me.Check8.Location = New System.Drawing.Point(296, 352)
        Me.Check8.Name = "Check8"
        Me.Check8.Size = New System.Drawing.Size(219, 18)
        Me.Check8.TabIndex = 20
        Me.Check8.Text = "تصدير فواتير المبيعات أكثر من مرة"
        Me.Check8.UseVisualStyleBackColor = True
        '
        'Check22
        '
        Me.Check22.AutoSize = True
        Me.Check22.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check22.ForeColor = System.Drawing.Color.Purple
        Me.Check22.Location = New System.Drawing.Point(37, 328)
        Me.Check22.Name = "Check22"
        Me.Check22.Size = New System.Drawing.Size(105, 18)
        Me.Check22.TabIndex = 23
        Me.Check22.Text = "تقرير المبيعات"
        Me.Check22.UseVisualStyleBackColor = True
        Me.Check22.Visible = False
        '
        'Check33
        '
        Me.Check33.AutoSize = True
        Me.Check33.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check33.ForeColor = System.Drawing.Color.Purple
        Me.Check33.Location = New System.Drawing.Point(194, 328)
        Me.Check33.Name = "Check33"
        Me.Check33.Size = New System.Drawing.Size(321, 18)
        Me.Check33.TabIndex = 19
        Me.Check33.Text = "احتساب أسعار صرف العملات بحسب العملة المحلية"
        Me.Check33.UseVisualStyleBackColor = True
        '
        'Check2
        '
        Me.Check2.AutoSize = True
        Me.Check2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check2.ForeColor = System.Drawing.Color.Purple
        Me.Check2.Location = New System.Drawing.Point(253, 304)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(262, 18)
        Me.Check2.TabIndex = 18
        Me.Check2.Text = "إنشاء نسخة احتياطية تلقائياً بشكل يومي"
        Me.Check2.UseVisualStyleBackColor = True
        '
        'Check4
        '
        Me.Check4.AutoSize = True
        Me.Check4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check4.ForeColor = System.Drawing.Color.Purple
        Me.Check4.Location = New System.Drawing.Point(249, 280)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(266, 18)
        Me.Check4.TabIndex = 17
        Me.Check4.Text = "مطابقة الرقم الكيفي مع الرقم المتسلسل"
        Me.Check4.UseVisualStyleBackColor = True
        '
        'Digits
        '
        Me.Digits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Digits.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Digits.FormattingEnabled = True
        Me.Digits.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5"})
        Me.Digits.Location = New System.Drawing.Point(373, 85)
        Me.Digits.Name = "Digits"
        Me.Digits.Size = New System.Drawing.Size(55, 24)
        Me.Digits.TabIndex = 2
        '
        'Money1
        '
        Me.Money1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Money1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Money1.FormattingEnabled = True
        Me.Money1.Location = New System.Drawing.Point(22, 115)
        Me.Money1.Name = "Money1"
        Me.Money1.Size = New System.Drawing.Size(120, 24)
        Me.Money1.TabIndex = 8
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Navy
        Me.Label18.Location = New System.Drawing.Point(145, 119)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(123, 14)
        Me.Label18.TabIndex = 48
        Me.Label18.Text = "العمــلة الافتراضية : "
        '
        'Kind
        '
        Me.Kind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Kind.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Kind.FormattingEnabled = True
        Me.Kind.Items.AddRange(New Object() {"وردية 1", "وردية 2", "وردية 3"})
        Me.Kind.Location = New System.Drawing.Point(308, 115)
        Me.Kind.Name = "Kind"
        Me.Kind.Size = New System.Drawing.Size(120, 24)
        Me.Kind.TabIndex = 4
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Navy
        Me.Label26.Location = New System.Drawing.Point(430, 119)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(111, 14)
        Me.Label26.TabIndex = 50
        Me.Label26.Text = "وردية إفتراضــية : "
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Navy
        Me.Label15.Location = New System.Drawing.Point(430, 89)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(113, 14)
        Me.Label15.TabIndex = 44
        Me.Label15.Text = "الفاصلة العشرية : "
        '
        'Check21
        '
        Me.Check21.AutoSize = True
        Me.Check21.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check21.ForeColor = System.Drawing.Color.Purple
        Me.Check21.Location = New System.Drawing.Point(389, 376)
        Me.Check21.Name = "Check21"
        Me.Check21.Size = New System.Drawing.Size(126, 18)
        Me.Check21.TabIndex = 21
        Me.Check21.Text = "حذف بعد المزامنة"
        Me.Check21.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Location = New System.Drawing.Point(145, 89)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 14)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "س.الشراء المعتمد : "
        '
        'PurPrice
        '
        Me.PurPrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PurPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.PurPrice.FormattingEnabled = True
        Me.PurPrice.Items.AddRange(New Object() {"آخر سعر", "آخر سعر شراء", "آخر سعر تكلفة", "أعلى سعر تكلفة", "وسطي التكلفة", "أدنى سعر تكلفة", "سعر تكلفة ثابت"})
        Me.PurPrice.Location = New System.Drawing.Point(22, 85)
        Me.PurPrice.Name = "PurPrice"
        Me.PurPrice.Size = New System.Drawing.Size(120, 24)
        Me.PurPrice.TabIndex = 7
        '
        'SalePrice
        '
        Me.SalePrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SalePrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SalePrice.FormattingEnabled = True
        Me.SalePrice.Items.AddRange(New Object() {"مبيع طاولة", "مبيع سفري", "مبيع توصيل", "مبيع خاص 1", "مبيع خاص 2", "مبيع خاص 3", "آخر سعر", "آخر سعر مبيع", "أعلى سعر مبيع", "أدنى سعر مبيع", "وسطي سعر المبيع"})
        Me.SalePrice.Location = New System.Drawing.Point(22, 55)
        Me.SalePrice.Name = "SalePrice"
        Me.SalePrice.Size = New System.Drawing.Size(120, 24)
        Me.SalePrice.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(145, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 14)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "س.البيــــع المعتمد : "
        '
        'Stock
        '
        Me.Stock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Stock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Stock.FormattingEnabled = True
        Me.Stock.Location = New System.Drawing.Point(308, 55)
        Me.Stock.Name = "Stock"
        Me.Stock.Size = New System.Drawing.Size(120, 24)
        Me.Stock.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(430, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 14)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "المســــــــــــتودع : "
        '
        'SGroup
        '
        Me.SGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SGroup.FormattingEnabled = True
        Me.SGroup.Location = New System.Drawing.Point(308, 25)
        Me.SGroup.Name = "SGroup"
        Me.SGroup.Size = New System.Drawing.Size(120, 24)
        Me.SGroup.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Location = New System.Drawing.Point(430, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(114, 14)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "المجمـــــــــــــوعة : "
        '
        'Check10
        '
        Me.Check10.AutoSize = True
        Me.Check10.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check10.ForeColor = System.Drawing.Color.Purple
        Me.Check10.Location = New System.Drawing.Point(261, 256)
        Me.Check10.Name = "Check10"
        Me.Check10.Size = New System.Drawing.Size(254, 18)
        Me.Check10.TabIndex = 16
        Me.Check10.Text = "تمكين طريقة عرض النماذج بشكل متعدد"
        Me.Check10.UseVisualStyleBackColor = True
        '
        'Check3
        '
        Me.Check3.AutoSize = True
        Me.Check3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check3.ForeColor = System.Drawing.Color.Purple
        Me.Check3.Location = New System.Drawing.Point(245, 232)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(270, 18)
        Me.Check3.TabIndex = 15
        Me.Check3.Text = "تمكين التحذير عند الضغط على مفتاح إغلاق"
        Me.Check3.UseVisualStyleBackColor = True
        '
        'Check1
        '
        Me.Check1.AutoSize = True
        Me.Check1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check1.ForeColor = System.Drawing.Color.Purple
        Me.Check1.Location = New System.Drawing.Point(250, 208)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(265, 18)
        Me.Check1.TabIndex = 14
        Me.Check1.Text = "تمكين التحذير عند الضغط على مفتاح حذف"
        Me.Check1.UseVisualStyleBackColor = True
        '
        'Check0
        '
        Me.Check0.AutoSize = True
        Me.Check0.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check0.ForeColor = System.Drawing.Color.Purple
        Me.Check0.Location = New System.Drawing.Point(251, 184)
        Me.Check0.Name = "Check0"
        Me.Check0.Size = New System.Drawing.Size(264, 18)
        Me.Check0.TabIndex = 13
        Me.Check0.Text = "تمكين التحذير عند الضغط على مفتاح جديد"
        Me.Check0.UseVisualStyleBackColor = True
        '
        'Money
        '
        Me.Money.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Money.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Money.FormattingEnabled = True
        Me.Money.Location = New System.Drawing.Point(22, 25)
        Me.Money.Name = "Money"
        Me.Money.Size = New System.Drawing.Size(120, 24)
        Me.Money.TabIndex = 5
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Navy
        Me.Label13.Location = New System.Drawing.Point(145, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(124, 14)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "العمـــلة المعتمــدة : "
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.TabPage2.Controls.Add(Me.GroupBox6)
        Me.TabPage2.ForeColor = System.Drawing.Color.Purple
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(557, 410)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "نقاط البيع"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.List1)
        Me.GroupBox6.Location = New System.Drawing.Point(10, 6)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(538, 394)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        '
        'List1
        '
        Me.List1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.List1.ForeColor = System.Drawing.Color.Crimson
        Me.List1.FormattingEnabled = True
        Me.List1.Items.AddRange(New Object() {"شاشة نقاط البيع دائماً في الأعلى", "السعر يتضمن ضريبة القيمة المضافة", "تمكين ميزة الهدايا", "تمكين تعديل الأسعار", "تمكين تغيير الكمية بعد الطباعة", "تمكين إلغاء الطلب بعد الطباعة", "تمكين مفتاح إضافة الطلبات", "تمكين مفتاح قائمة الفواتير", "تمكين مفتاح قائمة الطلبات", "تمكين مفتاح قائمة الزبائن", "تمكين مفاتيح التسديد", "تمكين مفتاح تسديد مختلف", "تمكين نقل المواد بين الطاولات", "تمكين دمج الطاولات وتغيير الطاولة", "تمكين طباعة فاتورة الزبائن", "تمكين حقول الحسم والضريبة والإضافات", "إظهار ملخص عملية التسديد", "إغلاق تلقائي بعد التسديد", "حفظ تلقائي عند الإغلاق", "تمكين الإحتفاظ بالملاحظات", "تمكين تقريب مجموع الفاتورة", "عدم التسديد والطباعة بدون المبلغ", "تمكين التسديد بدون طباعة الفاتورة", "تغيير التاريخ والرقم اليومي عند التسديد", "طباعة الحسم والخدمات الإضافية", "طباعة إسم المادة الثاني في الفاتورة", "طباعة مكونات المواد التجميعية", "إظهار عنوان السفري والتوصيل عند الطباعة", "طباعة فورية إلى الأقسام عند الحفظ", "طباعة الفواتير والطلبات من الهواتف الذكية", "رسم المستطيلات عند طباعة الفاتورة", "طباعة أرومة محاسب الصندوق", "تمكين مفتاح فتح درج الكاش"})
        Me.List1.Location = New System.Drawing.Point(12, 18)
        Me.List1.Name = "List1"
        Me.List1.Size = New System.Drawing.Size(514, 364)
        Me.List1.TabIndex = 0
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.GroupBox3)
        Me.TabPage7.Controls.Add(Me.GroupBox2)
        Me.TabPage7.Controls.Add(Me.GroupBox1)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(557, 410)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "حساب الضريبة"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ACC_T_Note6)
        Me.GroupBox3.Controls.Add(Me.ACC_T_Num6)
        Me.GroupBox3.Controls.Add(Me.ACC_T_NumDoc6)
        Me.GroupBox3.Controls.Add(Me.Check5)
        Me.GroupBox3.Controls.Add(Me.ACC_T_Amount6)
        Me.GroupBox3.Controls.Add(Me.Label47)
        Me.GroupBox3.Controls.Add(Me.Label48)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 314)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(536, 86)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = " نقاط البيع (توصيل) "
        '
        'ACC_T_Note6
        '
        Me.ACC_T_Note6.AutoSize = True
        Me.ACC_T_Note6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_Note6.ForeColor = System.Drawing.Color.Purple
        Me.ACC_T_Note6.Location = New System.Drawing.Point(81, 22)
        Me.ACC_T_Note6.Name = "ACC_T_Note6"
        Me.ACC_T_Note6.Size = New System.Drawing.Size(66, 18)
        Me.ACC_T_Note6.TabIndex = 1
        Me.ACC_T_Note6.Text = "طاولات"
        Me.ACC_T_Note6.UseVisualStyleBackColor = True
        '
        'ACC_T_Num6
        '
        Me.ACC_T_Num6.AutoSize = True
        Me.ACC_T_Num6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_Num6.ForeColor = System.Drawing.Color.Purple
        Me.ACC_T_Num6.Location = New System.Drawing.Point(15, 22)
        Me.ACC_T_Num6.Name = "ACC_T_Num6"
        Me.ACC_T_Num6.Size = New System.Drawing.Size(60, 18)
        Me.ACC_T_Num6.TabIndex = 2
        Me.ACC_T_Num6.Text = "معفى"
        Me.ACC_T_Num6.UseVisualStyleBackColor = True
        '
        'ACC_T_NumDoc6
        '
        Me.ACC_T_NumDoc6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_NumDoc6.Location = New System.Drawing.Point(11, 48)
        Me.ACC_T_NumDoc6.MaxLength = 15
        Me.ACC_T_NumDoc6.Name = "ACC_T_NumDoc6"
        Me.ACC_T_NumDoc6.Size = New System.Drawing.Size(122, 23)
        Me.ACC_T_NumDoc6.TabIndex = 4
        '
        'Check5
        '
        Me.Check5.AutoSize = True
        Me.Check5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check5.ForeColor = System.Drawing.Color.Purple
        Me.Check5.Location = New System.Drawing.Point(193, 22)
        Me.Check5.Name = "Check5"
        Me.Check5.Size = New System.Drawing.Size(317, 18)
        Me.Check5.TabIndex = 0
        Me.Check5.Text = "حساب ضريبة القيمة المضافة حسب مجمل الفاتورة"
        Me.Check5.UseVisualStyleBackColor = True
        '
        'ACC_T_Amount6
        '
        Me.ACC_T_Amount6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Amount6.Location = New System.Drawing.Point(293, 48)
        Me.ACC_T_Amount6.MaxLength = 12
        Me.ACC_T_Amount6.Name = "ACC_T_Amount6"
        Me.ACC_T_Amount6.Size = New System.Drawing.Size(122, 23)
        Me.ACC_T_Amount6.TabIndex = 3
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.ForeColor = System.Drawing.Color.Navy
        Me.Label47.Location = New System.Drawing.Point(418, 52)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(111, 14)
        Me.Label47.TabIndex = 90
        Me.Label47.Text = "نسبة الضريبة% : "
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.ForeColor = System.Drawing.Color.Navy
        Me.Label48.Location = New System.Drawing.Point(136, 52)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(86, 14)
        Me.Label48.TabIndex = 93
        Me.Label48.Text = "أجرة توصيل : "
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ACC_T_Note5)
        Me.GroupBox2.Controls.Add(Me.ACC_T_Num5)
        Me.GroupBox2.Controls.Add(Me.Check7)
        Me.GroupBox2.Controls.Add(Me.ACC_T_Amount5)
        Me.GroupBox2.Controls.Add(Me.Label46)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 207)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(536, 86)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " نقاط البيع (سفري) "
        '
        'ACC_T_Note5
        '
        Me.ACC_T_Note5.AutoSize = True
        Me.ACC_T_Note5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_Note5.ForeColor = System.Drawing.Color.Purple
        Me.ACC_T_Note5.Location = New System.Drawing.Point(81, 22)
        Me.ACC_T_Note5.Name = "ACC_T_Note5"
        Me.ACC_T_Note5.Size = New System.Drawing.Size(66, 18)
        Me.ACC_T_Note5.TabIndex = 1
        Me.ACC_T_Note5.Text = "طاولات"
        Me.ACC_T_Note5.UseVisualStyleBackColor = True
        '
        'ACC_T_Num5
        '
        Me.ACC_T_Num5.AutoSize = True
        Me.ACC_T_Num5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_Num5.ForeColor = System.Drawing.Color.Purple
        Me.ACC_T_Num5.Location = New System.Drawing.Point(15, 22)
        Me.ACC_T_Num5.Name = "ACC_T_Num5"
        Me.ACC_T_Num5.Size = New System.Drawing.Size(60, 18)
        Me.ACC_T_Num5.TabIndex = 2
        Me.ACC_T_Num5.Text = "معفى"
        Me.ACC_T_Num5.UseVisualStyleBackColor = True
        '
        'Check7
        '
        Me.Check7.AutoSize = True
        Me.Check7.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check7.ForeColor = System.Drawing.Color.Purple
        Me.Check7.Location = New System.Drawing.Point(193, 22)
        Me.Check7.Name = "Check7"
        Me.Check7.Size = New System.Drawing.Size(317, 18)
        Me.Check7.TabIndex = 0
        Me.Check7.Text = "حساب ضريبة القيمة المضافة حسب مجمل الفاتورة"
        Me.Check7.UseVisualStyleBackColor = True
        '
        'ACC_T_Amount5
        '
        Me.ACC_T_Amount5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Amount5.Location = New System.Drawing.Point(293, 48)
        Me.ACC_T_Amount5.MaxLength = 12
        Me.ACC_T_Amount5.Name = "ACC_T_Amount5"
        Me.ACC_T_Amount5.Size = New System.Drawing.Size(122, 23)
        Me.ACC_T_Amount5.TabIndex = 3
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.ForeColor = System.Drawing.Color.Navy
        Me.Label46.Location = New System.Drawing.Point(418, 52)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(111, 14)
        Me.Label46.TabIndex = 47
        Me.Label46.Text = "نسبة الضريبة% : "
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ACC_T_Num1)
        Me.GroupBox1.Controls.Add(Me.Label41)
        Me.GroupBox1.Controls.Add(Me.ACC_T_Note2)
        Me.GroupBox1.Controls.Add(Me.Check26)
        Me.GroupBox1.Controls.Add(Me.Label42)
        Me.GroupBox1.Controls.Add(Me.Label43)
        Me.GroupBox1.Controls.Add(Me.ACC_T_NumDoc2)
        Me.GroupBox1.Controls.Add(Me.ACC_T_Note3)
        Me.GroupBox1.Controls.Add(Me.ACC_T_NumDoc3)
        Me.GroupBox1.Controls.Add(Me.Label44)
        Me.GroupBox1.Controls.Add(Me.ACC_T_Note4)
        Me.GroupBox1.Controls.Add(Me.ACC_T_NumDoc4)
        Me.GroupBox1.Controls.Add(Me.ACC_T_Amount1)
        Me.GroupBox1.Controls.Add(Me.Label45)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(536, 172)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " نقاط البيع (طاولات) "
        '
        'ACC_T_Num1
        '
        Me.ACC_T_Num1.AutoSize = True
        Me.ACC_T_Num1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACC_T_Num1.ForeColor = System.Drawing.Color.Purple
        Me.ACC_T_Num1.Location = New System.Drawing.Point(15, 22)
        Me.ACC_T_Num1.Name = "ACC_T_Num1"
        Me.ACC_T_Num1.Size = New System.Drawing.Size(60, 18)
        Me.ACC_T_Num1.TabIndex = 1
        Me.ACC_T_Num1.Text = "معفى"
        Me.ACC_T_Num1.UseVisualStyleBackColor = True
        '
        'Label41
        '
        Me.Label41.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.Navy
        Me.Label41.Location = New System.Drawing.Point(15, 59)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(115, 14)
        Me.Label41.TabIndex = 88
        Me.Label41.Text = "طريقة الحساب"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ACC_T_Note2
        '
        Me.ACC_T_Note2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Note2.Location = New System.Drawing.Point(139, 77)
        Me.ACC_T_Note2.MaxLength = 255
        Me.ACC_T_Note2.Name = "ACC_T_Note2"
        Me.ACC_T_Note2.Size = New System.Drawing.Size(276, 23)
        Me.ACC_T_Note2.TabIndex = 3
        '
        'Check26
        '
        Me.Check26.AutoSize = True
        Me.Check26.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check26.ForeColor = System.Drawing.Color.Purple
        Me.Check26.Location = New System.Drawing.Point(193, 22)
        Me.Check26.Name = "Check26"
        Me.Check26.Size = New System.Drawing.Size(317, 18)
        Me.Check26.TabIndex = 0
        Me.Check26.Text = "حساب ضريبة القيمة المضافة حسب مجمل الفاتورة"
        Me.Check26.UseVisualStyleBackColor = True
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.Navy
        Me.Label42.Location = New System.Drawing.Point(418, 81)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(110, 14)
        Me.Label42.TabIndex = 56
        Me.Label42.Text = "ضريبة أخرى (1) : "
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.Navy
        Me.Label43.Location = New System.Drawing.Point(418, 110)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(110, 14)
        Me.Label43.TabIndex = 53
        Me.Label43.Text = "ضريبة أخرى (2) : "
        '
        'ACC_T_NumDoc2
        '
        Me.ACC_T_NumDoc2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_NumDoc2.Location = New System.Drawing.Point(11, 77)
        Me.ACC_T_NumDoc2.MaxLength = 15
        Me.ACC_T_NumDoc2.Name = "ACC_T_NumDoc2"
        Me.ACC_T_NumDoc2.Size = New System.Drawing.Size(122, 23)
        Me.ACC_T_NumDoc2.TabIndex = 4
        '
        'ACC_T_Note3
        '
        Me.ACC_T_Note3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Note3.Location = New System.Drawing.Point(139, 106)
        Me.ACC_T_Note3.MaxLength = 255
        Me.ACC_T_Note3.Name = "ACC_T_Note3"
        Me.ACC_T_Note3.Size = New System.Drawing.Size(276, 23)
        Me.ACC_T_Note3.TabIndex = 5
        '
        'ACC_T_NumDoc3
        '
        Me.ACC_T_NumDoc3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_NumDoc3.Location = New System.Drawing.Point(11, 106)
        Me.ACC_T_NumDoc3.MaxLength = 15
        Me.ACC_T_NumDoc3.Name = "ACC_T_NumDoc3"
        Me.ACC_T_NumDoc3.Size = New System.Drawing.Size(122, 23)
        Me.ACC_T_NumDoc3.TabIndex = 6
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.Navy
        Me.Label44.Location = New System.Drawing.Point(418, 139)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(110, 14)
        Me.Label44.TabIndex = 87
        Me.Label44.Text = "ضريبة أخرى (3) : "
        '
        'ACC_T_Note4
        '
        Me.ACC_T_Note4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Note4.Location = New System.Drawing.Point(139, 135)
        Me.ACC_T_Note4.MaxLength = 255
        Me.ACC_T_Note4.Name = "ACC_T_Note4"
        Me.ACC_T_Note4.Size = New System.Drawing.Size(276, 23)
        Me.ACC_T_Note4.TabIndex = 7
        '
        'ACC_T_NumDoc4
        '
        Me.ACC_T_NumDoc4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_NumDoc4.Location = New System.Drawing.Point(11, 135)
        Me.ACC_T_NumDoc4.MaxLength = 15
        Me.ACC_T_NumDoc4.Name = "ACC_T_NumDoc4"
        Me.ACC_T_NumDoc4.Size = New System.Drawing.Size(122, 23)
        Me.ACC_T_NumDoc4.TabIndex = 8
        '
        'ACC_T_Amount1
        '
        Me.ACC_T_Amount1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Amount1.Location = New System.Drawing.Point(293, 48)
        Me.ACC_T_Amount1.MaxLength = 12
        Me.ACC_T_Amount1.Name = "ACC_T_Amount1"
        Me.ACC_T_Amount1.Size = New System.Drawing.Size(122, 23)
        Me.ACC_T_Amount1.TabIndex = 2
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.Navy
        Me.Label45.Location = New System.Drawing.Point(418, 52)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(111, 14)
        Me.Label45.TabIndex = 36
        Me.Label45.Text = "نسبة الضريبة% : "
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.Transparent
        Me.TabPage4.Controls.Add(Me.ScreenType2)
        Me.TabPage4.Controls.Add(Me.ScreenType1)
        Me.TabPage4.Controls.Add(Me.Label68)
        Me.TabPage4.Controls.Add(Me.txtUsers_ACC_T_BaudRate)
        Me.TabPage4.Controls.Add(Me.Label25)
        Me.TabPage4.Controls.Add(Me.Name3)
        Me.TabPage4.Controls.Add(Me.Code3)
        Me.TabPage4.Controls.Add(Me.Label28)
        Me.TabPage4.Controls.Add(Me.Name13)
        Me.TabPage4.Controls.Add(Me.Code13)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.Text06)
        Me.TabPage4.Controls.Add(Me.Name1)
        Me.TabPage4.Controls.Add(Me.txtUsers_ACC_T_Currency)
        Me.TabPage4.Controls.Add(Me.Label58)
        Me.TabPage4.Controls.Add(Me.txtUsers_ACC_T_ChangeText)
        Me.TabPage4.Controls.Add(Me.Label57)
        Me.TabPage4.Controls.Add(Me.txtUsers_ACC_T_TotalText)
        Me.TabPage4.Controls.Add(Me.Label56)
        Me.TabPage4.Controls.Add(Me.txtUsers_ACC_T_AmountDueText)
        Me.TabPage4.Controls.Add(Me.Label55)
        Me.TabPage4.Controls.Add(Me.txtUsers_ACC_T_WelcomeText)
        Me.TabPage4.Controls.Add(Me.Label54)
        Me.TabPage4.Controls.Add(Me.txtUsers_ACC_T_ComPort)
        Me.TabPage4.Controls.Add(Me.Label52)
        Me.TabPage4.Controls.Add(Me.txtUsers_ACC_T_MaxChar)
        Me.TabPage4.Controls.Add(Me.Label53)
        Me.TabPage4.Controls.Add(Me.txtUsers_ACC_T_Pole)
        Me.TabPage4.Controls.Add(Me.Text05)
        Me.TabPage4.Controls.Add(Me.Label30)
        Me.TabPage4.Controls.Add(Me.Code1)
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.ForeColor = System.Drawing.Color.Purple
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(557, 410)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "ثوابت الحسابات"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'txtUsers_ACC_T_BaudRate
        '
        Me.txtUsers_ACC_T_BaudRate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BaudRate.Location = New System.Drawing.Point(303, 366)
        Me.txtUsers_ACC_T_BaudRate.MaxLength = 10
        Me.txtUsers_ACC_T_BaudRate.Name = "txtUsers_ACC_T_BaudRate"
        Me.txtUsers_ACC_T_BaudRate.Size = New System.Drawing.Size(125, 23)
        Me.txtUsers_ACC_T_BaudRate.TabIndex = 18
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.Navy
        Me.Label25.Location = New System.Drawing.Point(431, 370)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(108, 14)
        Me.Label25.TabIndex = 117
        Me.Label25.Text = "معدل البــــــــاود : "
        '
        'Name3
        '
        Me.Name3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name3.Location = New System.Drawing.Point(20, 152)
        Me.Name3.MaxLength = 50
        Me.Name3.Name = "Name3"
        Me.Name3.Size = New System.Drawing.Size(270, 23)
        Me.Name3.TabIndex = 7
        '
        'Code3
        '
        Me.Code3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code3.Location = New System.Drawing.Point(296, 152)
        Me.Code3.MaxLength = 9
        Me.Code3.Name = "Code3"
        Me.Code3.Size = New System.Drawing.Size(105, 23)
        Me.Code3.TabIndex = 6
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.Navy
        Me.Label28.Location = New System.Drawing.Point(404, 156)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(136, 14)
        Me.Label28.TabIndex = 113
        Me.Label28.Text = "حـ / زبون نقــــــــــدي : "
        '
        'Name13
        '
        Me.Name13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name13.Location = New System.Drawing.Point(20, 115)
        Me.Name13.MaxLength = 50
        Me.Name13.Name = "Name13"
        Me.Name13.Size = New System.Drawing.Size(270, 23)
        Me.Name13.TabIndex = 5
        '
        'Code13
        '
        Me.Code13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code13.Location = New System.Drawing.Point(296, 115)
        Me.Code13.MaxLength = 9
        Me.Code13.Name = "Code13"
        Me.Code13.Size = New System.Drawing.Size(105, 23)
        Me.Code13.TabIndex = 4
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(404, 119)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(140, 14)
        Me.Label11.TabIndex = 110
        Me.Label11.Text = "حـ / الزبائن الرئيسـي : "
        '
        'Text06
        '
        Me.Text06.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text06.Location = New System.Drawing.Point(20, 78)
        Me.Text06.MaxLength = 50
        Me.Text06.Name = "Text06"
        Me.Text06.Size = New System.Drawing.Size(270, 23)
        Me.Text06.TabIndex = 3
        '
        'Name1
        '
        Me.Name1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name1.Location = New System.Drawing.Point(20, 41)
        Me.Name1.MaxLength = 50
        Me.Name1.Name = "Name1"
        Me.Name1.Size = New System.Drawing.Size(270, 23)
        Me.Name1.TabIndex = 1
        '
        'txtUsers_ACC_T_Currency
        '
        Me.txtUsers_ACC_T_Currency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_Currency.Location = New System.Drawing.Point(26, 337)
        Me.txtUsers_ACC_T_Currency.MaxLength = 1
        Me.txtUsers_ACC_T_Currency.Name = "txtUsers_ACC_T_Currency"
        Me.txtUsers_ACC_T_Currency.Size = New System.Drawing.Size(125, 23)
        Me.txtUsers_ACC_T_Currency.TabIndex = 17
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.ForeColor = System.Drawing.Color.Navy
        Me.Label58.Location = New System.Drawing.Point(154, 341)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(117, 14)
        Me.Label58.TabIndex = 100
        Me.Label58.Text = "رمـــــــز العمــــــلة : "
        '
        'txtUsers_ACC_T_ChangeText
        '
        Me.txtUsers_ACC_T_ChangeText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ChangeText.Location = New System.Drawing.Point(303, 337)
        Me.txtUsers_ACC_T_ChangeText.MaxLength = 255
        Me.txtUsers_ACC_T_ChangeText.Name = "txtUsers_ACC_T_ChangeText"
        Me.txtUsers_ACC_T_ChangeText.Size = New System.Drawing.Size(125, 23)
        Me.txtUsers_ACC_T_ChangeText.TabIndex = 16
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.ForeColor = System.Drawing.Color.Navy
        Me.Label57.Location = New System.Drawing.Point(431, 341)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(109, 14)
        Me.Label57.TabIndex = 99
        Me.Label57.Text = "قيمة المرتجـــــع : "
        '
        'txtUsers_ACC_T_TotalText
        '
        Me.txtUsers_ACC_T_TotalText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_TotalText.Location = New System.Drawing.Point(26, 308)
        Me.txtUsers_ACC_T_TotalText.MaxLength = 255
        Me.txtUsers_ACC_T_TotalText.Name = "txtUsers_ACC_T_TotalText"
        Me.txtUsers_ACC_T_TotalText.Size = New System.Drawing.Size(125, 23)
        Me.txtUsers_ACC_T_TotalText.TabIndex = 15
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.Navy
        Me.Label56.Location = New System.Drawing.Point(154, 312)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(118, 14)
        Me.Label56.TabIndex = 98
        Me.Label56.Text = "إجمالي الفـــاتورة : "
        '
        'txtUsers_ACC_T_AmountDueText
        '
        Me.txtUsers_ACC_T_AmountDueText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_AmountDueText.Location = New System.Drawing.Point(303, 308)
        Me.txtUsers_ACC_T_AmountDueText.MaxLength = 255
        Me.txtUsers_ACC_T_AmountDueText.Name = "txtUsers_ACC_T_AmountDueText"
        Me.txtUsers_ACC_T_AmountDueText.Size = New System.Drawing.Size(125, 23)
        Me.txtUsers_ACC_T_AmountDueText.TabIndex = 14
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.Navy
        Me.Label55.Location = New System.Drawing.Point(431, 312)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(109, 14)
        Me.Label55.TabIndex = 97
        Me.Label55.Text = "القيمة المطلوبة : "
        '
        'txtUsers_ACC_T_WelcomeText
        '
        Me.txtUsers_ACC_T_WelcomeText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_WelcomeText.Location = New System.Drawing.Point(26, 279)
        Me.txtUsers_ACC_T_WelcomeText.MaxLength = 255
        Me.txtUsers_ACC_T_WelcomeText.Name = "txtUsers_ACC_T_WelcomeText"
        Me.txtUsers_ACC_T_WelcomeText.Size = New System.Drawing.Size(402, 23)
        Me.txtUsers_ACC_T_WelcomeText.TabIndex = 13
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.Navy
        Me.Label54.Location = New System.Drawing.Point(431, 283)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(109, 14)
        Me.Label54.TabIndex = 96
        Me.Label54.Text = "رسـالة الترحـيب : "
        '
        'txtUsers_ACC_T_ComPort
        '
        Me.txtUsers_ACC_T_ComPort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ComPort.Location = New System.Drawing.Point(303, 250)
        Me.txtUsers_ACC_T_ComPort.MaxLength = 15
        Me.txtUsers_ACC_T_ComPort.Name = "txtUsers_ACC_T_ComPort"
        Me.txtUsers_ACC_T_ComPort.Size = New System.Drawing.Size(125, 23)
        Me.txtUsers_ACC_T_ComPort.TabIndex = 9
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.ForeColor = System.Drawing.Color.Navy
        Me.Label52.Location = New System.Drawing.Point(431, 254)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(108, 14)
        Me.Label52.TabIndex = 95
        Me.Label52.Text = "منفذ الشــاشــة : "
        '
        'txtUsers_ACC_T_MaxChar
        '
        Me.txtUsers_ACC_T_MaxChar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_MaxChar.Location = New System.Drawing.Point(26, 250)
        Me.txtUsers_ACC_T_MaxChar.MaxLength = 9
        Me.txtUsers_ACC_T_MaxChar.Name = "txtUsers_ACC_T_MaxChar"
        Me.txtUsers_ACC_T_MaxChar.Size = New System.Drawing.Size(90, 23)
        Me.txtUsers_ACC_T_MaxChar.TabIndex = 12
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.Navy
        Me.Label53.Location = New System.Drawing.Point(119, 254)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(154, 14)
        Me.Label53.TabIndex = 94
        Me.Label53.Text = "عدد الحروف في السطر : "
        '
        'txtUsers_ACC_T_Pole
        '
        Me.txtUsers_ACC_T_Pole.AutoSize = True
        Me.txtUsers_ACC_T_Pole.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsers_ACC_T_Pole.ForeColor = System.Drawing.Color.Purple
        Me.txtUsers_ACC_T_Pole.Location = New System.Drawing.Point(382, 223)
        Me.txtUsers_ACC_T_Pole.Name = "txtUsers_ACC_T_Pole"
        Me.txtUsers_ACC_T_Pole.Size = New System.Drawing.Size(142, 18)
        Me.txtUsers_ACC_T_Pole.TabIndex = 8
        Me.txtUsers_ACC_T_Pole.Text = "تمكين شاشة الزبائن"
        Me.txtUsers_ACC_T_Pole.UseVisualStyleBackColor = True
        '
        'Text05
        '
        Me.Text05.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text05.Location = New System.Drawing.Point(296, 78)
        Me.Text05.MaxLength = 9
        Me.Text05.Name = "Text05"
        Me.Text05.Size = New System.Drawing.Size(105, 23)
        Me.Text05.TabIndex = 2
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Navy
        Me.Label30.Location = New System.Drawing.Point(404, 82)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(140, 14)
        Me.Label30.TabIndex = 84
        Me.Label30.Text = "حـ / المصــــــــــــــــرف : "
        '
        'Code1
        '
        Me.Code1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code1.Location = New System.Drawing.Point(296, 41)
        Me.Code1.MaxLength = 9
        Me.Code1.Name = "Code1"
        Me.Code1.Size = New System.Drawing.Size(105, 23)
        Me.Code1.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Navy
        Me.Label9.Location = New System.Drawing.Point(404, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(139, 14)
        Me.Label9.TabIndex = 45
        Me.Label9.Text = "حـ / الصنــــــــــــــدوق : "
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Label7)
        Me.TabPage5.Controls.Add(Me.ACC_T_Amount2)
        Me.TabPage5.Controls.Add(Me.GroupBox7)
        Me.TabPage5.Controls.Add(Me.Label3)
        Me.TabPage5.Controls.Add(Me.ACC_T_NumDoc1)
        Me.TabPage5.Controls.Add(Me.Text03)
        Me.TabPage5.Controls.Add(Me.Label22)
        Me.TabPage5.Controls.Add(Me.Text02)
        Me.TabPage5.Controls.Add(Me.Label20)
        Me.TabPage5.Controls.Add(Me.Title3)
        Me.TabPage5.Controls.Add(Me.Title2)
        Me.TabPage5.Controls.Add(Me.Title1)
        Me.TabPage5.Controls.Add(Me.Label5)
        Me.TabPage5.Controls.Add(Me.Check29)
        Me.TabPage5.Controls.Add(Me.Check28)
        Me.TabPage5.Controls.Add(Me.Text01)
        Me.TabPage5.Controls.Add(Me.Label12)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(557, 410)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "الطباعة"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Location = New System.Drawing.Point(455, 245)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(81, 14)
        Me.Label7.TabIndex = 65
        Me.Label7.Text = "عدد النسخ : "
        '
        'ACC_T_Amount2
        '
        Me.ACC_T_Amount2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Amount2.Location = New System.Drawing.Point(323, 241)
        Me.ACC_T_Amount2.MaxLength = 15
        Me.ACC_T_Amount2.Name = "ACC_T_Amount2"
        Me.ACC_T_Amount2.Size = New System.Drawing.Size(129, 23)
        Me.ACC_T_Amount2.TabIndex = 8
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label59)
        Me.GroupBox7.Controls.Add(Me.Option2)
        Me.GroupBox7.Controls.Add(Me.Option1)
        Me.GroupBox7.Controls.Add(Me.Label60)
        Me.GroupBox7.Controls.Add(Me.txtUsers_ACC_T_ToEmail)
        Me.GroupBox7.Controls.Add(Me.Label61)
        Me.GroupBox7.Controls.Add(Me.txtUsers_ACC_T_FromPassword)
        Me.GroupBox7.Controls.Add(Me.Label62)
        Me.GroupBox7.Controls.Add(Me.txtUsers_ACC_T_FromEmail)
        Me.GroupBox7.Controls.Add(Me.Label63)
        Me.GroupBox7.Location = New System.Drawing.Point(13, 268)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(538, 132)
        Me.GroupBox7.TabIndex = 10
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = " معلومات البريد الإلكتروني "
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.ForeColor = System.Drawing.Color.Navy
        Me.Label59.Location = New System.Drawing.Point(324, 107)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(105, 14)
        Me.Label59.TabIndex = 55
        Me.Label59.Text = "إرسال بواسطة : "
        '
        'Option2
        '
        Me.Option2.AutoSize = True
        Me.Option2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option2.Location = New System.Drawing.Point(161, 107)
        Me.Option2.Name = "Option2"
        Me.Option2.Size = New System.Drawing.Size(56, 17)
        Me.Option2.TabIndex = 54
        Me.Option2.Text = "GMail"
        Me.Option2.UseVisualStyleBackColor = True
        '
        'Option1
        '
        Me.Option1.AutoSize = True
        Me.Option1.Checked = True
        Me.Option1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1.Location = New System.Drawing.Point(240, 107)
        Me.Option1.Name = "Option1"
        Me.Option1.Size = New System.Drawing.Size(69, 17)
        Me.Option1.TabIndex = 53
        Me.Option1.TabStop = True
        Me.Option1.Text = "Outlook"
        Me.Option1.UseVisualStyleBackColor = True
        '
        'Label60
        '
        Me.Label60.BackColor = System.Drawing.SystemColors.Window
        Me.Label60.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label60.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label60.Location = New System.Drawing.Point(15, 22)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(260, 22)
        Me.Label60.TabIndex = 52
        Me.Label60.Text = "@com.gmail"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUsers_ACC_T_ToEmail
        '
        Me.txtUsers_ACC_T_ToEmail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ToEmail.Location = New System.Drawing.Point(15, 78)
        Me.txtUsers_ACC_T_ToEmail.MaxLength = 255
        Me.txtUsers_ACC_T_ToEmail.Name = "txtUsers_ACC_T_ToEmail"
        Me.txtUsers_ACC_T_ToEmail.Size = New System.Drawing.Size(411, 23)
        Me.txtUsers_ACC_T_ToEmail.TabIndex = 2
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.ForeColor = System.Drawing.Color.Navy
        Me.Label61.Location = New System.Drawing.Point(429, 82)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(99, 14)
        Me.Label61.TabIndex = 51
        Me.Label61.Text = "البريد الهــــدف : "
        '
        'txtUsers_ACC_T_FromPassword
        '
        Me.txtUsers_ACC_T_FromPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_FromPassword.Location = New System.Drawing.Point(15, 49)
        Me.txtUsers_ACC_T_FromPassword.MaxLength = 255
        Me.txtUsers_ACC_T_FromPassword.Name = "txtUsers_ACC_T_FromPassword"
        Me.txtUsers_ACC_T_FromPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUsers_ACC_T_FromPassword.Size = New System.Drawing.Size(411, 23)
        Me.txtUsers_ACC_T_FromPassword.TabIndex = 1
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.ForeColor = System.Drawing.Color.Navy
        Me.Label62.Location = New System.Drawing.Point(429, 53)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(98, 14)
        Me.Label62.TabIndex = 49
        Me.Label62.Text = "كلمة المــــرور : "
        '
        'txtUsers_ACC_T_FromEmail
        '
        Me.txtUsers_ACC_T_FromEmail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_FromEmail.Location = New System.Drawing.Point(281, 20)
        Me.txtUsers_ACC_T_FromEmail.MaxLength = 15
        Me.txtUsers_ACC_T_FromEmail.Name = "txtUsers_ACC_T_FromEmail"
        Me.txtUsers_ACC_T_FromEmail.Size = New System.Drawing.Size(145, 23)
        Me.txtUsers_ACC_T_FromEmail.TabIndex = 0
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.ForeColor = System.Drawing.Color.Navy
        Me.Label63.Location = New System.Drawing.Point(429, 24)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(98, 14)
        Me.Label63.TabIndex = 47
        Me.Label63.Text = "البريد المرسل : "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(157, 245)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(131, 14)
        Me.Label3.TabIndex = 63
        Me.Label3.Text = "منفذ صندوق الكاش : "
        '
        'ACC_T_NumDoc1
        '
        Me.ACC_T_NumDoc1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_NumDoc1.Location = New System.Drawing.Point(25, 241)
        Me.ACC_T_NumDoc1.MaxLength = 15
        Me.ACC_T_NumDoc1.Name = "ACC_T_NumDoc1"
        Me.ACC_T_NumDoc1.Size = New System.Drawing.Size(129, 23)
        Me.ACC_T_NumDoc1.TabIndex = 9
        '
        'Text03
        '
        Me.Text03.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text03.FormattingEnabled = True
        Me.Text03.Location = New System.Drawing.Point(25, 208)
        Me.Text03.Name = "Text03"
        Me.Text03.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text03.Size = New System.Drawing.Size(427, 24)
        Me.Text03.TabIndex = 7
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Navy
        Me.Label22.Location = New System.Drawing.Point(455, 212)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(74, 14)
        Me.Label22.TabIndex = 59
        Me.Label22.Text = "طابعة (3) : "
        '
        'Text02
        '
        Me.Text02.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text02.FormattingEnabled = True
        Me.Text02.Location = New System.Drawing.Point(25, 178)
        Me.Text02.Name = "Text02"
        Me.Text02.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text02.Size = New System.Drawing.Size(427, 24)
        Me.Text02.TabIndex = 6
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Navy
        Me.Label20.Location = New System.Drawing.Point(455, 182)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(74, 14)
        Me.Label20.TabIndex = 57
        Me.Label20.Text = "طابعة (2) : "
        '
        'Title3
        '
        Me.Title3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Title3.Location = New System.Drawing.Point(25, 116)
        Me.Title3.MaxLength = 255
        Me.Title3.Name = "Title3"
        Me.Title3.Size = New System.Drawing.Size(511, 23)
        Me.Title3.TabIndex = 4
        '
        'Title2
        '
        Me.Title2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Title2.Location = New System.Drawing.Point(25, 87)
        Me.Title2.MaxLength = 255
        Me.Title2.Name = "Title2"
        Me.Title2.Size = New System.Drawing.Size(511, 23)
        Me.Title2.TabIndex = 3
        '
        'Title1
        '
        Me.Title1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Title1.Location = New System.Drawing.Point(25, 58)
        Me.Title1.MaxLength = 255
        Me.Title1.Name = "Title1"
        Me.Title1.Size = New System.Drawing.Size(511, 23)
        Me.Title1.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Location = New System.Drawing.Point(435, 36)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 16)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = "ترويسة الطباعة"
        '
        'Check29
        '
        Me.Check29.AutoSize = True
        Me.Check29.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check29.ForeColor = System.Drawing.Color.Purple
        Me.Check29.Location = New System.Drawing.Point(25, 11)
        Me.Check29.Name = "Check29"
        Me.Check29.Size = New System.Drawing.Size(271, 18)
        Me.Check29.TabIndex = 1
        Me.Check29.Text = "تمكين الطباعة مباشرة دون الحاجة للمعاينة"
        Me.Check29.UseVisualStyleBackColor = True
        '
        'Check28
        '
        Me.Check28.AutoSize = True
        Me.Check28.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check28.ForeColor = System.Drawing.Color.Purple
        Me.Check28.Location = New System.Drawing.Point(313, 11)
        Me.Check28.Name = "Check28"
        Me.Check28.Size = New System.Drawing.Size(224, 18)
        Me.Check28.TabIndex = 0
        Me.Check28.Text = "تمكين طباعة الترويسة في التقارير"
        Me.Check28.UseVisualStyleBackColor = True
        '
        'Text01
        '
        Me.Text01.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text01.FormattingEnabled = True
        Me.Text01.Location = New System.Drawing.Point(25, 148)
        Me.Text01.Name = "Text01"
        Me.Text01.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text01.Size = New System.Drawing.Size(427, 24)
        Me.Text01.TabIndex = 5
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Navy
        Me.Label12.Location = New System.Drawing.Point(455, 152)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(74, 14)
        Me.Label12.TabIndex = 44
        Me.Label12.Text = "طابعة (1) : "
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Text04)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Footer4)
        Me.TabPage6.Controls.Add(Me.Label24)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Footer3)
        Me.TabPage6.Controls.Add(Me.CmdEdit1)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Footer2)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Footer1)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Footer0)
        Me.TabPage6.Controls.Add(Me.Label50)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Header4)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Header3)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Header2)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Header1)
        Me.TabPage6.Controls.Add(Me.ACC_T_Users_Header0)
        Me.TabPage6.Controls.Add(Me.Label49)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(557, 410)
        Me.TabPage6.TabIndex = 7
        Me.TabPage6.Text = "فاتورة نقاط البيع"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Text04
        '
        Me.Text04.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text04.Location = New System.Drawing.Point(126, 367)
        Me.Text04.MaxLength = 255
        Me.Text04.Name = "Text04"
        Me.Text04.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text04.Size = New System.Drawing.Size(410, 23)
        Me.Text04.TabIndex = 10
        '
        'ACC_T_Users_Footer4
        '
        Me.ACC_T_Users_Footer4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer4.Location = New System.Drawing.Point(25, 314)
        Me.ACC_T_Users_Footer4.MaxLength = 255
        Me.ACC_T_Users_Footer4.Name = "ACC_T_Users_Footer4"
        Me.ACC_T_Users_Footer4.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer4.TabIndex = 9
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.Navy
        Me.Label24.Location = New System.Drawing.Point(450, 345)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(89, 16)
        Me.Label24.TabIndex = 58
        Me.Label24.Text = "مجلد الصور : "
        '
        'ACC_T_Users_Footer3
        '
        Me.ACC_T_Users_Footer3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer3.Location = New System.Drawing.Point(25, 285)
        Me.ACC_T_Users_Footer3.MaxLength = 255
        Me.ACC_T_Users_Footer3.Name = "ACC_T_Users_Footer3"
        Me.ACC_T_Users_Footer3.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer3.TabIndex = 8
        '
        'CmdEdit1
        '
        Me.CmdEdit1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CmdEdit1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdEdit1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEdit1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdEdit1.Image = CType(resources.GetObject("CmdEdit1.Image"), System.Drawing.Image)
        Me.CmdEdit1.Location = New System.Drawing.Point(25, 365)
        Me.CmdEdit1.Name = "CmdEdit1"
        Me.CmdEdit1.Size = New System.Drawing.Size(95, 27)
        Me.CmdEdit1.TabIndex = 11
        Me.CmdEdit1.Text = "استعراض"
        Me.CmdEdit1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdEdit1.UseVisualStyleBackColor = True
        '
        'ACC_T_Users_Footer2
        '
        Me.ACC_T_Users_Footer2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer2.Location = New System.Drawing.Point(25, 256)
        Me.ACC_T_Users_Footer2.MaxLength = 255
        Me.ACC_T_Users_Footer2.Name = "ACC_T_Users_Footer2"
        Me.ACC_T_Users_Footer2.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer2.TabIndex = 7
        '
        'ACC_T_Users_Footer1
        '
        Me.ACC_T_Users_Footer1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer1.Location = New System.Drawing.Point(25, 227)
        Me.ACC_T_Users_Footer1.MaxLength = 255
        Me.ACC_T_Users_Footer1.Name = "ACC_T_Users_Footer1"
        Me.ACC_T_Users_Footer1.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer1.TabIndex = 6
        '
        'ACC_T_Users_Footer0
        '
        Me.ACC_T_Users_Footer0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer0.Location = New System.Drawing.Point(25, 198)
        Me.ACC_T_Users_Footer0.MaxLength = 255
        Me.ACC_T_Users_Footer0.Name = "ACC_T_Users_Footer0"
        Me.ACC_T_Users_Footer0.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer0.TabIndex = 5
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.Navy
        Me.Label50.Location = New System.Drawing.Point(458, 179)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(81, 16)
        Me.Label50.TabIndex = 72
        Me.Label50.Text = "تذييل التقرير"
        '
        'ACC_T_Users_Header4
        '
        Me.ACC_T_Users_Header4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header4.Location = New System.Drawing.Point(25, 149)
        Me.ACC_T_Users_Header4.MaxLength = 255
        Me.ACC_T_Users_Header4.Name = "ACC_T_Users_Header4"
        Me.ACC_T_Users_Header4.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header4.TabIndex = 4
        '
        'ACC_T_Users_Header3
        '
        Me.ACC_T_Users_Header3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header3.Location = New System.Drawing.Point(25, 120)
        Me.ACC_T_Users_Header3.MaxLength = 255
        Me.ACC_T_Users_Header3.Name = "ACC_T_Users_Header3"
        Me.ACC_T_Users_Header3.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header3.TabIndex = 3
        '
        'ACC_T_Users_Header2
        '
        Me.ACC_T_Users_Header2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header2.Location = New System.Drawing.Point(25, 91)
        Me.ACC_T_Users_Header2.MaxLength = 255
        Me.ACC_T_Users_Header2.Name = "ACC_T_Users_Header2"
        Me.ACC_T_Users_Header2.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header2.TabIndex = 2
        '
        'ACC_T_Users_Header1
        '
        Me.ACC_T_Users_Header1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header1.Location = New System.Drawing.Point(25, 62)
        Me.ACC_T_Users_Header1.MaxLength = 255
        Me.ACC_T_Users_Header1.Name = "ACC_T_Users_Header1"
        Me.ACC_T_Users_Header1.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header1.TabIndex = 1
        '
        'ACC_T_Users_Header0
        '
        Me.ACC_T_Users_Header0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header0.Location = New System.Drawing.Point(25, 33)
        Me.ACC_T_Users_Header0.MaxLength = 255
        Me.ACC_T_Users_Header0.Name = "ACC_T_Users_Header0"
        Me.ACC_T_Users_Header0.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header0.TabIndex = 0
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.ForeColor = System.Drawing.Color.Navy
        Me.Label49.Location = New System.Drawing.Point(461, 14)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(78, 16)
        Me.Label49.TabIndex = 71
        Me.Label49.Text = "رأس التقرير"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(557, 410)
        Me.TabPage3.TabIndex = 8
        Me.TabPage3.Text = " إعدادات ميزان الباركود "
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode7)
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.Label17)
        Me.GroupBox5.Controls.Add(Me.Label19)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode6)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode5)
        Me.GroupBox5.Controls.Add(Me.Label21)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode4)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode3)
        Me.GroupBox5.Controls.Add(Me.Label23)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode2)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode1)
        Me.GroupBox5.Controls.Add(Me.Label65)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_Scale_Type2)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_Scale_Type1)
        Me.GroupBox5.Controls.Add(Me.Label66)
        Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(23, 114)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(511, 182)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = " إعدادات ميزان الباركود "
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(135, 53)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(105, 14)
        Me.Label10.TabIndex = 75
        Me.Label10.Text = "طول الحقل"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Navy
        Me.Label14.Location = New System.Drawing.Point(246, 53)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(105, 14)
        Me.Label14.TabIndex = 74
        Me.Label14.Text = "الرقم"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtUsers_ACC_T_BarCode7
        '
        Me.txtUsers_ACC_T_BarCode7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtUsers_ACC_T_BarCode7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode7.FormattingEnabled = True
        Me.txtUsers_ACC_T_BarCode7.Items.AddRange(New Object() {"0", "1", "2", "3"})
        Me.txtUsers_ACC_T_BarCode7.Location = New System.Drawing.Point(24, 146)
        Me.txtUsers_ACC_T_BarCode7.Name = "txtUsers_ACC_T_BarCode7"
        Me.txtUsers_ACC_T_BarCode7.Size = New System.Drawing.Size(105, 24)
        Me.txtUsers_ACC_T_BarCode7.TabIndex = 8
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Navy
        Me.Label16.Location = New System.Drawing.Point(24, 127)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(105, 14)
        Me.Label16.TabIndex = 73
        Me.Label16.Text = "الفاصلة العشرية"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Navy
        Me.Label17.Location = New System.Drawing.Point(135, 98)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(105, 14)
        Me.Label17.TabIndex = 71
        Me.Label17.Text = "طول الحقل"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Navy
        Me.Label19.Location = New System.Drawing.Point(246, 98)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(105, 14)
        Me.Label19.TabIndex = 70
        Me.Label19.Text = "ابتداءاً من"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtUsers_ACC_T_BarCode6
        '
        Me.txtUsers_ACC_T_BarCode6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode6.Location = New System.Drawing.Point(135, 146)
        Me.txtUsers_ACC_T_BarCode6.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode6.Name = "txtUsers_ACC_T_BarCode6"
        Me.txtUsers_ACC_T_BarCode6.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode6.TabIndex = 7
        '
        'txtUsers_ACC_T_BarCode5
        '
        Me.txtUsers_ACC_T_BarCode5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode5.Location = New System.Drawing.Point(246, 146)
        Me.txtUsers_ACC_T_BarCode5.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode5.Name = "txtUsers_ACC_T_BarCode5"
        Me.txtUsers_ACC_T_BarCode5.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode5.TabIndex = 6
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Navy
        Me.Label21.Location = New System.Drawing.Point(354, 150)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(133, 14)
        Me.Label21.TabIndex = 69
        Me.Label21.Text = "حقل الوزن أو السعر : "
        '
        'txtUsers_ACC_T_BarCode4
        '
        Me.txtUsers_ACC_T_BarCode4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode4.Location = New System.Drawing.Point(135, 117)
        Me.txtUsers_ACC_T_BarCode4.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode4.Name = "txtUsers_ACC_T_BarCode4"
        Me.txtUsers_ACC_T_BarCode4.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode4.TabIndex = 5
        '
        'txtUsers_ACC_T_BarCode3
        '
        Me.txtUsers_ACC_T_BarCode3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode3.Location = New System.Drawing.Point(246, 117)
        Me.txtUsers_ACC_T_BarCode3.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode3.Name = "txtUsers_ACC_T_BarCode3"
        Me.txtUsers_ACC_T_BarCode3.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode3.TabIndex = 4
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.Navy
        Me.Label23.Location = New System.Drawing.Point(354, 121)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(132, 14)
        Me.Label23.TabIndex = 68
        Me.Label23.Text = "حقل الصنـــــــــــــــف : "
        '
        'txtUsers_ACC_T_BarCode2
        '
        Me.txtUsers_ACC_T_BarCode2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode2.Location = New System.Drawing.Point(135, 72)
        Me.txtUsers_ACC_T_BarCode2.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode2.Name = "txtUsers_ACC_T_BarCode2"
        Me.txtUsers_ACC_T_BarCode2.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode2.TabIndex = 3
        '
        'txtUsers_ACC_T_BarCode1
        '
        Me.txtUsers_ACC_T_BarCode1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode1.Location = New System.Drawing.Point(246, 72)
        Me.txtUsers_ACC_T_BarCode1.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode1.Name = "txtUsers_ACC_T_BarCode1"
        Me.txtUsers_ACC_T_BarCode1.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode1.TabIndex = 2
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label65.ForeColor = System.Drawing.Color.Navy
        Me.Label65.Location = New System.Drawing.Point(354, 76)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(133, 14)
        Me.Label65.TabIndex = 67
        Me.Label65.Text = "حقل بداية الباركـــود : "
        '
        'txtUsers_ACC_T_Scale_Type2
        '
        Me.txtUsers_ACC_T_Scale_Type2.AutoSize = True
        Me.txtUsers_ACC_T_Scale_Type2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsers_ACC_T_Scale_Type2.Location = New System.Drawing.Point(160, 25)
        Me.txtUsers_ACC_T_Scale_Type2.Name = "txtUsers_ACC_T_Scale_Type2"
        Me.txtUsers_ACC_T_Scale_Type2.Size = New System.Drawing.Size(62, 17)
        Me.txtUsers_ACC_T_Scale_Type2.TabIndex = 1
        Me.txtUsers_ACC_T_Scale_Type2.Text = "بالسعر"
        Me.txtUsers_ACC_T_Scale_Type2.UseVisualStyleBackColor = True
        '
        'txtUsers_ACC_T_Scale_Type1
        '
        Me.txtUsers_ACC_T_Scale_Type1.AutoSize = True
        Me.txtUsers_ACC_T_Scale_Type1.Checked = True
        Me.txtUsers_ACC_T_Scale_Type1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsers_ACC_T_Scale_Type1.Location = New System.Drawing.Point(265, 25)
        Me.txtUsers_ACC_T_Scale_Type1.Name = "txtUsers_ACC_T_Scale_Type1"
        Me.txtUsers_ACC_T_Scale_Type1.Size = New System.Drawing.Size(57, 17)
        Me.txtUsers_ACC_T_Scale_Type1.TabIndex = 0
        Me.txtUsers_ACC_T_Scale_Type1.TabStop = True
        Me.txtUsers_ACC_T_Scale_Type1.Text = "بالوزن"
        Me.txtUsers_ACC_T_Scale_Type1.UseVisualStyleBackColor = True
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.ForeColor = System.Drawing.Color.Navy
        Me.Label66.Location = New System.Drawing.Point(354, 25)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(133, 14)
        Me.Label66.TabIndex = 60
        Me.Label66.Text = "نوع باركود الميــــزان : "
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(554, 455)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(149, 28)
        Me.Button1.TabIndex = 17
        Me.Button1.Text = "إحضار من مستثمر آخر"
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ScreenType2
        '
        Me.ScreenType2.AutoSize = True
        Me.ScreenType2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScreenType2.Location = New System.Drawing.Point(31, 369)
        Me.ScreenType2.Name = "ScreenType2"
        Me.ScreenType2.Size = New System.Drawing.Size(45, 17)
        Me.ScreenType2.TabIndex = 20
        Me.ScreenType2.Text = "LED"
        Me.ScreenType2.UseVisualStyleBackColor = True
        '
        'ScreenType1
        '
        Me.ScreenType1.AutoSize = True
        Me.ScreenType1.Checked = True
        Me.ScreenType1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScreenType1.Location = New System.Drawing.Point(92, 369)
        Me.ScreenType1.Name = "ScreenType1"
        Me.ScreenType1.Size = New System.Drawing.Size(46, 17)
        Me.ScreenType1.TabIndex = 19
        Me.ScreenType1.TabStop = True
        Me.ScreenType1.Text = "LCD"
        Me.ScreenType1.UseVisualStyleBackColor = True
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.ForeColor = System.Drawing.Color.Navy
        Me.Label68.Location = New System.Drawing.Point(154, 370)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(89, 14)
        Me.Label68.TabIndex = 123
        Me.Label68.Text = "نوع الشاشة : "
        '
        'FrmDORLEZO1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(825, 492)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Users_List)
        Me.Controls.Add(Me.lblColumnsToPrint)
        Me.Controls.Add(Me.CmdSave)
        Me.Controls.Add(Me.CmdExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDORLEZO1"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "الثوابت العامة ..."
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CmdExit As System.Windows.Forms.Button
    Friend WithEvents CmdSave As System.Windows.Forms.Button
    Friend WithEvents lblColumnsToPrint As System.Windows.Forms.Label
    Friend WithEvents Users_List As System.Windows.Forms.ListBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Money As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Check0 As System.Windows.Forms.CheckBox
    Friend WithEvents Check10 As System.Windows.Forms.CheckBox
    Friend WithEvents Check3 As System.Windows.Forms.CheckBox
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PurPrice As System.Windows.Forms.ComboBox
    Friend WithEvents SalePrice As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Stock As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Digits As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Text01 As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Check2 As System.Windows.Forms.CheckBox
    Friend WithEvents Check4 As System.Windows.Forms.CheckBox
    Friend WithEvents Title3 As System.Windows.Forms.TextBox
    Friend WithEvents Title2 As System.Windows.Forms.TextBox
    Friend WithEvents Title1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Check29 As System.Windows.Forms.CheckBox
    Friend WithEvents Check28 As System.Windows.Forms.CheckBox
    Friend WithEvents Check6 As System.Windows.Forms.CheckBox
    Friend WithEvents Check21 As System.Windows.Forms.CheckBox
    Friend WithEvents Check22 As System.Windows.Forms.CheckBox
    Friend WithEvents Code1 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Check33 As System.Windows.Forms.CheckBox
    Friend WithEvents Money1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Text03 As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Text02 As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Text04 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents CmdEdit1 As System.Windows.Forms.Button
    Friend WithEvents Kind As System.Windows.Forms.ComboBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Text05 As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage

    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
End Class
