Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.SP1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP7 = New System.Windows.Forms.ToolStripStatusLabel
        Me.Bar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.SP2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP4 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP5 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP6 = New System.Windows.Forms.ToolStripStatusLabel
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FilesMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuF4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuF5 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF6 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuF7 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.ConstantsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuC1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuC2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuC4 = New System.Windows.Forms.ToolStripMenuItem
        Me.CardsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuC3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuC7 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuC5 = New System.Windows.Forms.ToolStripMenuItem
        Me.POSMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuI1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuI2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuI3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ReportsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS11 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS12 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS13 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuS14 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuS2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS21 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS22 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuS24 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS25 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuS27 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS28 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuS3 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS31 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS32 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuS33 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuS34 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuS4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ServicesMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuZ1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuZ4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuZ2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuZ3 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuZZ = New System.Windows.Forms.ToolStripMenuItem
        Me.xLangMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolF2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolI1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolI2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolI3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolS1 = New System.Windows.Forms.ToolStripButton
        Me.ToolS31 = New System.Windows.Forms.ToolStripButton
        Me.ToolS32 = New System.Windows.Forms.ToolStripButton
        Me.ToolS33 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolExit = New System.Windows.Forms.ToolStripButton
        Me.AnalogClock1 = New Analog.AnalogClock
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.FileListBox1 = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SP1, Me.SP7, Me.Bar1, Me.SP2, Me.SP3, Me.SP4, Me.SP5, Me.SP6})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 409)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusStrip1.Size = New System.Drawing.Size(813, 24)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'SP1
        '
        Me.SP1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP1.Name = "SP1"
        Me.SP1.Size = New System.Drawing.Size(108, 19)
        Me.SP1.Spring = True
        Me.SP1.Text = "Ready"
        Me.SP1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SP7
        '
        Me.SP7.AutoSize = False
        Me.SP7.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP7.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP7.Name = "SP7"
        Me.SP7.Size = New System.Drawing.Size(400, 19)
        Me.SP7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Bar1
        '
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(100, 18)
        Me.Bar1.Visible = False
        '
        'SP2
        '
        Me.SP2.AutoSize = False
        Me.SP2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP2.Name = "SP2"
        Me.SP2.Size = New System.Drawing.Size(70, 19)
        Me.SP2.Text = "CapsLock"
        '
        'SP3
        '
        Me.SP3.AutoSize = False
        Me.SP3.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP3.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP3.Name = "SP3"
        Me.SP3.Size = New System.Drawing.Size(70, 19)
        Me.SP3.Text = "NumLock"
        '
        'SP4
        '
        Me.SP4.AutoSize = False
        Me.SP4.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP4.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP4.Name = "SP4"
        Me.SP4.Size = New System.Drawing.Size(70, 19)
        Me.SP4.Text = "ScrollLock"
        '
        'SP5
        '
        Me.SP5.AutoSize = False
        Me.SP5.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP5.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP5.Name = "SP5"
        Me.SP5.Size = New System.Drawing.Size(80, 19)
        Me.SP5.Text = "Time"
        '
        'SP6
        '
        Me.SP6.AutoSize = False
        Me.SP6.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP6.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP6.Name = "SP6"
        Me.SP6.Size = New System.Drawing.Size(80, 19)
        Me.SP6.Text = "Date"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Lavender
        Me.MenuStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilesMenu, Me.ConstantsMenu, Me.CardsMenu, Me.POSMenu, Me.ReportsMenu, Me.ServicesMenu, Me.xLangMenu})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.ShowItemToolTips = True
        Me.MenuStrip1.Size = New System.Drawing.Size(813, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FilesMenu
        '
        Me.FilesMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuF1, Me.MenuF2, Me.MenuF3, Me.ToolStripMenuItem1, Me.MenuF4, Me.ToolStripMenuItem9, Me.MenuF5, Me.MenuF6, Me.MenuF8, Me.ToolStripSeparator10, Me.MenuF7, Me.MenuF9, Me.ToolStripMenuItem2, Me.MenuExit})
        Me.FilesMenu.Name = "FilesMenu"
        Me.FilesMenu.Size = New System.Drawing.Size(50, 20)
        Me.FilesMenu.Text = "الملفات"
        '
        'MenuF1
        '
        Me.MenuF1.Image = CType(resources.GetObject("MenuF1.Image"), System.Drawing.Image)
        Me.MenuF1.Name = "MenuF1"
        Me.MenuF1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.MenuF1.Size = New System.Drawing.Size(238, 22)
        Me.MenuF1.Text = "إنشاء ملف قاعدة البيانات"
        '
        'MenuF2
        '
        Me.MenuF2.Image = CType(resources.GetObject("MenuF2.Image"), System.Drawing.Image)
        Me.MenuF2.Name = "MenuF2"
        Me.MenuF2.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.MenuF2.Size = New System.Drawing.Size(238, 22)
        Me.MenuF2.Text = "فتح ملف قاعدة البيانات"
        '
        'MenuF3
        '
        Me.MenuF3.Image = CType(resources.GetObject("MenuF3.Image"), System.Drawing.Image)
        Me.MenuF3.Name = "MenuF3"
        Me.MenuF3.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MenuF3.Size = New System.Drawing.Size(238, 22)
        Me.MenuF3.Text = "إغلاق ملف قاعدة البيانات"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(235, 6)
        '
        'MenuF4
        '
        Me.MenuF4.Image = CType(resources.GetObject("MenuF4.Image"), System.Drawing.Image)
        Me.MenuF4.Name = "MenuF4"
        Me.MenuF4.Size = New System.Drawing.Size(238, 22)
        Me.MenuF4.Text = "صيانة ملف قاعدة البيانات"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(235, 6)
        '
        'MenuF5
        '
        Me.MenuF5.Image = CType(resources.GetObject("MenuF5.Image"), System.Drawing.Image)
        Me.MenuF5.Name = "MenuF5"
        Me.MenuF5.Size = New System.Drawing.Size(238, 22)
        Me.MenuF5.Text = "... BackUp && Restore Database"
        '
        'MenuF6
        '
        Me.MenuF6.Image = CType(resources.GetObject("MenuF6.Image"), System.Drawing.Image)
        Me.MenuF6.Name = "MenuF6"
        Me.MenuF6.Size = New System.Drawing.Size(238, 22)
        Me.MenuF6.Text = "نسخ قاعدة البيانات إلى ملف Access"
        '
        'MenuF8
        '
        Me.MenuF8.Image = CType(resources.GetObject("MenuF8.Image"), System.Drawing.Image)
        Me.MenuF8.Name = "MenuF8"
        Me.MenuF8.Size = New System.Drawing.Size(238, 22)
        Me.MenuF8.Text = "نسخ قاعدة البيانات إلى ملف SQLite"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(235, 6)
        '
        'MenuF7
        '
        Me.MenuF7.Image = CType(resources.GetObject("MenuF7.Image"), System.Drawing.Image)
        Me.MenuF7.Name = "MenuF7"
        Me.MenuF7.Size = New System.Drawing.Size(238, 22)
        Me.MenuF7.Text = "استيراد قاعدة بيانات خارجية ..."
        '
        'MenuF9
        '
        Me.MenuF9.Image = CType(resources.GetObject("MenuF9.Image"), System.Drawing.Image)
        Me.MenuF9.Name = "MenuF9"
        Me.MenuF9.Size = New System.Drawing.Size(238, 22)
        Me.MenuF9.Text = "تصدير إلى قاعدة بيانات خارجية"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(235, 6)
        '
        'MenuExit
        '
        Me.MenuExit.Image = CType(resources.GetObject("MenuExit.Image"), System.Drawing.Image)
        Me.MenuExit.Name = "MenuExit"
        Me.MenuExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.MenuExit.Size = New System.Drawing.Size(238, 22)
        Me.MenuExit.Text = "خروج من البرنامج"
        '
        'ConstantsMenu
        '
        Me.ConstantsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuC1, Me.ToolStripMenuItem3, Me.MenuC2, Me.ToolStripMenuItem4, Me.MenuC4})
        Me.ConstantsMenu.Name = "ConstantsMenu"
        Me.ConstantsMenu.Size = New System.Drawing.Size(49, 20)
        Me.ConstantsMenu.Text = "الثوابت"
        '
        'MenuC1
        '
        Me.MenuC1.Image = CType(resources.GetObject("MenuC1.Image"), System.Drawing.Image)
        Me.MenuC1.Name = "MenuC1"
        Me.MenuC1.Size = New System.Drawing.Size(149, 22)
        Me.MenuC1.Text = "الثوابت العامة ..."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(146, 6)
        '
        'MenuC2
        '
        Me.MenuC2.Image = CType(resources.GetObject("MenuC2.Image"), System.Drawing.Image)
        Me.MenuC2.Name = "MenuC2"
        Me.MenuC2.Size = New System.Drawing.Size(149, 22)
        Me.MenuC2.Text = "إدارة المستثمرين"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(146, 6)
        '
        'MenuC4
        '
        Me.MenuC4.Image = CType(resources.GetObject("MenuC4.Image"), System.Drawing.Image)
        Me.MenuC4.Name = "MenuC4"
        Me.MenuC4.Size = New System.Drawing.Size(149, 22)
        Me.MenuC4.Text = "قائمة العملات ..."
        '
        'CardsMenu
        '
        Me.CardsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuA1, Me.MenuA5, Me.ToolStripMenuItem5, Me.MenuB1, Me.MenuC3, Me.ToolStripMenuItem14, Me.MenuC7, Me.MenuC5})
        Me.CardsMenu.Name = "CardsMenu"
        Me.CardsMenu.Size = New System.Drawing.Size(56, 20)
        Me.CardsMenu.Text = "البطاقات"
        '
        'MenuA1
        '
        Me.MenuA1.Image = CType(resources.GetObject("MenuA1.Image"), System.Drawing.Image)
        Me.MenuA1.Name = "MenuA1"
        Me.MenuA1.Size = New System.Drawing.Size(176, 22)
        Me.MenuA1.Text = "قائمة بطاقات الحسابات"
        '
        'MenuA5
        '
        Me.MenuA5.Image = CType(resources.GetObject("MenuA5.Image"), System.Drawing.Image)
        Me.MenuA5.Name = "MenuA5"
        Me.MenuA5.Size = New System.Drawing.Size(176, 22)
        Me.MenuA5.Text = "قائمة بطاقات الزبائن"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(173, 6)
        '
        'MenuB1
        '
        Me.MenuB1.Image = CType(resources.GetObject("MenuB1.Image"), System.Drawing.Image)
        Me.MenuB1.Name = "MenuB1"
        Me.MenuB1.Size = New System.Drawing.Size(176, 22)
        Me.MenuB1.Text = "قائمة بطاقات المواد"
        '
        'MenuC3
        '
        Me.MenuC3.Image = CType(resources.GetObject("MenuC3.Image"), System.Drawing.Image)
        Me.MenuC3.Name = "MenuC3"
        Me.MenuC3.Size = New System.Drawing.Size(176, 22)
        Me.MenuC3.Text = "قائمة المجموعات"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(173, 6)
        '
        'MenuC7
        '
        Me.MenuC7.Image = CType(resources.GetObject("MenuC7.Image"), System.Drawing.Image)
        Me.MenuC7.Name = "MenuC7"
        Me.MenuC7.Size = New System.Drawing.Size(176, 22)
        Me.MenuC7.Text = "قائمة الأقسام ..."
        '
        'MenuC5
        '
        Me.MenuC5.Image = CType(resources.GetObject("MenuC5.Image"), System.Drawing.Image)
        Me.MenuC5.Name = "MenuC5"
        Me.MenuC5.Size = New System.Drawing.Size(176, 22)
        Me.MenuC5.Text = "قائمة الطاولات ..."
        '
        'POSMenu
        '
        Me.POSMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuI1, Me.ToolStripMenuItem11, Me.MenuI2, Me.ToolStripMenuItem12, Me.MenuI3})
        Me.POSMenu.Name = "POSMenu"
        Me.POSMenu.Size = New System.Drawing.Size(63, 20)
        Me.POSMenu.Text = "نقاط البيع"
        '
        'MenuI1
        '
        Me.MenuI1.Image = CType(resources.GetObject("MenuI1.Image"), System.Drawing.Image)
        Me.MenuI1.Name = "MenuI1"
        Me.MenuI1.Size = New System.Drawing.Size(160, 22)
        Me.MenuI1.Text = "نقاط البيع (طاولات)"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(157, 6)
        '
        'MenuI2
        '
        Me.MenuI2.Image = CType(resources.GetObject("MenuI2.Image"), System.Drawing.Image)
        Me.MenuI2.Name = "MenuI2"
        Me.MenuI2.Size = New System.Drawing.Size(160, 22)
        Me.MenuI2.Text = "نقاط البيع (سفري)"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(157, 6)
        '
        'MenuI3
        '
        Me.MenuI3.Image = CType(resources.GetObject("MenuI3.Image"), System.Drawing.Image)
        Me.MenuI3.Name = "MenuI3"
        Me.MenuI3.Size = New System.Drawing.Size(160, 22)
        Me.MenuI3.Text = "نقاط البيع (توصيل)"
        '
        'ReportsMenu
        '
        Me.ReportsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuS1, Me.ToolStripMenuItem7, Me.MenuS2, Me.ToolStripMenuItem13, Me.MenuS3, Me.ToolStripMenuItem16, Me.MenuS4})
        Me.ReportsMenu.Name = "ReportsMenu"
        Me.ReportsMenu.Size = New System.Drawing.Size(87, 20)
        Me.ReportsMenu.Text = "التقارير اليومية"
        '
        'MenuS1
        '
        Me.MenuS1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuS11, Me.MenuS12, Me.MenuS13, Me.ToolStripMenuItem6, Me.MenuS14})
        Me.MenuS1.Image = CType(resources.GetObject("MenuS1.Image"), System.Drawing.Image)
        Me.MenuS1.Name = "MenuS1"
        Me.MenuS1.Size = New System.Drawing.Size(157, 22)
        Me.MenuS1.Text = "جدول نقاط البيع"
        '
        'MenuS11
        '
        Me.MenuS11.Name = "MenuS11"
        Me.MenuS11.Size = New System.Drawing.Size(105, 22)
        Me.MenuS11.Text = "طاولات"
        '
        'MenuS12
        '
        Me.MenuS12.Name = "MenuS12"
        Me.MenuS12.Size = New System.Drawing.Size(105, 22)
        Me.MenuS12.Text = "سفري"
        '
        'MenuS13
        '
        Me.MenuS13.Name = "MenuS13"
        Me.MenuS13.Size = New System.Drawing.Size(105, 22)
        Me.MenuS13.Text = "توصيل"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(102, 6)
        '
        'MenuS14
        '
        Me.MenuS14.Name = "MenuS14"
        Me.MenuS14.Size = New System.Drawing.Size(105, 22)
        Me.MenuS14.Text = "الكامل"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(154, 6)
        '
        'MenuS2
        '
        Me.MenuS2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuS21, Me.MenuS22, Me.ToolStripMenuItem8, Me.MenuS24, Me.MenuS25, Me.ToolStripMenuItem10, Me.MenuS27, Me.MenuS28})
        Me.MenuS2.Image = CType(resources.GetObject("MenuS2.Image"), System.Drawing.Image)
        Me.MenuS2.Name = "MenuS2"
        Me.MenuS2.Size = New System.Drawing.Size(157, 22)
        Me.MenuS2.Text = "تقارير الحركات"
        '
        'MenuS21
        '
        Me.MenuS21.Name = "MenuS21"
        Me.MenuS21.Size = New System.Drawing.Size(188, 22)
        Me.MenuS21.Text = "الحركة اليومية للمواد"
        '
        'MenuS22
        '
        Me.MenuS22.Name = "MenuS22"
        Me.MenuS22.Size = New System.Drawing.Size(188, 22)
        Me.MenuS22.Text = "الحركة اليومية للمجموعات"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(185, 6)
        '
        'MenuS24
        '
        Me.MenuS24.Name = "MenuS24"
        Me.MenuS24.Size = New System.Drawing.Size(188, 22)
        Me.MenuS24.Text = "حركة مادة محددة"
        '
        'MenuS25
        '
        Me.MenuS25.Name = "MenuS25"
        Me.MenuS25.Size = New System.Drawing.Size(188, 22)
        Me.MenuS25.Text = "حركة مجموعة محددة"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(185, 6)
        '
        'MenuS27
        '
        Me.MenuS27.Name = "MenuS27"
        Me.MenuS27.Size = New System.Drawing.Size(188, 22)
        Me.MenuS27.Text = "حركة إجمالي المواد"
        '
        'MenuS28
        '
        Me.MenuS28.Name = "MenuS28"
        Me.MenuS28.Size = New System.Drawing.Size(188, 22)
        Me.MenuS28.Text = "حركة إجمالي المجموعات"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(154, 6)
        '
        'MenuS3
        '
        Me.MenuS3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuS31, Me.MenuS32, Me.ToolStripMenuItem15, Me.MenuS33, Me.MenuS34})
        Me.MenuS3.Image = CType(resources.GetObject("MenuS3.Image"), System.Drawing.Image)
        Me.MenuS3.Name = "MenuS3"
        Me.MenuS3.Size = New System.Drawing.Size(157, 22)
        Me.MenuS3.Text = "تقارير المبيعات"
        '
        'MenuS31
        '
        Me.MenuS31.Name = "MenuS31"
        Me.MenuS31.Size = New System.Drawing.Size(169, 22)
        Me.MenuS31.Text = "يومي تفصيلي"
        '
        'MenuS32
        '
        Me.MenuS32.Name = "MenuS32"
        Me.MenuS32.Size = New System.Drawing.Size(169, 22)
        Me.MenuS32.Text = "يومي إجمالي"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(166, 6)
        '
        'MenuS33
        '
        Me.MenuS33.Name = "MenuS33"
        Me.MenuS33.Size = New System.Drawing.Size(169, 22)
        Me.MenuS33.Text = "التقرير اليومي ..."
        '
        'MenuS34
        '
        Me.MenuS34.Name = "MenuS34"
        Me.MenuS34.Size = New System.Drawing.Size(169, 22)
        Me.MenuS34.Text = "جدول التقارير اليومية"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(154, 6)
        '
        'MenuS4
        '
        Me.MenuS4.Image = CType(resources.GetObject("MenuS4.Image"), System.Drawing.Image)
        Me.MenuS4.Name = "MenuS4"
        Me.MenuS4.Size = New System.Drawing.Size(157, 22)
        Me.MenuS4.Text = "جدول المواد الملغية"
        '
        'ServicesMenu
        '
        Me.ServicesMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuZ1, Me.ToolStripMenuItem17, Me.MenuZ4, Me.ToolStripMenuItem30, Me.MenuZ2, Me.ToolStripMenuItem31, Me.MenuZ3, Me.MenuZZ})
        Me.ServicesMenu.Name = "ServicesMenu"
        Me.ServicesMenu.Size = New System.Drawing.Size(54, 20)
        Me.ServicesMenu.Text = "الخدمات"
        '
        'MenuZ1
        '
        Me.MenuZ1.Image = CType(resources.GetObject("MenuZ1.Image"), System.Drawing.Image)
        Me.MenuZ1.Name = "MenuZ1"
        Me.MenuZ1.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MenuZ1.Size = New System.Drawing.Size(170, 22)
        Me.MenuZ1.Text = "الآلة الحاسبة"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(167, 6)
        '
        'MenuZ4
        '
        Me.MenuZ4.Image = CType(resources.GetObject("MenuZ4.Image"), System.Drawing.Image)
        Me.MenuZ4.Name = "MenuZ4"
        Me.MenuZ4.Size = New System.Drawing.Size(170, 22)
        Me.MenuZ4.Text = "دليل الهاتف"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(167, 6)
        '
        'MenuZ2
        '
        Me.MenuZ2.Image = CType(resources.GetObject("MenuZ2.Image"), System.Drawing.Image)
        Me.MenuZ2.Name = "MenuZ2"
        Me.MenuZ2.Size = New System.Drawing.Size(170, 22)
        Me.MenuZ2.Text = "إعادة ترتيب الأرصدة"
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Size = New System.Drawing.Size(167, 6)
        '
        'MenuZ3
        '
        Me.MenuZ3.Image = CType(resources.GetObject("MenuZ3.Image"), System.Drawing.Image)
        Me.MenuZ3.Name = "MenuZ3"
        Me.MenuZ3.Size = New System.Drawing.Size(170, 22)
        Me.MenuZ3.Text = "حول البرنامج"
        '
        'MenuZZ
        '
        Me.MenuZZ.Name = "MenuZZ"
        Me.MenuZZ.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.MenuZZ.Size = New System.Drawing.Size(170, 22)
        Me.MenuZZ.Text = "فتح الصندوق"
        Me.MenuZZ.Visible = False
        '
        'xLangMenu
        '
        Me.xLangMenu.Name = "xLangMenu"
        Me.xLangMenu.Size = New System.Drawing.Size(57, 20)
        Me.xLangMenu.Text = "English"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolF2, Me.ToolStripSeparator1, Me.ToolI1, Me.ToolStripSeparator2, Me.ToolI2, Me.ToolStripSeparator3, Me.ToolI3, Me.ToolStripSeparator4, Me.ToolS1, Me.ToolS31, Me.ToolS32, Me.ToolS33, Me.ToolStripSeparator5, Me.ToolExit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(813, 54)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "مجموعة البرامج المطورة"
        '
        'ToolF2
        '
        Me.ToolF2.AutoSize = False
        Me.ToolF2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolF2.Image = CType(resources.GetObject("ToolF2.Image"), System.Drawing.Image)
        Me.ToolF2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolF2.Name = "ToolF2"
        Me.ToolF2.Size = New System.Drawing.Size(80, 51)
        Me.ToolF2.Text = "قاعدة البيانات"
        Me.ToolF2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolF2.ToolTipText = "فتح قاعدة البيانات"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 54)
        '
        'ToolI1
        '
        Me.ToolI1.AutoSize = False
        Me.ToolI1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolI1.Image = CType(resources.GetObject("ToolI1.Image"), System.Drawing.Image)
        Me.ToolI1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI1.Name = "ToolI1"
        Me.ToolI1.Size = New System.Drawing.Size(80, 51)
        Me.ToolI1.Text = "طاولات"
        Me.ToolI1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI1.ToolTipText = "نقاط البيع (طاولات)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 54)
        '
        'ToolI2
        '
        Me.ToolI2.AutoSize = False
        Me.ToolI2.BackColor = System.Drawing.Color.Lavender
        Me.ToolI2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolI2.Image = CType(resources.GetObject("ToolI2.Image"), System.Drawing.Image)
        Me.ToolI2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI2.Name = "ToolI2"
        Me.ToolI2.Size = New System.Drawing.Size(80, 51)
        Me.ToolI2.Text = "سفري"
        Me.ToolI2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI2.ToolTipText = "نقاط البيع (سفري)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.BackColor = System.Drawing.Color.Lavender
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 54)
        '
        'ToolI3
        '
        Me.ToolI3.AutoSize = False
        Me.ToolI3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolI3.Image = CType(resources.GetObject("ToolI3.Image"), System.Drawing.Image)
        Me.ToolI3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI3.Name = "ToolI3"
        Me.ToolI3.Size = New System.Drawing.Size(80, 51)
        Me.ToolI3.Text = "توصيل"
        Me.ToolI3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI3.ToolTipText = "نقاط البيع (توصيل)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.BackColor = System.Drawing.Color.Lavender
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 54)
        '
        'ToolS1
        '
        Me.ToolS1.AutoSize = False
        Me.ToolS1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolS1.Image = CType(resources.GetObject("ToolS1.Image"), System.Drawing.Image)
        Me.ToolS1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolS1.Name = "ToolS1"
        Me.ToolS1.Size = New System.Drawing.Size(80, 51)
        Me.ToolS1.Text = "نقاط البيع"
        Me.ToolS1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolS1.ToolTipText = "جدول نقاط البيع"
        '
        'ToolS31
        '
        Me.ToolS31.AutoSize = False
        Me.ToolS31.BackColor = System.Drawing.Color.Lavender
        Me.ToolS31.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolS31.Image = CType(resources.GetObject("ToolS31.Image"), System.Drawing.Image)
        Me.ToolS31.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolS31.Name = "ToolS31"
        Me.ToolS31.Size = New System.Drawing.Size(80, 51)
        Me.ToolS31.Text = "تفصيلي"
        Me.ToolS31.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolS31.ToolTipText = "تقرير يومي تفصيلي"
        '
        'ToolS32
        '
        Me.ToolS32.AutoSize = False
        Me.ToolS32.BackColor = System.Drawing.Color.Lavender
        Me.ToolS32.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolS32.Image = CType(resources.GetObject("ToolS32.Image"), System.Drawing.Image)
        Me.ToolS32.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolS32.Name = "ToolS32"
        Me.ToolS32.Size = New System.Drawing.Size(80, 51)
        Me.ToolS32.Text = "إجمالي"
        Me.ToolS32.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolS32.ToolTipText = "تقرير يومي إجمالي"
        '
        'ToolS33
        '
        Me.ToolS33.AutoSize = False
        Me.ToolS33.BackColor = System.Drawing.Color.Lavender
        Me.ToolS33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolS33.Image = CType(resources.GetObject("ToolS33.Image"), System.Drawing.Image)
        Me.ToolS33.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolS33.Name = "ToolS33"
        Me.ToolS33.Size = New System.Drawing.Size(80, 51)
        Me.ToolS33.Text = "Z. Report"
        Me.ToolS33.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolS33.ToolTipText = "التقرير اليومي"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.BackColor = System.Drawing.Color.Lavender
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 54)
        '
        'ToolExit
        '
        Me.ToolExit.AutoSize = False
        Me.ToolExit.BackColor = System.Drawing.Color.Lavender
        Me.ToolExit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolExit.Image = CType(resources.GetObject("ToolExit.Image"), System.Drawing.Image)
        Me.ToolExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolExit.Name = "ToolExit"
        Me.ToolExit.Size = New System.Drawing.Size(80, 51)
        Me.ToolExit.Text = "الخروج"
        Me.ToolExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolExit.ToolTipText = "خروج من البرنامج"
        '
        'AnalogClock1
        '
        Me.AnalogClock1.BackColor = System.Drawing.Color.Navy
        Me.AnalogClock1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.AnalogClock1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AnalogClock1.Location = New System.Drawing.Point(12, 91)
        Me.AnalogClock1.MinimumSize = New System.Drawing.Size(125, 125)
        Me.AnalogClock1.Name = "AnalogClock1"
        Me.AnalogClock1.Size = New System.Drawing.Size(200, 200)
        Me.AnalogClock1.TabIndex = 9
        Me.AnalogClock1.Text = "Clock"
        Me.AnalogClock1.Theme = Analog.AnalogClock.Themes.Extended
        Me.AnalogClock1.ThemeDotColor = System.Drawing.Color.Yellow
        Me.AnalogClock1.ThemeImage = CType(resources.GetObject("AnalogClock1.ThemeImage"), System.Drawing.Image)
        Me.AnalogClock1.ThemeMask = Analog.AnalogClock.Masks.None
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(0, 385)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(813, 24)
        Me.Panel1.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 14)
        Me.Label1.TabIndex = 5
        '
        'Timer2
        '
        Me.Timer2.Interval = 30
        '
        'FileListBox1
        '
        Me.FileListBox1.FormattingEnabled = True
        Me.FileListBox1.Location = New System.Drawing.Point(28, 309)
        Me.FileListBox1.Name = "FileListBox1"
        Me.FileListBox1.Pattern = "*.*"
        Me.FileListBox1.Size = New System.Drawing.Size(120, 43)
        Me.FileListBox1.TabIndex = 16
        Me.FileListBox1.Visible = False
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(813, 433)
        Me.Controls.Add(Me.FileListBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.AnalogClock1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Text = "مجموعة البرامج المطورة - برنامج نقاط البيع"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SP1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SP2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SP3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SP4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SP5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SP6 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FilesMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuF4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConstantsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuC1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuC2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CardsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReportsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ServicesMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuZ1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem30 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuZ2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem31 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuZ3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolF2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolI1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuC4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuB1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuC3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripSeparator
    Friend WithEvents MenuC7 As ToolStripMenuItem
    Friend WithEvents MenuC5 As ToolStripMenuItem
    Friend WithEvents POSMenu As ToolStripMenuItem
    Friend WithEvents MenuI1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As ToolStripSeparator
    Friend WithEvents MenuI2 As ToolStripMenuItem
    Friend WithEvents MenuI3 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As ToolStripSeparator
    Friend WithEvents ToolI3 As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolS32 As ToolStripButton
    Friend WithEvents ToolS33 As ToolStripButton
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
End Class
