''' <summary>
''' Copies accounts, customers, section lists, products with their component rows, and two category
''' lists from the program's current database into an external database. The kind and location of
''' that external database come from the ConnectionImport table of DataBase.Mdb. Check_Connection
''' builds and tests the external connection when the form loads and after the server dialog, and
''' keeps the connection-string prefix and database name that CmdOk_Click reuses. CmdOk_Click swaps
''' the global DatabaseType with tDatabaseType so the main connection objects open on the external
''' database and the t-prefixed ones on the current database. It then walks each table, compares
''' LastDate for rows with the same key, writes the newer rows through Add_To_Data, swaps back and
''' reopens the normal connection. While the form is open the global date format S_Date suits the
''' external database, and it is restored from tS_Date when the form closes.
''' </summary>
Public Class FrmExpE1
    ''' <summary>
    ''' Scratch byte used only as the temporary when CmdOk_Click swaps DatabaseType and
    ''' tDatabaseType, once before the export and once after it.
    ''' </summary>
    Dim Mos As Byte
    ''' <summary>
    ''' Row index shared by the export loops in CmdOk_Click; each loop restarts it at 0, and
    ''' Add_To_Data receives it as Y.
    ''' </summary>
    Dim NumQ As Integer
    ''' <summary>
    ''' Holds the external row found for the key being exported, and later the full external product
    ''' list; it is cleared after every lookup so that Rows(0) belongs to the current lookup.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Holds the rows read from the current database for the table being exported; Add_To_Data
    ''' edits these rows in place before it builds its SQL.
    ''' </summary>
    Dim tDS As New DataSet
    ''' <summary>
    ''' Copy of the global S_Date format taken when the form is built and again on load, before
    ''' Check_Connection overwrites S_Date; FormClosing puts it back.
    ''' </summary>
    Dim tS_Date As String = S_Date
    Dim SType As Byte = 0
    ''' <summary>
    ''' Connection string for the external server without its catalog or database part;
    ''' Check_Connection sets it, and CmdOk_Click completes it with FileName.Text.
    ''' </summary>
    Dim tSrvrConnectionString As String = ""
    Private Sub Check_Connection()
        ' Opens the local settings database beside the executable and reads only the first
        ' ConnectionImport row; its SType selects the external kind: 0 for SQL Server keywords, 1
        ' for a Jet Access file, 2 for a MySQL server on port 3306.
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.CommandText = "SELECT * FROM ConnectionImport"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        DR.Read()
        ' tDatabaseType is shared with CmdOk_Click, which swaps it with DatabaseType while the
        ' export runs.
        tDatabaseType = DR("SType")
        Try
            If tDatabaseType = 0 Then
                If DR("OnLocalComputer") Then
                    ' Local SQL Server reached through Windows authentication, with this machine's
                    ' name as the data source.
                    tSrvrConnectionString = "Data Source=" & My.Computer.Name & ";Integrated Security=SSPI;"
                ElseIf DR("OnComputerServer") Then
                    ' Remote server reached over TCP/IP (DBMSSOCN) with the stored user name and
                    ' password.
                    tSrvrConnectionString = "Data Source=" & DR("ServerIPAddress") & ";Network Library=" & "DBMSSOCN;User Id=" & DR("UserName") & ";Password=" & DR("UserPassword") & ";"
                Else
                    ' Otherwise the SQLExpress named instance at the stored address is used.
                    tSrvrConnectionString = "Data Source=" & DR("ServerIPAddress") & "\SQLExpress;Integrated " & "Security=SSPI;User Id=" & DR("UserName") & ";Password=" & DR("UserPassword") & ";"
                End If
                ' The catalog is the stored ServerName; opening here only proves the database is
                ' reachable, because every connection is closed at the end of this method.
                tGSQLConnection.ConnectionString = tSrvrConnectionString & "Initial Catalog=" & DR("ServerName") & ";"
                tGSQLConnection.Open()
                ' FileName.Text holds the database name or Access file path; CmdOk_Click reads it
                ' back to open the external connection, and an empty value means there is no
                ' usable target.
                FileName.Text = DR("ServerName")
                ' S_Date becomes the date format this kind of database expects, so the dates
                ' Add_To_Data writes fit the target; day 5 of month 3 is written 03/05 before the
                ' year here, 05/03 for Access, and yyyy-03-05 for type 2.
                S_Date = "MM/dd/yyyy"
            ElseIf tDatabaseType = 1 Then
                ' For an Access target, ServerName is the .mdb file path itself.
                tAccessConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=YOUR_DB_PASSWORD;Data Source=" & DR("ServerName") & ";")
                tAccessConnection.Open()
                FileName.Text = DR("ServerName")
                S_Date = "dd/MM/yyyy"
            ElseIf tDatabaseType = 2 Then
                If DR("OnLocalComputer") Then
                    ' All three MySQL branches use port 3306; only the local case fixes the host
                    ' to localhost.
                    tSrvrConnectionString = "Server=localhost;Port=3306;User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                ElseIf DR("OnComputerServer") Then
                    tSrvrConnectionString = "Server=" & DR("ServerIPAddress") & ";Port=3306;User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                Else
                    tSrvrConnectionString = "Server=" & DR("ServerIPAddress") & ";Port=3306;User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                End If
                tMySQLConnection.ConnectionString = tSrvrConnectionString & "Database=" & DR("ServerName") & ";"
                tMySQLConnection.Open()
                FileName.Text = DR("ServerName")
                S_Date = "yyyy-MM-dd"
            End If
            ' This is provisional: the checkbox test below decides the final state of CmdOk.
            CmdOk.Enabled = True
        Catch ex As Exception
            ' Any connection failure blanks FileName, and that keeps CmdOk disabled below.
            FileName.Text = ""
        End Try
        ' CmdOk exports only the CheckBox1 and CheckBox2 groups, so it needs one of them plus a
        ' reachable database; CmdSave also accepts CheckBox3.
        If CheckBox1.Checked Or CheckBox2.Checked Then
            If FileName.Text = "" Then
                CmdOk.Enabled = False
            Else
                CmdOk.Enabled = True
            End If
        Else
            CmdOk.Enabled = False
        End If

        CmdSave.Enabled = CheckBox1.Checked Or CheckBox2.Checked Or CheckBox3.Checked
        ' Closes the reader, the settings database and all three test connections whichever kind
        ' was used, so nothing stays open between this check and the export.
        DR.Close()
        Cn.Close()
        tGSQLConnection.Close()
        tAccessConnection.Close()
        tMySQLConnection.Close()
    End Sub

    Private Sub CmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        ' The form is hidden while POS_Export_Database_Access runs and shown again before it
        ' closes; the False first argument and the three checkbox states are passed as they stand.
        Visible = False
        POS_Export_Database_Access(False, CheckBox1.Checked, CheckBox2.Checked, CheckBox3.Checked)
        Visible = True
        Close()
    End Sub

    Private Sub CmdServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdServer.Click
        ' Progress, database name and CmdOk are reset first, so a cancelled dialog leaves the form
        ' with no usable target until a later check succeeds.
        Bar1.Value = 0
        FileName.Text = ""
        CmdOk.Enabled = False
        If FrmCServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Check_Connection()
    End Sub

    ''' <summary>
    ''' Writes row Y of tDS table S into the external record numbered NumRec; NumRec comes from the
    ''' matching step in CmdOk_Click and is 0 when the external copy is newer, in which case nothing
    ''' is written.
    ''' </summary>
    Private Sub Add_To_Data(ByVal NumRec As Integer, ByVal S As String, ByVal Y As Integer) 'S tebel name,y to reading value
        ' With no local handler, a failed conversion or SQL call propagates to the Try in
        ' CmdOk_Click and ends the whole export.
        On Error GoTo 0
        If NumRec = 0 Then Exit Sub
        Dim tRow As DataRow = tDS.Tables(S).Rows(Y)
        ' Doubles single quotes in every writable, non-null string column of the source row,
        ' because the values are spliced inside '...' literals below; O'Neil becomes O''Neil. The
        ' row is changed in tDS itself, so each row must pass through here only once.
        For Each tCol As DataColumn In tDS.Tables(S).Columns
            If tCol.DataType Is GetType(String) AndAlso Not tCol.ReadOnly AndAlso Not IsDBNull(tRow(tCol)) Then tRow(tCol) = tRow(tCol).ToString.Replace("'", "''")
        Next
        ' Each case builds a SET list from that table's columns: text is quoted, numbers are
        ' inserted bare through ToString, and dates are reformatted with S_Date, which during the
        ' export is the external database's format.
        Select Case S
            Case "ACC_A"
                ' Accounts: Tools is forced to True on the written record instead of being copied,
                ' and the WHERE targets the external record number, not the source's Number.
                Data_UpDate("ACC_A", "[Code] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Code").ToString & "', [Name] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Name").ToString & "', [CodeR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("CodeR").ToString & "', [NameR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("NameR").ToString & "', [Mos] = " & tDS.Tables("ACC_A").Rows(Y).Item("Mos").ToString & ", [NoName] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y).Item("NoName").ToString) & ", [SNoName] = '" & tDS.Tables("ACC_A").Rows(Y).Item("SNoName").ToString & "', [SNoNameE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("SNoNameE").ToString & "', [NameKh] = '" & tDS.Tables("ACC_A").Rows(Y).Item("NameKh").ToString & "', [NameKhE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("NameKhE").ToString & "', [Sol] = " & tDS.Tables("ACC_A").Rows(Y).Item("Sol").ToString & ", [Money] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Money").ToString & "', [RMoney] = '" & tDS.Tables("ACC_A").Rows(Y).Item("RMoney").ToString & "', [Kind] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Kind").ToString & "', [KindE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("KindE").ToString & "', [KindR] = '" & tDS.Tables("ACC_A").Rows(Y).Item("KindR").ToString & "', [Date] = '" & Format(CDate(tDS.Tables("ACC_A").Rows(Y).Item("Date").ToString), S_Date) & "', [Note] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Note").ToString & "', [Nationality] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Nationality").ToString & "', [Phone1] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone1").ToString & "', [Phone2] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone2").ToString & "', [Phone3] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Phone3").ToString & "', [Fax] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Fax").ToString & "', [Identity] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Identity").ToString & "', [EMail] = '" & tDS.Tables("ACC_A").Rows(Y).Item("EMail").ToString & "', [Web] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Web").ToString & "', [Addr1] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr1").ToString & "', [Addr2] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr2").ToString & "', [Addr3] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr3").ToString & "', [Addr4] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr4").ToString & "', [Addr5] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr5").ToString & "', [Addr6] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Addr6").ToString & "', [TSale] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TSale").ToString & "', [TSaleE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TSaleE").ToString & "', [Discount] = " & tDS.Tables("ACC_A").Rows(Y).Item("Discount").ToString & ", [Gift] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y).Item("Gift").ToString) & ", [TPay] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TPay").ToString & "', [TPayE] = '" & tDS.Tables("ACC_A").Rows(Y).Item("TPayE").ToString & "', [Day] = '" & tDS.Tables("ACC_A").Rows(Y).Item("Day").ToString & "', [PayPer] = " & tDS.Tables("ACC_A").Rows(Y).Item("PayPer").ToString & ", [SP] = " & Change_To_String(tDS.Tables("ACC_A").Rows(Y).Item("SP").ToString) & ", [Tools] = " & Change_To_String(True) & ", [UserName] = '" & tDS.Tables("ACC_A").Rows(Y).Item("UserName").ToString & "', [LastDate] = '" & Format(CDate(tDS.Tables("ACC_A").Rows(Y).Item("LastDate").ToString), S_Date) & "'", " Where [Number] = " & NumRec)
            Case "ACC_B"
                ' Customers: SP is forced to True on the written record instead of copying the
                ' source value.
                Data_UpDate("ACC_B", "[Code] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Code").ToString & "', [Name] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Name").ToString & "', [CodeR] = '" & tDS.Tables("ACC_B").Rows(Y).Item("CodeR").ToString & "', [NameR] = '" & tDS.Tables("ACC_B").Rows(Y).Item("NameR").ToString & "', [Mos] = " & tDS.Tables("ACC_B").Rows(Y).Item("Mos").ToString & ", [NoName] = " & Change_To_String(tDS.Tables("ACC_B").Rows(Y).Item("NoName").ToString) & ", [SNoName] = '" & tDS.Tables("ACC_B").Rows(Y).Item("SNoName").ToString & "', [SNoNameE] = '" & tDS.Tables("ACC_B").Rows(Y).Item("SNoNameE").ToString & "', [FRased] = " & tDS.Tables("ACC_B").Rows(Y).Item("FRased").ToString & ", [Money] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Money").ToString & "', [RMoney] = '" & tDS.Tables("ACC_B").Rows(Y).Item("RMoney").ToString & "', [KindR] = '" & tDS.Tables("ACC_B").Rows(Y).Item("KindR").ToString & "', [Note] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Note").ToString & "', [Nationality] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Nationality").ToString & "', [Phone1] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Phone1").ToString & "', [Phone2] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Phone2").ToString & "', [Phone3] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Phone3").ToString & "', [Fax] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Fax").ToString & "', [Identity] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Identity").ToString & "', [Addr1] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Addr1").ToString & "', [Addr2] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Addr2").ToString & "', [Addr3] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Addr3").ToString & "', [Addr4] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Addr4").ToString & "', [Addr5] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Addr5").ToString & "', [Addr6] = '" & tDS.Tables("ACC_B").Rows(Y).Item("Addr6").ToString & "', [Allow] = " & tDS.Tables("ACC_B").Rows(Y).Item("Allow").ToString & ", [SP] = " & Change_To_String(True) & ", [UserName] = '" & tDS.Tables("ACC_B").Rows(Y).Item("UserName").ToString & "', [LastDate] = '" & Format(CDate(tDS.Tables("ACC_B").Rows(Y).Item("LastDate").ToString), S_Date) & "'", " Where [Number] = " & NumRec)
            Case "ACC_X"
                ' Only Note, UserName and LastDate are copied; UserName is also the key
                ' CmdOk_Click matched on, so it is rewritten unchanged.
                Data_UpDate("ACC_X", "[Note] = '" & tDS.Tables("ACC_X").Rows(Y).Item("Note").ToString & "', [UserName] = '" & tDS.Tables("ACC_X").Rows(Y).Item("UserName").ToString & "', [LastDate] = '" & Format(CDate(tDS.Tables("ACC_X").Rows(Y).Item("LastDate").ToString), S_Date) & "'", " Where [Number] = " & NumRec)
            Case "ACC_Z"
                ' Ras, the matching key, is rewritten along with UserName and LastDate.
                Data_UpDate("ACC_Z", "[Ras] = '" & tDS.Tables("ACC_Z").Rows(Y).Item("Ras").ToString & "', [UserName] = '" & tDS.Tables("ACC_Z").Rows(Y).Item("UserName").ToString & "', [LastDate] = '" & Format(CDate(tDS.Tables("ACC_Z").Rows(Y).Item("LastDate").ToString), S_Date) & "'", " Where [Number] = " & NumRec)
            Case "Stock_A"
                ' Products: NoTKE is derived by passing the source NoTK through To_English rather
                ' than copying NoTKE, and SP is forced to True; NumG is copied as is and is
                ' rebuilt later by the renumbering pass in CmdOk_Click.
                Data_UpDate("Stock_A", "[Code] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Code").ToString & "', [NameA] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NameA").ToString & "', [NameE] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NameE").ToString & "', [NoPec] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NoPec").ToString & "', [NoPecE] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NoPecE").ToString & "', [SGroup] = '" & tDS.Tables("Stock_A").Rows(Y).Item("SGroup").ToString & "', [Gather] = " & Change_To_String(tDS.Tables("Stock_A").Rows(Y).Item("Gather").ToString) & ", [FileName] = '" & tDS.Tables("Stock_A").Rows(Y).Item("FileName").ToString & "', [GNum] = " & tDS.Tables("Stock_A").Rows(Y).Item("GNum").ToString & ", [GCode] = '" & tDS.Tables("Stock_A").Rows(Y).Item("GCode").ToString & "', [Quality] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Quality").ToString & "', [Mensure] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Mensure").ToString & "', [Source] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Source").ToString & "', [Place] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Place").ToString & "', [Maker] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Maker").ToString & "', [Color] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Color").ToString & "', [Origin] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Origin").ToString & "', [Style] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Style").ToString & "', [Type1] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Type1").ToString & "', [Type2] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Type2").ToString & "', [Serial1] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Serial1").ToString & "', [Serial2] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Serial2").ToString & "', [NumType] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumType").ToString & ", [DefType] = " & Change_To_String(tDS.Tables("Stock_A").Rows(Y).Item("DefType").ToString) & ", [NumLow] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumLow").ToString & ", [NumHigh] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumHigh").ToString & ", [NH] = " & tDS.Tables("Stock_A").Rows(Y).Item("NH").ToString & ", [VAT] = " & tDS.Tables("Stock_A").Rows(Y).Item("VAT").ToString & ", [Gift] = " & tDS.Tables("Stock_A").Rows(Y).Item("Gift").ToString & ", [NumG] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumG").ToString & ", [CodeG] = '" & tDS.Tables("Stock_A").Rows(Y).Item("CodeG").ToString & "', [TypeG1] = '" & tDS.Tables("Stock_A").Rows(Y).Item("TypeG1").ToString & "', [NumT] = " & tDS.Tables("Stock_A").Rows(Y).Item("NumT").ToString & ", [TypeG2] = '" & tDS.Tables("Stock_A").Rows(Y).Item("TypeG2").ToString & "', [Money] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Money").ToString & "', [RMoney] = '" & tDS.Tables("Stock_A").Rows(Y).Item("RMoney").ToString & "', [NoTK] = '" & tDS.Tables("Stock_A").Rows(Y).Item("NoTK").ToString & "', [NoTKE] = '" & To_English(tDS.Tables("Stock_A").Rows(Y).Item("NoTK").ToString) & "', [Pur06] = " & tDS.Tables("Stock_A").Rows(Y).Item("Pur06").ToString & ", [Pur16] = " & tDS.Tables("Stock_A").Rows(Y).Item("Pur16").ToString & ", [Sale01] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale01").ToString & ", [Sale02] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale02").ToString & ", [Sale03] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale03").ToString & ", [Sale04] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale04").ToString & ", [Sale05] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale05").ToString & ", [Sale06] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale06").ToString & ", [Sale11] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale11").ToString & ", [Sale12] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale12").ToString & ", [Sale13] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale13").ToString & ", [Sale14] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale14").ToString & ", [Sale15] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale15").ToString & ", [Sale16] = " & tDS.Tables("Stock_A").Rows(Y).Item("Sale16").ToString & ", [LSale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("LSale1").ToString & ", [OSale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("OSale1").ToString & ", [WSale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("WSale1").ToString & ", [ASale1] = " & tDS.Tables("Stock_A").Rows(Y).Item("ASale1").ToString & ", [LSale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("LSale2").ToString & ", [OSale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("OSale2").ToString & ", [WSale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("WSale2").ToString & ", [ASale2] = " & tDS.Tables("Stock_A").Rows(Y).Item("ASale2").ToString & ", [SolRet] = " & tDS.Tables("Stock_A").Rows(Y).Item("SolRet").ToString & ", [Note] = '" & tDS.Tables("Stock_A").Rows(Y).Item("Note").ToString & "', [SP] = " & Change_To_String(True) & ", [UserName] = '" & tDS.Tables("Stock_A").Rows(Y).Item("UserName").ToString & "', [LastDate] = '" & Format(CDate(tDS.Tables("Stock_A").Rows(Y).Item("LastDate").ToString), S_Date) & "'", " Where [Number] = " & NumRec)
            Case "Stock_C"
                ' Component rows are inserted, not updated: Number is the external product's
                ' record number NumRec, so each copied row attaches to that parent, while NumCode
                ' is copied from the source and repaired later by code in CmdOk_Click.
                Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", NumRec & ", " & tDS.Tables("Stock_C").Rows(Y).Item("NumCode").ToString & ", '" & tDS.Tables("Stock_C").Rows(Y).Item("Code").ToString & "', '" & tDS.Tables("Stock_C").Rows(Y).Item("Name").ToString & "', '" & tDS.Tables("Stock_C").Rows(Y).Item("Mensure").ToString & "', '" & tDS.Tables("Stock_C").Rows(Y).Item("Color").ToString & "', '" & tDS.Tables("Stock_C").Rows(Y).Item("Type").ToString & "', " & tDS.Tables("Stock_C").Rows(Y).Item("Qty").ToString & ", '" & tDS.Tables("Stock_C").Rows(Y).Item("TPrice").ToString & "', " & tDS.Tables("Stock_C").Rows(Y).Item("UPrice").ToString & ", " & tDS.Tables("Stock_C").Rows(Y).Item("Total").ToString)
            Case "Stock_W"
                ' Stock_W and Stock_V use the same column set: Code, Name, Note, UserName and
                ' LastDate.
                Data_UpDate("Stock_W", "[Code] = '" & tDS.Tables("Stock_W").Rows(Y).Item("Code").ToString & "', [Name] = '" & tDS.Tables("Stock_W").Rows(Y).Item("Name").ToString & "', [Note] = '" & tDS.Tables("Stock_W").Rows(Y).Item("Note").ToString & "', [UserName] = '" & tDS.Tables("Stock_W").Rows(Y).Item("UserName").ToString & "', [LastDate] = '" & Format(CDate(tDS.Tables("Stock_W").Rows(Y).Item("LastDate").ToString), S_Date) & "'", " Where [Number] = " & NumRec)
            Case "Stock_V"
                Data_UpDate("Stock_V", "[Code] = '" & tDS.Tables("Stock_V").Rows(Y).Item("Code").ToString & "', [Name] = '" & tDS.Tables("Stock_V").Rows(Y).Item("Name").ToString & "', [Note] = '" & tDS.Tables("Stock_V").Rows(Y).Item("Note").ToString & "', [UserName] = '" & tDS.Tables("Stock_V").Rows(Y).Item("UserName").ToString & "', [LastDate] = '" & Format(CDate(tDS.Tables("Stock_V").Rows(Y).Item("LastDate").ToString), S_Date) & "'", " Where [Number] = " & NumRec)
        End Select
    End Sub

    ''' <summary>
    ''' Runs the export after confirmation. Every table stage reads the source rows, looks up the
    ''' external match by key, chooses a target record number, and hands both to Add_To_Data.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim ExportError As String = ""
        If MsgBox(LMessage(36), vbQuestion + vbYesNo, STitle) = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            CmdServer.Enabled = False
            CmdCancel.Enabled = False
            CmdSave.Enabled = False
            ' All buttons are disabled because the loops call Application.DoEvents, which would
            ' otherwise let another click run while the swap below is in effect.
            CmdOk.Enabled = False
            ' Swaps the globals through Mos: DatabaseType now describes the external database
            ' chosen in Check_Connection and tDatabaseType the current one; after the Try the swap
            ' is undone whatever happens inside it.
            Mos = DatabaseType
            DatabaseType = tDatabaseType
            tDatabaseType = Mos
            Try
            ' The current main connections are closed because the main objects are reopened on the
            ' external database below.
            GSQLConnection.Close()
            AccessConnection.Close()
            MySQLConnection.Close()
            ' Opens the t-prefixed connection of the current kind on the program's own database,
            ' using DataName and SrvrConnectionString.
            If tDatabaseType = 0 Then
                tGSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & DataName & ";"
                tGSQLConnection.Open()
            ElseIf tDatabaseType = 1 Then ' DB Access
                tAccessConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=YOUR_DB_PASSWORD;Data Source=" & DataName & ";")
                tAccessConnection.Open()
            ElseIf tDatabaseType = 2 Then ' MySql
                tMySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & DataName & ";"
                tMySQLConnection.Open()
            End If
            ' Opens the main connection of the external kind on FileName.Text, using the prefix
            ' saved by Check_Connection.
            If DatabaseType = 0 Then
                GSQLConnection.ConnectionString = tSrvrConnectionString & "Initial Catalog=" & FileName.Text & ";"
                GSQLConnection.Open()
            ElseIf DatabaseType = 1 Then ' DB Access
                AccessConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=YOUR_DB_PASSWORD;Data Source=" & FileName.Text & ";")
                AccessConnection.Open()
            ElseIf DatabaseType = 2 Then ' MySql
                MySQLConnection.ConnectionString = tSrvrConnectionString & "Database=" & FileName.Text & ";"
                MySQLConnection.Open()
            End If

            ' CheckBox1 covers accounts and customers.
            If CheckBox1.Checked Then
                Label1.Text = "Export Accounts Table ..."
                ' Only rows not yet flagged are selected; on a type 0 source the flag is compared
                ' with the string 'False', on the other kinds with the bare False literal.
                If tDatabaseType = 0 Then
                    tRead_To_DataSet("SELECT * FROM [ACC_A] Where Tools = 'False'", "ACC_A", tDS)
                Else
                    tRead_To_DataSet("SELECT * FROM [ACC_A] Where Tools = False", "ACC_A", tDS)
                End If
                Bar1.Maximum = tDS.Tables("ACC_A").Rows.Count
                Bar1.Value = 0
                For NumQ = 0 To tDS.Tables("ACC_A").Rows.Count - 1
                    ' Looks up the external account with the same Code, which is passed as
                    ' parameter @P0 rather than spliced into the SQL.
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, tDS.Tables("ACC_A").Rows(NumQ).Item("Code").ToString)
                    ' Choosing the target: with no match, Add_Rec_Empty gives a new record; a
                    ' match whose LastDate is not later than the source's is overwritten, ties
                    ' included; otherwise 0 skips the row. A source row edited a day after the
                    ' external copy overwrites it, and one edited a day before is skipped.
                    If DS.Tables("ACC_A").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(10, "ACC_A")
                    ElseIf CDate(tDS.Tables("ACC_A").Rows(NumQ).Item("LastDate").ToString) >= CDate(DS.Tables("ACC_A").Rows(0).Item("LastDate").ToString) Then
                        T_NumRec = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Else : T_NumRec = 0
                    End If
                    ' DS is emptied before the next lookup so that Rows(0) never holds an earlier
                    ' account.
                    DS.Clear()
                    Bar1.Value += 1
                    Add_To_Data(T_NumRec, "ACC_A", NumQ)
                    Application.DoEvents()
                Next
                ' Unless Users_Check(8) is true, every source account is flagged Tools = True
                ' through an empty WHERE, including rows skipped because the external copy was
                ' newer.
                If Not Users_Check(8) Then tData_UpDate("ACC_A", "[Tools] = " & tChange_To_String(True), "")
                ' tDS is cleared so that the next stage's table starts empty.
                tDS.Clear()

                Label1.Text = "Export Customers Table ..."
                If tDatabaseType = 0 Then
                    ' Customers follow the same pattern, keyed on Code and flagged through SP
                    ' instead of Tools.
                    tRead_To_DataSet("SELECT * FROM [ACC_B] Where SP = 'False'", "ACC_B", tDS)
                Else
                    tRead_To_DataSet("SELECT * FROM [ACC_B] Where SP = False", "ACC_B", tDS)
                End If
                Bar1.Maximum = tDS.Tables("ACC_B").Rows.Count
                Bar1.Value = 0
                For NumQ = 0 To tDS.Tables("ACC_B").Rows.Count - 1
                    Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = @P0", "ACC_B", DS, tDS.Tables("ACC_B").Rows(NumQ).Item("Code").ToString)
                    If DS.Tables("ACC_B").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(19, "ACC_B")
                    ElseIf CDate(tDS.Tables("ACC_B").Rows(NumQ).Item("LastDate").ToString) >= CDate(DS.Tables("ACC_B").Rows(0).Item("LastDate").ToString) Then
                        T_NumRec = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                    Else : T_NumRec = 0
                    End If
                    DS.Clear()
                    Bar1.Value += 1
                    Add_To_Data(T_NumRec, "ACC_B", NumQ)
                    Application.DoEvents()
                Next
                If Not Users_Check(8) Then tData_UpDate("ACC_B", "[SP] = " & tChange_To_String(True), "")
                tDS.Clear()
            End If
            ' CheckBox2 covers the tables list, sections, products with components, and the
            ' Stock_W and Stock_V lists.
            If CheckBox2.Checked Then
                Label1.Text = "Export Tables List ..."
                ' There is no flag filter here: every ACC_X row is read and matched on UserName,
                ' and the LastDate test alone decides what is written.
                tRead_To_DataSet("SELECT * FROM [ACC_X]", "ACC_X", tDS)
                Bar1.Maximum = tDS.Tables("ACC_X").Rows.Count
                Bar1.Value = 0
                For NumQ = 0 To tDS.Tables("ACC_X").Rows.Count - 1
                    Read_To_DataSet("SELECT * FROM [ACC_X] Where [UserName] = @P0", "ACC_X", DS, tDS.Tables("ACC_X").Rows(NumQ).Item("UserName").ToString)
                    If DS.Tables("ACC_X").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(18, "ACC_X")
                    ElseIf CDate(tDS.Tables("ACC_X").Rows(NumQ).Item("LastDate").ToString) >= CDate(DS.Tables("ACC_X").Rows(0).Item("LastDate").ToString) Then
                        T_NumRec = DS.Tables("ACC_X").Rows(0).Item("Number").ToString
                    Else : T_NumRec = 0
                    End If
                    DS.Clear()
                    Bar1.Value += 1
                    Add_To_Data(T_NumRec, "ACC_X", NumQ)
                    Application.DoEvents()
                Next
                tDS.Clear()

                Label1.Text = "Export Sections Table ..."
                ' Sections are matched on Ras, and all rows are read.
                tRead_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", tDS)
                Bar1.Maximum = tDS.Tables("ACC_Z").Rows.Count
                Bar1.Value = 0
                For NumQ = 0 To tDS.Tables("ACC_Z").Rows.Count - 1
                    Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = @P0", "ACC_Z", DS, tDS.Tables("ACC_Z").Rows(NumQ).Item("Ras").ToString)
                    If DS.Tables("ACC_Z").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                    ElseIf CDate(tDS.Tables("ACC_Z").Rows(NumQ).Item("LastDate").ToString) >= CDate(DS.Tables("ACC_Z").Rows(0).Item("LastDate").ToString) Then
                        T_NumRec = DS.Tables("ACC_Z").Rows(0).Item("Number").ToString
                    Else : T_NumRec = 0
                    End If
                    DS.Clear()
                    Bar1.Value += 1
                    Add_To_Data(T_NumRec, "ACC_Z", NumQ)
                    Application.DoEvents()
                Next
                tDS.Clear()

                Label1.Text = "Export Products Table ..."
                If tDatabaseType = 0 Then
                    ' Unflagged products are read in Code order.
                    tRead_To_DataSet("SELECT * FROM [Stock_A] Where SP = 'False' Order By [Code]", "Stock_A", tDS)
                Else
                    tRead_To_DataSet("SELECT * FROM [Stock_A] Where SP = False Order By [Code]", "Stock_A", tDS)
                End If
                Bar1.Maximum = tDS.Tables("Stock_A").Rows.Count
                Bar1.Value = 0
                For NumQ = 0 To tDS.Tables("Stock_A").Rows.Count - 1
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, tDS.Tables("Stock_A").Rows(NumQ).Item("Code").ToString)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(1, "Stock_A")
                    ElseIf CDate(tDS.Tables("Stock_A").Rows(NumQ).Item("LastDate").ToString) >= CDate(DS.Tables("Stock_A").Rows(0).Item("LastDate").ToString) Then
                        T_NumRec = DS.Tables("Stock_A").Rows(0).Item("Number").ToString
                        ' Before an existing external product is overwritten, its component rows
                        ' are deleted so the copy below replaces them rather than adding
                        ' duplicates.
                        Data_Delete("Stock_C", " Where [Number] = " & T_NumRec)
                    Else : T_NumRec = 0
                    End If
                    DS.Clear()
                    Bar1.Value += 1
                    Add_To_Data(T_NumRec, "Stock_A", NumQ)
                    ' Components are copied only for products that were written; the source rows
                    ' are found by the source product's own Number but are inserted under the
                    ' external T_NumRec.
                    If T_NumRec <> 0 Then
                        tRead_To_DataSet("Select * From Stock_C Where [Number] = " & tDS.Tables("Stock_A").Rows(NumQ).Item("Number").ToString & " Order By [Code]", "Stock_C", tDS)
                        For q As Integer = 0 To tDS.Tables("Stock_C").Rows.Count - 1
                            Add_To_Data(T_NumRec, "Stock_C", q)
                        Next
                        ' Only the Stock_C table is cleared, because clearing all of tDS would
                        ' drop the Stock_A rows this loop is still walking.
                        tDS.Tables("Stock_C").Clear()
                    End If

                    Application.DoEvents()
                Next
                ' Unless Users_Check(8) is true, all source products get SP = True.
                If Not Users_Check(8) Then tData_UpDate("Stock_A", "[SP] = " & tChange_To_String(True), "")
                ' tDS still holds the exported products here, so the renumbering pass runs only
                ' when at least one product was read.
                If tDS.Tables("Stock_A").Rows.Count > 0 Then
                    Label1.Text = "Arrangement Products Numbers ..."
                    ' External record numbers differ from the source's, so number links are
                    ' rebuilt from codes: for each external product, rows whose CodeG equals its
                    ' Code get NumG set to its Number, and component rows with its Code and a
                    ' nonzero NumCode get its Number and NameA.
                    Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
                    Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
                    For NumQ = 0 To DS.Tables("Stock_A").Rows.Count - 1
                        tCode = DS.Tables("Stock_A").Rows(NumQ).Item("Code").ToString
                        T_NumRec = DS.Tables("Stock_A").Rows(NumQ).Item("Number").ToString
                        ' Values taken from DS here never went through Add_To_Data, so their
                        ' quotes are doubled inline.
                        Data_UpDate("Stock_A", "[NumG] = " & T_NumRec, " Where [CodeG] = '" & Replace(tCode, "'", "''") & "'")
                        Data_UpDate("Stock_C", "[NumCode] = " & T_NumRec & ", [Name] = '" & DS.Tables("Stock_A").Rows(NumQ).Item("NameA").ToString.Replace("'", "''") & "'", " Where [Code] = '" & Replace(tCode, "'", "''") & "' And [NumCode] <> 0")
                        ' The value is set directly from the index, so Bar1 finishes at the
                        ' external product count.
                        Bar1.Value = (NumQ + 1)
                        Application.DoEvents()
                    Next
                    DS.Clear()
                End If
                tDS.Clear()

                Label1.Text = "Export Categories Table ..."
                ' Stock_W and Stock_V are both matched on Name, and both create new records with
                ' Add_Rec_Empty(17, ...).
                tRead_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", tDS)
                Bar1.Maximum = tDS.Tables("Stock_W").Rows.Count
                Bar1.Value = 0
                For NumQ = 0 To tDS.Tables("Stock_W").Rows.Count - 1
                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = @P0", "Stock_W", DS, tDS.Tables("Stock_W").Rows(NumQ).Item("Name").ToString)
                    If DS.Tables("Stock_W").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(17, "Stock_W")
                    ElseIf CDate(tDS.Tables("Stock_W").Rows(NumQ).Item("LastDate").ToString) >= CDate(DS.Tables("Stock_W").Rows(0).Item("LastDate").ToString) Then
                        T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                    Else : T_NumRec = 0
                    End If
                    DS.Clear()
                    Bar1.Value += 1
                    Add_To_Data(T_NumRec, "Stock_W", NumQ)
                    Application.DoEvents()
                Next
                tDS.Clear()
                tRead_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", tDS)
                Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count
                Bar1.Value = 0
                For NumQ = 0 To tDS.Tables("Stock_V").Rows.Count - 1
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = @P0", "Stock_V", DS, tDS.Tables("Stock_V").Rows(NumQ).Item("Name").ToString)
                    If DS.Tables("Stock_V").Rows.Count = 0 Then
                        T_NumRec = Add_Rec_Empty(17, "Stock_V")
                    ElseIf CDate(tDS.Tables("Stock_V").Rows(NumQ).Item("LastDate").ToString) >= CDate(DS.Tables("Stock_V").Rows(0).Item("LastDate").ToString) Then
                        T_NumRec = DS.Tables("Stock_V").Rows(0).Item("Number").ToString
                    Else : T_NumRec = 0
                    End If
                    DS.Clear()
                    Bar1.Value += 1
                    Add_To_Data(T_NumRec, "Stock_V", NumQ)
                    Application.DoEvents()
                Next
                tDS.Clear()
            End If
            Catch ex As Exception
                ' The first exception stops all remaining stages, and its message is shown instead
                ' of the success box; rows already written stay written.
                ExportError = ex.Message
            End Try
            ' Undoes the swap made at the start, so DatabaseType again names the program's own
            ' database kind.
            Mos = tDatabaseType
            tDatabaseType = DatabaseType
            DatabaseType = Mos
            ' All six connections are closed whether or not the export finished.
            GSQLConnection.Close()
            AccessConnection.Close()
            MySQLConnection.Close()
            tGSQLConnection.Close()
            tAccessConnection.Close()
            tMySQLConnection.Close()

            Try
            ' Reopens the program's normal connection from DataName and SrvrConnectionString; any
            ' failure here is ignored.
            If DatabaseType = 0 Then
                GSQLConnection.ConnectionString = SrvrConnectionString & "Initial Catalog=" & DataName & ";"
                GSQLConnection.Open()
            ElseIf DatabaseType = 1 Then
                AccessConnection = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=YOUR_DB_PASSWORD;Data Source=" & DataName & ";")
                AccessConnection.Open()
            ElseIf DatabaseType = 2 Then ' MySql
                MySQLConnection.ConnectionString = SrvrConnectionString & "Database=" & DataName & ";"
                MySQLConnection.Open()
            End If
            Catch
            End Try
            Me.Cursor = Cursors.Default
            If ExportError = "" Then
                MessageBox.Show("The export process was successful", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(ExportError, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' The buttons are re-enabled before the form closes.
            CmdOk.Enabled = True
            CmdCancel.Enabled = True
            CmdSave.Enabled = True
            CmdServer.Enabled = True
            Me.Close()
        End If
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    Private Sub FrmExpE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "Pending The Identification Of The External Database ..."
        CmdServer.Enabled = True
        Bar1.Value = 0
        FileName.Text = ""
        ' Saves S_Date before Check_Connection replaces it with the external database's format.
        tS_Date = S_Date
        Check_Connection()
    End Sub
    Private Sub FrmExpE1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Restores the program's date format on every close path, because Check_Connection leaves
        ' S_Date in the external database's format.
        S_Date = tS_Date
    End Sub

    ''' <summary>
    ''' Handles all three checkboxes and repeats the enabling rule at the end of Check_Connection,
    ''' so the two must be kept in step.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged
        If CheckBox1.Checked Or CheckBox2.Checked Then
            If FileName.Text = "" Then
                CmdOk.Enabled = False
            Else
                CmdOk.Enabled = True
            End If
        Else
            CmdOk.Enabled = False
        End If

        CmdSave.Enabled = CheckBox1.Checked Or CheckBox2.Checked Or CheckBox3.Checked
    End Sub

End Class
