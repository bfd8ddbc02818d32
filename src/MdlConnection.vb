Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.Drawing.Printing
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

''' <summary>
''' Connections to the settings file and the company database, the values shared by every
''' screen, and the data helpers the screens call. Every helper works on the engine named by
''' DatabaseType (0 SQL Server, 1 Access, 2 MySQL); the t-twins work on the other database of an
''' import or export, named by tDatabaseType (3 is an SQLite import file).
''' </summary>
Module MdlConnection

#Region "Engines"
    Public Enum DatabaseTypes
        SqlServer = 0
        Access = 1
        MySqlServer = 2
        SqlServerCe = 3
    End Enum
    Public Enum DatabaseName
        SQL = 0
        Access = 1
        MySql = 2
    End Enum
    Public Enum DatabaseType1
        SqlServer = 0
        Access = 1
        MySQL = 2
    End Enum
    Public Enum ServerType
        DataSQL = 0
        DataAccess = 1
        DataMySql = 2
    End Enum
    Public Const SQLServer As Integer = 0
    Public Const MS_Access As Integer = 1
    Public Const Data_MySQL As Integer = 2

    ' VB6 key codes still compared with Asc(KeyChar).
    Public Const vbKeyReturn As Integer = 13
    Public Const vbKeyEscape As Integer = 27
    Public Const vbKeyF2 As Integer = 113
#End Region

#Region "Connections"
    ' DataBase.Mdb, the settings file in the program folder.
    Public Cn As New OleDbConnection
    Public Cmd As New OleDbCommand
    Public DR As OleDbDataReader

    ' The open company database, one set per engine.
    Public GSQLConnection As New SqlConnection
    Public AccessConnection As New OleDbConnection
    Public MySQLConnection As New MySql.Data.MySqlClient.MySqlConnection
    Public GSQLCmd As New SqlCommand
    Public AccessCmd As New OleDbCommand
    Public MySQLCmd As New MySql.Data.MySqlClient.MySqlCommand
    Public GDR As SqlDataReader
    Public AccessDR As OleDbDataReader
    Public MyDR As MySql.Data.MySqlClient.MySqlDataReader

    ' The other database of an import or export.
    Public tGSQLConnection As New SqlConnection
    Public tAccessConnection As New OleDbConnection
    Public tMySQLConnection As New MySql.Data.MySqlClient.MySqlConnection
    Public tSQLiteDR As SQLiteDataReader
    ' The SQLite pair is made on first use: creating an SQLiteConnection loads the native
    ' library, which only the SQLite import and copy need.
    Private SQLiteConnection_ As SQLiteConnection
    Private SQLiteCmd_ As SQLiteCommand
    Public Property tSQLiteConnection As SQLiteConnection
        Get
            If SQLiteConnection_ Is Nothing Then SQLiteConnection_ = New SQLiteConnection
            Return SQLiteConnection_
        End Get
        Set(ByVal Value As SQLiteConnection)
            SQLiteConnection_ = Value
        End Set
    End Property
    Public Property tSQLiteCmd As SQLiteCommand
        Get
            If SQLiteCmd_ Is Nothing Then SQLiteCmd_ = New SQLiteCommand("", tSQLiteConnection)
            Return SQLiteCmd_
        End Get
        Set(ByVal Value As SQLiteCommand)
            SQLiteCmd_ = Value
        End Set
    End Property

    ' Jet scratch files: dbTemp is opened on Temp\Temp.mdb, Report\Report.mdb or a backup file.
    Public dbTemp As New ADODB.Connection
    Public TempCon As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
    Public ReportCon As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
    Public DataReportAdapter As New OleDbDataAdapter
    Public DataReportSet As New DataSet

    Public DatabaseType As Integer
    Public tDatabaseType As Integer
    ' Server part of the connection string, without the database; callers append
    ' "Initial Catalog=" (SQL Server) or "Database=" (MySQL).
    Public SrvrConnectionString As String = ""
    ' DataName is the open database (server name or Access file); NameData its display name.
    Public DataName As String = ""
    Public NameData As String = ""
    ' S_Date formats dates written into SQL, R_Date dates read and compared.
    Public S_Date As String = "MM/dd/yyyy"
    Public R_Date As String = "MM/dd/yyyy"
#End Region

#Region "Shared values"
    Public Const STitle As String = "Point Of Sale"
    Public LMessage(40) As String
    Public xLang As Integer
    Public PassGo As Boolean
    Public T_NumRec As Long
    Public Is_SP As Boolean
    Public LPass As Boolean
    Public LPass_Users_F As String = ""
    Public Del_UserName As String = ""
    Public ELVIZA22 As Boolean
    Public SAMER22 As Boolean
    Public New_Edit(22) As Boolean
    Public Is_Save(22) As Boolean

    ' Signed-in user: Users (CheckL 0 = Code, 1..169 = U1..U169), Emp_Users (EmpChk 1..100 =
    ' U1..U100), Constants (Check 0..39 = Check0..Check39) and Others of the same Number.
    Public Users_Number As Long
    Public Users_UserName As String = ""
    Public Users_CheckL(169) As Boolean
    Public Users_EmpChk(100) As Boolean
    Public Users_Check(39) As Boolean
    Public Users_Kind As String = ""
    Public Users_Group As String = ""
    Public Users_Stock As String = ""
    Public Users_Digits As Integer = 2
    Public Users_SalePrice As String = ""
    Public Users_SalePriceE As String = ""
    Public Users_Money1 As String = ""
    Public Users_RmzMoney1 As String = ""
    Public Users_SolM1 As Double = 1
    Public Users_Code3 As String = ""
    Public Users_Name3 As String = ""
    Public Users_NumCode3 As Long
    Public Users_Code13 As String = ""
    Public Users_Name13 As String = ""
    Public Users_Title1 As String = ""
    Public Users_Text01 As String = ""
    Public Users_Text02 As String = ""
    Public Users_Text03 As String = ""
    Public Users_Text04 As String = ""

    ' ACC_T rows 1..25 (Num, Note, NumDoc, Amount), see Read_Constants.
    Public Users_ACC_T_Num1 As Integer
    Public Users_ACC_T_Note1 As String = ""
    Public Users_ACC_T_NumDoc1 As String = ""
    Public Users_ACC_T_Amount1 As Double
    Public Users_ACC_T_Num2 As Integer
    Public Users_ACC_T_Note2 As String = ""
    Public Users_ACC_T_NumDoc2 As String = ""
    Public Users_ACC_T_Amount2 As Double
    Public Users_ACC_T_Num3 As Integer
    Public Users_ACC_T_Note3 As String = ""
    Public Users_ACC_T_NumDoc3 As String = ""
    Public Users_ACC_T_Scale_Type As Integer
    Public Users_ACC_T_Note4 As String = ""
    Public Users_ACC_T_NumDoc4 As String = ""
    Public Users_ACC_T_BarCode1 As Double
    Public Users_ACC_T_Num5 As Integer
    Public Users_ACC_T_Note5 As String = ""
    Public Users_ACC_T_Amount5 As Double
    Public Users_ACC_T_Num6 As Integer
    Public Users_ACC_T_Note6 As String = ""
    Public Users_ACC_T_NumDoc6 As String = ""
    Public Users_ACC_T_Amount6 As Double
    Public Users_ACC_T_Num7 As Double
    Public Users_ACC_T_BarCode2 As Double
    Public Users_ACC_T_BarCode3 As Double
    Public Users_ACC_T_Year As Integer
    Public Users_ACC_T_BarCode4 As Double
    Public Users_ACC_T_InvDigit As Integer
    Public tUsers_ACC_T_InvDigit As String = ""
    Public Users_ACC_T_Part As String = ""
    Public Users_ACC_T_BarCode5 As Double
    Public Users_ACC_T_BarCode6 As Double
    Public Users_ACC_T_ACC_A As Integer
    Public Users_ACC_T_BarCode7 As Double
    Public Users_ACC_T_Users_Header(4) As String
    Public Users_ACC_T_Users_Footer(4) As String
    Public Users_ACC_T_Num17 As Integer
    Public Users_ACC_T_Note17 As String = ""
    Public Users_ACC_T_NumDoc17 As String = ""
    Public Users_ACC_T_Num18 As Integer
    Public Users_ACC_T_Note18 As String = ""
    Public Users_ACC_T_NumDoc18 As String = ""
    Public Users_ACC_T_EmailType As String = ""
    Public Users_ACC_T_Pole As Integer
    Public Users_ACC_T_WelcomeText As String = ""
    Public Users_ACC_T_ComPort As String = ""
    Public Users_ACC_T_MaxChar As Integer
    Public Users_ACC_T_AmountDueText As String = ""
    Public Users_ACC_T_Currency As String = ""
    Public Users_ACC_T_TotalText As String = ""
    Public Users_ACC_T_ScreenType As Integer
    Public Users_ACC_T_ChangeText As String = ""
    Public Users_ACC_T_BaudRate As String = ""

    ' Values handed from one screen to the next.
    Public tGroup As String = ""
    Public tName As String = ""
    Public tColor As String = ""
    Public tCode As String = ""
    Public tCodeR As String = ""
    Public tMensure As String = ""
    Public tTPay As String = ""
    Public tNoInv As String = ""
    Public tMoney As String = ""
    Public tNumInv As Long
    Public TTi As String = ""
    Public US As String = ""
    Public FoFo As Integer
    Public NumP As Integer
    Public SFilter As String = ""
    Public GSearch(1) As String
    Public F_Date As Date = Today
    Public T_Date As Date = Today
    Public CardG_Total As Double
    Public CardG_Maden As Double
    Public CardG_Qty As Double
    Public CardG_Daen As Double
    Public SPrice1 As String = "Sale01"
    Public SPrice2 As String = "Sale11"
    Public Is_Scale As Boolean
    Public BarCode_Price As String = "0"
    Public BarCode_Kg As String = "0"
    ' Title and bottom line of a printed grid.
    Public Header As String = ""
    Public Footer As String = ""
#End Region

#Region "Settings file and connections"
    ''' <summary>
    ''' Opens the Jet file at SPath into Cn (a new connection each time). True when it opened.
    ''' </summary>
    Public Function Open_DatabaseAccess(ByRef Cn As OleDbConnection, ByVal SPath As String) As Boolean
        Try
            Cn = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SPath & ";")
            Cn.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub CLose_DataBaseAccess(ByRef Cn As OleDbConnection)
        If Cn IsNot Nothing Then Cn.Close()
    End Sub

    ''' <summary>
    ''' At start-up: takes the engine (SType) of ConnectionToServer into DatabaseType and builds
    ''' SrvrConnectionString from its server fields.
    ''' </summary>
    Public Sub GetConnection()
        Read_ConnectionToServer(True)
    End Sub

    ''' <summary>
    ''' Builds SrvrConnectionString for the engine of DatabaseType from the one row of
    ''' ConnectionToServer in DataBase.Mdb, the same way the import and export screens build
    ''' theirs from ConnectionImport.
    ''' </summary>
    Public Sub Read_SrvrConnectionString()
        Read_ConnectionToServer(False)
    End Sub

    ' Reads ConnectionToServer (on connections of its own, so Cn, Cmd and DR of a caller stay as
    ' they are); SetType first takes its SType into DatabaseType.
    Private Sub Read_ConnectionToServer(ByVal SetType As Boolean)
        Dim C As OleDbConnection = Nothing
        If Not Open_DatabaseAccess(C, Application.StartupPath & "\DataBase.Mdb") Then Exit Sub
        Using K As New OleDbCommand("SELECT * FROM [ConnectionToServer]", C)
            Dim R As OleDbDataReader = K.ExecuteReader
            If R.Read() Then
                If SetType Then DatabaseType = Val(R("SType").ToString)
                If DatabaseType = 0 Then
                    If CBool(R("OnLocalComputer")) Then
                        SrvrConnectionString = "Data Source=" & My.Computer.Name & ";Integrated Security=SSPI;"
                    ElseIf CBool(R("OnComputerServer")) Then
                        SrvrConnectionString = "Data Source=" & R("ServerIPAddress").ToString & ";Network Library=DBMSSOCN;User Id=" & _
                                               R("UserName").ToString & ";Password=" & R("UserPassword").ToString & ";"
                    Else
                        SrvrConnectionString = "Data Source=" & R("ServerIPAddress").ToString & "\SQLExpress;Integrated Security=SSPI;User Id=" & _
                                               R("UserName").ToString & ";Password=" & R("UserPassword").ToString & ";"
                    End If
                ElseIf DatabaseType = 2 Then
                    If CBool(R("OnLocalComputer")) Then
                        SrvrConnectionString = "Server=localhost;Port=3306;User Id=" & R("UserName").ToString & ";Pwd=" & R("UserPassword").ToString & ";"
                    Else
                        SrvrConnectionString = "Server=" & R("ServerIPAddress").ToString & ";Port=3306;User Id=" & R("UserName").ToString & ";Pwd=" & R("UserPassword").ToString & ";"
                    End If
                Else
                    SrvrConnectionString = ""
                End If
            End If
            R.Close()
        End Using
        C.Close()
    End Sub

    ''' <summary>
    ''' Opens the company database SName on the engine of DatabaseType (server settings read
    ''' afresh from ConnectionToServer), sets the date formats of that engine and binds GSQLCmd,
    ''' AccessCmd and MySQLCmd to it. The result is left in PassGo. With Msg True (opening from
    ''' the list or at start-up) a database that cannot be opened, or that has no Users table, is
    ''' reported with LMessage(28); with Msg False (reopening after a compaction, backup or
    ''' restore) nothing is shown.
    ''' </summary>
    Public Sub GeneralConnection(ByVal SName As String, ByVal Msg As Boolean)
        PassGo = False
        If DatabaseType <> 1 Then Read_SrvrConnectionString()
        Try
            GSQLConnection.Close()
            AccessConnection.Close()
            MySQLConnection.Close()
            If DatabaseType = 0 Then
                GSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & SName & ";"
                GSQLConnection.Open()
                GSQLCmd.Connection = GSQLConnection
                S_Date = "MM/dd/yyyy" : R_Date = "MM/dd/yyyy"
            ElseIf DatabaseType = 1 Then
                AccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SName & ";")
                AccessConnection.Open()
                AccessCmd.Connection = AccessConnection
                S_Date = "dd/MM/yyyy" : R_Date = "MM/dd/yyyy"
            ElseIf DatabaseType = 2 Then
                MySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & SName & ";"
                MySQLConnection.Open()
                MySQLCmd.Connection = MySQLConnection
                S_Date = "yyyy-MM-dd" : R_Date = "yyyy-MM-dd"
            Else
                Exit Sub
            End If
            If Msg Then Read_Table("SELECT [Number] FROM [Users] WHERE [Number] = 0")
            DataName = SName
            PassGo = True
        Catch ex As Exception
            GSQLConnection.Close()
            AccessConnection.Close()
            MySQLConnection.Close()
            ' No database is open now: the main timer must not read the named one while the message shows.
            DataName = ""
            If Msg Then MsgBox(LMessage(28) & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, STitle)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the bracket around a save: reopens the company database if its connection dropped
    ''' and, on a server, takes a lock named after the database so that two stations do not
    ''' number or post the same records at once. Close_Net releases it.
    ''' </summary>
    Public Sub Open_Net()
        If DataName = "" Then Exit Sub
        Try
            If DatabaseType = 0 Then
                If GSQLConnection.State <> ConnectionState.Open Then GSQLConnection.Open()
                Using C As New SqlCommand("IF APPLOCK_MODE('public', @P0, 'Session') = 'NoLock' EXEC sp_getapplock @Resource = @P0, @LockMode = 'Exclusive', @LockOwner = 'Session', @LockTimeout = 30000", GSQLConnection)
                    C.Parameters.AddWithValue("@P0", "POS_" & DataName)
                    C.ExecuteNonQuery()
                End Using
            ElseIf DatabaseType = 1 Then
                If AccessConnection.State <> ConnectionState.Open Then AccessConnection.Open()
            ElseIf DatabaseType = 2 Then
                If MySQLConnection.State <> ConnectionState.Open Then MySQLConnection.Open()
                ' Taken once per connection, so that a single Close_Net frees it.
                Using C As New MySql.Data.MySqlClient.MySqlCommand("SELECT IF(IS_USED_LOCK(@P0) = CONNECTION_ID(), 1, GET_LOCK(@P0, 30))", MySQLConnection)
                    C.Parameters.AddWithValue("@P0", "POS_" & DataName)
                    C.ExecuteScalar()
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Close_Net()
        If DataName = "" Then Exit Sub
        Try
            If DatabaseType = 0 Then
                Using C As New SqlCommand("EXEC sp_releaseapplock @Resource = @P0, @LockOwner = 'Session'", GSQLConnection)
                    C.Parameters.AddWithValue("@P0", "POS_" & DataName)
                    C.ExecuteNonQuery()
                End Using
            ElseIf DatabaseType = 2 Then
                Using C As New MySql.Data.MySqlClient.MySqlCommand("SELECT RELEASE_LOCK(@P0)", MySQLConnection)
                    C.Parameters.AddWithValue("@P0", "POS_" & DataName)
                    C.ExecuteScalar()
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens Rs on Conn with a keyset cursor and optimistic locks, so AddNew and Update work.
    ''' True when the recordset holds at least one row.
    ''' </summary>
    Public Function Open_Rec(ByRef Conn As ADODB.Connection, ByRef Rs As ADODB.Recordset, ByVal SQL As String) As Boolean
        Rs.Open(SQL, Conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Return Not Rs.EOF
    End Function
#End Region

#Region "SQL on the company database"
    ''' <summary>
    ''' Turns the bracketed SQL the screens write into SQL that MySQL runs: outside string
    ''' literals [Name] becomes `Name`, and the literals 'True' and 'False' compared or assigned
    ''' with = or &lt;&gt; become the Boolean words True and False (flags are TINYINT there).
    ''' </summary>
    Public Function Replace_MySql(ByVal SQL As String) As String
        If SQL Is Nothing Then Return ""
        Dim S As New System.Text.StringBuilder
        Dim i As Integer = 0
        Dim N As Integer = SQL.Length
        Do While i < N
            Dim Ch As Char = SQL(i)
            If Ch = "'"c Then
                ' A literal runs to the next quote that is not doubled.
                Dim j As Integer = i + 1
                Do While j < N
                    If SQL(j) = "'"c Then
                        If j + 1 < N AndAlso SQL(j + 1) = "'"c Then
                            j += 2
                            Continue Do
                        End If
                        Exit Do
                    End If
                    j += 1
                Loop
                Dim Lit As String = SQL.Substring(i, Math.Min(j, N - 1) - i + 1)
                Dim Word As String = Lit.ToUpperInvariant()
                If (Word = "'TRUE'" Or Word = "'FALSE'") AndAlso Regex.IsMatch(S.ToString(), "(=|<>)\s*$") Then
                    S.Append(Lit.Substring(1, Lit.Length - 2))
                Else
                    S.Append(Lit)
                End If
                i = j + 1
            ElseIf Ch = "["c Or Ch = "]"c Then
                S.Append("`"c)
                i += 1
            Else
                S.Append(Ch)
                i += 1
            End If
        Loop
        Return S.ToString()
    End Function

    ''' <summary>
    ''' A Boolean (or "True"/"False") as the SQL literal of the company engine.
    ''' </summary>
    Public Function Change_To_String(ByVal B As Object) As String
        Return Bool_Literal(B, DatabaseType = 0)
    End Function

    ''' <summary>
    ''' The same for the other database: SQL Server and SQLite files keep flags as 'True'/'False'.
    ''' </summary>
    Public Function tChange_To_String(ByVal B As Object) As String
        Return Bool_Literal(B, tDatabaseType = 0 Or tDatabaseType = 3)
    End Function

    Private Function Bool_Literal(ByVal B As Object, ByVal Quoted As Boolean) As String
        Dim V As Boolean = False
        If B IsNot Nothing AndAlso Not IsDBNull(B) AndAlso CStr(B) <> "" Then V = CBool(B)
        If Quoted Then
            If V Then Return "'True'" Else Return "'False'"
        Else
            If V Then Return "True" Else Return "False"
        End If
    End Function

    ''' <summary>
    ''' The mark written into a text flag column: "X" when checked, "" when not.
    ''' </summary>
    Public Function Change_To_Char(ByVal B As Boolean) As String
        If B Then Return "X" Else Return ""
    End Function

    ''' <summary>
    ''' Adds the rows of SQL to DS.Tables(STable) (rows are appended; callers clear), with Values
    ''' bound to @P0, @P1... as in Run_SQL.
    ''' </summary>
    Public Sub Read_To_DataSet(ByVal SQL As String, ByVal STable As String, ByVal DS As DataSet, ByVal ParamArray Values() As Object)
        Using A As Common.DbDataAdapter = Company_Adapter(SQL, Values)
            If A IsNot Nothing Then A.Fill(DS, STable)
        End Using
    End Sub

    Public Sub tRead_To_DataSet(ByVal SQL As String, ByVal STable As String, ByVal DS As DataSet)
        Select Case tDatabaseType
            Case 0
                Using A As New SqlDataAdapter(SQL, tGSQLConnection)
                    A.Fill(DS, STable)
                End Using
            Case 1
                Using A As New OleDbDataAdapter(SQL, tAccessConnection)
                    A.Fill(DS, STable)
                End Using
            Case 2
                Using A As New MySql.Data.MySqlClient.MySqlDataAdapter(Replace_MySql(SQL), tMySQLConnection)
                    A.Fill(DS, STable)
                End Using
            Case 3
                Using A As New SQLiteDataAdapter(SQL, tSQLiteConnection)
                    A.Fill(DS, STable)
                End Using
        End Select
    End Sub

    ''' <summary>
    ''' INSERT INTO STable (Fields) VALUES (SValues).
    ''' </summary>
    Public Sub Data_Insert(ByVal STable As String, ByVal Fields As String, ByVal SValues As String)
        Run_SQL("INSERT INTO [" & STable & "] (" & Fields & ") VALUES (" & SValues & ")")
    End Sub

    ''' <summary>
    ''' UPDATE STable SET SSet SWhere; SWhere carries its own " Where ", "" updates every row.
    ''' </summary>
    Public Sub Data_UpDate(ByVal STable As String, ByVal SSet As String, ByVal SWhere As String)
        Run_SQL("UPDATE [" & STable & "] SET " & SSet & SWhere)
    End Sub

    ''' <summary>
    ''' DELETE FROM STable SWhere; "" deletes every row.
    ''' </summary>
    Public Sub Data_Delete(ByVal STable As String, ByVal SWhere As String)
        Run_SQL("DELETE FROM [" & STable & "]" & SWhere)
    End Sub

    Public Sub tData_UpDate(ByVal STable As String, ByVal SSet As String, ByVal SWhere As String)
        Run_tSQL("UPDATE [" & STable & "] SET " & SSet & SWhere)
    End Sub

    Public Sub tData_Delete(ByVal STable As String, ByVal SWhere As String)
        Run_tSQL("DELETE FROM [" & STable & "]" & SWhere)
    End Sub

    ''' <summary>
    ''' Adds an empty row to STable and returns its Number. Kind names the table (1 Stock_A,
    ''' 2 Users, 3 ACC_Y, 4 Constants, 5 ACC_S, 6 Others, 8 Phones, 9 ACC_Z, 10 ACC_A, 13 Stock_F,
    ''' 15 Emp_Users, 17 Stock_V/Stock_W, 18 ACC_X, 19 ACC_B) and the text columns written ''.
    ''' Every flag column of the table is written False (SQL Server keeps them NOT NULL without a
    ''' default), every number column 0 and every date column today, because the screens, the
    ''' import and the export read them back as Booleans, numbers and dates and paste them into
    ''' their SQL (and the customers lists show only rows with Allow = 0).
    ''' </summary>
    Public Function Add_Rec_Empty(ByVal Kind As Integer, ByVal STable As String) As Long
        Dim Fields As New List(Of String)
        Dim Values As New List(Of Object)
        Select Case Kind
            Case 3 : Fields.Add("UserName")
            Case 6 : Fields.AddRange({"Text01", "Text02", "Text03", "Text04", "Text05", "Text06"})
            Case 8, 18 : Fields.Add("Note")
            Case 9 : Fields.Add("Ras")
            Case 17 : Fields.Add("Code")
        End Select
        For Each F As String In Fields : Values.Add("") : Next
        For Each Col As DataColumn In Read_Table("SELECT * FROM [" & STable & "] WHERE 1 = 0").Columns
            If Col.ColumnName = "Number" Then Continue For
            Select Case Type.GetTypeCode(Col.DataType)
                Case TypeCode.Boolean : Fields.Add(Col.ColumnName) : Values.Add(False)
                Case TypeCode.SByte To TypeCode.Decimal : Fields.Add(Col.ColumnName) : Values.Add(0)
                Case TypeCode.DateTime : Fields.Add(Col.ColumnName) : Values.Add(Today)
            End Select
        Next
        Dim SQL As String = "INSERT INTO [" & STable & "] ([" & String.Join("], [", Fields) & "]) VALUES (" & String.Join(", ", Fields.Select(Function(F, i) "@P" & i)) & ")"
        Select Case DatabaseType
            Case 0
                Using C As New SqlCommand(SQL & "; SELECT CAST(SCOPE_IDENTITY() AS bigint)", GSQLConnection)
                    For i As Integer = 0 To Values.Count - 1 : C.Parameters.AddWithValue("@P" & i, Values(i)) : Next
                    Return CLng(C.ExecuteScalar())
                End Using
            Case 1
                Using C As New OleDbCommand(Jet_Marks(SQL, Values.Count), AccessConnection)
                    For i As Integer = 0 To Values.Count - 1 : C.Parameters.AddWithValue("@P" & i, Values(i)) : Next
                    C.ExecuteNonQuery()
                End Using
                Using C As New OleDbCommand("SELECT Max([Number]) FROM [" & STable & "]", AccessConnection)
                    Return CLng(C.ExecuteScalar())
                End Using
            Case 2
                Using C As New MySql.Data.MySqlClient.MySqlCommand(Replace_MySql(SQL), MySQLConnection)
                    For i As Integer = 0 To Values.Count - 1 : C.Parameters.AddWithValue("@P" & i, Values(i)) : Next
                    C.ExecuteNonQuery()
                    Return C.LastInsertedId
                End Using
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Runs SQL on the company database. Values given are bound in order to @P0, @P1, ... (as ?
    ''' on Access).
    ''' </summary>
    Private Sub Run_SQL(ByVal SQL As String, ByVal ParamArray Values() As Object)
        Select Case DatabaseType
            Case 0
                Using C As New SqlCommand(SQL, GSQLConnection)
                    For i As Integer = 0 To Values.Length - 1
                        C.Parameters.AddWithValue("@P" & i, Values(i))
                    Next
                    C.ExecuteNonQuery()
                End Using
            Case 1
                Using C As New OleDbCommand(Jet_Marks(SQL, Values.Length), AccessConnection)
                    For i As Integer = 0 To Values.Length - 1
                        C.Parameters.AddWithValue("@P" & i, Values(i))
                    Next
                    C.ExecuteNonQuery()
                End Using
            Case 2
                Using C As New MySql.Data.MySqlClient.MySqlCommand(Replace_MySql(SQL), MySQLConnection)
                    For i As Integer = 0 To Values.Length - 1
                        C.Parameters.AddWithValue("@P" & i, Values(i))
                    Next
                    C.ExecuteNonQuery()
                End Using
        End Select
    End Sub

    Private Sub Run_tSQL(ByVal SQL As String)
        Select Case tDatabaseType
            Case 0
                Using C As New SqlCommand(SQL, tGSQLConnection)
                    C.ExecuteNonQuery()
                End Using
            Case 1
                Using C As New OleDbCommand(SQL, tAccessConnection)
                    C.ExecuteNonQuery()
                End Using
            Case 2
                Using C As New MySql.Data.MySqlClient.MySqlCommand(Replace_MySql(SQL), tMySQLConnection)
                    C.ExecuteNonQuery()
                End Using
            Case 3
                Using C As New SQLiteCommand(SQL, tSQLiteConnection)
                    C.ExecuteNonQuery()
                End Using
        End Select
    End Sub

    ' Jet binds values by position to ? marks.
    Private Function Jet_Marks(ByVal SQL As String, ByVal Count As Integer) As String
        If Count = 0 Then Return SQL
        Return Regex.Replace(SQL, "@P\d+", "?")
    End Function

    ''' <summary>
    ''' The rows of SQL from the company database, with values bound as in Run_SQL.
    ''' </summary>
    Private Function Read_Table(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
        Dim T As New DataTable
        Using A As Common.DbDataAdapter = Company_Adapter(SQL, Values)
            If A IsNot Nothing Then A.Fill(T)
        End Using
        Return T
    End Function

    ' The adapter that reads SQL from the company database, with values bound as in Run_SQL;
    ' Nothing for an engine it does not know.
    Private Function Company_Adapter(ByVal SQL As String, ByVal ParamArray Values() As Object) As Common.DbDataAdapter
        Dim A As Common.DbDataAdapter
        Select Case DatabaseType
            Case 0 : A = New SqlDataAdapter(SQL, GSQLConnection)
            Case 1 : A = New OleDbDataAdapter(Jet_Marks(SQL, Values.Length), AccessConnection)
            Case 2 : A = New MySql.Data.MySqlClient.MySqlDataAdapter(Replace_MySql(SQL), MySQLConnection)
            Case Else : Return Nothing
        End Select
        Dim K As IDbCommand = CType(A, IDbDataAdapter).SelectCommand
        For i As Integer = 0 To Values.Length - 1
            Dim P As IDbDataParameter = K.CreateParameter()
            P.ParameterName = "@P" & i
            P.Value = Values(i)
            K.Parameters.Add(P)
        Next
        Return A
    End Function

    ' A numeric cell as Double: DBNull and "" read as 0.
    Private Function Num(ByVal X As Object) As Double
        If X Is Nothing OrElse IsDBNull(X) Then Return 0
        If TypeOf X Is String Then Return Val(X)
        If TypeOf X Is Boolean Then Return If(CBool(X), 1, 0)
        Return CDbl(X)
    End Function

    ' A cell as text: DBNull reads as "".
    Private Function Txt(ByVal X As Object) As String
        If X Is Nothing OrElse IsDBNull(X) Then Return ""
        Return X.ToString()
    End Function

    ' A cell or string as Boolean: DBNull and "" read as False.
    Private Function Flag(ByVal X As Object) As Boolean
        If X Is Nothing OrElse IsDBNull(X) Then Return False
        If TypeOf X Is String Then
            If X = "" Then Return False
            If IsNumeric(X) Then Return Val(X) <> 0
        End If
        Return CBool(X)
    End Function
#End Region

#Region "Settings rows"
    ''' <summary>
    ''' Num, Note, NumDoc and Amount of the ACC_T row numbered N (0 and "" when there is none).
    ''' </summary>
    Public Sub Read_ACC_T(ByVal N As Integer, ByRef SNum As Object, ByRef SNote As Object, ByRef SNumDoc As Object, ByRef SAmount As Object)
        Dim T As DataTable = Read_Table("SELECT * FROM [ACC_T] WHERE [Number] = @P0", N)
        If T.Rows.Count > 0 Then
            SNum = Num(T.Rows(0)("Num"))
            SNote = Txt(T.Rows(0)("Note"))
            SNumDoc = Txt(T.Rows(0)("NumDoc"))
            SAmount = Num(T.Rows(0)("Amount"))
        Else
            SNum = 0 : SNote = "" : SNumDoc = "" : SAmount = 0
        End If
    End Sub

    ''' <summary>
    ''' Loads the settings of the signed-in user (Constants and Others rows numbered
    ''' Users_Number, the rate and symbol of the default currency from ACC_Y) and the shared
    ''' settings of ACC_T rows 1 to 25. Runs after sign-in and after the settings are saved.
    ''' </summary>
    Public Sub Read_Constants()
        Dim T As DataTable = Read_Table("SELECT * FROM [Constants] WHERE [Number] = @P0", Users_Number)
        If T.Rows.Count > 0 Then
            With T.Rows(0)
                For i As Integer = 0 To 39
                    Users_Check(i) = Flag(.Item("Check" & i))
                Next
                Users_Kind = Txt(.Item("Kind"))
                Users_Group = Txt(.Item("SGroup"))
                Users_Stock = Txt(.Item("Stock"))
                Users_Digits = Num(.Item("Digits"))
                Users_SalePrice = Txt(.Item("SalePrice"))
                Users_SalePriceE = To_English(Users_SalePrice)
                Users_Money1 = Txt(.Item("SalePriceE"))
                Users_Code3 = Txt(.Item("Code3"))
                Users_Name3 = Txt(.Item("Name3"))
                Users_NumCode3 = Num(.Item("NumCode3"))
                Users_Code13 = Txt(.Item("Code13"))
                Users_Name13 = Txt(.Item("Name13"))
                Users_Title1 = Txt(.Item("Title1"))
            End With
        End If
        T = Read_Table("SELECT * FROM [Others] WHERE [Number] = @P0", Users_Number)
        If T.Rows.Count > 0 Then
            Users_Text01 = Txt(T.Rows(0)("Text01"))
            Users_Text02 = Txt(T.Rows(0)("Text02"))
            Users_Text03 = Txt(T.Rows(0)("Text03"))
            Users_Text04 = Txt(T.Rows(0)("Text04"))
        End If
        T = Read_Table("SELECT * FROM [ACC_Y] WHERE [Money] = @P0", Users_Money1)
        If T.Rows.Count > 0 Then
            Users_RmzMoney1 = Txt(T.Rows(0)("RMoney"))
            Users_SolM1 = Num(T.Rows(0)("SolM"))
        Else
            Users_RmzMoney1 = "" : Users_SolM1 = 1
        End If

        Dim X As Object = Nothing, Y As Object = Nothing
        Read_ACC_T(1, Users_ACC_T_Num1, Users_ACC_T_Note1, Users_ACC_T_NumDoc1, Users_ACC_T_Amount1)
        Read_ACC_T(2, Users_ACC_T_Num2, Users_ACC_T_Note2, Users_ACC_T_NumDoc2, Users_ACC_T_Amount2)
        Read_ACC_T(3, Users_ACC_T_Num3, Users_ACC_T_Note3, Users_ACC_T_NumDoc3, Users_ACC_T_Scale_Type)
        Read_ACC_T(4, X, Users_ACC_T_Note4, Users_ACC_T_NumDoc4, Users_ACC_T_BarCode1)
        Read_ACC_T(5, Users_ACC_T_Num5, Users_ACC_T_Note5, X, Users_ACC_T_Amount5)
        Read_ACC_T(6, Users_ACC_T_Num6, Users_ACC_T_Note6, Users_ACC_T_NumDoc6, Users_ACC_T_Amount6)
        Read_ACC_T(7, Users_ACC_T_Num7, Users_ACC_T_Users_Header(0), X, Users_ACC_T_BarCode2)
        Read_ACC_T(8, X, Users_ACC_T_Users_Header(1), Y, Users_ACC_T_BarCode3)
        Read_ACC_T(9, Users_ACC_T_Year, Users_ACC_T_Users_Header(2), X, Users_ACC_T_BarCode4)
        Read_ACC_T(10, Users_ACC_T_InvDigit, Users_ACC_T_Users_Header(3), Users_ACC_T_Part, X)
        Read_ACC_T(11, X, Users_ACC_T_Users_Header(4), Y, Users_ACC_T_BarCode5)
        Read_ACC_T(12, X, Users_ACC_T_Users_Footer(0), Y, Users_ACC_T_BarCode6)
        Read_ACC_T(13, Users_ACC_T_ACC_A, Users_ACC_T_Users_Footer(1), X, Y)
        Read_ACC_T(14, X, Users_ACC_T_Users_Footer(2), Y, Users_ACC_T_BarCode7)
        Read_ACC_T(15, X, Users_ACC_T_Users_Footer(3), Y, X)
        Read_ACC_T(16, X, Users_ACC_T_Users_Footer(4), Y, X)
        Read_ACC_T(17, Users_ACC_T_Num17, Users_ACC_T_Note17, Users_ACC_T_NumDoc17, X)
        Read_ACC_T(18, Users_ACC_T_Num18, Users_ACC_T_Note18, Users_ACC_T_NumDoc18, X)
        Read_ACC_T(21, X, Y, Users_ACC_T_EmailType, X)
        Read_ACC_T(22, Users_ACC_T_Pole, Users_ACC_T_WelcomeText, Users_ACC_T_ComPort, X)
        Read_ACC_T(23, Users_ACC_T_MaxChar, Users_ACC_T_AmountDueText, Users_ACC_T_Currency, X)
        Read_ACC_T(24, X, Users_ACC_T_TotalText, Y, Users_ACC_T_ScreenType)
        Read_ACC_T(25, X, Users_ACC_T_ChangeText, Users_ACC_T_BaudRate, Y)
        If Users_ACC_T_InvDigit > 0 Then tUsers_ACC_T_InvDigit = New String("0"c, Users_ACC_T_InvDigit) Else tUsers_ACC_T_InvDigit = ""
    End Sub
#End Region

#Region "Fixed names in both languages"
    ' Stored (Arabic) value and English label of the fixed names: sale prices, cost prices,
    ' shifts, the point-of-sale invoice kind and the posted/draft state.
    Private ReadOnly Names_A() As String = {"مبيع طاولة", "مبيع سفري", "مبيع توصيل", "مبيع خاص 1", "مبيع خاص 2", "مبيع خاص 3",
        "آخر سعر", "آخر سعر مبيع", "أعلى سعر مبيع", "أدنى سعر مبيع", "وسطي سعر المبيع",
        "آخر سعر شراء", "آخر سعر تكلفة", "أعلى سعر تكلفة", "وسطي التكلفة", "أدنى سعر تكلفة", "سعر تكلفة ثابت",
        "وردية 1", "وردية 2", "وردية 3", "نقاط البيع", "مرحل", "غير مرحل"}
    Private ReadOnly Names_E() As String = {"Eat in Price", "Takeaway Price", "Delivery Price", "Special Price 1", "Special Price 2", "Special Price 3",
        "Last Price", "Last Sale Price", "Maximum Sale Price", "Minimum Sale Price", "Average Sale Price",
        "Last Purchases Price", "Last Cost Price", "Maximum Cost Price", "Average Cost", "Minimum Cost Price", "Fixed Cost Price",
        "Shift 1", "Shift 2", "Shift 3", "POS Cash", "Posted", "Draft"}

    ''' <summary>
    ''' English label of a fixed Arabic name; any other text comes back unchanged.
    ''' </summary>
    Public Function To_English(ByVal S As String) As String
        Dim i As Integer = Array.IndexOf(Names_A, S)
        If i >= 0 Then Return Names_E(i) Else Return S
    End Function

    ''' <summary>
    ''' Arabic stored value of a fixed English label; any other text comes back unchanged.
    ''' </summary>
    Public Function To_Arabic(ByVal S As String) As String
        Dim i As Integer = Array.IndexOf(Names_E, S)
        If i >= 0 Then Return Names_A(i) Else Return S
    End Function
#End Region

#Region "Lists for combo boxes"
    ' Fills CB with the non-empty values of the first column of SQL, in order.
    Private Sub Fill_Combo(ByVal CB As ComboBox, ByVal SQL As String)
        Dim T As DataTable = Read_Table(SQL)
        CB.Items.Clear()
        For Each R As DataRow In T.Rows
            Dim S As String = Txt(R(0))
            If S <> "" And Not CB.Items.Contains(S) Then CB.Items.Add(S)
        Next
    End Sub

    ''' <summary>
    ''' The values already used in SField of STable, for typing help.
    ''' </summary>
    Public Sub Read_Text(ByVal CB As ComboBox, ByVal STable As String, ByVal SField As String)
        Fill_Combo(CB, "SELECT DISTINCT [" & SField & "] FROM [" & STable & "] ORDER BY [" & SField & "]")
    End Sub

    ''' <summary>
    ''' As Read_Text, for the rows chosen by SWhere (" Where ...").
    ''' </summary>
    Public Sub Read_Text_Where(ByVal CB As ComboBox, ByVal STable As String, ByVal SField As String, ByVal SWhere As String)
        Fill_Combo(CB, "SELECT DISTINCT [" & SField & "] FROM [" & STable & "]" & SWhere & " ORDER BY [" & SField & "]")
    End Sub

    ' Categories (Stock_W).
    Public Sub Read_Group(ByVal CB As ComboBox)
        Fill_Combo(CB, "SELECT [Name] FROM [Stock_W] ORDER BY [Code]")
    End Sub

    ' Sections (ACC_Z), held in Stock_A.Mensure.
    Public Sub Read_Mensure(ByVal CB As ComboBox)
        Fill_Combo(CB, "SELECT [Ras] FROM [ACC_Z] ORDER BY [Number]")
    End Sub

    ' Warehouses (Stock_V).
    Public Sub Read_Stock(ByVal CB As ComboBox)
        Fill_Combo(CB, "SELECT [Name] FROM [Stock_V] ORDER BY [Number]")
    End Sub

    ' Currencies (ACC_Y).
    Public Sub Read_SMoney(ByVal CB As ComboBox)
        Fill_Combo(CB, "SELECT [Money] FROM [ACC_Y] ORDER BY [Number]")
    End Sub

    ''' <summary>
    ''' Currencies in CB, with their symbol in LRMoney and rate in LSolM at the same index.
    ''' </summary>
    Public Sub Read_Money(ByVal CB As ComboBox, ByVal LRMoney As ListBox, ByVal LSolM As ListBox)
        Dim T As DataTable = Read_Table("SELECT [Money], [RMoney], [SolM] FROM [ACC_Y] ORDER BY [Number]")
        CB.Items.Clear() : LRMoney.Items.Clear() : LSolM.Items.Clear()
        For Each R As DataRow In T.Rows
            CB.Items.Add(Txt(R("Money")))
            LRMoney.Items.Add(Txt(R("RMoney")))
            LSolM.Items.Add(Num(R("SolM")))
        Next
    End Sub

    ' Unit names of the products (Type1 and Type2 of Stock_A).
    Public Sub Read_SType(ByVal CB As ComboBox)
        Fill_Combo(CB, "SELECT DISTINCT [Type1] FROM [Stock_A] UNION SELECT DISTINCT [Type2] FROM [Stock_A]")
    End Sub

    ' Sale prices a product list can show (those held in Stock_A), in the screen language.
    Public Sub Read_TSale(ByVal CB As ComboBox)
        CB.Items.Clear()
        For i As Integer = 0 To 10
            If i <> 6 Then
                If xLang = 0 Then CB.Items.Add(Names_A(i)) Else CB.Items.Add(Names_E(i))
            End If
        Next
    End Sub

    ' Printers installed on this computer.
    Public Sub Read_Printer(ByVal CB As ComboBox)
        CB.Items.Clear()
        For Each P As String In PrinterSettings.InstalledPrinters
            CB.Items.Add(P)
        Next
    End Sub
#End Region

#Region "Numbers and codes"
    ''' <summary>
    ''' Next free numeric Code of STable (ACC_A or ACC_B): one above the highest one used.
    ''' </summary>
    Public Function Read_SCode(ByVal Code1 As String, ByVal Code2 As String, ByVal Code3 As String, ByVal Code4 As String, ByVal IsNum As Boolean, ByVal STable As String) As String
        Return Next_Code(STable)
    End Function

    ' Next free numeric Code of a category table (Stock_W).
    Public Function Read_SCode_Stock(ByVal STable As String) As String
        Return Next_Code(STable)
    End Function

    Private Function Next_Code(ByVal STable As String) As String
        Dim M As Double = 0
        For Each R As DataRow In Read_Table("SELECT [Code] FROM [" & STable & "]").Rows
            If Val(Txt(R(0))) > M Then M = Val(Txt(R(0)))
        Next
        Return CStr(M + 1)
    End Function

    ''' <summary>
    ''' Next Z report number (ACC_S.NumB).
    ''' </summary>
    Public Sub Read_NumB_ACC_S(ByRef N As Integer)
        N = Num(Read_Table("SELECT Max([NumB]) FROM [ACC_S]").Rows(0)(0)) + 1
    End Sub

    ''' <summary>
    ''' Next order number (Stock_F.NumB) of the invoices of kind NoInv, and the invoice number
    ''' made from it (see Make_NumInv).
    ''' </summary>
    Public Sub Read_NumB_Stock_F(ByVal NoInv As String, ByRef NumB As Long, ByRef NumInv As String)
        NumB = Num(Read_Table("SELECT Max([NumB]) FROM [Stock_F] WHERE [NoInv] = @P0", NoInv).Rows(0)(0)) + 1
        NumInv = Make_NumInv(NumB)
    End Sub

    ''' <summary>
    ''' As Read_NumB_Stock_F, numbered among the posted invoices of kind NoInv only, so that
    ''' posted invoices carry consecutive numbers while drafts wait.
    ''' </summary>
    Public Sub Read_Send_NumB_Stock_F(ByVal NoInv As String, ByRef NumB As Long, ByRef NumInv As String)
        NumB = Num(Read_Table("SELECT Max([NumB]) FROM [Stock_F] WHERE [NoInv] = @P0 And [Send] = " & Change_To_String(True), NoInv).Rows(0)(0)) + 1
        NumInv = Make_NumInv(NumB)
    End Sub

    ' The invoice number for counter N, as the renumbering of the invoice list builds it: with
    ' the annual series (Users_Check(4)) the year, the branch code and the counter in
    ' InvDigit digits, else the counter.
    Private Function Make_NumInv(ByVal N As Long) As String
        If Not Users_Check(4) Then Return CStr(N)
        Dim S As String
        If tUsers_ACC_T_InvDigit <> "" Then S = N.ToString(tUsers_ACC_T_InvDigit) Else S = CStr(N)
        If Users_ACC_T_Year <> 0 Then Return CStr(Users_ACC_T_Year) & Users_ACC_T_Part & S
        Return Users_ACC_T_Part & S
    End Function

    ''' <summary>
    ''' Next daily order number (Stock_F.PayTime) of the invoices of kind NoInv on SDate. It is
    ''' one series per day, so that an invoice is found by its date and daily number.
    ''' </summary>
    Public Sub Read_PayTime_Stock_F(ByVal NoInv As String, ByVal SDate As Date, ByVal TPay As String, ByRef PayTime As String)
        PayTime = CStr(Num(Read_Table("SELECT Max([PayTime]) FROM [Stock_F] WHERE [NoInv] = @P0 And [Date] = @P1", NoInv, SDate.Date).Rows(0)(0)) + 1)
    End Sub

    ''' <summary>
    ''' First and last date of the rows of STable (today when it is empty).
    ''' </summary>
    Public Sub Get_Dates(ByRef FDate As Date, ByRef TDate As Date, ByVal STable As String)
        Dim T As DataTable = Read_Table("SELECT Min([Date]), Max([Date]) FROM [" & STable & "]")
        If IsDBNull(T.Rows(0)(0)) Then FDate = Today Else FDate = CDate(T.Rows(0)(0))
        If IsDBNull(T.Rows(0)(1)) Then TDate = Today Else TDate = CDate(T.Rows(0)(1))
    End Sub
#End Region

#Region "Grids"
    ''' <summary>
    ''' Column I of DG gets the caption Captions(I) and the width Widths(I); width 0 hides it.
    ''' </summary>
    Public Sub Flex_Size_Caption(ByVal DG As DataGridView, ByVal Fields As ListBox, ByVal Captions As ListBox, ByVal Widths As ListBox)
        For i As Integer = 0 To Math.Min(DG.ColumnCount, Fields.Items.Count) - 1
            DG.Columns(i).HeaderText = Captions.Items(i).ToString()
            If Val(Widths.Items(i).ToString()) = 0 Then
                DG.Columns(i).Visible = False
            Else
                DG.Columns(i).Visible = True
                DG.Columns(i).Width = Val(Widths.Items(i).ToString())
            End If
        Next
    End Sub

    ''' <summary>
    ''' The next visible, editable column after Col (-1 gives the first one); -1 past the last.
    ''' </summary>
    Public Function CCell(ByVal DG As DataGridView, ByVal Col As Integer) As Integer
        For i As Integer = Col + 1 To DG.ColumnCount - 1
            If DG.Columns(i).Visible And Not DG.Columns(i).ReadOnly Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The kitchen sections (Stock_A.Mensure, grid column 6) of the items in DG, each once.
    ''' </summary>
    Public Sub Fill_Sections_For_Table(ByRef Section As String, ByVal Sections As ListBox, ByVal DG As DataGridView)
        Sections.Items.Clear()
        Section = ""
        For i As Integer = 0 To DG.RowCount - 1
            If Txt(DG.Item(2, i).Value) <> "" Then
                Dim S As String = Txt(DG.Item(6, i).Value)
                If S <> "" And Not Sections.Items.Contains(S) Then Sections.Items.Add(S)
            End If
        Next
    End Sub

    ''' <summary>
    ''' English name and category number of the product SCode, for grid columns 18 and 19.
    ''' </summary>
    Public Sub Read_NameE(ByVal SCode As Object, ByRef NameE As Object, ByRef GNum As Object)
        Dim T As DataTable = Read_Table("SELECT [NameE], [GNum] FROM [Stock_A] WHERE [Code] = @P0", Txt(SCode))
        If T.Rows.Count > 0 Then
            NameE = Txt(T.Rows(0)("NameE"))
            GNum = Txt(T.Rows(0)("GNum"))
        End If
    End Sub

    ''' <summary>
    ''' With gifts on, a product sold with a gift rule (Stock_A: every NumT sold bring Gift of
    ''' product CodeG in unit TypeG2) gets its free line below the current row of DG, or has it
    ''' updated: quantity from the current row's quantity, price 0.
    ''' </summary>
    Public Sub Add_Free_Item(ByVal NumRec As Long, ByVal DG As DataGridView, ByVal SCode As String)
        If DG.CurrentRow Is Nothing Then Exit Sub
        Dim Row As Integer = DG.CurrentRow.Index
        Dim A As DataTable = Read_Table("SELECT * FROM [Stock_A] WHERE [Code] = @P0", Txt(DG.Item(2, Row).Value))
        If A.Rows.Count = 0 Then Exit Sub
        Dim GCode As String = Txt(A.Rows(0)("CodeG"))
        Dim Per As Double = Num(A.Rows(0)("NumT"))
        If GCode = "" Or Per <= 0 Then Exit Sub
        Dim Free As Double = Int(Num(DG.Item(8, Row).Value) / Per) * Num(A.Rows(0)("Gift"))
        Dim G As DataTable = Read_Table("SELECT * FROM [Stock_A] WHERE [Code] = @P0", GCode)
        If G.Rows.Count = 0 Then Exit Sub
        Dim Mark As String = If(xLang = 0, "هدية", "Gift")
        Dim R As Integer = Row + 1
        If Not (R < DG.RowCount AndAlso Txt(DG.Item(2, R).Value) = GCode AndAlso Txt(DG.Item(15, R).Value) = Mark) Then
            If Free <= 0 Then Exit Sub
            DG.Rows.Insert(R, 1)
        End If
        DG.Item(0, R).Value = DG.Item(0, Row).Value
        DG.Item(1, R).Value = Txt(G.Rows(0)("SGroup"))
        DG.Item(2, R).Value = GCode
        DG.Item(3, R).Value = Txt(G.Rows(0)("NameA"))
        DG.Item(4, R).Value = Txt(G.Rows(0)("Source"))
        DG.Item(6, R).Value = Txt(G.Rows(0)("Mensure"))
        DG.Item(7, R).Value = Txt(G.Rows(0)("Color"))
        DG.Item(8, R).Value = Free
        If Txt(A.Rows(0)("TypeG2")) <> "" Then DG.Item(9, R).Value = Txt(A.Rows(0)("TypeG2")) Else DG.Item(9, R).Value = Txt(G.Rows(0)("Type1"))
        DG.Item(10, R).Value = 0
        DG.Item(11, R).Value = 0
        DG.Item(12, R).Value = 0
        DG.Item(13, R).Value = 0
        DG.Item(15, R).Value = Mark
        DG.Item(17, R).Value = Flag(G.Rows(0)("Gather"))
        DG.Item(18, R).Value = Txt(G.Rows(0)("NameE"))
        DG.Item(19, R).Value = Txt(G.Rows(0)("GNum"))
    End Sub
#End Region

#Region "Prices"
    ' Stock_A column of a sale price name (either language) for unit U (1 or 2).
    Private Function Sale_Column(ByVal SName As String, ByVal U As Integer) As String
        Select Case Array.IndexOf(Names_A, To_Arabic(SName))
            Case 0 To 5 : Return "Sale" & (U - 1) & (Array.IndexOf(Names_A, To_Arabic(SName)) + 1)
            Case 6, 7 : Return "LSale" & U
            Case 8 : Return "OSale" & U
            Case 9 : Return "WSale" & U
            Case 10 : Return "ASale" & U
        End Select
        Return "Sale" & (U - 1) & "1"
    End Function

    ''' <summary>
    ''' Sets SPrice1 and SPrice2 to the Stock_A columns (unit 1 and unit 2) of the sale price
    ''' named SaleName.
    ''' </summary>
    Public Sub Get_Prices(ByVal SaleName As String)
        SPrice1 = Sale_Column(SaleName, 1)
        SPrice2 = Sale_Column(SaleName, 2)
    End Sub

    ' 2 when SType is the product's second unit (Type2), else 1.
    Private Function Unit_Of(ByVal Item As DataRow, ByVal SType As String) As Integer
        If SType <> "" And SType = Txt(Item("Type2")) And SType <> Txt(Item("Type1")) Then Return 2
        Return 1
    End Function

    ' Rate (ACC_Y.SolM) of a currency; 1 when it is unknown.
    Private Function Money_SolM(ByVal Money As String) As Double
        Dim T As DataTable = Read_Table("SELECT [SolM] FROM [ACC_Y] WHERE [Money] = @P0", Money)
        If T.Rows.Count > 0 AndAlso Num(T.Rows(0)(0)) <> 0 Then Return Num(T.Rows(0)(0))
        Return 1
    End Function

    ''' <summary>
    ''' Unit price of product SCode in unit SType for the sale price TSale (either language).
    ''' "Last Price" is the last price the account CodeA paid (Stock_D). With Convert True the
    ''' price is turned into the invoice currency SMoney of rate SolM.
    ''' </summary>
    Public Function Get_UPrice(ByVal SCode As String, ByVal CodeA As String, ByVal SType As String, ByVal TSale As String, ByVal SolM As Double, ByVal SMoney As String, ByVal Convert As Boolean) As Double
        Dim A As DataTable = Read_Table("SELECT * FROM [Stock_A] WHERE [Code] = @P0", SCode)
        If A.Rows.Count = 0 Then Return 0
        Dim Item As DataRow = A.Rows(0)
        Dim U As Integer = Unit_Of(Item, SType)
        Dim Price As Double
        Dim Money As String = Txt(Item("Money"))
        Dim Rate As Double = 0
        If To_Arabic(TSale) = Names_A(6) Then
            Dim D As DataTable = Read_Table("SELECT * FROM [Stock_D] WHERE [CodeA] = @P0 And [CodeB] = @P1 And [Type] = @P2 ORDER BY [Date] DESC, [Id] DESC", CodeA, SCode, SType)
            If D.Rows.Count > 0 Then
                Price = Num(D.Rows(0)("UPrice"))
                Money = Txt(D.Rows(0)("Money"))
                Rate = Num(D.Rows(0)("SolM"))
            Else
                Price = Num(Item(Sale_Column(Names_A(0), U)))
            End If
        Else
            Price = Num(Item(Sale_Column(TSale, U)))
        End If
        If Convert And Money <> SMoney And SolM <> 0 Then
            If Rate = 0 Then Rate = Money_SolM(Money)
            Price = Math.Round(Price * Rate / SolM, Users_Digits)
        End If
        Return Price
    End Function

    ''' <summary>
    ''' When the scanned text fits the scale label of the settings (prefix BarCode1 of length
    ''' BarCode2, product field from BarCode3 of length BarCode4, weight or price field from
    ''' BarCode5 of length BarCode6 with BarCode7 decimals), sets Is_Scale and BarCode_Kg
    ''' (Scale_Type 0) or BarCode_Price (Scale_Type 1) and returns the product field; otherwise
    ''' returns the text unchanged with Is_Scale False.
    ''' </summary>
    Public Function Check_Scale_BarCode(ByVal SBarCode As String) As String
        Is_Scale = False
        BarCode_Kg = "0"
        BarCode_Price = "0"
        Dim PLen As Integer = Users_ACC_T_BarCode2
        If PLen <= 0 Or Users_ACC_T_BarCode3 <= 0 Or Users_ACC_T_BarCode4 <= 0 Or Users_ACC_T_BarCode5 <= 0 Or Users_ACC_T_BarCode6 <= 0 Then Return SBarCode
        If Len(SBarCode) < Users_ACC_T_BarCode5 + Users_ACC_T_BarCode6 - 1 Then Return SBarCode
        If Left(SBarCode, PLen) <> CLng(Users_ACC_T_BarCode1).ToString(New String("0"c, PLen)) Then Return SBarCode
        Dim Value As Double = Val(Mid(SBarCode, Users_ACC_T_BarCode5, Users_ACC_T_BarCode6)) / 10 ^ Users_ACC_T_BarCode7
        If Users_ACC_T_Scale_Type = 0 Then BarCode_Kg = CStr(Value) Else BarCode_Price = CStr(Value)
        Is_Scale = True
        Return Mid(SBarCode, Users_ACC_T_BarCode3, Users_ACC_T_BarCode4)
    End Function
#End Region

#Region "Stock balances"
    ' Invoice kinds that bring goods in (and the returns of sales); every other kind takes out.
    Private Function Is_In(ByVal NoInv As String) As Boolean
        Select Case NoInv
            Case "مشتريات", "إدخال", "إدخال أمانات", "أول المدة", "مر.مبيعات", "مر.مبيعات نقدية"
                Return True
        End Select
        Return False
    End Function

    ' Cost of one unit U of the product in its own currency: the fixed cost, else the average
    ' cost, else the last cost, else the last purchase price.
    Private Function Unit_Cost(ByVal Item As DataRow, ByVal U As Integer) As Double
        For Each C As String In {"6", "4", "2", "1"}
            Dim V As Double = Num(Item("Pur" & (U - 1) & C))
            If V <> 0 Then Return V
        Next
        Return 0
    End Function

    ' Converts an amount of the invoice currency (rate SolM) into the product's currency.
    Private Function To_Item_Money(ByVal Item As DataRow, ByVal Amount As Double, ByVal Money As String, ByVal SolM As Double) As Double
        If Txt(Item("Money")) = Money Or SolM = 0 Then Return Amount
        Return Amount * SolM / Money_SolM(Txt(Item("Money")))
    End Function

    ''' <summary>
    ''' Books a movement of Qty units (unit of SType) of the product Item in (Sign 1) or out
    ''' (Sign -1) on Stock_A and on its Stock_B row (Number, Stock, Mensure, Color). The U
    ''' columns count every invoice, the others posted invoices only; a posted movement also
    ''' moves the stock value Rased by Value, the product's SolRet by Profit and, for a sale at
    ''' UPrice, the last/highest/lowest/average sale prices. Returns True when the product is a
    ''' stock item whose balance has gone below zero.
    ''' </summary>
    Private Function Book_Item(ByVal Item As DataRow, ByVal Stock As String, ByVal Mensure As String, ByVal Color As String, ByVal SType As String, ByVal Qty As Double, ByVal Send As Boolean, ByVal Sign As Integer, ByVal Value As Double, ByVal Profit As Double, ByVal UPrice As Double) As Boolean
        Dim U As Integer = Unit_Of(Item, SType)
        Dim Number As Long = Num(Item("Number"))
        Dim B As DataTable = Read_Table("SELECT * FROM [Stock_B] WHERE [Number] = @P0 And [Stock] = @P1 And [Mensure] = @P2 And [Color] = @P3", Number, Stock, Mensure, Color)
        Dim BRow As DataRow = Nothing
        If B.Rows.Count > 0 Then
            BRow = B.Rows(0)
        Else
            Run_SQL("INSERT INTO [Stock_B] ([Number], [Code], [Stock], [Mensure], [Color]) VALUES (@P0, @P1, @P2, @P3, @P4)", Number, Txt(Item("Code")), Stock, Mensure, Color)
        End If
        Dim Now1 As Double = Book_Row("Stock_A", Item, "[Number] = @PW0", {Number}, U, Qty, Send, Sign, Value, Profit, UPrice)
        Book_Row("Stock_B", BRow, "[Number] = @PW0 And [Stock] = @PW1 And [Mensure] = @PW2 And [Color] = @PW3", {Number, Stock, Mensure, Color}, U, Qty, Send, Sign, Value, Profit, UPrice)
        Return Txt(Item("NoPec")) = "مخزنية" And Now1 < 0
    End Function

    ' Writes the new counters of one Stock_A or Stock_B row (Row Nothing: a row still at zero)
    ' and returns its whole balance, UNumNow1 + UNumNow2 * NumType, counted in the first unit.
    Private Function Book_Row(ByVal STable As String, ByVal Row As DataRow, ByVal SWhere As String, ByVal WhereValues() As Object, ByVal U As Integer, ByVal Qty As Double, ByVal Send As Boolean, ByVal Sign As Integer, ByVal Value As Double, ByVal Profit As Double, ByVal UPrice As Double) As Double
        Dim Cols As New List(Of String)
        Dim Vals As New List(Of Object)
        Dim Cur As Func(Of String, Double) = Function(C As String) If(Row Is Nothing, 0, Num(Row(C)))
        Dim Move As String = If(Sign > 0, "NumIn", "NumOut")
        Cols.Add("U" & Move & U) : Vals.Add(Cur("U" & Move & U) + Qty)
        Cols.Add("UNumNow" & U) : Vals.Add(Cur("UNumNow" & U) + Sign * Qty)
        If Send Then
            Cols.Add(Move & U) : Vals.Add(Cur(Move & U) + Qty)
            Cols.Add("NumNow" & U) : Vals.Add(Cur("NumNow" & U) + Sign * Qty)
            Cols.Add("Rased" & U) : Vals.Add(Math.Round(Cur("Rased" & U) + Sign * Value, Users_Digits))
            Cols.Add("SolRet") : Vals.Add(Math.Round(Cur("SolRet") + Profit, Users_Digits))
            If Sign < 0 And UPrice <> 0 And Qty > 0 Then
                Dim Sold As Double = Cur("NumOut" & U)
                Cols.Add("LSale" & U) : Vals.Add(UPrice)
                Cols.Add("OSale" & U) : Vals.Add(Math.Max(Cur("OSale" & U), UPrice))
                If Cur("WSale" & U) = 0 Or UPrice < Cur("WSale" & U) Then
                    Cols.Add("WSale" & U) : Vals.Add(UPrice)
                End If
                Cols.Add("ASale" & U) : Vals.Add(Math.Round((Cur("ASale" & U) * Sold + UPrice * Qty) / (Sold + Qty), Users_Digits))
            End If
        End If
        Dim SQL As String = "UPDATE [" & STable & "] SET "
        For i As Integer = 0 To Cols.Count - 1
            If i > 0 Then SQL &= ", "
            SQL &= "[" & Cols(i) & "] = @P" & i
        Next
        Dim W As String = SWhere
        For i As Integer = 0 To WhereValues.Length - 1
            W = W.Replace("@PW" & i, "@P" & (Cols.Count + i))
            Vals.Add(WhereValues(i))
        Next
        Run_SQL(SQL & " WHERE " & W, Vals.ToArray())
        Dim Now1 As Double = If(U = 1, Vals(1), Cur("UNumNow1"))
        Dim Now2 As Double = If(U = 2, Vals(1), Cur("UNumNow2"))
        If STable = "Stock_A" Then Return Now1 + Now2 * Num(Row("NumType"))
        Return Now1
    End Function

    ' The Stock_A row of a product by Code or by Number; Nothing when there is none.
    Private Function Item_Row(ByVal Field As String, ByVal Value As Object) As DataRow
        Dim T As DataTable = Read_Table("SELECT * FROM [Stock_A] WHERE [" & Field & "] = @P0", Value)
        If T.Rows.Count = 0 Then Return Nothing
        Return T.Rows(0)
    End Function

    ''' <summary>
    ''' Books one ordinary invoice line (product SCode, Qty of unit SType at UPrice, line Total)
    ''' on the balances, and returns in SolRet the line's profit: its total plus its Share of the
    ''' invoice's other charges less its cost (in the invoice currency Money, rate SolM).
    ''' PassGo tells whether a stock item has gone below zero.
    ''' </summary>
    Public Sub Add_Items_Balance(ByVal NoInv As String, ByVal Money As String, ByVal SolM As Double, ByVal Share As Double, ByVal Send As Object, ByVal SCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal Color As String, ByVal SType As String, ByVal Qty As Double, ByVal UPrice As Double, ByVal Total As Double, ByRef SolRet As Double, ByVal Number As Long, ByVal SDate As Date)
        PassGo = False
        SolRet = 0
        Dim Item As DataRow = Item_Row("Code", SCode)
        If Item Is Nothing Then Exit Sub
        Dim U As Integer = Unit_Of(Item, SType)
        Dim Cost As Double = Qty * Unit_Cost(Item, U)
        If Is_In(NoInv) Then
            PassGo = Book_Item(Item, Stock, Mensure, Color, SType, Qty, Flag(Send), 1, To_Item_Money(Item, Total + Share, Money, SolM), 0, 0)
        Else
            Dim CostInv As Double = Cost
            If Txt(Item("Money")) <> Money And SolM <> 0 Then CostInv = Cost * Money_SolM(Txt(Item("Money"))) / SolM
            SolRet = Math.Round(Total + Share - CostInv, Users_Digits)
            PassGo = Book_Item(Item, Stock, Mensure, Color, SType, Qty, Flag(Send), -1, Cost, To_Item_Money(Item, SolRet, Money, SolM), UPrice)
        End If
    End Sub

    ''' <summary>
    ''' Takes back what Add_Items_Balance booked for a line being deleted (all values as text,
    ''' as the invoice and line rows give them).
    ''' </summary>
    Public Sub Remove_Items_Balance(ByVal NoInv As String, ByVal Money As String, ByVal SolM As String, ByVal STotal As String, ByVal SolOther As String, ByVal SolH As String, ByVal Send As String, ByVal SCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal Color As String, ByVal SType As String, ByVal Qty As String, ByVal Total As String, ByVal SolRet As String, ByVal Number As String)
        Dim Item As DataRow = Item_Row("Code", SCode)
        If Item Is Nothing Then Exit Sub
        Dim Share As Double = 0
        If Val(STotal) <> 0 Then Share = Val(Total) * (Val(SolOther) - Val(SolH)) / Val(STotal)
        If Is_In(NoInv) Then
            Book_Item(Item, Stock, Mensure, Color, SType, -Val(Qty), Flag(Send), 1, -To_Item_Money(Item, Val(Total) + Share, Money, Val(SolM)), 0, 0)
        Else
            Dim Cost As Double = To_Item_Money(Item, Val(Total) + Share - Val(SolRet), Money, Val(SolM))
            Book_Item(Item, Stock, Mensure, Color, SType, -Val(Qty), Flag(Send), -1, -Cost, -To_Item_Money(Item, Val(SolRet), Money, Val(SolM)), 0)
        End If
    End Sub

    ''' <summary>
    ''' Bundles (products made of the components listed in Stock_C). From a sale (Lines True):
    ''' with Gather False the bundle NumCode of quantity Qty is taken apart, each component is
    ''' written as a line of invoice Number (TypeE 'X', numbered from NumP) and taken out of
    ''' stock, and Amount returns the total of the components; with Gather True the bundle
    ''' itself comes into stock at the unit value Amount. From a rebuild (Lines False) the line
    ''' of product NumCode already exists and only its balance is booked: a component (Gather
    ''' False) out, a bundle (Gather True) in, at the unit value Amount.
    ''' </summary>
    Public Sub Add_Items_Gather(ByVal Number As Long, ByVal NoInv As String, ByVal Money As String, ByVal SolM As Double, ByVal Send As Object, ByVal NumCode As Long, ByVal Stock As String, ByVal Mensure As String, ByVal Color As String, ByVal SType As String, ByVal Qty As Double, ByVal Gather As Object, ByRef Amount As Double, ByVal Lines As Boolean, ByVal SDate As Date, ByVal Serial As String)
        Dim Item As DataRow = Item_Row("Number", NumCode)
        If Item Is Nothing Then Exit Sub
        If Flag(Gather) Then
            Book_Item(Item, Stock, Mensure, Color, SType, Qty, Flag(Send), 1, To_Item_Money(Item, Qty * Amount, Money, SolM), 0, 0)
        ElseIf Not Lines Then
            Book_Item(Item, Stock, Mensure, Color, SType, Qty, Flag(Send), -1, To_Item_Money(Item, Qty * Amount, Money, SolM), 0, 0)
        Else
            Amount = 0
            For Each C As DataRow In Read_Table("SELECT * FROM [Stock_C] WHERE [Number] = @P0 ORDER BY [Id]", NumCode).Rows
                Dim Part As DataRow = Item_Row("Number", Num(C("NumCode")))
                If Part Is Nothing Then Part = Item_Row("Code", Txt(C("Code")))
                If Part IsNot Nothing Then
                    Dim CQty As Double = Qty * Num(C("Qty"))
                    Dim CPrice As Double = Num(C("UPrice"))
                    Dim CTotal As Double = Math.Round(CQty * CPrice, Users_Digits)
                    Amount += CTotal
                    Run_SQL("INSERT INTO [Stock_G] ([Number], [Num], [Stock], [SGroup], [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]) " & _
                            "VALUES (@P0, @P1, @P2, @P3, @P4, @P5, @P6, @P7, '', '', @P8, @P9, @P10, @P11, @P12, 'X', 0, 0, @P13, @P14, @P15, 0, 0, " & Change_To_String(False) & ")", _
                            Number, NumP, Stock, Txt(Part("SGroup")), CLng(Num(Part("Number"))), Txt(Part("Code")), Txt(Part("NameA")), Serial, _
                            Txt(C("Mensure")), Txt(C("Color")), SDate.Date, SDate.Date, Txt(C("Type")), CQty, CPrice, CTotal)
                    NumP += 1
                    Book_Item(Part, Stock, Txt(C("Mensure")), Txt(C("Color")), Txt(C("Type")), CQty, Flag(Send), -1, To_Item_Money(Part, CTotal, Money, SolM), 0, 0)
                End If
            Next
            Amount = Math.Round(Amount, Users_Digits)
        End If
    End Sub

    ''' <summary>
    ''' Takes the saved lines of invoice Number back from the stock balances, each line the way it
    ''' was booked (Remove_Items_Balance, or Remove_Items_Gather for the lines of a bundle).
    ''' </summary>
    Public Sub Remove_Invoice_Items(ByVal Number As Long)
        Dim DS As New DataSet
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = @P0", "Stock_F", DS, Number)
        Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = @P0", "Stock_G", DS, Number)
        For Each G As DataRow In DS.Tables("Stock_G").Rows
            With DS.Tables("Stock_F").Rows(0)
                If G("TypeE").ToString = "" Then
                    Remove_Items_Balance(.Item("NoInv").ToString, .Item("Money").ToString, .Item("SolM").ToString, .Item("Total").ToString, .Item("SolOther").ToString, .Item("SolH").ToString, .Item("Send").ToString, G("Code").ToString, G("Stock").ToString, G("Mensure").ToString, G("Color").ToString, G("Type").ToString, G("Qty").ToString, G("Total").ToString, G("SolRet").ToString, Number)
                Else
                    Remove_Items_Gather(.Item("NoInv").ToString, .Item("Money").ToString, .Item("SolM").ToString, .Item("Send").ToString, G("Code").ToString, G("Stock").ToString, G("Mensure").ToString, G("Color").ToString, G("Type").ToString, G("Qty").ToString, G("Total").ToString, G("Gather").ToString, Number)
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Takes back the balance of a bundle line (TypeE 'X') being deleted: a component goes back
    ''' into stock, a bundle comes out again, at the line Total.
    ''' </summary>
    Public Sub Remove_Items_Gather(ByVal NoInv As String, ByVal Money As String, ByVal SolM As String, ByVal Send As String, ByVal SCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal Color As String, ByVal SType As String, ByVal Qty As String, ByVal Total As String, ByVal Gather As String, ByVal Number As String)
        Dim Item As DataRow = Item_Row("Code", SCode)
        If Item Is Nothing Then Exit Sub
        Dim Value As Double = To_Item_Money(Item, Val(Total), Money, Val(SolM))
        If Flag(Gather) Then
            Book_Item(Item, Stock, Mensure, Color, SType, -Val(Qty), Flag(Send), 1, -Value, 0, 0)
        Else
            Book_Item(Item, Stock, Mensure, Color, SType, -Val(Qty), Flag(Send), -1, -Value, 0, 0)
        End If
    End Sub
#End Region

#Region "User passwords"
    ''' <summary>
    ''' The form in which a user's password is kept in Users.PassWord: "$", then a random
    ''' 8-byte salt and the 20-byte PBKDF2 key of Pass (10000 rounds), both in Base64, 41
    ''' characters in all. Given Salt, the key is made with that salt (see Pass_Check).
    ''' </summary>
    Public Function Pass_Hash(ByVal Pass As String, Optional ByVal Salt() As Byte = Nothing) As String
        If Salt Is Nothing Then
            Salt = New Byte(7) {}
            Using R As RandomNumberGenerator = RandomNumberGenerator.Create()
                R.GetBytes(Salt)
            End Using
        End If
        Using K As New Rfc2898DeriveBytes(Pass, Salt, 10000)
            Return "$" & Convert.ToBase64String(Salt) & Convert.ToBase64String(K.GetBytes(20))
        End Using
    End Function

    ''' <summary>
    ''' True when the typed password Pass is the one kept in Stored. A Stored value not in the
    ''' form Pass_Hash makes (a password saved before passwords were hashed, or the empty
    ''' PassWord of a user row not saved yet) is compared as it is, so those users still sign in.
    ''' </summary>
    Public Function Pass_Check(ByVal Pass As String, ByVal Stored As String) As Boolean
        If Not Regex.IsMatch(Stored, "^\$[A-Za-z0-9+/]{11}=[A-Za-z0-9+/]{27}=$") Then Return Pass = Stored
        Return Pass_Hash(Pass, Convert.FromBase64String(Stored.Substring(1, 12))) = Stored
    End Function
#End Region

#Region "Devices and licence"
    ''' <summary>
    ''' Opens the cash drawer wired to the receipt printer (Users_Text01): prints a page that
    ''' carries the printer's drawer-kick code (ESC p 0 25 250).
    ''' </summary>
    Public Sub OpenCashdrawer()
        Try
            Dim PD As New PrintDocument
            PD.PrinterSettings.PrinterName = Users_Text01
            AddHandler PD.PrintPage, AddressOf Cashdrawer_Page
            PD.Print()
            RemoveHandler PD.PrintPage, AddressOf Cashdrawer_Page
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cashdrawer_Page(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Using F As New Font("Courier New", 8)
            e.Graphics.DrawString(Chr(27) & "p" & Chr(0) & Chr(25) & Chr(250), F, Brushes.Black, 0, 0)
        End Using
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Serial number of a plugged-in security key. No key is read on this system, so it is
    ''' always empty.
    ''' </summary>
    Public Function Get_Flash_Serial() As String
        Return ""
    End Function

    ''' <summary>
    ''' The MAC address of the first working network card other than the loopback.
    ''' </summary>
    Public Function MacAddress() As String
        For Each N As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If N.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso N.GetPhysicalAddress().GetAddressBytes().Length > 0 Then
                Return N.GetPhysicalAddress().ToString()
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The key that goes with the text S (four groups of four characters).
    ''' </summary>
    Public Function Get_Serial(ByVal S As String) As String
        Dim H() As Byte
        Using M As MD5 = MD5.Create()
            H = M.ComputeHash(System.Text.Encoding.UTF8.GetBytes(STitle & S))
        End Using
        Dim K As String = BitConverter.ToString(H).Replace("-", "").Substring(0, 16)
        Return K.Substring(0, 4) & "-" & K.Substring(4, 4) & "-" & K.Substring(8, 4) & "-" & K.Substring(12, 4)
    End Function
#End Region

#Region "Copy to SQLite"
    ''' <summary>
    ''' Copies the company tables into an SQLite file the user chooses, with the same table and
    ''' column names, dates as yyyy-MM-dd and flags as 'True'/'False', so that the import screen
    ''' reads the file back as an SQLite source.
    ''' </summary>
    Public Sub BackUp_Database_SQLite()
        FrmMain.SaveFileDialog1.Filter = "Database SQLite Files (*.DB) | *.DB"
        FrmMain.SaveFileDialog1.FileName = ""
        FrmMain.SaveFileDialog1.Title = FrmMain.MenuF8.Text
        FrmMain.SaveFileDialog1.InitialDirectory = ""
        FrmMain.SaveFileDialog1.ValidateNames = False
        FrmMain.SaveFileDialog1.ShowDialog()
        If FrmMain.SaveFileDialog1.FileName = "" Then Exit Sub
        Dim SFile As String = FrmMain.SaveFileDialog1.FileName
        If Not SFile.ToUpper().EndsWith(".DB") Then SFile &= ".DB"
        If System.IO.File.Exists(SFile) Then System.IO.File.Delete(SFile)
        FrmMain.Cursor = Cursors.WaitCursor
        FrmMain.Bar1.Visible = True
        Try
            Copy_To_SQLite(SFile)
            FrmMain.Cursor = Cursors.Default
            FrmMain.Bar1.Visible = False
            FrmMain.SP7.Text = NameData
            MessageBox.Show(LMessage(12), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            FrmMain.Cursor = Cursors.Default
            FrmMain.Bar1.Visible = False
            FrmMain.SP7.Text = NameData
            MessageBox.Show(ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Writes every company table into the new SQLite file SFile.
    Private Sub Copy_To_SQLite(ByVal SFile As String)
        Using Con As New SQLiteConnection("Data Source=" & SFile & ";Version=3;")
            Con.Open()
            For Each STable As String In {"ACC_A", "ACC_B", "ACC_D", "ACC_E", "ACC_K", "ACC_S", "ACC_T", "ACC_X", "ACC_Y", "ACC_Z", "Employee", "Emp_A", "Emp_B", "Emp_C", "Emp_S", "Phones", "Constants", "Others", "Users", "Emp_Users", "List", "Panel", "Stock_A", "Stock_B", "Stock_C", "Stock_D", "Stock_F", "Stock_G", "Stock_I", "Stock_J", "Stock_L", "Stock_M", "Stock_V", "Stock_W"}
                If xLang = 0 Then FrmMain.SP7.Text = "جاري نسخ جدول " & STable Else FrmMain.SP7.Text = "Copying " & STable & " Table ..."
                Dim T As DataTable = Read_Table("SELECT * FROM [" & STable & "]")
                Dim Defs As New List(Of String)
                Dim Names As New List(Of String)
                Dim Marks As New List(Of String)
                For i As Integer = 0 To T.Columns.Count - 1
                    Dim C As DataColumn = T.Columns(i)
                    Dim SType As String = "nvarchar"
                    Select Case Type.GetTypeCode(C.DataType)
                        Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                            SType = "bigint"
                        Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                            SType = "float"
                        Case TypeCode.DateTime
                            SType = "date"
                    End Select
                    Defs.Add("[" & C.ColumnName & "] " & SType)
                    Names.Add("[" & C.ColumnName & "]")
                    Marks.Add("@P" & i)
                Next
                Using K As New SQLiteCommand("CREATE TABLE [" & STable & "] (" & String.Join(", ", Defs) & ")", Con)
                    K.ExecuteNonQuery()
                End Using
                FrmMain.Bar1.Maximum = Math.Max(T.Rows.Count, 1)
                FrmMain.Bar1.Value = 0
                Using Tr As SQLiteTransaction = Con.BeginTransaction()
                    Using K As New SQLiteCommand("INSERT INTO [" & STable & "] (" & String.Join(", ", Names) & ") VALUES (" & String.Join(", ", Marks) & ")", Con, Tr)
                        For r As Integer = 0 To T.Rows.Count - 1
                            K.Parameters.Clear()
                            For i As Integer = 0 To T.Columns.Count - 1
                                Dim V As Object = T.Rows(r)(i)
                                If TypeOf V Is Boolean Then
                                    V = If(CBool(V), "True", "False")
                                ElseIf TypeOf V Is Date Then
                                    V = Format(CDate(V), "yyyy-MM-dd")
                                End If
                                K.Parameters.AddWithValue("@P" & i, V)
                            Next
                            K.ExecuteNonQuery()
                            FrmMain.Bar1.Value = r + 1
                        Next
                    End Using
                    Tr.Commit()
                End Using
                System.Windows.Forms.Application.DoEvents()
            Next
            Con.Close()
        End Using
    End Sub
#End Region

End Module
