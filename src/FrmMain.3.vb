Imports System.Data.OleDb
Imports MySQLBackup
Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms.ListViewItem
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Management

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region " Sup / Unknow "
    ''' <summary>
    ''' Sets each menu item and toolbar button from the current user's permission checks, then shows
    ''' the open database and the signed-in user in the status bar and title. It has to run again
    ''' whenever the user or the database changes.
    ''' </summary>
    Private Sub UnMajeda()
        ' Users_CheckL(169) controls MenuF1, MenuF5, MenuF6 and MenuF8 together. Changing that
        ' number changes all four.
        MenuF1.Enabled = Users_CheckL(169)
        ' MenuF2 to MenuF4 are enabled for every user, with no permission check.
        MenuF2.Enabled = True
        MenuF3.Enabled = True
        MenuF4.Enabled = True
        MenuF5.Enabled = Users_CheckL(169)
        MenuF6.Enabled = Users_CheckL(169)
        ' MenuF7 and MenuF9 are hidden rather than greyed out when the check fails, unlike the
        ' other file items.
        MenuF7.Visible = Users_CheckL(0)
        MenuF8.Enabled = Users_CheckL(169)
        MenuF9.Visible = Users_CheckL(0)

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

        ' MenuS1 and the ToolI and ToolS1 buttons use the same number as the POS menu items, so
        ' they are enabled and disabled together.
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
        ' These buttons share 165 with MenuS3 and MenuS4, keeping the toolbar in step with the
        ' sales report menus.
        ToolS31.Enabled = Users_CheckL(165)
        ToolS32.Enabled = Users_CheckL(165)
        ToolS33.Enabled = Users_CheckL(165)

        ' Visible is decided by Users_Check, while Enabled was set above by Users_CheckL. A button
        ' can therefore be shown but disabled, or hidden whatever its Enabled state.
        ToolS1.Visible = Not Users_Check(6)
        ToolS33.Visible = Not Users_Check(6)

        CardsMenu.Visible = Not Users_Check(6)

        ' Hiding the whole menu also hides MenuS1 to MenuS4, whatever Enabled values they were
        ' given above.
        ReportsMenu.Visible = Users_Check(15)

        ' This separator uses the same check as MenuF7 and MenuF9, so it disappears together with
        ' the two items it sets apart.
        ToolStripMenuItem2.Visible = Users_CheckL(0)

        ' Only the values 0, 1 and 2 are handled; any other DatabaseType leaves SP1 and SP7
        ' showing their earlier text.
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
        ' LMessage(0) is filled by View_By_Lang, so the title shows the chosen language only if
        ' that routine ran before this one.
        Me.Text = LMessage(0) & " < " & Users_UserName & " > - " & NameData
    End Sub
    Private Sub Open_AC()
        ' On Error Resume Next makes any error raised inside UnMajeda skip to the next statement,
        ' so Panel_Open still becomes True even if a permission check or status label update fails
        ' partway.
        On Error Resume Next
        ' With an empty DataName nothing is touched, and Panel_Open keeps whatever value it had
        ' before.
        If DataName <> "" Then
            UnMajeda()
            Panel_Open = True
        End If

    End Sub
    ''' <summary>
    ''' Reads the language choice from the first row of ConnectionToServer in DataBase.Mdb in the
    ''' startup folder. It then relabels the menus and refills LMessage to match.
    ''' </summary>
    Private Sub View_By_Lang()
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.CommandText = "Select * From [ConnectionToServer]"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        DR.Read()
        ' Only the first row is used. Lang 0 selects Arabic and any other value selects English.
        xLang = DR("Lang")
        DR.Close()
        Cn.Close()

        If xLang = 0 Then 'Arabic
            ' Arabic mirrors the whole form layout. English sets it back to left-to-right, so
            ' switching language in either direction restores the layout.
            Me.RightToLeft = Windows.Forms.RightToLeft.Yes
            FilesMenu.Text = "الملفات"
            MenuF1.Text = "إنشاء ملف قاعدة البيانات"
            MenuF2.Text = "فتح ملف قاعدة البيانات"
            MenuF3.Text = "إغلاق ملف قاعدة البيانات"
            MenuF4.Text = "صيانة ملف قاعدة البيانات"
            ' In menu text a single & marks the access key, so && is needed to show a literal
            ' ampersand.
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
            ' The language item shows the name of the other language, the one a click would switch
            ' to.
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

        ' Both branches fill indexes 0 to 40 with the same meaning at each index. Text is looked
        ' up by index, as the title does with LMessage(0), so a new message needs the same index
        ' in both lists.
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
            ' Index 31 repeats the text of index 25 in both languages. Each index is still its own
            ' slot, so the two can be changed separately.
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
    ''' Each separator follows the Visible state of the button after it, so a separator is never
    ''' left standing next to a hidden button. ToolStripItem.Visible also reads False while the
    ''' strip itself is not displayed. Call this after the buttons' visibility is set and the form
    ''' is shown, or every separator will hide.
    ''' </summary>
    Private Sub ToolsSeparatorVisible()
        ToolStripSeparator1.Visible = ToolF2.Visible
        ToolStripSeparator2.Visible = ToolI1.Visible
        ToolStripSeparator3.Visible = ToolI2.Visible
        ToolStripSeparator4.Visible = ToolI3.Visible
        ' Separator 5 sits before the group of four S buttons, so it stays shown while any one of
        ' them is shown.
        ToolStripSeparator5.Visible = ToolS1.Visible Or ToolS31.Visible Or ToolS32.Visible Or ToolS33.Visible
    End Sub
#End Region

End Class
