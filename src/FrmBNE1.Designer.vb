<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBNE1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SCode = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NoPec = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NameA = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NameE = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SGroup = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Mensure = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Source = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Money = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Serial1 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Serial2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Type1 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Type2 = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.NumType = New System.Windows.Forms.TextBox()
        Me.DefType = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Quality = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.NumLow = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.VAT = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.NH = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Note = New System.Windows.Forms.TextBox()
        Me.Style = New System.Windows.Forms.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.LSale1 = New System.Windows.Forms.Label()
        Me.Sale01 = New System.Windows.Forms.TextBox()
        Me.Sale11 = New System.Windows.Forms.TextBox()
        Me.LSale2 = New System.Windows.Forms.Label()
        Me.Sale02 = New System.Windows.Forms.TextBox()
        Me.Sale12 = New System.Windows.Forms.TextBox()
        Me.LSale3 = New System.Windows.Forms.Label()
        Me.Sale03 = New System.Windows.Forms.TextBox()
        Me.Sale13 = New System.Windows.Forms.TextBox()
        Me.LSale4 = New System.Windows.Forms.Label()
        Me.Sale04 = New System.Windows.Forms.TextBox()
        Me.Sale14 = New System.Windows.Forms.TextBox()
        Me.LSale5 = New System.Windows.Forms.Label()
        Me.Sale05 = New System.Windows.Forms.TextBox()
        Me.Sale15 = New System.Windows.Forms.TextBox()
        Me.LSale6 = New System.Windows.Forms.Label()
        Me.Sale06 = New System.Windows.Forms.TextBox()
        Me.Sale16 = New System.Windows.Forms.TextBox()
        Me.LPur = New System.Windows.Forms.Label()
        Me.Pur06 = New System.Windows.Forms.TextBox()
        Me.Pur16 = New System.Windows.Forms.TextBox()
        Me.Picx1 = New System.Windows.Forms.PictureBox()
        Me.Cmd_Photo = New System.Windows.Forms.Button()
        Me.Cmd_Del = New System.Windows.Forms.Button()
        Me.LColor = New System.Windows.Forms.Label()
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.CmdFirst = New System.Windows.Forms.Button()
        Me.CmdBack = New System.Windows.Forms.Button()
        Me.CmdNext = New System.Windows.Forms.Button()
        Me.CmdLast = New System.Windows.Forms.Button()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.CmdNew = New System.Windows.Forms.Button()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Picx1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.SCode)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.NoPec)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.NameA)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.NameE)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.SGroup)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Mensure)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Source)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Money)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Serial1)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Serial2)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Type1)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Type2)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.NumType)
        Me.GroupBox1.Controls.Add(Me.DefType)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Quality)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.NumLow)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.VAT)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.NH)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.Note)
        Me.GroupBox1.Controls.Add(Me.Style)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(738, 345)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.LSale1)
        Me.GroupBox2.Controls.Add(Me.Sale01)
        Me.GroupBox2.Controls.Add(Me.Sale11)
        Me.GroupBox2.Controls.Add(Me.LSale2)
        Me.GroupBox2.Controls.Add(Me.Sale02)
        Me.GroupBox2.Controls.Add(Me.Sale12)
        Me.GroupBox2.Controls.Add(Me.LSale3)
        Me.GroupBox2.Controls.Add(Me.Sale03)
        Me.GroupBox2.Controls.Add(Me.Sale13)
        Me.GroupBox2.Controls.Add(Me.LSale4)
        Me.GroupBox2.Controls.Add(Me.Sale04)
        Me.GroupBox2.Controls.Add(Me.Sale14)
        Me.GroupBox2.Controls.Add(Me.LSale5)
        Me.GroupBox2.Controls.Add(Me.Sale05)
        Me.GroupBox2.Controls.Add(Me.Sale15)
        Me.GroupBox2.Controls.Add(Me.LSale6)
        Me.GroupBox2.Controls.Add(Me.Sale06)
        Me.GroupBox2.Controls.Add(Me.Sale16)
        Me.GroupBox2.Controls.Add(Me.LPur)
        Me.GroupBox2.Controls.Add(Me.Pur06)
        Me.GroupBox2.Controls.Add(Me.Pur16)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 353)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(480, 226)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Text = " Prices "
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Picx1)
        Me.GroupBox3.Controls.Add(Me.Cmd_Photo)
        Me.GroupBox3.Controls.Add(Me.Cmd_Del)
        Me.GroupBox3.Controls.Add(Me.LColor)
        Me.GroupBox3.Location = New System.Drawing.Point(499, 353)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(250, 226)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Text = " Photo "
        '
        'Label1
        '
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Purple
        Me.Label1.Location = New System.Drawing.Point(10, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Product Code : "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SCode
        '
        Me.SCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SCode.Location = New System.Drawing.Point(118, 20)
        Me.SCode.MaxLength = 20
        Me.SCode.Name = "SCode"
        Me.SCode.Size = New System.Drawing.Size(240, 23)
        Me.SCode.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(378, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(105, 23)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Kind : "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NoPec
        '
        Me.NoPec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NoPec.FormattingEnabled = True
        Me.NoPec.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NoPec.Location = New System.Drawing.Point(486, 20)
        Me.NoPec.Name = "NoPec"
        Me.NoPec.Size = New System.Drawing.Size(240, 24)
        Me.NoPec.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Purple
        Me.Label2.Location = New System.Drawing.Point(10, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 23)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Product Name : "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NameA
        '
        Me.NameA.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NameA.Location = New System.Drawing.Point(118, 49)
        Me.NameA.MaxLength = 50
        Me.NameA.Name = "NameA"
        Me.NameA.Size = New System.Drawing.Size(608, 23)
        Me.NameA.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Purple
        Me.Label3.Location = New System.Drawing.Point(10, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 23)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Second Name : "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NameE
        '
        Me.NameE.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NameE.Location = New System.Drawing.Point(118, 78)
        Me.NameE.MaxLength = 50
        Me.NameE.Name = "NameE"
        Me.NameE.Size = New System.Drawing.Size(608, 23)
        Me.NameE.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Location = New System.Drawing.Point(10, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(105, 23)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Category : "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SGroup
        '
        Me.SGroup.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.SGroup.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SGroup.FormattingEnabled = True
        Me.SGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SGroup.Location = New System.Drawing.Point(118, 107)
        Me.SGroup.MaxLength = 50
        Me.SGroup.Name = "SGroup"
        Me.SGroup.Size = New System.Drawing.Size(240, 24)
        Me.SGroup.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(378, 107)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 23)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Section : "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Mensure
        '
        Me.Mensure.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Mensure.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Mensure.FormattingEnabled = True
        Me.Mensure.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Mensure.Location = New System.Drawing.Point(486, 107)
        Me.Mensure.MaxLength = 50
        Me.Mensure.Name = "Mensure"
        Me.Mensure.Size = New System.Drawing.Size(240, 24)
        Me.Mensure.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Location = New System.Drawing.Point(10, 136)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(105, 23)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Source : "
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Source
        '
        Me.Source.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Source.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Source.FormattingEnabled = True
        Me.Source.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Source.Location = New System.Drawing.Point(118, 136)
        Me.Source.MaxLength = 50
        Me.Source.Name = "Source"
        Me.Source.Size = New System.Drawing.Size(240, 24)
        Me.Source.TabIndex = 13
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Location = New System.Drawing.Point(378, 136)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(105, 23)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Currency : "
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Money
        '
        Me.Money.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Money.FormattingEnabled = True
        Me.Money.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Money.Location = New System.Drawing.Point(486, 136)
        Me.Money.Name = "Money"
        Me.Money.Size = New System.Drawing.Size(240, 24)
        Me.Money.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Navy
        Me.Label9.Location = New System.Drawing.Point(10, 165)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(105, 23)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Barcode 1 : "
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Serial1
        '
        Me.Serial1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Serial1.Location = New System.Drawing.Point(118, 165)
        Me.Serial1.MaxLength = 30
        Me.Serial1.Name = "Serial1"
        Me.Serial1.Size = New System.Drawing.Size(240, 23)
        Me.Serial1.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(378, 165)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(105, 23)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Barcode 2 : "
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Serial2
        '
        Me.Serial2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Serial2.Location = New System.Drawing.Point(486, 165)
        Me.Serial2.MaxLength = 30
        Me.Serial2.Name = "Serial2"
        Me.Serial2.Size = New System.Drawing.Size(240, 23)
        Me.Serial2.TabIndex = 19
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(10, 194)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(105, 23)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Unit 1 : "
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Type1
        '
        Me.Type1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Type1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Type1.FormattingEnabled = True
        Me.Type1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Type1.Location = New System.Drawing.Point(118, 194)
        Me.Type1.MaxLength = 10
        Me.Type1.Name = "Type1"
        Me.Type1.Size = New System.Drawing.Size(240, 24)
        Me.Type1.TabIndex = 21
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Navy
        Me.Label12.Location = New System.Drawing.Point(378, 194)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(105, 23)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "Unit 2 : "
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Type2
        '
        Me.Type2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Type2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Type2.FormattingEnabled = True
        Me.Type2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Type2.Location = New System.Drawing.Point(486, 194)
        Me.Type2.MaxLength = 10
        Me.Type2.Name = "Type2"
        Me.Type2.Size = New System.Drawing.Size(240, 24)
        Me.Type2.TabIndex = 23
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Navy
        Me.Label13.Location = New System.Drawing.Point(10, 223)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(105, 23)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "Unit 1 in Unit 2 : "
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumType
        '
        Me.NumType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumType.Location = New System.Drawing.Point(118, 223)
        Me.NumType.MaxLength = 12
        Me.NumType.Name = "NumType"
        Me.NumType.Size = New System.Drawing.Size(240, 23)
        Me.NumType.TabIndex = 25
        '
        'DefType
        '
        Me.DefType.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefType.ForeColor = System.Drawing.Color.Purple
        Me.DefType.UseVisualStyleBackColor = True
        Me.DefType.Location = New System.Drawing.Point(486, 223)
        Me.DefType.Name = "DefType"
        Me.DefType.Size = New System.Drawing.Size(240, 23)
        Me.DefType.TabIndex = 26
        Me.DefType.Text = "Sell by Unit 1"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Navy
        Me.Label14.Location = New System.Drawing.Point(10, 252)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(105, 23)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "Description : "
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Quality
        '
        Me.Quality.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Quality.Location = New System.Drawing.Point(118, 252)
        Me.Quality.MaxLength = 80
        Me.Quality.Name = "Quality"
        Me.Quality.Size = New System.Drawing.Size(240, 23)
        Me.Quality.TabIndex = 28
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Navy
        Me.Label15.Location = New System.Drawing.Point(378, 252)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(105, 23)
        Me.Label15.TabIndex = 29
        Me.Label15.Text = "Minimum Qty : "
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumLow
        '
        Me.NumLow.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumLow.Location = New System.Drawing.Point(486, 252)
        Me.NumLow.MaxLength = 12
        Me.NumLow.Name = "NumLow"
        Me.NumLow.Size = New System.Drawing.Size(240, 23)
        Me.NumLow.TabIndex = 30
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Navy
        Me.Label16.Location = New System.Drawing.Point(10, 281)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(105, 23)
        Me.Label16.TabIndex = 31
        Me.Label16.Text = "VAT % : "
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VAT
        '
        Me.VAT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.VAT.Location = New System.Drawing.Point(118, 281)
        Me.VAT.MaxLength = 12
        Me.VAT.Name = "VAT"
        Me.VAT.Size = New System.Drawing.Size(240, 23)
        Me.VAT.TabIndex = 32
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Navy
        Me.Label17.Location = New System.Drawing.Point(378, 281)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(105, 23)
        Me.Label17.TabIndex = 33
        Me.Label17.Text = "Discount % : "
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NH
        '
        Me.NH.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NH.Location = New System.Drawing.Point(486, 281)
        Me.NH.MaxLength = 12
        Me.NH.Name = "NH"
        Me.NH.Size = New System.Drawing.Size(240, 23)
        Me.NH.TabIndex = 34
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Navy
        Me.Label18.Location = New System.Drawing.Point(10, 310)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(105, 23)
        Me.Label18.TabIndex = 35
        Me.Label18.Text = "Note : "
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Note
        '
        Me.Note.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Note.Location = New System.Drawing.Point(118, 310)
        Me.Note.MaxLength = 120
        Me.Note.Name = "Note"
        Me.Note.Size = New System.Drawing.Size(240, 23)
        Me.Note.TabIndex = 36
        '
        'Style
        '
        Me.Style.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Style.ForeColor = System.Drawing.Color.Purple
        Me.Style.UseVisualStyleBackColor = True
        Me.Style.Location = New System.Drawing.Point(486, 310)
        Me.Style.Name = "Style"
        Me.Style.Size = New System.Drawing.Size(240, 23)
        Me.Style.TabIndex = 37
        Me.Style.Text = "Hide from the POS buttons"
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Navy
        Me.Label19.Location = New System.Drawing.Point(200, 16)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(120, 20)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Unit 1"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Navy
        Me.Label20.Location = New System.Drawing.Point(330, 16)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(120, 20)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "Unit 2"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LSale1
        '
        Me.LSale1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LSale1.ForeColor = System.Drawing.Color.Navy
        Me.LSale1.Location = New System.Drawing.Point(10, 38)
        Me.LSale1.Name = "LSale1"
        Me.LSale1.Size = New System.Drawing.Size(180, 23)
        Me.LSale1.TabIndex = 2
        Me.LSale1.Text = "Eat in Price : "
        Me.LSale1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sale01
        '
        Me.Sale01.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale01.Location = New System.Drawing.Point(200, 38)
        Me.Sale01.MaxLength = 12
        Me.Sale01.Name = "Sale01"
        Me.Sale01.Size = New System.Drawing.Size(120, 23)
        Me.Sale01.TabIndex = 3
        Me.Sale01.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Sale11
        '
        Me.Sale11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale11.Location = New System.Drawing.Point(330, 38)
        Me.Sale11.MaxLength = 12
        Me.Sale11.Name = "Sale11"
        Me.Sale11.Size = New System.Drawing.Size(120, 23)
        Me.Sale11.TabIndex = 4
        Me.Sale11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LSale2
        '
        Me.LSale2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LSale2.ForeColor = System.Drawing.Color.Navy
        Me.LSale2.Location = New System.Drawing.Point(10, 64)
        Me.LSale2.Name = "LSale2"
        Me.LSale2.Size = New System.Drawing.Size(180, 23)
        Me.LSale2.TabIndex = 5
        Me.LSale2.Text = "Takeaway Price : "
        Me.LSale2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sale02
        '
        Me.Sale02.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale02.Location = New System.Drawing.Point(200, 64)
        Me.Sale02.MaxLength = 12
        Me.Sale02.Name = "Sale02"
        Me.Sale02.Size = New System.Drawing.Size(120, 23)
        Me.Sale02.TabIndex = 6
        Me.Sale02.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Sale12
        '
        Me.Sale12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale12.Location = New System.Drawing.Point(330, 64)
        Me.Sale12.MaxLength = 12
        Me.Sale12.Name = "Sale12"
        Me.Sale12.Size = New System.Drawing.Size(120, 23)
        Me.Sale12.TabIndex = 7
        Me.Sale12.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LSale3
        '
        Me.LSale3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LSale3.ForeColor = System.Drawing.Color.Navy
        Me.LSale3.Location = New System.Drawing.Point(10, 90)
        Me.LSale3.Name = "LSale3"
        Me.LSale3.Size = New System.Drawing.Size(180, 23)
        Me.LSale3.TabIndex = 8
        Me.LSale3.Text = "Delivery Price : "
        Me.LSale3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sale03
        '
        Me.Sale03.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale03.Location = New System.Drawing.Point(200, 90)
        Me.Sale03.MaxLength = 12
        Me.Sale03.Name = "Sale03"
        Me.Sale03.Size = New System.Drawing.Size(120, 23)
        Me.Sale03.TabIndex = 9
        Me.Sale03.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Sale13
        '
        Me.Sale13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale13.Location = New System.Drawing.Point(330, 90)
        Me.Sale13.MaxLength = 12
        Me.Sale13.Name = "Sale13"
        Me.Sale13.Size = New System.Drawing.Size(120, 23)
        Me.Sale13.TabIndex = 10
        Me.Sale13.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LSale4
        '
        Me.LSale4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LSale4.ForeColor = System.Drawing.Color.Navy
        Me.LSale4.Location = New System.Drawing.Point(10, 116)
        Me.LSale4.Name = "LSale4"
        Me.LSale4.Size = New System.Drawing.Size(180, 23)
        Me.LSale4.TabIndex = 11
        Me.LSale4.Text = "Special Price 1 : "
        Me.LSale4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sale04
        '
        Me.Sale04.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale04.Location = New System.Drawing.Point(200, 116)
        Me.Sale04.MaxLength = 12
        Me.Sale04.Name = "Sale04"
        Me.Sale04.Size = New System.Drawing.Size(120, 23)
        Me.Sale04.TabIndex = 12
        Me.Sale04.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Sale14
        '
        Me.Sale14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale14.Location = New System.Drawing.Point(330, 116)
        Me.Sale14.MaxLength = 12
        Me.Sale14.Name = "Sale14"
        Me.Sale14.Size = New System.Drawing.Size(120, 23)
        Me.Sale14.TabIndex = 13
        Me.Sale14.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LSale5
        '
        Me.LSale5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LSale5.ForeColor = System.Drawing.Color.Navy
        Me.LSale5.Location = New System.Drawing.Point(10, 142)
        Me.LSale5.Name = "LSale5"
        Me.LSale5.Size = New System.Drawing.Size(180, 23)
        Me.LSale5.TabIndex = 14
        Me.LSale5.Text = "Special Price 2 : "
        Me.LSale5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sale05
        '
        Me.Sale05.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale05.Location = New System.Drawing.Point(200, 142)
        Me.Sale05.MaxLength = 12
        Me.Sale05.Name = "Sale05"
        Me.Sale05.Size = New System.Drawing.Size(120, 23)
        Me.Sale05.TabIndex = 15
        Me.Sale05.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Sale15
        '
        Me.Sale15.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale15.Location = New System.Drawing.Point(330, 142)
        Me.Sale15.MaxLength = 12
        Me.Sale15.Name = "Sale15"
        Me.Sale15.Size = New System.Drawing.Size(120, 23)
        Me.Sale15.TabIndex = 16
        Me.Sale15.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LSale6
        '
        Me.LSale6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LSale6.ForeColor = System.Drawing.Color.Navy
        Me.LSale6.Location = New System.Drawing.Point(10, 168)
        Me.LSale6.Name = "LSale6"
        Me.LSale6.Size = New System.Drawing.Size(180, 23)
        Me.LSale6.TabIndex = 17
        Me.LSale6.Text = "Special Price 3 : "
        Me.LSale6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sale06
        '
        Me.Sale06.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale06.Location = New System.Drawing.Point(200, 168)
        Me.Sale06.MaxLength = 12
        Me.Sale06.Name = "Sale06"
        Me.Sale06.Size = New System.Drawing.Size(120, 23)
        Me.Sale06.TabIndex = 18
        Me.Sale06.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Sale16
        '
        Me.Sale16.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale16.Location = New System.Drawing.Point(330, 168)
        Me.Sale16.MaxLength = 12
        Me.Sale16.Name = "Sale16"
        Me.Sale16.Size = New System.Drawing.Size(120, 23)
        Me.Sale16.TabIndex = 19
        Me.Sale16.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LPur
        '
        Me.LPur.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LPur.ForeColor = System.Drawing.Color.Navy
        Me.LPur.Location = New System.Drawing.Point(10, 194)
        Me.LPur.Name = "LPur"
        Me.LPur.Size = New System.Drawing.Size(180, 23)
        Me.LPur.TabIndex = 20
        Me.LPur.Text = "Fixed Cost Price : "
        Me.LPur.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Pur06
        '
        Me.Pur06.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur06.Location = New System.Drawing.Point(200, 194)
        Me.Pur06.MaxLength = 12
        Me.Pur06.Name = "Pur06"
        Me.Pur06.Size = New System.Drawing.Size(120, 23)
        Me.Pur06.TabIndex = 21
        Me.Pur06.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Pur16
        '
        Me.Pur16.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur16.Location = New System.Drawing.Point(330, 194)
        Me.Pur16.MaxLength = 12
        Me.Pur16.Name = "Pur16"
        Me.Pur16.Size = New System.Drawing.Size(120, 23)
        Me.Pur16.TabIndex = 22
        Me.Pur16.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Picx1
        '
        Me.Picx1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Picx1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picx1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Picx1.TabStop = False
        Me.Picx1.Location = New System.Drawing.Point(10, 20)
        Me.Picx1.Name = "Picx1"
        Me.Picx1.Size = New System.Drawing.Size(230, 130)
        Me.Picx1.TabIndex = 0
        '
        'Cmd_Photo
        '
        Me.Cmd_Photo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd_Photo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_Photo.Location = New System.Drawing.Point(10, 158)
        Me.Cmd_Photo.Name = "Cmd_Photo"
        Me.Cmd_Photo.Size = New System.Drawing.Size(112, 27)
        Me.Cmd_Photo.TabIndex = 1
        Me.Cmd_Photo.Text = "Add New Photo"
        Me.Cmd_Photo.UseVisualStyleBackColor = True
        '
        'Cmd_Del
        '
        Me.Cmd_Del.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd_Del.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_Del.Location = New System.Drawing.Point(128, 158)
        Me.Cmd_Del.Name = "Cmd_Del"
        Me.Cmd_Del.Size = New System.Drawing.Size(112, 27)
        Me.Cmd_Del.TabIndex = 2
        Me.Cmd_Del.Text = "Delete Photo"
        Me.Cmd_Del.UseVisualStyleBackColor = True
        '
        'LColor
        '
        Me.LColor.BackColor = System.Drawing.Color.White
        Me.LColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LColor.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LColor.ForeColor = System.Drawing.Color.DarkGreen
        Me.LColor.Location = New System.Drawing.Point(10, 192)
        Me.LColor.Name = "LColor"
        Me.LColor.Size = New System.Drawing.Size(230, 25)
        Me.LColor.TabIndex = 3
        Me.LColor.Text = "Button Colour"
        Me.LColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdExit
        '
        Me.CmdExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdExit.Location = New System.Drawing.Point(11, 587)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(104, 28)
        Me.CmdExit.TabIndex = 10
        Me.CmdExit.Text = "Close"
        Me.CmdExit.UseVisualStyleBackColor = True
        '
        'CmdFirst
        '
        Me.CmdFirst.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdFirst.Location = New System.Drawing.Point(200, 587)
        Me.CmdFirst.Name = "CmdFirst"
        Me.CmdFirst.Size = New System.Drawing.Size(70, 28)
        Me.CmdFirst.TabIndex = 11
        Me.CmdFirst.Text = "First"
        Me.CmdFirst.UseVisualStyleBackColor = True
        '
        'CmdBack
        '
        Me.CmdBack.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdBack.Location = New System.Drawing.Point(274, 587)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(70, 28)
        Me.CmdBack.TabIndex = 12
        Me.CmdBack.Text = "Back"
        Me.CmdBack.UseVisualStyleBackColor = True
        '
        'CmdNext
        '
        Me.CmdNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdNext.Location = New System.Drawing.Point(348, 587)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.Size = New System.Drawing.Size(70, 28)
        Me.CmdNext.TabIndex = 13
        Me.CmdNext.Text = "Next"
        Me.CmdNext.UseVisualStyleBackColor = True
        '
        'CmdLast
        '
        Me.CmdLast.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdLast.Location = New System.Drawing.Point(422, 587)
        Me.CmdLast.Name = "CmdLast"
        Me.CmdLast.Size = New System.Drawing.Size(70, 28)
        Me.CmdLast.TabIndex = 14
        Me.CmdLast.Text = "Last"
        Me.CmdLast.UseVisualStyleBackColor = True
        '
        'CmdSave
        '
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdSave.Location = New System.Drawing.Point(535, 587)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.Size = New System.Drawing.Size(104, 28)
        Me.CmdSave.TabIndex = 15
        Me.CmdSave.Text = "Save"
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'CmdNew
        '
        Me.CmdNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdNew.Location = New System.Drawing.Point(645, 587)
        Me.CmdNew.Name = "CmdNew"
        Me.CmdNew.Size = New System.Drawing.Size(104, 28)
        Me.CmdNew.TabIndex = 16
        Me.CmdNew.Text = "New"
        Me.CmdNew.UseVisualStyleBackColor = True
        '
        'FrmBNE1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(760, 625)
        Me.Controls.Add(Me.CmdNew)
        Me.Controls.Add(Me.CmdSave)
        Me.Controls.Add(Me.CmdLast)
        Me.Controls.Add(Me.CmdNext)
        Me.Controls.Add(Me.CmdBack)
        Me.Controls.Add(Me.CmdFirst)
        Me.Controls.Add(Me.CmdExit)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBNE1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Product Card ..."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.Picx1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SCode As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NoPec As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NameA As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NameE As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Mensure As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Source As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Money As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Serial1 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Serial2 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Type1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Type2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents NumType As System.Windows.Forms.TextBox
    Friend WithEvents DefType As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Quality As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents NumLow As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents VAT As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents NH As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Note As System.Windows.Forms.TextBox
    Friend WithEvents Style As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents LSale1 As System.Windows.Forms.Label
    Friend WithEvents Sale01 As System.Windows.Forms.TextBox
    Friend WithEvents Sale11 As System.Windows.Forms.TextBox
    Friend WithEvents LSale2 As System.Windows.Forms.Label
    Friend WithEvents Sale02 As System.Windows.Forms.TextBox
    Friend WithEvents Sale12 As System.Windows.Forms.TextBox
    Friend WithEvents LSale3 As System.Windows.Forms.Label
    Friend WithEvents Sale03 As System.Windows.Forms.TextBox
    Friend WithEvents Sale13 As System.Windows.Forms.TextBox
    Friend WithEvents LSale4 As System.Windows.Forms.Label
    Friend WithEvents Sale04 As System.Windows.Forms.TextBox
    Friend WithEvents Sale14 As System.Windows.Forms.TextBox
    Friend WithEvents LSale5 As System.Windows.Forms.Label
    Friend WithEvents Sale05 As System.Windows.Forms.TextBox
    Friend WithEvents Sale15 As System.Windows.Forms.TextBox
    Friend WithEvents LSale6 As System.Windows.Forms.Label
    Friend WithEvents Sale06 As System.Windows.Forms.TextBox
    Friend WithEvents Sale16 As System.Windows.Forms.TextBox
    Friend WithEvents LPur As System.Windows.Forms.Label
    Friend WithEvents Pur06 As System.Windows.Forms.TextBox
    Friend WithEvents Pur16 As System.Windows.Forms.TextBox
    Friend WithEvents Picx1 As System.Windows.Forms.PictureBox
    Friend WithEvents Cmd_Photo As System.Windows.Forms.Button
    Friend WithEvents Cmd_Del As System.Windows.Forms.Button
    Friend WithEvents LColor As System.Windows.Forms.Label
    Friend WithEvents CmdExit As System.Windows.Forms.Button
    Friend WithEvents CmdFirst As System.Windows.Forms.Button
    Friend WithEvents CmdBack As System.Windows.Forms.Button
    Friend WithEvents CmdNext As System.Windows.Forms.Button
    Friend WithEvents CmdLast As System.Windows.Forms.Button
    Friend WithEvents CmdSave As System.Windows.Forms.Button
    Friend WithEvents CmdNew As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
End Class
