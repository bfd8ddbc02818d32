' Main window of the point-of-sale program. It sets the menu and toolbar texts in Arabic or
' English from the local DataBase.Mdb settings, and opens the default business database on the
' first Timer1 tick. It then unlocks menu items according to the user's rights. Dorrivia locks the
' interface whenever no database is open; Open_AC calls UnMajeda to unlock it once DataName holds
' a database, and the menu handlers then open the matching Arabic or English forms. Timer1 also
' refreshes the status indicators, rebuilds the scrolling alert text from the Panel table and
' polls for print jobs, while Timer2 moves that text across Panel1. Module globals such as
' DataName, DatabaseType, xLang, PassGo and LMessage link these steps, so View_By_Lang has to run
' before anything reads LMessage or the menu captions.
Imports System.Data.OleDb
Imports MySQLBackup
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms.ListViewItem
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Management
Imports POS.MdlConnection
Imports Microsoft.VisualBasic.FileIO
Imports MySql.Data
Imports ADODB
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuF7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuA5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuZ4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolS1 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Kept in the lower-right corner by FrmMain_SizeChanged. A click on the clock runs the same
    ''' compaction as MenuF4, because MenuF4_Click handles both events.
    ''' </summary>
    Friend WithEvents AnalogClock1 As Global.Analog.AnalogClock
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Moves Label1 one pixel per tick. Timer1 starts it only when some alert text was built, and
    ''' stops it when the date changes.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ToolI2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolS31 As System.Windows.Forms.ToolStripButton
    Friend WithEvents xLangMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileListBox1 As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuA1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuF9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuS34 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuS4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuZZ As System.Windows.Forms.ToolStripMenuItem

#Region "Fields"
    ''' <summary>
    ''' Holds only the Panel table, filled on each alert rebuild. It is emptied with Clear
    ''' afterwards, so the next Fill does not add the same rows a second time and repeat the alerts.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Date the alert text was last built for. When the clock passes midnight, Timer1 sees it
    ''' differ from Now.Date and requests a rebuild, because the remaining-day counts in the text
    ''' have changed.
    ''' </summary>
    Dim SDate As Date = Now.Date
    ''' <summary>
    ''' True until the first Timer1 tick, which uses it to run the one-time opening of the default
    ''' database and clears it straight away.
    ''' </summary>
    Dim Def_Open As Boolean = True
    ''' <summary>
    ''' One adapter per database kind. On each rebuild Timer1 assigns a new adapter for the Panel
    ''' query, bound to the connection that matches DatabaseType.
    ''' </summary>
    Dim Adapt As New SqlClient.SqlDataAdapter
    Dim AAdapt As New OleDb.OleDbDataAdapter
    Dim MAdapt As New MySql.Data.MySqlClient.MySqlDataAdapter
    ''' <summary>
    ''' Request flag set by Open_AC, by the Panel dialog and by a date change. The next Timer1 tick
    ''' with a database open reloads the alerts and clears the flag.
    ''' </summary>
    Dim Panel_Open As Boolean = False
#End Region

    ''' <summary>
    ''' Only builds the designer controls. Language texts, toolbar layout and the locked menu state
    ''' are applied later, in FrmMain_Load.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer pattern: components is disposed only on an explicit Dispose, and the base Form
        ' still gets its turn through Finally even if that disposal throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub


    ''' <summary>
    ''' Shows NameData once UnMajeda has run for an open database; Dorrivia empties it.
    ''' </summary>
    Public WithEvents SP7 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents Bar1 As System.Windows.Forms.ToolStripProgressBar

    'disable all menus and toolbar buttons
    Private Sub Dorrivia()

        ' Dorrivia never touches MenuF2, MenuZ1, MenuZ3, MenuExit or xLangMenu. Opening a
        ' database, the calculator, About, Exit and the language switch therefore stay reachable
        ' while everything else is locked.
        MenuF1.Enabled = False
        MenuF3.Enabled = False
        MenuF4.Enabled = False
        MenuF5.Enabled = False
        MenuF6.Enabled = False
        ' MenuF7 and MenuF9 are hidden rather than disabled. This matches UnMajeda, which sets
        ' their visibility from Users_CheckL(0).
        MenuF7.Visible = False
        MenuF8.Enabled = False
        MenuF9.Visible = False
        MenuC1.Enabled = False
        MenuC2.Enabled = False
        MenuC3.Enabled = False
        MenuC4.Enabled = False
        MenuC5.Enabled = False
        MenuC7.Enabled = False
        MenuA1.Enabled = False
        MenuA5.Enabled = False
        MenuB1.Enabled = False
        MenuI1.Enabled = False
        MenuI2.Enabled = False
        MenuI3.Enabled = False
        MenuS1.Enabled = False
        MenuS2.Enabled = False
        MenuS3.Enabled = False
        MenuS4.Enabled = False
        MenuZ2.Enabled = False
        MenuZ4.Enabled = False
        ToolI1.Enabled = False
        ToolI2.Enabled = False
        ToolI3.Enabled = False
        ToolS1.Enabled = False
        ToolS31.Enabled = False
        ToolS32.Enabled = False
        ToolS33.Enabled = False
        ' ToolS1 and ToolS33 get both Enabled and Visible reset. Read_Tools also hides them while
        ' DataName is empty, so the two places agree.
        ToolS1.Visible = False
        ToolS33.Visible = False
        CardsMenu.Visible = False
        ReportsMenu.Visible = False
        ToolStripMenuItem2.Visible = False
        ' LMessage(0) is filled by View_By_Lang, which must therefore have run before the first
        ' call here, as FrmMain_Load arranges.
        SP1.Text = "Ready"
        SP7.Text = ""
        Me.Text = LMessage(0)
    End Sub


#Region " Sup / Unknow "
    Private Sub UnMajeda()
        ' Each item takes the result of its own Users_CheckL call, so items that share a number
        ' always switch together. MenuF2 to MenuF4, MenuZ2 and MenuZ4 are enabled for every user
        ' once a database is open.
        MenuF1.Enabled = Users_CheckL(169)
        MenuF2.Enabled = True
        MenuF3.Enabled = True
        MenuF4.Enabled = True
        MenuF5.Enabled = Users_CheckL(169)
        MenuF6.Enabled = Users_CheckL(169)
        MenuF7.Visible = Users_CheckL(0)
        MenuF8.Enabled = Users_CheckL(169)
        MenuF9.Visible = Users_CheckL(0)

        ' Each Constants item follows its own right. MenuC2 uses Users_CheckL(0), the same call
        ' that shows MenuF7, MenuF9 and ToolStripMenuItem2.
        MenuC1.Enabled = Users_CheckL(167)
        MenuC2.Enabled = Users_CheckL(0)
        MenuC3.Enabled = Users_CheckL(135)
        MenuC4.Enabled = Users_CheckL(139)
        MenuC5.Enabled = Users_CheckL(147)
        MenuC7.Enabled = Users_CheckL(143)

        MenuA1.Enabled = Users_CheckL(1)
        MenuA5.Enabled = Users_CheckL(1)

        MenuB1.Enabled = Users_CheckL(11)

        MenuI1.Enabled = Users_CheckL(101)
        MenuI2.Enabled = Users_CheckL(101)
        MenuI3.Enabled = Users_CheckL(101)

        ' MenuS1 shares Users_CheckL(101) with the three sale items and the ToolI buttons, so they
        ' are granted together. The sales report items and their toolbar buttons share
        ' Users_CheckL(165).
        MenuS1.Enabled = Users_CheckL(101)
        MenuS2.Enabled = Users_CheckL(161)
        MenuS3.Enabled = Users_CheckL(165)
        MenuS4.Enabled = Users_CheckL(165)

        MenuZ2.Enabled = True
        MenuZ4.Enabled = True

        ToolI1.Enabled = Users_CheckL(101)
        ToolI2.Enabled = Users_CheckL(101)
        ToolI3.Enabled = Users_CheckL(101)
        ToolS1.Enabled = Users_CheckL(101)
        ToolS31.Enabled = Users_CheckL(165)
        ToolS32.Enabled = Users_CheckL(165)
        ToolS33.Enabled = Users_CheckL(165)

        ' Visibility here uses Users_Check, not Users_CheckL. With Users_Check(6) true, the Cards
        ' menu and the two toolbar buttons disappear; Read_Tools applies the same rule after
        ' laying out the toolbar.
        ToolS1.Visible = Not Users_Check(6)
        ToolS33.Visible = Not Users_Check(6)

        CardsMenu.Visible = Not Users_Check(6)

        ' ReportsMenu follows Users_Check(15). MenuS14_Click uses the same test to choose between
        ' FrmIAA1/FrmIAE1 and FrmIAA23/FrmIAE23.
        ReportsMenu.Visible = Users_Check(15)

        ToolStripMenuItem2.Visible = Users_CheckL(0)

        ' DatabaseType 0, 1 and 2 select the SQL Server, Access and MySQL connections used
        ' throughout. Any other value leaves SP1 showing the "Ready" text from Dorrivia and SP7
        ' empty.
        If DatabaseType = 0 Then
            SP1.Text = "SQL Server 2012 - " & DataName
            SP7.Text() = NameData
        ElseIf DatabaseType = 1 Then
            SP1.Text = "Database Access - " & DataName
            SP7.Text() = NameData
        ElseIf DatabaseType = 2 Then
            SP1.Text = "MySQL Server - " & DataName
            SP7.Text() = NameData
        End If
        ' The title is LMessage(0), then " < ", the user name, " > - " and NameData.
        ' xLangMenu_Click rebuilds the same string after a language switch, since View_By_Lang
        ' never sets the title.
        Me.Text = LMessage(0) & " < " & Users_UserName & " > - " & NameData
    End Sub
    ''' <summary>
    ''' Puts the menus, toolbar, status bar and title back into the locked state Dorrivia sets, so
    ''' that UnMajeda, called next, sets each of them afresh from the rights as they now stand.
    ''' </summary>
    Private Sub Majeda()
        Dorrivia()
    End Sub
    ''' <summary>
    ''' Called once DataName is set. If UnMajeda raises an error, the rest of UnMajeda is abandoned,
    ''' but On Error Resume Next still lets Panel_Open be set. The next Timer1 tick then loads the
    ''' alerts for the newly opened database.
    ''' </summary>
    Private Sub Open_AC()
        On Error Resume Next
        If DataName <> "" Then
            UnMajeda()
            Panel_Open = True
        End If

    End Sub
    ''' <summary>
    ''' Reads the language choice from the first row of ConnectionToServer in DataBase.Mdb. Lang 0
    ''' selects Arabic with right-to-left layout; any other value gets the English texts. Only
    ''' captions and LMessage change here, while enabled states and the window title are left to
    ''' Dorrivia, UnMajeda or xLangMenu_Click.
    ''' </summary>
    Private Sub View_By_Lang()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.CommandText = "Select * From [ConnectionToServer]"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        DR.Read()
        xLang = DR("Lang")
        DR.Close()
        Cn.Close()

        ' A caption containing && shows a single ampersand in a menu. Read_Tools collapses it
        ' again when it copies a caption into a tooltip.
        If xLang = 0 Then 'Arabic
            Me.RightToLeft = Windows.Forms.RightToLeft.Yes
            FilesMenu.Text = "الملفات"
            MenuF1.Text = "إنشاء ملف قاعدة البيانات"
            MenuF2.Text = "فتح ملف قاعدة البيانات"
            MenuF3.Text = "إغلاق ملف قاعدة البيانات"
            MenuF4.Text = "صيانة ملف قاعدة البيانات"
            MenuF5.Text = "... BackUp && Restore Database"
            MenuF6.Text = "نسخ قاعدة البيانات إلى ملف Access"
            MenuF7.Text = "استيراد قاعدة بيانات خارجية ..."
            MenuF8.Text = "نسخ قاعدة البيانات إلى ملف SQLite"
            MenuF9.Text = "تصدير إلى قاعدة بيانات خارجية"
            MenuExit.Text = "خروج من البرنامج"
            ConstantsMenu.Text = "الثوابت"
            MenuC1.Text = "الثوابت العامة ..."
            MenuC2.Text = "إدارة المستثمرين"
            MenuC4.Text = "قائمة العملات ..."
            CardsMenu.Text = "البطاقات"
            MenuC3.Text = "قائمة المجموعات"
            MenuB1.Text = "قائمة بطاقات المواد"
            MenuA1.Text = "قائمة بطاقات الحسابات"
            MenuA5.Text = "قائمة بطاقات الزبائن"
            MenuC7.Text = "قائمة الأقسام ..."
            MenuC5.Text = "قائمة الطاولات ..."
            POSMenu.Text = "نقاط البيع"
            MenuI1.Text = "نقاط البيع (طاولات)"
            MenuI2.Text = "نقاط البيع (سفري)"
            MenuI3.Text = "نقاط البيع (توصيل)"
            ReportsMenu.Text = "التقارير اليومية"
            MenuS1.Text = "جدول نقاط البيع"
            MenuS11.Text = "طاولات"
            MenuS12.Text = "سفري"
            MenuS13.Text = "توصيل"
            MenuS14.Text = "الكامل"
            MenuS2.Text = "تقارير الحركات"
            MenuS21.Text = "الحركة اليومية للمواد"
            MenuS22.Text = "الحركة اليومية للمجموعات"
            MenuS24.Text = "حركة مادة محددة"
            MenuS25.Text = "حركة مجموعة محددة"
            MenuS27.Text = "حركة إجمالي المواد"
            MenuS28.Text = "حركة إجمالي المجموعات"
            MenuS3.Text = "تقارير المبيعات"
            MenuS31.Text = "يومي تفصيلي"
            MenuS32.Text = "يومي إجمالي"
            MenuS33.Text = "التقرير اليومي ..."
            MenuS34.Text = "جدول التقارير اليومية"
            MenuS4.Text = "جدول المواد الملغية"
            ServicesMenu.Text = "الخدمات"
            MenuZ1.Text = "الآلة الحاسبة"
            MenuZ2.Text = "إعادة ترتيب الأرصدة"
            MenuZ3.Text = "حول البرنامج"
            MenuZ4.Text = "دليل الهاتف"
            ' xLangMenu always names the other language, because clicking it switches to that one.
            xLangMenu.Text = "English"
        Else 'English
            Me.RightToLeft = Windows.Forms.RightToLeft.No
            FilesMenu.Text = "Files"
            MenuF1.Text = "New Database"
            MenuF2.Text = "Open Database"
            MenuF3.Text = "Close Database"
            MenuF4.Text = "Database Repair"
            MenuF5.Text = "BackUp && Restore Database"
            MenuF6.Text = "Copy Database To Access File"
            MenuF7.Text = "Database Import ..."
            MenuF8.Text = "Copy Database To SQLite File"
            MenuF9.Text = "Database Export ..."
            MenuExit.Text = "Exit"
            ConstantsMenu.Text = "Constants"
            MenuC1.Text = "Public Constants"
            MenuC2.Text = "Users Manager"
            MenuC4.Text = "Currencies List"
            CardsMenu.Text = "Cards"
            MenuC3.Text = "Categories List"
            MenuB1.Text = "Products Table"
            MenuA1.Text = "Accounts Table"
            MenuA5.Text = "Customers Table"
            MenuC7.Text = "Sections List ..."
            MenuC5.Text = "Tables List ..."
            POSMenu.Text = "Point Of Sale"
            MenuI1.Text = "Point of Sale (Eat in)"
            MenuI2.Text = "Point of Sale (Takeaway)"
            MenuI3.Text = "Point of Sale (Delivery)"
            ReportsMenu.Text = "Daily Reports"
            MenuS1.Text = "Point Of Sale Table"
            MenuS11.Text = "Eat in"
            MenuS12.Text = "Takeaway"
            MenuS13.Text = "Delivery"
            MenuS14.Text = "All POS"
            MenuS2.Text = "Reports Of Movements"
            MenuS21.Text = "Daily Products Statement"
            MenuS22.Text = "Daily Categories Statement"
            MenuS24.Text = "Product Statement"
            MenuS25.Text = "Category Statement"
            MenuS27.Text = "Total Products Movement"
            MenuS28.Text = "Total Categories Movement"
            MenuS3.Text = "Sales Reports"
            MenuS31.Text = "Detailed Daily"
            MenuS32.Text = "Summary Daily"
            MenuS33.Text = "Z. Report ..."
            MenuS34.Text = "Z. Reports Table"
            MenuS4.Text = "Products Cancel Table"
            ServicesMenu.Text = "Services"
            MenuZ1.Text = "Calculator"
            MenuZ2.Text = "Arrangement ..."
            MenuZ3.Text = "About Program ..."
            MenuZ4.Text = "Telephone Book"
            xLangMenu.Text = "عربي"
        End If

        ' LMessage entries are looked up by index across the program, so both branches must keep
        ' the same meaning at the same index. In this form, 0 is the title, 1 is shown when the
        ' opening check in Timer1 fails, and 2 and 3 confirm compacting and exit.
        If xLang = 0 Then
            LMessage(0) = "مجموعة البرامج المطورة - برنامج نقاط البيع"
            LMessage(1) = "من فضلك ، أدخل دارة الحماية"
            LMessage(2) = "هل أنت متأكد من الإصلاح والضغط ؟"
            LMessage(3) = "هل أنت متأكد من الخروج ؟"
            LMessage(4) = "... تعديل إسم قاعدة البيانات"
            LMessage(5) = "استعراض ..."
            LMessage(6) = "هل أنت متأكد من الحذف ؟"
            LMessage(7) = "كلمة المرور المدخلة خاطئة"
            LMessage(8) = "هل أنت متأكد من الإنشاء ؟"
            LMessage(9) = "تمت عملية إنشاء النسخة الإحتياطية بنجاح"
            LMessage(10) = "تمت عملية استعادة النسخة الإحتياطية بنجاح"
            LMessage(11) = "سيتم إغلاق البرنامج بسبب قطع الإتصال مع قاعدة البيانات ، قم بإعادة فتح البرنامج من جديد"
            LMessage(12) = "تمت عملية نسخ قاعدة البيانات بنجاح"
            LMessage(13) = "فشلت عملية إنشاء النسخة الإحتياطية لقاعدة البيانات"
            LMessage(14) = "فشلت عملية استعادة قاعدة البيانات من النسخة الإحتياطية"
            LMessage(15) = "سيتم إنشاء نسخة احتياطية للبيانات فهل تريد إتمام العملية ؟"
            LMessage(16) = "هل أنت متأكد من الاستيراد ؟"
            LMessage(17) = "هل تريد الحفظ قبل الإغلاق ؟"
            LMessage(18) = "هل تريد الحفظ فبل إنشاء بطاقة جديدة ؟"
            LMessage(19) = "إنتبه ! أنت على وشك ترقيم لا يمكنك الرجوع عنه ، فهل أنت متأكد من الترقيم ؟"
            LMessage(20) = "... أدخل عدد السجلات التي تريد إدراجها"
            LMessage(21) = "... أدخل الجملة المطلوبة"
            LMessage(22) = "هل أنت متأكد من التغيير ؟"
            LMessage(23) = "... أدخل العدد الذي تريد ضربه بالكميات"
            LMessage(24) = "هل أنت متأكد من الإدراج ؟"
            LMessage(25) = "هل أنت متأكد من الحفظ ؟"
            LMessage(26) = "قاعدة البيانات موجودة مسبقاً ، رجاء إنشاء قاعدة بيانات جديدة"
            LMessage(27) = "هل أنت متأكد من التدوير ؟"
            LMessage(28) = "قاعدة البيانات غير متوافقة مع هذا البرنامج"
            LMessage(29) = "تمت عملية تدوير القيود بنجاح"
            LMessage(30) = "... أدخل عدد اللواصق التي تريد طباعتها"
            LMessage(31) = "هل أنت متأكد من الحفظ ؟"
            LMessage(32) = "تمت عملية الإحضار بنجاح"
            LMessage(33) = "هل أنت متأكد من الإحضار ؟"
            LMessage(34) = "إنتبه ! أنت على وشك تجميع لا يمكنك الرجوع عنه ، فهل أنت متأكد من التجميع ؟"
            LMessage(35) = "هذا المستثمر لا يمتلك السماحية لتنفيذ هذا الأمر"
            LMessage(36) = "هل أنت متأكد من التصدير ؟"
            LMessage(37) = "هل أنت متأكد من الحفظ والتسديد ؟"
            LMessage(38) = "هل أنت متأكد من النقل ؟"
            LMessage(39) = "هل تريد طباعة الفاتورة ؟"
            LMessage(40) = "هل أنت متأكد من الدمج ؟"
        Else
            LMessage(0) = "The Developed Software Group ( Point Of Sale Program )"
            LMessage(1) = "Please, enter the security circuit"
            LMessage(2) = "Are you sure for repair ?"
            LMessage(3) = "Are you sure for exit ?"
            LMessage(4) = "Edit database name ..."
            LMessage(5) = "Browse ..."
            LMessage(6) = "Are you sure for delete ?"
            LMessage(7) = "Invalid userName or password ...!"
            LMessage(8) = "Are you sure for create ?"
            LMessage(9) = "Process has successfully created the backup"
            LMessage(10) = "Has the process of restoring the backup successfully"
            LMessage(11) = "The program will be closing due to des contact with the database, Re-Open the program again"
            LMessage(12) = "Has a copy of the database successfully"
            LMessage(13) = "Failed to create the backup of the database"
            LMessage(14) = "Failed to restore the database from backup"
            LMessage(15) = "Will create a backup copy of data, do you want to complete the process ?"
            LMessage(16) = "Are you sure for import ?"
            LMessage(17) = "Do you want to save before closing ?"
            LMessage(18) = "Do you want to save before creating a new card ?"
            LMessage(19) = "Attention ! You will numbering, you can't go back, are you sure of Punctuation ?"
            LMessage(20) = "Enter the number of records that you want to include ..."
            LMessage(21) = "Enter the required sentence"
            LMessage(22) = "Are you sure for change ?"
            LMessage(23) = "Enter the number ..."
            LMessage(24) = "Are you sure for insertion ?"
            LMessage(25) = "Are you sure for save ?"
            LMessage(26) = "The database already exists, please create a new database"
            LMessage(27) = "Are you sure for rotation ?"
            LMessage(28) = "Database is not compatible with this program"
            LMessage(29) = "Has a rotation successfully"
            LMessage(30) = "Enter the number of labels you want to print ..."
            LMessage(31) = "Are you sure for save ?"
            LMessage(32) = "Downloaded successfully"
            LMessage(33) = "Are you sure for download ?"
            LMessage(34) = "Attention ! You will Collecting, you can't go back, are you sure of Collecting ?"
            LMessage(35) = "This user does not have the authority to execute this command"
            LMessage(36) = "Are you sure for export ?"
            LMessage(37) = "Are you sure for save & pay ?"
            LMessage(38) = "Are you sure for transfer ?"
            LMessage(39) = "Do you want to print the bill ?"
            LMessage(40) = "Are you sure for combine ?"
        End If
    End Sub

    ''' <summary>
    ''' Each separator copies the visibility of the button it follows, so hidden buttons leave no
    ''' empty dividers. The last separator stays while any one of the four report buttons is shown.
    ''' Call this after every change to button visibility, as Read_Tools does at its end.
    ''' </summary>
    Private Sub ToolsSeparatorVisible()
        ToolStripSeparator1.Visible = ToolF2.Visible
        ToolStripSeparator2.Visible = ToolI1.Visible
        ToolStripSeparator3.Visible = ToolI2.Visible
        ToolStripSeparator4.Visible = ToolI3.Visible
        ToolStripSeparator5.Visible = ToolS1.Visible Or ToolS31.Visible Or ToolS32.Visible Or ToolS33.Visible
    End Sub
#End Region


    ''' <summary>
    ''' Lays out the toolbar from the Tools table of DataBase.Mdb in Serial_Number order. Each row
    ''' names one button and gives a width and caption for Arabic (Tool_Width, Tool_Caption2) and
    ''' for English (Def_Tool_Width, Def_Tool_Caption2). A width of 0 for the current language hides
    ''' the button. The method reads xLang and the menu captions, so View_By_Lang must run first.
    ''' </summary>
    Private Sub Read_Tools()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.CommandText = "Select * From [Tools] Order By [Serial_Number]"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        Do While DR.Read

            ' Rows whose Tool_Name matches no case are ignored, and a button that has no row keeps
            ' its designer settings.
            Select Case DR("Tool_Name")

                Case "ToolF2"
                    ' With xLang 0 and Tool_Width 0 the button is hidden whatever Def_Tool_Width
                    ' holds, and with xLang 1 only Def_Tool_Width counts. For an xLang other than
                    ' 0 or 1 no branch matches, so only the tooltip changes.
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolF2.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolF2.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolF2.Visible = True
                        Me.ToolF2.Width = DR("Tool_Width")
                        Me.ToolF2.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolF2.Visible = True
                        Me.ToolF2.Width = DR("Def_Tool_Width")
                        Me.ToolF2.Text = DR("Def_Tool_Caption2")
                    End If
                    ' The tooltip repeats the matching menu caption with "&&" turned back into
                    ' "&", because tooltip text is shown literally. A caption such as "BackUp &&
                    ' Restore Database" would otherwise show both ampersands.
                    Me.ToolF2.ToolTipText = Replace(Me.MenuF2.Text, "&&", "&")

                Case "ToolI1"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolI1.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolI1.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolI1.Visible = True
                        Me.ToolI1.Width = DR("Tool_Width")
                        Me.ToolI1.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolI1.Visible = True
                        Me.ToolI1.Width = DR("Def_Tool_Width")
                        Me.ToolI1.Text = DR("Def_Tool_Caption2")
                    End If
                    Me.ToolI1.ToolTipText = Replace(Me.MenuI1.Text, "&&", "&")

                Case "ToolI2"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolI2.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolI2.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolI2.Visible = True
                        Me.ToolI2.Width = DR("Tool_Width")
                        Me.ToolI2.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolI2.Visible = True
                        Me.ToolI2.Width = DR("Def_Tool_Width")
                        Me.ToolI2.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolI2.ToolTipText = Replace(Me.MenuI2.Text, "&&", "&")

                Case "ToolI3"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolI3.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolI3.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolI3.Visible = True
                        Me.ToolI3.Width = DR("Tool_Width")
                        Me.ToolI3.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolI3.Visible = True
                        Me.ToolI3.Width = DR("Def_Tool_Width")
                        Me.ToolI3.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolI3.ToolTipText = Replace(Me.MenuI3.Text, "&&", "&")

                Case "ToolS1"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolS1.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolS1.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolS1.Visible = True
                        Me.ToolS1.Width = DR("Tool_Width")
                        Me.ToolS1.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolS1.Visible = True
                        Me.ToolS1.Width = DR("Def_Tool_Width")
                        Me.ToolS1.Text = DR("Def_Tool_Caption2")
                    End If


                    Me.ToolS1.ToolTipText = Replace(Me.MenuS1.Text, "&&", "&")

                Case "ToolS31"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolS31.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolS31.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolS31.Visible = True
                        Me.ToolS31.Width = DR("Tool_Width")
                        Me.ToolS31.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolS31.Visible = True
                        Me.ToolS31.Width = DR("Def_Tool_Width")
                        Me.ToolS31.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolS31.ToolTipText = Replace(Me.MenuS31.Text, "&&", "&")

                Case "ToolS32"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolS32.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolS32.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolS32.Visible = True
                        Me.ToolS32.Width = DR("Tool_Width")
                        Me.ToolS32.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolS32.Visible = True
                        Me.ToolS32.Width = DR("Def_Tool_Width")
                        Me.ToolS32.Text = DR("Def_Tool_Caption2")
                    End If


                    Me.ToolS32.ToolTipText = Replace(Me.MenuS32.Text, "&&", "&")

                Case "ToolS33"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolS33.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolS33.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolS33.Visible = True
                        Me.ToolS33.Width = DR("Tool_Width")
                        Me.ToolS33.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolS33.Visible = True
                        Me.ToolS33.Width = DR("Def_Tool_Width")
                        Me.ToolS33.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolS33.ToolTipText = Replace(Me.MenuS33.Text, "&&", "&")

                Case "ToolExit"
                    If DR("Tool_Width") = 0 And xLang = 0 Then
                        Me.ToolExit.Visible = False
                    ElseIf DR("Def_Tool_Width") = 0 And xLang = 1 Then
                        Me.ToolExit.Visible = False
                    ElseIf xLang = 0 Then
                        Me.ToolExit.Visible = True
                        Me.ToolExit.Width = DR("Tool_Width")
                        Me.ToolExit.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        Me.ToolExit.Visible = True
                        Me.ToolExit.Width = DR("Def_Tool_Width")
                        Me.ToolExit.Text = DR("Def_Tool_Caption2")
                    End If

                    Me.ToolExit.ToolTipText = Replace(Me.MenuExit.Text, "&&", "&")

            End Select
        Loop

        ' Applied after the loop, so it overrides any width from the table. Without an open
        ' database, or with Users_Check(6) true, ToolS1 and ToolS33 stay hidden, matching
        ' UnMajeda.
        If DataName = "" Or Users_Check(6) = True Then
            Me.ToolS1.Visible = False
            Me.ToolS33.Visible = False

        End If
        DR.Close()
        Cn.Close()

        ToolsSeparatorVisible()
    End Sub

    ''' <summary>
    ''' Every tick refreshes the lock-key indicators and the clock. The first tick also opens the
    ''' default database. Later ticks rebuild the alert text on request and poll for print jobs.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Each indicator is drawn black while its key is on and grey while it is off.
        If My.Computer.Keyboard.CapsLock = True Then SP2.ForeColor = Color.Black Else SP2.ForeColor = Color.LightSlateGray
        If My.Computer.Keyboard.NumLock = True Then SP3.ForeColor = Color.Black Else SP3.ForeColor = Color.LightSlateGray
        If My.Computer.Keyboard.ScrollLock = True Then SP4.ForeColor = Color.Black Else SP4.ForeColor = Color.LightSlateGray
        ' SP5 uses the culture's long time pattern; SP6 uses a fixed day/month/year date.
        SP5.Text = Format(Now, "T")
        SP6.Text = Format(Now, "dd/MM/yyyy")
        ' Runs once. Timer1 is stopped before anything else because the dialogs below are modal
        ' and keep processing messages, so further ticks would otherwise arrive in the middle of
        ' this block.
        If Def_Open = True Then
            Timer1.Enabled = False
            Def_Open = False
            ' The Files table marks the default file for each database kind with Type = True,
            ' matched against the current DatabaseType. If no row matches, DataName stays empty
            ' and nothing is opened.
            PassGo = Open_DatabaseAccess(Cn, Application.StartupPath + "\DataBase.Mdb")
            '-------------------------------------------------
            Cmd.CommandText = "Select * From [Files] Where [Type] = True And [SType] = " & DatabaseType
            Cmd.Connection = Cn
            DR = Cmd.ExecuteReader
            If DR.HasRows Then
                DR.Read()
                DataName = DR("FileName")
                NameData = DR("DataName")
            End If
            DR.Close()
            Cn.Close()
            '-------------------------------------------------
            PassGo = False
            ' PassGo is cleared just before GeneralConnection and read right after it, so only a
            ' value set during that call lets the opening continue.
            If DataName <> "" Then
                GeneralConnection(DataName, True)
                '-------------------------------------------------
                If PassGo = True Then
                    ' When Get_Flash_Serial returns an empty string, opening goes on only if
                    ' Stock_F holds at most 100 rows, or if the Num registry value under the
                    ' program's key equals Get_Serial(MacAddress()). For example, 100 rows pass,
                    ' while 101 pass only with a matching value. A non-empty result skips this
                    ' test and keeps PassGo as GeneralConnection left it.
                    If Get_Flash_Serial() = "" Then
                        '-------------------------------------------------
                        Dim DTT As New DataTable
                        ' Each branch loads the whole Stock_F table into DTT only to count its
                        ' rows. The reader is closed before the next command runs on the same
                        ' connection.
                        If DatabaseType = 0 Then
                            GDR = Nothing
                            GSQLCmd.CommandType = CommandType.Text
                            GSQLCmd.CommandText = "SELECT * FROM Stock_F"
                            GDR = GSQLCmd.ExecuteReader()
                            DTT.Load(GDR)
                            GDR.Close()
                        ElseIf DatabaseType = 1 Then
                            AccessDR = Nothing
                            AccessCmd.CommandType = CommandType.Text
                            AccessCmd.CommandText = "SELECT * FROM Stock_F"
                            AccessDR = AccessCmd.ExecuteReader()
                            DTT.Load(AccessDR)
                            AccessDR.Close()
                        ElseIf DatabaseType = 2 Then
                            MyDR = Nothing
                            MySQLCmd.CommandType = CommandType.Text
                            MySQLCmd.CommandText = "SELECT * FROM Stock_F"
                            MyDR = MySQLCmd.ExecuteReader()
                            DTT.Load(MyDR)
                            MyDR.Close()
                        End If
                        '-------------------------------------------------
                        If DTT.Rows.Count > 100 Then
                            PassGo = False
                        Else
                            PassGo = True
                        End If
                        DTT.Clear()
                        '-------------------------------------------------
                        If PassGo = False Then
                            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\" & STitle, "Num", "0") = Get_Serial(MacAddress()) Then PassGo = True
                        End If
                    End If
                    ' After a successful open, the login dialog for the current language runs.
                    ' LPass is cleared first, and PassGo, read again afterwards, decides whether
                    ' the session continues.
                    If PassGo = True Then
                        If xLang = 0 Then
                            LPass = False
                            FrmPassA.ShowDialog(Me)
                        Else
                            LPass = False
                            FrmPassE.ShowDialog(Me)
                        End If
                        ' A failed login leaves no database open: DataName is cleared and all
                        ' three connections are closed. Open_AC below then does nothing and the
                        ' interface stays locked.
                        If PassGo = False Then
                            DataName = ""
                            GSQLConnection.Close()
                            AccessConnection.Close()
                            MySQLConnection.Close()
                        Else
                            Backup_Dealy()
                        End If
                    Else
                        ' Reached when the connection succeeded but the row-count and registry
                        ' test both failed. The connections are closed and LMessage(1) is shown.
                        DataName = ""
                        GSQLConnection.Close()
                        AccessConnection.Close()
                        MySQLConnection.Close()
                        MsgBox(LMessage(1), MsgBoxStyle.Exclamation, STitle)
                    End If
                Else
                    ' GeneralConnection did not report success, so no database is treated as open.
                    DataName = ""
                End If
            End If
            If DataName <> "" Then Open_AC()
        End If
        '-------------------------------------------------------------------------------------------------
        If Panel_Open = True And DataName <> "" Then
            ' Runs when Panel_Open was set and a database is open. The Panel rows are loaded
            ' through the adapter for the current DatabaseType, and Panel_Open is cleared so the
            ' rebuild happens once per request.
            If DatabaseType = 0 Then
                Adapt = New SqlDataAdapter("SELECT * FROM Panel", GSQLConnection)
                Adapt.Fill(DS, "Panel")
                Label1.Text = ""
                Panel_Open = False
            ElseIf DatabaseType = 1 Then
                AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM Panel", AccessConnection)
                AAdapt.Fill(DS, "Panel")
                Label1.Text = ""
                Panel_Open = False
            ElseIf DatabaseType = 2 Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM Panel", MySQLConnection)
                MAdapt.Fill(DS, "Panel")
                Label1.Text = ""
                Panel_Open = False
            End If
            ' For each row, Num1 is the day-of-year of its Date minus today's day-of-year. Num2 is
            ' the Alert value read with Val, so non-numeric text counts as 0. For example, a Date
            ' 10 days ahead gives Num1 = 10.
            For ID As Integer = 0 To DS.Tables("Panel").Rows.Count - 1
                Dim ADate As Date = CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString)
                Dim Num1 As Integer = CInt(ADate.DayOfYear - Now.Date.DayOfYear)
                Dim Num2 As Integer = Val(DS.Tables("Panel").Rows(ID).Item("Alert").ToString)
                ' For Before (Arabic or English spelling, as stored), an entry shows while Num2 >=
                ' Num1. Alert 14 with a Date 10 days ahead gives 14 >= 10, so it appears; Alert 7
                ' appears only from 7 days ahead. A past Date gives a negative Num1, so the entry
                ' shows with any Alert of 0 or more.
                If DS.Tables("Panel").Rows(ID).Item("SAlert").ToString = "قبل" Or _
                    DS.Tables("Panel").Rows(ID).Item("SAlert").ToString = "Before" Then
                    If Num2 >= Num1 Then
                        ' The first matching entry starts the text, and later ones are appended
                        ' after ten spaces, " ^_^ " and ten more spaces. Each entry gives the
                        ' description in doubled quotes, the Type and the Date. It then shows the
                        ' remaining days, computed again as the same day-of-year difference.
                        If Label1.Text = "" Then
                            If xLang = 0 Then
                                Label1.Text = "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                                    " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                                    CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString) & _
                                    " متبقي " & CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString).DayOfYear - _
                                    Now.Date.DayOfYear & " يوم"
                            Else
                                Label1.Text = "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                                    " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                                    CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString) & _
                                    " Remaining " & CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString).DayOfYear - _
                                    Now.Date.DayOfYear & " Days"
                            End If
                        Else
                            If xLang = 0 Then
                                Label1.Text = Label1.Text & Space(10) & " ^_^ " & Space(10) & _
                                    "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                                    " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                                    CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString) & _
                                    " متبقي " & CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString).DayOfYear - _
                                    Now.Date.DayOfYear & " يوم"
                            Else
                                Label1.Text = Label1.Text & Space(10) & " ^_^ " & Space(10) & _
                                    "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                                    " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                                    CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString) & _
                                    " Remaining " & CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString).DayOfYear - _
                                    Now.Date.DayOfYear & " Days"
                            End If
                        End If
                    End If
                ElseIf DS.Tables("Panel").Rows(ID).Item("SAlert").ToString = "بعد" Or _
                    DS.Tables("Panel").Rows(ID).Item("SAlert").ToString = "After" Then
                    ' For After, an entry shows while Num2 <= |Num1|. A Date 5 days past gives
                    ' |Num1| = 5, so Alert 3 shows it and Alert 7 does not. Because of the
                    ' absolute value, a Date 5 days ahead is treated the same way.
                    If Num2 <= Math.Abs(Num1) Then
                        If Label1.Text = "" Then
                            If xLang = 0 Then
                                Label1.Text = "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                                    " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                                    CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString) & _
                                    " متبقي " & CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString).DayOfYear - _
                                    Now.Date.DayOfYear & " يوم"
                            Else
                                Label1.Text = "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                                    " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                                    CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString) & _
                                    " Remaining " & CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString).DayOfYear - _
                                    Now.Date.DayOfYear & " Days"
                            End If
                        Else
                            If xLang = 0 Then
                                Label1.Text = Label1.Text & Space(10) & " ^_^ " & Space(10) & _
                                    "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                                    " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                                    CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString) & _
                                    " متبقي " & CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString).DayOfYear - _
                                    Now.Date.DayOfYear & " يوم"
                            Else
                                Label1.Text = Label1.Text & Space(10) & " ^_^ " & Space(10) & _
                                    "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                                    " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                                    CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString) & _
                                    " Remaining " & CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString).DayOfYear - _
                                    Now.Date.DayOfYear & " Days"
                            End If
                        End If
                    End If
                ElseIf DS.Tables("Panel").Rows(ID).Item("SAlert").ToString = "" Then
                    ' With no SAlert, the entry shows only when the day gap equals Alert exactly,
                    ' for example Alert 0 on the Date itself. It is shown without the
                    ' remaining-days part.
                    If Num2 = Num1 Then
                        If Label1.Text = "" Then
                            Label1.Text = "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                            " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                            CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString)
                        Else
                            Label1.Text = Label1.Text & Space(10) & " ^_^ " & Space(10) & _
                                "'' " & DS.Tables("Panel").Rows(ID).Item("SDesc").ToString & _
                                " '' - " & DS.Tables("Panel").Rows(ID).Item("Type").ToString & " : " & _
                                CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString)
                        End If
                    End If
                End If
            Next
            ' DS.Clear drops the loaded rows so the next Fill starts empty. Label1 is then placed
            ' just left of Panel1 so Timer2 scrolls it in from the left edge. Timer2 starts only
            ' when at least one entry matched.
            DS.Clear()
            Label1.Left = 0 - Label1.Width
            If Label1.Text <> "" Then Timer2.Enabled = True
        End If
        ' On the first tick of a new day, Panel_Open requests a rebuild on a later tick and the
        ' scroll stops until then, because every remaining-day count in the text is now out of
        ' date.
        If SDate <> Now.Date Then
            SDate = Now.Date
            Panel_Open = True
            Timer2.Enabled = False
        End If
        ' Print polling runs only with a database open, on ticks whose seconds value is a multiple
        ' of 10, and only when Users_ACC_T_Note1 is "X". Timer1 is paused around
        ' Check_Temp_For_Printing so a slow run is not entered again by the next tick.
        If DataName <> "" And Val(Now.Second.ToString) Mod 10 = 0 And Users_ACC_T_Note1 = "X" Then
            Timer1.Enabled = False
            Check_Temp_For_Printing()
            Timer1.Enabled = True
        End If
        ' Re-enabled at the end of every tick. This also restarts the timer after the one-time
        ' opening block stopped it.
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Moves the text one pixel right per tick and wraps it back to just left of Panel1 once its
    ''' left edge reaches the panel's right edge. A 600-pixel panel and a 300-pixel label give 900
    ''' ticks per pass. The empty-text check matters because the mouse handlers restart Timer2
    ''' without checking for text.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If Label1.Text <> "" Then
            If Label1.Left >= Panel1.Width Then Label1.Left = 0 - Label1.Width
            Label1.Left += 1
        End If
    End Sub

    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With On Error Resume Next, the window opens even if a step fails: a failing statement
        ' here, or a called method that raises an error, is abandoned and the next line runs.
        On Error Resume Next
        ' With more than one monitor, Second_Screen is placed at the top-left corner of the last
        ' screen in Screen.AllScreens and shown with this form as its owner.
        If Screen.AllScreens.Length > 1 Then
            Second_Screen.Location = _
            Screen.AllScreens(UBound(Screen.AllScreens)).Bounds.Location + _
            New Point(0, 0)
            Second_Screen.Show(Me)
        End If
        ' Order matters: View_By_Lang sets xLang, the captions and LMessage, which Read_Tools and
        ' Dorrivia both read. The default database is opened later by the first Timer1 tick, which
        ' runs from the message loop after Load has returned.
        View_By_Lang()
        Read_Tools()
        DataName = ""
        GetConnection()
        Dorrivia()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Keeps the clock 30 pixels from the right edge and 120 from the bottom of the window's outer
    ''' size. A width of 1024 and a clock width of 150 give Left 844. The background is loaded from
    ''' back.jpg in the startup folder again on every size change.
    ''' </summary>
    Private Sub FrmMain_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        AnalogClock1.Left = Me.Width - AnalogClock1.Width - 30
        AnalogClock1.Top = Me.Height - AnalogClock1.Height - 120
        Me.BackgroundImage = System.Drawing.Image.FromFile _
        (IO.Path.Combine(Application.StartupPath, "back.jpg"))
    End Sub

    ''' <summary>
    ''' After the three connections are closed, End stops execution at once, without running Dispose
    ''' or pending Finally blocks. Anything that must be saved has to happen before this, as
    ''' MenuExit_Click does with Backup_Dealy.
    ''' </summary>
    Private Sub FrmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()
        End
    End Sub

    ''' <summary>
    ''' Creating a database first closes whatever is open and locks the interface. No Open_AC
    ''' follows, so the interface stays locked until a database is opened through MenuF2 or ToolF2.
    ''' </summary>
    Private Sub MenuF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF1.Click
        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()
        Dorrivia()
        DataName = ""
        ' A dialog is only hidden when it closes. It is disposed here, while its fonts are still
        ' there: left to its finalizer, it would lay itself out again for the message boxes it
        ' owns after those fonts are gone, which throws and ends the program.
        If xLang = 0 Then
            FrmNewA.ShowDialog(Me)
            FrmNewA.Dispose()
        Else
            FrmNewE.ShowDialog(Me)
            FrmNewE.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Shared by the menu item and ToolF2. DataName is cleared before the dialog and checked after
    ''' it, so only a value set during the dialog unlocks the interface through Open_AC.
    ''' </summary>
    Private Sub MenuF2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF2.Click, ToolF2.Click
        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()
        Dorrivia()
        DataName = ""
        If xLang = 0 Then
            FrmOpenA.ShowDialog(Me)
        Else
            FrmOpenE.ShowDialog(Me)
        End If
        If DataName <> "" Then Open_AC()
    End Sub

    ''' <summary>
    ''' Closing leaves all three connections shut, the interface locked and DataName empty. Timer1
    ''' then skips the alert rebuild and print polling, since both check DataName.
    ''' </summary>
    Private Sub MenuF3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF3.Click
        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()
        Dorrivia()
        DataName = ""
    End Sub

    ''' <summary>
    ''' Expects dbTemp to be open on Temp.mdb, as MenuF4_Click arranges. Each row of the Temp table
    ''' names, in its Number column, a table to drop. Then every file in the Temp folder is deleted
    ''' except Temp.mdb and Temp.ldb. Errors are skipped one statement at a time, so a missing table
    ''' or a locked file does not stop the rest.
    ''' </summary>
    Private Sub Delete_Temp_Tables()
        On Error Resume Next
        Dim Rec As New ADODB.Recordset
        Open_Rec(dbTemp, Rec, "Select * From [Temp]")
        While Not Rec.EOF
            dbTemp.Execute("Drop table [" & Rec("Number").Value & "]")
            Rec.MoveNext()
        End While
        Rec.Close()
        '----------------------------------------------------------
        Dim TempsDir As New DirectoryInfo(Application.StartupPath + "\Temp\")
        Dim TempsFiles As FileInfo() = TempsDir.GetFiles()
        For Each _tempFile As FileInfo In TempsFiles
            ' Temp.ldb is Jet's lock file and exists while Temp.mdb is open. Temp.mdb itself is
            ' kept because the caller still runs commands on it and compacts it afterwards.
            If _tempFile.Name <> "Temp.mdb" And _tempFile.Name <> "Temp.ldb" Then
                IO.File.Delete(Application.StartupPath + "\Temp\" & _tempFile.Name)
            End If
        Next
    End Sub

#Region " Menu Left "
#Region " File "
    '' Compact Databases F4
    Private Sub MenuF4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF4.Click, AnalogClock1.Click
        ' Empties the working tables of Report\Report.mdb and Temp\Temp.mdb. It then compacts the
        ' open database when that is an Access file, and finally compacts Report.mdb and Temp.mdb.
        ' Close_Net is called before the confirmation, so it runs even when the user answers No.
        Dim xName
        Dim MyResult1 As DialogResult
        With Me

            If DataName = "" Then Exit Sub
            Close_Net()

            MyResult1 = MsgBox(LMessage(2), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle)
            If MyResult1 <> MsgBoxResult.Yes Then Exit Sub


            ' Any exception inside the Try skips the remaining steps and shows its message; the
            ' cursor is restored in either case.
            Cursor = Cursors.WaitCursor
            Try
                ''*********************************** Report ********************************
                If dbTemp.State = ObjectStateEnum.adStateOpen Then dbTemp.Close()
                ' dbTemp is closed first if open, since it may still point at another file.
                ' Reopening it on Report.mdb makes the deletes below apply there. Only rows are
                ' removed; the table definitions remain.
                dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                             "\Report\Report.mdb")
                dbTemp.Execute("Delete * From [ACC_A]")
                dbTemp.Execute("Delete * From [ACC_B]")
                dbTemp.Execute("Delete * From [ACC_D]")
                dbTemp.Execute("Delete * From [ACC_E]")
                dbTemp.Execute("Delete * From [ACC_K]")
                dbTemp.Execute("Delete * From [ACC_S]")
                dbTemp.Execute("Delete * From [ACC_T]")
                dbTemp.Execute("Delete * From [CardB1]")
                dbTemp.Execute("Delete * From [CardB2]")
                dbTemp.Execute("Delete * From [Constants]")
                dbTemp.Execute("Delete * From [Emp_A]")
                dbTemp.Execute("Delete * From [Emp_B]")
                dbTemp.Execute("Delete * From [Emp_C]")
                dbTemp.Execute("Delete * From [Employee]")
                dbTemp.Execute("Delete * From [FrmAN2]")
                dbTemp.Execute("Delete * From [FrmIN24]")
                dbTemp.Execute("Delete * From [Phones]")
                dbTemp.Execute("Delete * From [Save]")
                dbTemp.Execute("Delete * From [Stock_A]")
                dbTemp.Execute("Delete * From [Stock_C]")
                dbTemp.Execute("Delete * From [Stock_F]")
                dbTemp.Execute("Delete * From [Stock_G]")
                dbTemp.Execute("Delete * From [Stock_J]")
                dbTemp.Execute("Delete * From [Stock_L]")
                dbTemp.Execute("Delete * From [Stock_M]")
                dbTemp.Execute("Delete * From [Temp]")

                ''*********************************** Temp ********************************
                If dbTemp.State = ObjectStateEnum.adStateOpen Then dbTemp.Close()
                ' Reopened on Temp.mdb for Delete_Temp_Tables and the two deletes, then closed,
                ' because Jet needs the file free before JRO can compact it.
                dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                             "\Temp\Temp.mdb")
                Delete_Temp_Tables()

                dbTemp.Execute("Delete * From [Save]")
                dbTemp.Execute("Delete * From [Temp]")
                dbTemp.Close()

                '*********************************** compact  DB ********************************

                xName = CreateObject("JRO.JetEngine")

                ' The JRO.JetEngine object is created late-bound through COM. Only an Access
                ' database (DatabaseType 1) is compacted here; for SQL Server and MySQL, only the
                ' two local files are compacted.
                If DatabaseType = 1 Then
                    ' The connection is closed first so Jet can open the database file exclusively
                    ' for compaction.
                    AccessConnection.Close()

                    ' CompactDatabase refuses a target file that already exists, so a leftover
                    ' Compact_db1.mdb is removed first. The two later compactions follow the same
                    ' rule.
                    If System.IO.File.Exists(Application.StartupPath & "\Compact_db1.mdb") Then
                        System.IO.File.Delete(Application.StartupPath & "\Compact_db1.mdb")
                    End If

                    xName.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName, _
                                        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                                         "\Compact_db1.mdb")

                    ' DataName is wrapped in a connection string only to read back its Data
                    ' Source, which is the file path to delete. Between this delete and the next
                    ' compaction, the only copy of the data is Compact_db1.mdb in the startup
                    ' folder.
                    System.IO.File.Delete(New OleDbConnection("Data Source=" & DataName).DataSource)

                    ' Compacting back onto the original path recreates the database file where
                    ' DataName expects it.
                    xName.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                                            "\Compact_db1.mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName)


                    System.IO.File.Delete(Application.StartupPath & "\Compact_db1.mdb")

                    ' Reconnects to the compacted file through GeneralConnection, so the session
                    ' continues with the same DataName.
                    GeneralConnection(DataName, False)
                End If

                If System.IO.File.Exists(Application.StartupPath & "\Report\Compact_db1.mdb") Then
                    System.IO.File.Delete(Application.StartupPath & "\Report\Compact_db1.mdb")
                End If

                xName.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                                        "\Report\Report.mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                                         Application.StartupPath & "\Report\Compact_db1.mdb")

                ' Report.mdb and Temp.mdb are replaced by their compacted copies through a delete
                ' and a rename, not a second compaction.
                System.IO.File.Delete(Application.StartupPath & "\Report\Report.mdb")
                My.Computer.FileSystem.RenameFile(Application.StartupPath & "\Report\Compact_db1.mdb", "Report.mdb")

                If System.IO.File.Exists(Application.StartupPath & "\Temp\Compact_db1.mdb") Then
                    System.IO.File.Delete(Application.StartupPath & "\Temp\Compact_db1.mdb")
                End If

                xName.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                                        "\Temp\Temp.mdb", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
                                         Application.StartupPath & "\Temp\Compact_db1.mdb")

                System.IO.File.Delete(Application.StartupPath & "\Temp\Temp.mdb")
                My.Computer.FileSystem.RenameFile(Application.StartupPath & "\Temp\Compact_db1.mdb", "Temp.mdb")

            Catch Ex As Exception
                MessageBox.Show(Ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Cursor = Cursors.Default
        End With
    End Sub
    '' Import F5
    Private Sub MenuF5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF5.Click
        ' Opens FrmImp1 in both languages; there is no Arabic/English pair for this item.
        FrmImp1.ShowDialog(Me)
    End Sub
    '' BackUp Access F6
    Private Sub MenuF6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF6.Click
        ' Delegates to BackUp_Database_Access. The item is enabled only by UnMajeda, so a database
        ' is open when this runs.
        BackUp_Database_Access()
    End Sub
    ''  Import Excel Accounts F7
    Private Sub MenuF7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF7.Click
        ' MenuF7 and MenuF9 are visible only after UnMajeda grants Users_CheckL(0).
        If xLang = 0 Then
            FrmImpA2.ShowDialog(Me)
        Else
            FrmImpE2.ShowDialog(Me)
        End If
    End Sub
    '' Backup DataBase SQLite F8
    Private Sub MenuF8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF8.Click
        BackUp_Database_SQLite()
    End Sub
    '' Export Excel Accounts F9
    Private Sub MenuF9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF9.Click
        If xLang = 0 Then
            FrmExpA1.ShowDialog(Me)
        Else
            FrmExpE1.ShowDialog(Me)
        End If
    End Sub
    '' Exit
    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click, ToolExit.Click
        ' Backup_Dealy runs only when a database is open and the user confirms. Close then reaches
        ' FrmMain_FormClosing, which ends the program.
        If MsgBox(LMessage(3), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            If DataName <> "" Then
                Backup_Dealy()
            End If
            Close()
        End If
    End Sub
#End Region
#Region " Data " '*** A ***
    '' Accounts
    Private Sub MenuA1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuA1.Click
        ' Users_CheckL(8) chooses between FrmAAA1/FrmAAE1 and FrmANA1/FrmANE1. Before the second
        ' pair is shown, T_NumRec is set to 0, tCodeR is emptied and New_Edit(0) is set from
        ' Users_CheckL(2). In these handlers, Users_Check(10) picks modeless Show over ShowDialog,
        ' with this form as owner either way.
        If xLang = 0 Then
            If Users_CheckL(8) Then
                Dim FrmX As New FrmAAA1
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmANA1
                T_NumRec = 0

                tCodeR = ""
                New_Edit(0) = Users_CheckL(2)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        Else
            If Users_CheckL(8) Then
                Dim FrmX As New FrmAAE1
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmANE1
                T_NumRec = 0

                tCodeR = ""
                New_Edit(0) = Users_CheckL(2)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        End If
    End Sub
    '' Employees
    Private Sub MenuA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA5.Click
        ' Same pattern as MenuA1_Click with the A5 forms, but the New_Edit slot is 1, so this list
        ' keeps its own flag.
        If xLang = 0 Then
            If Users_CheckL(8) Then
                Dim FrmX As New FrmAAA5
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmANA5
                T_NumRec = 0

                tCodeR = ""
                New_Edit(1) = Users_CheckL(2)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        Else
            If Users_CheckL(8) Then
                Dim FrmX As New FrmAAE5
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmANE5
                T_NumRec = 0

                tCodeR = ""
                New_Edit(1) = Users_CheckL(2)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        End If
    End Sub
#End Region
#Region " Data " '*** B ***
    '' Stocks
    Private Sub MenuB1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB1.Click
        ' Same pattern with Users_CheckL(20) and Users_CheckL(12). Here tGroup is cleared instead
        ' of tCodeR, and New_Edit(3) is this list's slot.
        If xLang = 0 Then
            If Users_CheckL(20) Then
                Dim FrmX As New FrmBAA1
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmBNA1
                T_NumRec = 0

                tGroup = ""
                New_Edit(3) = Users_CheckL(12)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        Else
            If Users_CheckL(20) Then
                Dim FrmX As New FrmBAE1
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmBNE1
                T_NumRec = 0

                tGroup = ""
                New_Edit(3) = Users_CheckL(12)
                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        End If
    End Sub
#End Region
#Region " Data " '*** C *** Sales
    ''Categorize
    Private Sub MenuC1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC1.Click
        ' FrmDORLEZO1 and FrmCNE1 are used as default instances and shown modally, so closing them
        ' only hides them and the same instance is reused next time.
        If xLang = 0 Then
            FrmDORLEZO1.ShowDialog(Me)
        Else
            FrmCNE1.ShowDialog(Me)
        End If
    End Sub
    ''Reason Item
    Private Sub MenuC2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC2.Click
        If xLang = 0 Then
            FrmDORLEZO2.ShowDialog(Me)
        Else
            FrmCNE2.ShowDialog(Me)
        End If
        ' MenuC2 is enabled only by UnMajeda, so a database is open here. Running the
        ' lock-and-unlock pair reapplies every Users_CheckL and Users_Check result at once, so any
        ' change the dialog made to them takes effect immediately.
        Call Majeda()
        Call UnMajeda()
    End Sub
    ''Reason Sanf
    Private Sub MenuC3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC3.Click
        If xLang = 0 Then
            FrmCAA3.ShowDialog(Me)
        Else
            FrmCAE3.ShowDialog(Me)
        End If
    End Sub
    ''Reason Slaq
    Private Sub MenuC4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC4.Click
        If xLang = 0 Then
            FrmCAA4.ShowDialog(Me)
        Else
            FrmCAE4.ShowDialog(Me)
        End If
    End Sub
    ''Accounts T
    Private Sub MenuC5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC5.Click
        If xLang = 0 Then
            FrmCAA5.ShowDialog(Me)
        Else
            FrmCAE5.ShowDialog(Me)
        End If
    End Sub
    ''Converted Add
    Private Sub MenuC7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuC7.Click
        If xLang = 0 Then
            FrmCAA7.ShowDialog(Me)
        Else
            FrmCAE7.ShowDialog(Me)
        End If
    End Sub
#End Region
#Region " Data " '*** I ***
    ''  Quick Sales
    Private Sub MenuI1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolI1.Click, MenuI1.Click
        ' The Arabic branch passes Users_Kind unchanged and labels the sale with the same text as
        ' POSMenu's Arabic caption. The English branch passes To_English(Users_Kind) and "POS
        ' Cash". Both set T_NumRec to 0 and New_Edit(18) to True before the form is shown.
        If xLang = 0 Then
            Dim FrmX As New FrmQUABELIX1

            T_NumRec = 0
            tNoInv = "نقاط البيع"
            tTPay = Users_Kind
            New_Edit(18) = True

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmSNE1
            New_Edit(18) = True
            tTPay = To_English(Users_Kind)
            T_NumRec = 0
            tNoInv = "POS Cash"

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Quick sales Dashones
    Private Sub MenuI2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuI2.Click, ToolI2.Click

        ' Same settings as MenuI1_Click, so all three sale screens share the New_Edit(18) flag and
        ' the same tNoInv text.
        If xLang = 0 Then
            Dim FrmX As New FrmQUABELIX2

            T_NumRec = 0
            tNoInv = "نقاط البيع"
            tTPay = Users_Kind
            New_Edit(18) = True

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmSNE2
            New_Edit(18) = True
            tTPay = To_English(Users_Kind)
            T_NumRec = 0
            tNoInv = "POS Cash"

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Quick sales Election
    Private Sub MenuI3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuI3.Click, ToolI3.Click
        ' Only the form class differs from the other two sale handlers.
        If xLang = 0 Then
            Dim FrmX As New FrmQUABELIX3

            T_NumRec = 0
            tNoInv = "نقاط البيع"
            tTPay = Users_Kind
            New_Edit(18) = True

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmSNE3
            New_Edit(18) = True
            tTPay = To_English(Users_Kind)
            T_NumRec = 0
            tNoInv = "POS Cash"

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
#End Region
#Region " Data " '*** S ***
    ''  Buy
    Private Sub MenuS11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS11.Click
        ' FoFo tells FrmIAA1 or FrmIAE1 which menu opened it: 1, 2 and 3 come from MenuS11 to
        ' MenuS13, and 0 from MenuS14_Click.
        FoFo = 1
        If xLang = 0 Then
            Dim FrmX As New FrmIAA1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Sold
    Private Sub MenuS12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS12.Click
        FoFo = 2
        If xLang = 0 Then
            Dim FrmX As New FrmIAA1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Enter Repers
    Private Sub MenuS13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS13.Click
        FoFo = 3
        If xLang = 0 Then
            Dim FrmX As New FrmIAA1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE1

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Work Permit
    Private Sub MenuS14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS14.Click, ToolS1.Click
        ' Shared with ToolS1, which can be visible while ReportsMenu is hidden. With
        ' Users_Check(15) false, the click opens FrmIAA23 or FrmIAE23 instead.
        If Users_Check(15) = True Then
            FoFo = 0
            If xLang = 0 Then
                Dim FrmX As New FrmIAA1

                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmIAE1

                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        Else
            If xLang = 0 Then
                Dim FrmX As New FrmIAA23

                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            Else
                Dim FrmX As New FrmIAE23

                If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
            End If
        End If
    End Sub
    ''  Declaredds Sales
    Private Sub MenuS21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS21.Click
        If xLang = 0 Then
            Dim FrmX As New FrmIAA21

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE21

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
    ''  Declaredds Pay
    Private Sub MenuS22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS22.Click
        If xLang = 0 Then
            Dim FrmX As New FrmIAA22

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        Else
            Dim FrmX As New FrmIAE22

            If Users_Check(10) Then FrmX.Show(Me) Else FrmX.ShowDialog(Me)
        End If
    End Sub
#End Region
#End Region

#Region "Read Menu Click Event"

    ''' <summary>
    ''' The four globals are cleared in both branches before the form opens, so this form starts
    ''' with them empty whatever an earlier form left in them.
    ''' </summary>
    Private Sub MenuS24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS24.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA24
            If Users_Check(10) Then
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                FrmNew.Show(Me)
            Else
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                FrmNew.ShowDialog(Me)
            End If
        Else
            Dim FrmNew As New FrmIAE24
            If Users_Check(10) Then
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                FrmNew.Show(Me)
            Else
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                FrmNew.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only tGroup is cleared before this form opens.
    ''' </summary>
    Private Sub MenuS25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS25.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA25
            If Users_Check(10) Then
                tGroup = ""
                FrmNew.Show(Me)
            Else
                tGroup = ""
                FrmNew.ShowDialog(Me)
            End If
        Else
            Dim FrmNew As New FrmIAE25
            If Users_Check(10) Then
                tGroup = ""
                FrmNew.Show(Me)
            Else
                tGroup = ""
                FrmNew.ShowDialog(Me)
            End If
        End If
    End Sub
    Private Sub MenuS27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS27.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA27
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE27
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuS28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS28.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA28
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE28
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Shared with ToolS31. ToolS31 to ToolS33 are enabled by the same Users_CheckL(165) call as
    ''' MenuS3.
    ''' </summary>
    Private Sub MenuS31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolS31.Click, MenuS31.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA31
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE31
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuS32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolS32.Click, MenuS32.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA32
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE32
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Also reached from ToolS33, which is hidden when Users_Check(6) is true or no database is
    ''' open.
    ''' </summary>
    Private Sub MenuS33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolS33.Click, MenuS33.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA33
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE33
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuS34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS34.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA34
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE34
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub

    Private Sub MenuS4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuS4.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmIAA4
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmIAE4
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuZ1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZ1.Click
        ' Starts the Windows calculator and returns without waiting for it. It stays available
        ' with no database open because Dorrivia never touches MenuZ1.
        Shell("Calc.exe")
    End Sub
    Private Sub MenuZ2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZ2.Click
        If xLang = 0 Then FrmStrA.ShowDialog(Me) Else FrmStrE.ShowDialog(Me)
    End Sub
    Private Sub MenuZ3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZ3.Click
        FrmAbout.ShowDialog(Me)
    End Sub
    Private Sub MenuZ4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZ4.Click
        If xLang = 0 Then
            Dim FrmNew As New FrmZAA4
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        Else
            Dim FrmNew As New FrmZAE4
            If Users_Check(10) Then FrmNew.Show(Me) Else FrmNew.ShowDialog(Me)
        End If
    End Sub
    Private Sub MenuZZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZZ.Click
        ' Users_ACC_T_NumDoc1 selects how the cash drawer is opened. "Printer" goes through
        ' OpenCashdrawer; any other non-empty value is used as a serial port name such as COM1; an
        ' empty value does nothing.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                ' The port uses SerialPort's default line settings (9600 baud, 8 data bits, no
                ' parity, one stop bit) and receives the single character "o". Any failure, such
                ' as a busy or missing port, is swallowed and the user sees no message.
                Dim CasDra As New IO.Ports.SerialPort
                CasDra.PortName = Users_ACC_T_NumDoc1
                CasDra.Open()
                CasDra.Write("o")
                CasDra.Close()
                CasDra.Dispose()
            Catch ex As Exception
            End Try
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Works only with a database open and opens the alert editor for the current language. Setting
    ''' Panel_Open makes the next Timer1 tick reload the Panel table, so edits show without waiting
    ''' for the next day.
    ''' </summary>
    Private Sub Panel1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDoubleClick, Label1.MouseDoubleClick
        If DataName = "" Then Exit Sub
        If xLang = 0 Then
            Dim FrmNew As New FrmPanelA
            FrmNew.ShowDialog(Me)
            Panel_Open = True
        Else
            Dim FrmNew As New FrmPanelE
            FrmNew.ShowDialog(Me)
            Panel_Open = True
        End If
    End Sub
    Private Sub Panel1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseEnter
        ' Hovering over the panel or the label pauses the scroll so the text can be read; leaving
        ' resumes it.
        Timer2.Stop()
    End Sub
    Private Sub Panel1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseLeave
        Timer2.Start()
    End Sub
    Private Sub Label1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.MouseEnter
        Timer2.Stop()
    End Sub
    Private Sub Label1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.MouseLeave
        Timer2.Start()
    End Sub
    ''' <summary>
    ''' Flips Lang in ConnectionToServer between 0 and 1, then rereads it through View_By_Lang so
    ''' xLang follows the stored value. Read_Tools then reapplies widths and captions for the new
    ''' language. The title is rebuilt here because View_By_Lang never sets it.
    ''' </summary>
    Private Sub xLangMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xLangMenu.Click
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        If xLang = 0 Then
            Cmd.CommandText = "Update [ConnectionToServer] Set [Lang] = 1"
        Else
            Cmd.CommandText = "Update [ConnectionToServer] Set [Lang] = 0"
        End If
        Cmd.Connection = Cn
        Cmd.ExecuteNonQuery()
        Cn.Close()
        View_By_Lang()
        Read_Tools()
        If DataName = "" Then
            Text = LMessage(0)
        Else
            Text = LMessage(0) & " < " & Users_UserName & " > - " & NameData
        End If
    End Sub
    ''' <summary>
    ''' After the toolbar settings dialog closes, Read_Tools reloads the Tools table so new widths
    ''' and captions appear at once. This dialog is shown without an owner, unlike most dialogs
    ''' here.
    ''' </summary>
    Private Sub ToolStrip1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseDoubleClick
        If xLang = 0 Then
            FrmFixed1.ShowDialog()
        Else
            FrmFixed2.ShowDialog()
        End If
        Read_Tools()
    End Sub

End Class
