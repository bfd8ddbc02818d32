Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

''' <summary>
''' Creates a company database for FrmNewA and FrmNewE: the database itself on the engine in
''' DatabaseType, its tables (Create_Tables_Data), the rows a new company needs before anyone can
''' sign in and work in it, and its row in the Files table of DataBase.Mdb. Values go in as
''' parameters.
''' </summary>
Module MdlNewDatabase

    ''' <summary>
    ''' SName is the display name (Files.DataName) and SFile the database name (Files.FileName):
    ''' the server database, or for Access the file name under \Data with the extension .DAT.
    ''' Returns False, and creates nothing, when that database already exists. The connections are
    ''' closed again and DataName is emptied at the end, so the new database is opened the usual way.
    ''' </summary>
    Public Function New_Database(ByVal SName As String, ByVal SFile As String, ByVal SUserName As String, ByVal SPassWord As String) As Boolean
        Dim Ext As Boolean = False

        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()

        ' The name is kept in upper case, the way FrmOpenA/FrmOpenE store and open it.
        If DatabaseType = 1 Then
            DataName = UCase(Application.StartupPath & "\Data\" & SFile & ".DAT")
        Else
            DataName = UCase(SFile)
        End If

        If DatabaseType = 0 Then
            Dim Con As New SqlConnection(SrvrConnectionString)
            Con.Open()
            GSQLCmd = New SqlCommand("SELECT [name] FROM sys.databases Where [name] = @Name", Con)
            GSQLCmd.Parameters.AddWithValue("@Name", DataName)
            GDR = GSQLCmd.ExecuteReader
            Ext = GDR.HasRows
            GDR.Close()
            If Ext = False Then
                GSQLCmd = New SqlCommand("CREATE DATABASE [" & DataName & "]", Con)
                GSQLCmd.ExecuteNonQuery()
            End If
            Con.Close()
        ElseIf DatabaseType = 1 Then
            Ext = System.IO.File.Exists(New OleDbConnection("Data Source=" & DataName).DataSource)
            If Ext = False Then
                ' A new Access database is a compacted copy of the empty template Backup.dat, which
                ' already holds every table.
                System.IO.Directory.CreateDirectory(Application.StartupPath & "\Data")
                Dim xCompact As Object = CreateObject("JRO.JetEngine")
                xCompact.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Backup.dat", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName)
            End If
        ElseIf DatabaseType = 2 Then
            Dim Con As New MySqlConnection(SrvrConnectionString)
            Con.Open()
            MySQLCmd = New MySqlCommand("SELECT SCHEMA_NAME FROM information_schema.SCHEMATA Where SCHEMA_NAME = @Name", Con)
            MySQLCmd.Parameters.AddWithValue("@Name", DataName)
            MyDR = MySQLCmd.ExecuteReader
            Ext = MyDR.HasRows
            MyDR.Close()
            If Ext = False Then
                MySQLCmd = New MySqlCommand("CREATE DATABASE `" & DataName & "` CHARACTER SET utf8mb4", Con)
                MySQLCmd.ExecuteNonQuery()
            End If
            Con.Close()
        End If

        If Ext = True Then
            DataName = ""
            Return False
        End If

        ' The server databases are still empty, so the connection is opened here directly (the
        ' way FrmExpA1 does) and the tables are built; the Access copy has its tables already.
        If DatabaseType = 0 Then
            GSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & DataName & ";"
            GSQLConnection.Open()
            Create_Tables_Data()
        ElseIf DatabaseType = 1 Then
            GeneralConnection(DataName, True)
        ElseIf DatabaseType = 2 Then
            MySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & DataName & ";"
            MySQLConnection.Open()
            Create_Tables_Data()
        End If

        New_Database_Data(SUserName, SPassWord)

        ' The new database is listed in DataBase.Mdb for the engine it was made on.
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.Connection = Cn
        Cmd.Parameters.Clear()
        Cmd.CommandText = "INSERT INTO [Files] ([DataName], [FileName], [Type], [SType]) VALUES (?, ?, ?, ?)"
        Cmd.Parameters.AddWithValue("?", SName)
        Cmd.Parameters.AddWithValue("?", DataName)
        Cmd.Parameters.AddWithValue("?", False)
        Cmd.Parameters.AddWithValue("?", DatabaseType)
        Cmd.ExecuteNonQuery()
        Cmd.Parameters.Clear()
        CLose_DataBaseAccess(Cn)

        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()
        DataName = ""
        Return True
    End Function

    ''' <summary>
    ''' Fills the freshly made tables with the rows the program reads before anything else writes
    ''' them. The tables are empty, so each first row gets Number 1, and the user's Users,
    ''' Constants, Others and Emp_Users rows share that Number the way FrmCNE2 makes them.
    ''' </summary>
    Private Sub New_Database_Data(ByVal SUserName As String, ByVal SPassWord As String)
        Dim I As Integer
        Dim SFields As String
        Dim SValues As New List(Of Object)
        Dim SMoney As String, SRMoney As String, SPrinter As String

        ' The first user owns the database and holds every right.
        SFields = "UserName, PassWord, Net, Code"
        SValues.Add(SUserName) : SValues.Add(Pass_Hash(SPassWord)) : SValues.Add(False) : SValues.Add(True)
        For I = 1 To 169
            SFields = SFields & ", U" & I
            SValues.Add(True)
        Next
        New_Insert("Users", SFields, SValues.ToArray)

        ' The base currency, Number 1, which FrmCAA4/FrmCAE4 never delete.
        If xLang = 0 Then SMoney = "دولار" Else SMoney = "Dollar"
        SRMoney = "$"
        New_Insert("ACC_Y", "Money, RMoney, PMoney, SolM, SolN, SolO, UserName, LastDate", _
                   New Object() {SMoney, SRMoney, "", 1, 1, 2, SUserName, Now.Date})

        ' The user's options: the "Enable ..." ones of the POS are on (cancel and change after print,
        ' payment buttons, combine tables, bill printer), every other option is off. Kind, SalePrice
        ' and PurPrice hold the Arabic names, as FrmCNE1 stores them.
        SFields = "" : SValues.Clear()
        For I = 0 To 39
            SFields = SFields & "Check" & I & ", "
            SValues.Add(I = 17 Or I = 20 Or I = 24 Or I = 30 Or I = 34)
        Next
        SFields = SFields & "Stock, SGroup, Kind, Money, SalePrice, SalePriceE, PurPrice, Code1, Name1, Code3, Name3, " & _
                  "Code13, Name13, NumCode1, NumCode2, NumCode3, NumCode13, UserName, Title1, Title2, Title3, Digits"
        SValues.AddRange(New Object() {"", "", "وردية 1", SMoney, "مبيع طاولة", SMoney, "آخر سعر", "", "", "", "", _
                                       "", "", 0, 0, 0, 0, STitle, "", "", "", 2})
        New_Insert("Constants", SFields, SValues.ToArray)

        ' Printers 1 to 3 start as the machine's default printer.
        SPrinter = New System.Drawing.Printing.PrinterSettings().PrinterName
        New_Insert("Others", "Text01, Text02, Text03, Text04, Text05, Text06", _
                   New Object() {SPrinter, SPrinter, SPrinter, "", "", ""})

        ' POS rights of the user: the "Enable ..." items of the constants screen (81 to 85, 87, 90
        ' to 92) are on, the behaviour options are off.
        SFields = "" : SValues.Clear()
        For I = 1 To 100
            If I > 1 Then SFields = SFields & ", "
            SFields = SFields & "U" & I
            SValues.Add((I >= 81 And I <= 85) Or I = 87 Or (I >= 90 And I <= 92))
        Next
        New_Insert("Emp_Users", SFields, SValues.ToArray)

        ' The settings rows 1 to 25 that FrmCNE1/FrmDORLEZO1 update and Read_ACC_T reads
        ' (Number, Num, NumK, NumDoc, Amount, Note). Row 2 Amount is one receipt copy, row 7 Num a
        ' rounding step of 1, rows 17 and 18 the size of the POS group and item buttons, row 23
        ' the pole line width and currency, row 25 its baud rate. Everything else is empty or 0.
        For I = 1 To 25
            Select Case I
                Case 2
                    New_Insert("ACC_T", "Number, Num, NumK, NumDoc, Amount, Note", New Object() {I, 0, 0, "", 1, ""})
                Case 7
                    New_Insert("ACC_T", "Number, Num, NumK, NumDoc, Amount, Note", New Object() {I, 1, 0, "", 0, ""})
                Case 17
                    New_Insert("ACC_T", "Number, Num, NumK, NumDoc, Amount, Note", New Object() {I, 10, 0, "100", 0, "60"})
                Case 18
                    New_Insert("ACC_T", "Number, Num, NumK, NumDoc, Amount, Note", New Object() {I, 10, 0, "100", 0, "80"})
                Case 23
                    New_Insert("ACC_T", "Number, Num, NumK, NumDoc, Amount, Note", New Object() {I, 20, 0, SRMoney, 0, ""})
                Case 25
                    New_Insert("ACC_T", "Number, Num, NumK, NumDoc, Amount, Note", New Object() {I, 0, 0, "9600", 0, ""})
                Case Else
                    New_Insert("ACC_T", "Number, Num, NumK, NumDoc, Amount, Note", New Object() {I, 0, 0, "", 0, ""})
            End Select
        Next

        New_List_Data()
    End Sub

    ''' <summary>
    ''' The column layouts that Module1.Read_Records reads for the list screens: one [List] row per
    ''' grid column, Table_Number = the screen number (Arabic 1..47, English the same + 100),
    ''' Serial_Number = the column's position, Field_Name = the column, or "expression AS Alias"
    ''' on the grouped reports, Field_Caption1/Field_Caption2/Def_Field_Caption2 = the header,
    ''' Field_Width/Def_Field_Width = the width (0 hides), Field_Type = T text, N number, D date.
    ''' Each row is "Arabic field|English field|Arabic caption|English caption|width|type".
    ''' </summary>
    Private Sub New_List_Data()
        Dim SIn, SOut, SRet As String

        ' Sales and input values of the grouped reports, from the columns of the Stock_F_G view.
        SIn = Sum_If("QtyOut = 0", "GG_Total")
        SOut = Sum_If("QtyIn = 0", "GG_Total")
        SRet = "Sum(G_SolRet)"

        ' Accounts table (FrmAAA1/FrmAAE1): column 1 must be Code and the last SSelect.
        New_List(1, New String() { _
            "Code|Code|رمز الحساب|Account Code|80|T", _
            "Name|Name|إسم الحساب|Account Name|250|T", _
            "SNoName|SNoNameE|نوعه|AC Type|55|T", _
            "Rased|Rased|الرصيد|Balance|100|N", _
            "RMoney|RMoney|العملة|Curr Code|45|T", _
            "SRased|SRasedE|نوعه|BLNC Type|40|T", _
            "Phone3|Phone3|رقم الموبايل|Mobile No.|180|T", _
            "SSelect|SSelect|#|#|20|T"})

        ' Customers table (FrmAAA5/FrmAAE5): column 1 Code, the last SSelect.
        New_List(2, New String() { _
            "Code|Code|رمز الزبون|Customer Code|80|T", _
            "Name|Name|إسم الزبون|Customer Name|250|T", _
            "SNoName|SNoNameE|نوعه|Type|55|T", _
            "Rased|Rased|الرصيد|Balance|100|N", _
            "RMoney|RMoney|العملة|Curr Code|45|T", _
            "SRased|SRasedE|نوعه|BLNC Type|40|T", _
            "Phone3|Phone3|رقم الموبايل|Mobile No.|180|T", _
            "KindR|KindR|نسبة الحسم|Discount %|70|T", _
            "SSelect|SSelect|#|#|20|T"})

        ' Products table (FrmBAA1/FrmBAE1): column 1 Code, the last SSelect; Price1 is the sale
        ' price chosen on the screen.
        New_List(3, New String() { _
            "Code|Code|رمز المادة|Product Code|80|T", _
            "NameA|NameA|إسم المادة|Product Name|240|T", _
            "SGroup|SGroup|المجموعة|Group|120|T", _
            "NameE|NameE|إسم المادة الثاني|Second Product Name|240|T", _
            "Type1|Type1|الوحدة|Unit|60|T", _
            "NumNow1|NumNow1|الكمية المتبقية|Qty Now|80|N", _
            "Price1|Price1|السعر|Price|80|N", _
            "NoPec|NoPecE|النوع|Type|60|T", _
            "SSelect|SSelect|#|#|20|T"})

        ' POS invoices table (FrmIAA1/FrmIAE1) on Stock_F.
        New_List(24, New String() { _
            "Date|Date|التاريخ|Date|90|D", _
            "NumInv|NumInv|رقم الفاتورة|Invoice No.|90|T", _
            "PayTime|PayTime|الرقم اليومي|Daily No.|70|N", _
            "NoInv|NoInvE|نوع الفاتورة|Invoice Type|100|T", _
            "TPay|TPayE|الوردية|Shift|70|T", _
            "Name|Name|الحساب|Account|150|T", _
            "Customer|Customer|الزبون|Customer|180|T", _
            "Total|Total|الإجمالي|Total|90|N", _
            "SolH|SolH|الحسم|Discount|80|N", _
            "MVAT|MVAT|الضريبة|VAT|80|N", _
            "SolNet|SolNet|الصافي|Net|90|N", _
            "PayE|PayE|الدفع|Payment|70|T", _
            "SSend|SSendE|الحالة|Status|70|T", _
            "UserName|UserName|المستخدم|User|100|T"})

        ' Daily products statement (FrmIAA21/FrmIAE21), one line of Stock_F_G per row.
        New_List(26, New String() { _
            "Date|Date|التاريخ|Date|90|D", _
            "NumInv|NumInv|رقم الفاتورة|Invoice No.|90|T", _
            "NoInv|NoInvE|نوع الفاتورة|Invoice Type|100|T", _
            "Customer|Customer|الزبون|Customer|150|T", _
            "G_Code|G_Code|رمز المادة|Product Code|80|T", _
            "G_Name|G_Name|إسم المادة|Product Name|200|T", _
            "Type|Type|الوحدة|Unit|60|T", _
            "QtyIn|QtyIn|الإدخال|Qty In|70|N", _
            "QtyOut|QtyOut|المبيعات|Qty Out|70|N", _
            "UPrice|UPrice|السعر|Price|80|N", _
            "G_Total|G_Total|القيمة|Total|90|N", _
            "G_SolRet|G_SolRet|الربح|Profit|80|N", _
            "SGroup|SGroup|المجموعة|Group|100|T"})

        ' Daily categories statement (FrmIAA22/FrmIAE22): grouped by invoice and category, so
        ' every plain field is one of its Group By columns.
        New_List(27, New String() { _
            "Date|Date|التاريخ|Date|90|D", _
            "NumInv|NumInv|رقم الفاتورة|Invoice No.|90|T", _
            "Name|Name|الحساب|Account|150|T", _
            "Customer|Customer|الزبون|Customer|150|T", _
            "SGroup|SGroup|المجموعة|Group|120|T", _
            "SSend|SSend|الحالة|Status|60|T", _
            "Sum(QtyIn) AS SQtyIn|Sum(QtyIn) AS SQtyIn|مجموع الإدخال|Total In|80|N", _
            "Sum(QtyOut) AS SQtyOut|Sum(QtyOut) AS SQtyOut|مجموع المبيعات|Total Sales|80|N", _
            SIn & " AS TotalIn|" & SIn & " AS TotalIn|قيمة الإدخال|Input Value|90|N", _
            SOut & " AS TotalOut|" & SOut & " AS TotalOut|قيمة المبيعات|Sales Value|90|N", _
            SRet & " AS SG_SolRet|" & SRet & " AS SG_SolRet|قيمة الربح|Profit Value|90|N"})

        ' Product and category statements (FrmINA24/25, FrmINE24/25) on the scratch table of
        ' Create_Tables layout 1.
        Dim SStatement() As String = New String() { _
            "Date|Date|التاريخ|Date|90|D", _
            "NoInv|NoInv|نوع الفاتورة|Invoice Type|100|T", _
            "RecInv|RecInv|رقم الفاتورة|Invoice No.|90|T", _
            "NameA|NameA|الحساب|Account|150|T", _
            "Customer|Customer|الزبون|Customer|150|T", _
            "CodeI|CodeI|رمز المادة|Product Code|80|T", _
            "NameI|NameI|إسم المادة|Product Name|180|T", _
            "Type|Type|الوحدة|Unit|60|T", _
            "QtyIn|QtyIn|الإدخال|Qty In|70|N", _
            "QtyOut|QtyOut|المبيعات|Qty Out|70|N", _
            "UPrice|UPrice|السعر|Price|80|N", _
            "Total|Total|القيمة|Total|90|N", _
            "Rased1|Rased1|الرصيد|Balance|80|N", _
            "SolRet|SolRet|الربح|Profit|80|N"}
        New_List(29, SStatement)
        New_List(30, SStatement)

        ' Movement totals (FrmIAA27/28, FrmIAE27/28): grouped, so the plain fields are Group By
        ' columns and the rest are sums under the aliases the screens look for. Column 1 is the
        ' category and (by product) column 2 the product code.
        Dim SMove() As String = New String() { _
            "Sum(QtyIn) AS SQtyIn|Sum(QtyIn) AS SQtyIn|الكمية المدخلة|Qty In|80|N", _
            "Sum(QtyOut) AS SQtyOut|Sum(QtyOut) AS SQtyOut|الكمية المباعة|Qty Sold|80|N", _
            SIn & " AS SumIn1|" & SIn & " AS SumIn1|تكلفة الإدخال|Input Cost|90|N", _
            SOut & " - " & SRet & " AS SumIn2|" & SOut & " - " & SRet & " AS SumIn2|تكلفة المبيعات|Sales Cost|90|N", _
            SOut & " AS SumOut|" & SOut & " AS SumOut|قيمة المبيعات|Sales Value|90|N", _
            SIn & " - " & SOut & " + " & SRet & " AS SumIn3|" & SIn & " - " & SOut & " + " & SRet & " AS SumIn3|تكلفة المتبقي|Balance Cost|90|N", _
            SRet & " AS SG_SolRet|" & SRet & " AS SG_SolRet|قيمة الربح|Profit Value|90|N"}
        Dim SProducts As New List(Of String)(New String() { _
            "Stock|Stock|المستودع|Warehouse|0|T", _
            "SGroup|SGroup|المجموعة|Group|120|T", _
            "G_Code|G_Code|رمز المادة|Product Code|80|T", _
            "G_Name|G_Name|إسم المادة|Product Name|200|T", _
            "Type|Type|الوحدة|Unit|60|T"})
        SProducts.AddRange(SMove)
        New_List(32, SProducts.ToArray)
        Dim SGroups As New List(Of String)(New String() { _
            "Stock|Stock|المستودع|Warehouse|0|T", _
            "SGroup|SGroup|المجموعة|Group|150|T"})
        SGroups.AddRange(SMove)
        New_List(33, SGroups.ToArray)

        ' Telephone book (FrmZAA4/FrmZAE4).
        New_List(47, New String() { _
            "FirstName|FirstName|الاسم|First Name|150|T", _
            "LastName|LastName|الكنية|Last Name|150|T", _
            "Phone1|Phone1|هاتف 1|Phone 1|110|T", _
            "Phone2|Phone2|هاتف 2|Phone 2|110|T", _
            "Phone3|Phone3|الموبايل|Mobile|110|T", _
            "EMail|EMail|البريد الإلكتروني|E-Mail|160|T", _
            "Addr1|Addr1|العنوان|Address|160|T", _
            "Job|Job|العمل|Job|120|T", _
            "Note|Note|ملاحظات|Notes|200|T"})
    End Sub

    ''' <summary>Sum of SValue over the rows where SCondition holds, in the engine's syntax.</summary>
    Private Function Sum_If(ByVal SCondition As String, ByVal SValue As String) As String
        If DatabaseType = 1 Then
            Return "Sum(IIf(" & SCondition & ", " & SValue & ", 0))"
        Else
            Return "Sum(CASE WHEN " & SCondition & " THEN " & SValue & " ELSE 0 END)"
        End If
    End Function

    ''' <summary>Writes the rows of screen N (Arabic) and N + 100 (English).</summary>
    Private Sub New_List(ByVal N As Integer, ByVal SRows() As String)
        Dim S() As String
        For I As Integer = 0 To SRows.Length - 1
            S = Split(SRows(I), "|")
            New_Insert("List", "Table_Number, Serial_Number, Field_Name, Field_Caption1, Field_Caption2, Field_Width, Def_Field_Caption2, Def_Field_Width, Field_Type", _
                       New Object() {N, I + 1, S(0), S(2), S(2), CInt(S(4)), S(2), CInt(S(4)), S(5)})
            New_Insert("List", "Table_Number, Serial_Number, Field_Name, Field_Caption1, Field_Caption2, Field_Width, Def_Field_Caption2, Def_Field_Width, Field_Type", _
                       New Object() {N + 100, I + 1, S(1), S(3), S(3), CInt(S(4)), S(3), CInt(S(4)), S(5)})
        Next
    End Sub

    ''' <summary>
    ''' INSERT INTO STable (SFields) with one parameter per value, on the open connection of
    ''' DatabaseType. SFields is a comma list of plain column names, bracketed here for SQL Server
    ''' and Access.
    ''' </summary>
    Private Sub New_Insert(ByVal STable As String, ByVal SFields As String, ByVal SValues() As Object)
        Dim SNames() As String = Split(SFields, ",")
        Dim SCols As String = "", SPars As String = ""
        Dim SName As String

        For I As Integer = 0 To SNames.Length - 1
            SName = Trim(SNames(I))
            If I > 0 Then SCols = SCols & ", " : SPars = SPars & ", "
            If DatabaseType = 2 Then SCols = SCols & SName Else SCols = SCols & "[" & SName & "]"
            If DatabaseType = 1 Then SPars = SPars & "?" Else SPars = SPars & "@P" & I
        Next

        If DatabaseType = 0 Then
            GSQLCmd = New SqlCommand("INSERT INTO [" & STable & "] (" & SCols & ") VALUES (" & SPars & ")", GSQLConnection)
            For I As Integer = 0 To SValues.Length - 1
                GSQLCmd.Parameters.AddWithValue("@P" & I, SValues(I))
            Next
            GSQLCmd.ExecuteNonQuery()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("INSERT INTO [" & STable & "] (" & SCols & ") VALUES (" & SPars & ")", AccessConnection)
            For I As Integer = 0 To SValues.Length - 1
                AccessCmd.Parameters.AddWithValue("?", SValues(I))
            Next
            AccessCmd.ExecuteNonQuery()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("INSERT INTO " & STable & " (" & SCols & ") VALUES (" & SPars & ")", MySQLConnection)
            For I As Integer = 0 To SValues.Length - 1
                MySQLCmd.Parameters.AddWithValue("@P" & I, SValues(I))
            Next
            MySQLCmd.ExecuteNonQuery()
        End If
    End Sub

End Module
