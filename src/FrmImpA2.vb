''' <summary>
''' Imports rows of the ACC_ and Stock_ tables from a source database, either in full after emptying
''' the destination tables, or incrementally. An incremental run reads only rows dated within FDate
''' to TDate, and for several tables only rows not yet flagged, then matches them to existing
''' records by a key column. The source is either the server or file described by the
''' ConnectionImport settings, opened by Check_Connection, or a file picked in CmdEdit_Click; Ext
''' records which. CmdOk_Click reads each source table into tDS, gets a destination record number
''' and calls Add_To_Data to write the row. The global R_Date holds the source's date format while
''' the form is open.
''' </summary>
Public Class FrmImpA2

    ''' <summary>
    ''' Ext is True when Check_Connection has opened the source from the ConnectionImport settings.
    ''' It is False after a file was picked in CmdEdit_Click or the server choice was reset.
    ''' CmdOk_Click uses it to choose between reopening the configured connection and working on a
    ''' temporary copy of the picked file, and to decide whether that copy is deleted at the end.
    ''' </summary>
    Dim Ext As Boolean
    Dim NumQ As Integer
    ''' <summary>
    ''' NumB is passed to Read_NumB_Stock_F before each invoice, and the value it then holds is
    ''' written into the NumB column of the new Stock_F record by Add_To_Data. Send holds the Send
    ''' flag of the invoice being imported and is passed to Add_Items_Gather and Add_Items_Balance
    ''' for every line.
    ''' </summary>
    Dim NumB As Integer, Send As Boolean
    ''' <summary>
    ''' DS receives lookups made through Read_To_DataSet, the helpers without the t prefix, such as
    ''' finding an existing record by Code. It is cleared after each lookup so that the next
    ''' Rows.Count and Rows(0) checks see only that lookup's rows.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' tDS holds rows read through tRead_To_DataSet. An outer table such as ACC_A or Stock_F sits
    ''' beside its child table (Stock_C, Stock_J, Stock_G), so inner loops clear only the child
    ''' table and the outer row index stays valid. Add_To_Data edits these rows in place before
    ''' writing them.
    ''' </summary>
    Dim tDS As New DataSet
    ''' <summary>
    ''' SO caches the SolM value of the invoice being imported. SolRet is recomputed for every line:
    ''' first as a per-unit amount for gathered items, then as the line's share of the invoice's
    ''' SolOther minus SolH.
    ''' </summary>
    Dim SO As Double, SolRet As Double
    ''' <summary>
    ''' SM and RM take the Money and RMoney columns of the current invoice. DT1 takes its Date
    ''' formatted with S_Date and is written into Date1 and Date2 of every copied line.
    ''' </summary>
    Dim RM As String, SM As String, DT1 As String, DT2 As String
    ''' <summary>
    ''' Holds the global R_Date as it was when the form loaded. Check_Connection and CmdEdit_Click
    ''' overwrite R_Date with the date format the source engine expects, and FormClosing writes this
    ''' value back.
    ''' </summary>
    Dim tR_Date As String = R_Date
    ''' <summary>
    ''' Set to True once any Stock_F invoice has been imported. After the import it triggers the
    ''' call to POS_Export_Database_Access.
    ''' </summary>
    Dim Exporter As Boolean = False
    ''' <summary>
    ''' Holds the server part of the source connection string, without the database name.
    ''' Check_Connection builds it, and CmdOk_Click appends Initial Catalog or Database with
    ''' FileName.Text when it reopens the server, so Check_Connection must have succeeded first.
    ''' </summary>
    Dim tSrvrConnectionString As String = ""
    '---------------------------------------------------------------------------
    Private Sub Check_Connection()

        Dim e As Exception
        ' Reads the first ConnectionImport row from DataBase.Mdb in the program folder and opens
        ' the source it describes. On success, FileName.Text shows the source name, Ext becomes
        ' True and the date range is preset from the source's unflagged Stock_F rows. Any
        ' exception inside the Try blanks FileName.Text, which disables CmdOk below.
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Cmd.CommandText = "SELECT * FROM ConnectionImport"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        DR.Read()
        ' SType selects the engine: 0 builds an SQL Server style string, 1 opens a Jet file and 2
        ' builds a MySQL style string. The same global tDatabaseType later drives how CmdOk_Click
        ' reopens the source and which literal syntax its date and flag filters use.
        tDatabaseType = DR("SType")
        Try
            If tDatabaseType = 0 Then
                If DR("OnLocalComputer") Then
                    ' For a local server the computer's own name is the data source and Windows
                    ' authentication is used, so no user name or password goes into the string.
                    tSrvrConnectionString = "Data Source=" & My.Computer.Name & ";" & _
                                      "Integrated Security=SSPI;"
                Else
                    If DR("OnComputerServer") Then
                        ' For a remote server flagged OnComputerServer, the string uses the stored
                        ' IP address over the TCP/IP network library (DBMSSOCN) with the stored
                        ' user name and password.
                        tSrvrConnectionString = "Data Source=" & DR("ServerIPAddress") & ";Network Library=" & _
                                                "DBMSSOCN;User Id=" & DR("UserName") & _
                                                ";Password=" & DR("UserPassword") & ";"
                    Else
                        ' Any other remote case targets the SQLExpress named instance on the
                        ' stored IP address. The string carries Integrated Security=SSPI together
                        ' with the user name and password.
                        tSrvrConnectionString = "Data Source=" & DR("ServerIPAddress") & "\SQLExpress;" & _
                                                "Integrated Security=SSPI;User Id=" & DR("UserName") & _
                                                ";Password=" & DR("UserPassword") & ";"
                    End If
                End If
                ' ServerName is used as the catalog here and is also shown in FileName.Text.
                ' CmdOk_Click later reads FileName.Text back as the catalog when it reopens this
                ' connection.
                tGSQLConnection.ConnectionString = tSrvrConnectionString & _
                    "Initial Catalog=" & DR("ServerName") & ";"
                tGSQLConnection.Open()
                FileName.Text = DR("ServerName")
                ' This engine gets month-first date literals; the filters in CmdOk_Click format
                ' FDate and TDate with R_Date.
                R_Date = "MM/dd/yyyy"
                ' This query compares SP with the quoted text 'False', while the Jet and MySQL
                ' queries below use a bare False. CmdOk_Click repeats the same split for its SP
                ' and Tools filters.
                tRead_To_DataSet("SELECT * FROM Stock_F Where [SP] = 'False' Order By [Date]", "Stock_F", tDS)

            ElseIf tDatabaseType = 1 Then
                ' For a Jet source, ServerName is the path of the database file, opened through
                ' the Jet 4.0 OLE DB provider with a database password in the string.
                tAccessConnection = New OleDb.OleDbConnection(("Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                                              "Jet OLEDB:DataBase Password=DB_PASSWORD;" & _
                                                              "Data Source=" & DR("ServerName") & ";"))
                tAccessConnection.Open()
                FileName.Text = DR("ServerName")
                R_Date = "MM/dd/yyyy"
                tRead_To_DataSet("SELECT * FROM Stock_F Where [SP] = False Order By [Date]", "Stock_F", tDS)

            ElseIf tDatabaseType = 2 Then
                If DR("OnLocalComputer") Then
                    ' A local server is reached on port 3306 of localhost with the stored user
                    ' name and password.
                    tSrvrConnectionString = "Server=localhost;Port=3306;User Id=" & DR("UserName") & ";Pwd=" & _
                         DR("UserPassword") & ";"
                Else
                    ' For a remote server, both values of OnComputerServer lead to the stored IP
                    ' address on port 3306 with the stored credentials.
                    If DR("OnComputerServer") Then
                        tSrvrConnectionString = "Server=" & DR("ServerIPAddress") & ";Port=3306;" & _
                                                "User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                    Else
                        tSrvrConnectionString = "Server=" & DR("ServerIPAddress") & ";Port=3306;" & _
                                                "User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                    End If
                End If
                tMySQLConnection.ConnectionString = _
                    tSrvrConnectionString & _
                    "Database=" & DR("ServerName") & ";"
                tMySQLConnection.Open()
                FileName.Text = DR("ServerName")
                ' This engine gets year-month-day literals in the quoted dates that CmdOk_Click
                ' builds.
                R_Date = "yyyy-MM-dd"
                tRead_To_DataSet("SELECT * FROM Stock_F Where [SP] = False Order By [Date]", "Stock_F", tDS)
            End If
            ' Presets the import range from the unflagged Stock_F rows, which the query returns
            ' sorted by Date. FDate gets the oldest date and TDate the newest; with no such rows
            ' both fall back to today.
            If tDS.Tables("Stock_F").Rows.Count > 0 Then
                FDate.Value = tDS.Tables("Stock_F").Rows.Item(0)("Date").ToString
                TDate.Value = tDS.Tables("Stock_F").Rows.Item(tDS.Tables("Stock_F").Rows.Count - 1)("Date").ToString
            Else
                FDate.Value = Now.Date
                TDate.Value = Now.Date
            End If
            ' TDate moves back one day. If the pending rows run from day 3 to day 7 of a month,
            ' the range becomes day 3 to day 6. In the empty case the range becomes today to
            ' yesterday, and the Between filters then match no rows until the dates are changed.
            TDate.Value = DateAdd("D", -1, TDate.Value)
            tDS.Clear()
            Ext = True
            CmdOk.Enabled = True
        Catch e
            FileName.Text = ""
        End Try
        If FileName.Text = "" Then
            CmdOk.Enabled = False
        Else
            CmdOk.Enabled = True
        End If
        ' All three source connections are closed whichever one was opened, so CmdOk_Click must
        ' open the source again before it reads anything.
        DR.Close()
        Cn.Close()
        tGSQLConnection.Close()
        tAccessConnection.Close()
        tMySQLConnection.Close()
    End Sub
    '---------------------------------------------------------------------------
    Private Sub CmdServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdServer.Click
        ' Puts the form back into the no-source state before showing the server dialog. The
        ' connection is tried again only when FrmCServer returns OK; otherwise CmdOk stays
        ' disabled.
        Bar1.Value = 0
        FileName.Text = ""
        CmdOk.Enabled = False
        Ext = False
        If FrmCServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Check_Connection()
        End If
    End Sub
    Private Sub CmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdEdit.Click

        ' Lets the user pick a database file as the source. Filter entries 1 and 2 (MDB and BAK)
        ' are tested as Jet files through ADO, and entries 3 and 4 as SQLite files. Each test
        ' opens the Users table and closes it again, so a file without that table raises an error
        ' and leaves CmdOk disabled.
        Dim TRP As New ADODB.Recordset
        FrmMain.OpenFileDialog1.Filter = "Microsoft Office Access Files (*.MDB) | *.MDB|" & _
                                         "Database Backup Files (*.BAK) | *.BAK|" & _
                                         "Database SQLite Files (*.DB) | *.DB|" & _
                                         "Database SQLite Backup Files (*.BAK) | *.BAK"
        FrmMain.OpenFileDialog1.FileName = ""
        FrmMain.OpenFileDialog1.Title = LMessage(5)
        FrmMain.OpenFileDialog1.InitialDirectory = ""
        FrmMain.OpenFileDialog1.ValidateNames = False
        FrmMain.OpenFileDialog1.ShowDialog()
        ' FileName was cleared before the dialog, so an empty SafeFileName means the dialog was
        ' cancelled and nothing changes.
        If FrmMain.OpenFileDialog1.SafeFileName <> "" Then
            Try
                ' FilterIndex is one-based. CmdOk_Click repeats the test FilterIndex < 3 to decide
                ' between compacting and copying the file, so the order of the filter entries must
                ' stay as built above.
                If FrmMain.OpenFileDialog1.FilterIndex < 3 Then
                    dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.OpenFileDialog1.FileName)
                    Open_Rec(dbTemp, TRP, "Select * From [Users]")
                    TRP.Close()
                    dbTemp.Close()
                    Me.CmdOk.Enabled = True
                    R_Date = "MM/dd/yyyy"
                Else
                    tSQLiteConnection.ConnectionString = "Data Source=" & FrmMain.OpenFileDialog1.FileName & ";Version=3;"
                    tSQLiteConnection.Open()
                    tSQLiteDR = Nothing
                    tSQLiteCmd.CommandType = CommandType.Text
                    tSQLiteCmd.CommandText = "SELECT * FROM [Users]"
                    tSQLiteDR = tSQLiteCmd.ExecuteReader
                    tSQLiteDR.Close()
                    tSQLiteConnection.Close()
                    CmdOk.Enabled = True
                    ' SQLite sources get year-month-day literals and Jet sources month-first ones,
                    ' matching the formats Check_Connection uses.
                    R_Date = "yyyy-MM-dd"
                End If
                ' The upper-cased full path is what CmdOk_Click checks through Ext; it does not
                ' read this text back on the file route.
                Me.FileName.Text = FrmMain.OpenFileDialog1.FileName.ToUpper
            Catch ex As Exception
                MsgBox(ex.Message, , STitle)
                Me.CmdOk.Enabled = False
            Finally
                ' Ext is reset even on success, so CmdOk_Click treats the source as a picked file.
                ' The state checks close whatever the Try left open when it failed partway.
                Ext = False
                If TRP.State = ADODB.ObjectStateEnum.adStateOpen Then TRP.Close()
                If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
                If tSQLiteConnection.State = ConnectionState.Open Then tSQLiteConnection.Close()
            End Try
        End If
    End Sub
    Private Sub Add_To_Data(ByVal NumRec As Integer, ByVal S As String, ByVal Y As Integer)
        ' Writes row Y of table S in tDS into the destination record NumRec. Master tables get an
        ' UPDATE, while Stock_C, Stock_D and Stock_J get an INSERT. A NumRec of 0 writes nothing.
        ' The row is normalized in place first, so a second call for the same row would escape its
        ' quotes twice.
        On Error GoTo 0
        If NumRec = 0 Then Exit Sub
        ' Strings are escaped once here, so the SQL below can put them between quotes without
        ' calling SqlText again. Stock_D is never loaded into tDS by this form, so its branch
        ' escapes the Stock_G values it uses itself.
        If tDS.Tables.Contains(S) Then
            Dim tRow As DataRow = tDS.Tables(S).Rows(Y)
            For Each tCol As DataColumn In tDS.Tables(S).Columns
                ' Read-only string columns and null strings are not escaped. A null string becomes
                ' an empty string through ToString in the SQL below.
                If tCol.DataType Is GetType(String) AndAlso Not tCol.ReadOnly AndAlso Not IsDBNull(tRow(tCol)) Then tRow(tCol) = SqlText(tRow(tCol))
                ' An empty flag, number or date is read as the empty record holds it: False, 0, today.
                If IsDBNull(tRow(tCol)) AndAlso tCol.DataType Is GetType(Boolean) Then tRow(tCol) = False
                If IsDBNull(tRow(tCol)) AndAlso tCol.DataType Is GetType(Date) Then tRow(tCol) = Today
                ' The TypeCode range from SByte to Decimal covers every signed and unsigned
                ' integer type plus Single, Double and Decimal, but not Char, Boolean, String or
                ' DateTime. A null Int32 or Double column therefore becomes 0 and is written as
                ' the literal 0.
                If IsDBNull(tRow(tCol)) AndAlso Type.GetTypeCode(tCol.DataType) >= TypeCode.SByte AndAlso Type.GetTypeCode(tCol.DataType) <= TypeCode.Decimal Then tRow(tCol) = 0
            Next
        End If
        ' Each case builds the SET list, or the column and value lists, for one table. Numbers are
        ' embedded unquoted and text quoted. Booleans are parsed from text with CBool and written
        ' through Change_To_String, and dates are parsed with CDate and formatted with S_Date.
        Select Case S
            Case "ACC_A"
                ' ACC_A copies the source SP value but forces Tools to True on the destination
                ' record.
                Data_UpDate("ACC_A", "[Code] = '" & tDS.Tables("ACC_A").Rows(Y)("Code").ToString & "', " & _
                    "[Name] = '" & tDS.Tables("ACC_A").Rows(Y)("Name").ToString & "', " & _
                    "[CodeR] = '" & tDS.Tables("ACC_A").Rows(Y)("CodeR").ToString & "', " & _
                    "[NameR] = '" & tDS.Tables("ACC_A").Rows(Y)("NameR").ToString & "', " & _
                    "[Mos] = " & tDS.Tables("ACC_A").Rows(Y)("Mos").ToString & ", " & _
                    "[NoName] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y)("NoName").ToString)) & ", " & _
                    "[SNoName] = '" & tDS.Tables("ACC_A").Rows(Y)("SNoName").ToString & "', " & _
                    "[SNoNameE] = '" & tDS.Tables("ACC_A").Rows(Y)("SNoNameE").ToString & "', " & _
                    "[NameKh] = '" & tDS.Tables("ACC_A").Rows(Y)("NameKh").ToString & "', " & _
                    "[NameKhE] = '" & tDS.Tables("ACC_A").Rows(Y)("NameKhE").ToString & "', " & _
                    "[Sol] = " & tDS.Tables("ACC_A").Rows(Y)("Sol").ToString & ", " & _
                    "[Money] = '" & tDS.Tables("ACC_A").Rows(Y)("Money").ToString & "', " & _
                    "[RMoney] = '" & tDS.Tables("ACC_A").Rows(Y)("RMoney").ToString & "', " & _
                    "[Kind] = '" & tDS.Tables("ACC_A").Rows(Y)("Kind").ToString & "', " & _
                    "[KindE] = '" & tDS.Tables("ACC_A").Rows(Y)("KindE").ToString & "', " & _
                    "[KindR] = '" & tDS.Tables("ACC_A").Rows(Y)("KindR").ToString & "', " & _
                    "[Date] = '" & Format(CDate(tDS.Tables("ACC_A").Rows(Y)("Date").ToString), S_Date) & "', " & _
                    "[Note] = '" & tDS.Tables("ACC_A").Rows(Y)("Note").ToString & "', " & _
                    "[Nationality] = '" & tDS.Tables("ACC_A").Rows(Y)("Nationality").ToString & "', " & _
                    "[Phone1] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone1").ToString & "', " & _
                    "[Phone2] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone2").ToString & "', " & _
                    "[Phone3] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone3").ToString & "', " & _
                    "[Fax] = '" & tDS.Tables("ACC_A").Rows(Y)("Fax").ToString & "', " & _
                    "[Identity] = '" & tDS.Tables("ACC_A").Rows(Y)("Identity").ToString & "', " & _
                    "[EMail] = '" & tDS.Tables("ACC_A").Rows(Y)("EMail").ToString & "', " & _
                    "[Web] = '" & tDS.Tables("ACC_A").Rows(Y)("Web").ToString & "', " & _
                    "[Addr1] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr1").ToString & "', " & _
                    "[Addr2] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr2").ToString & "', " & _
                    "[Addr3] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr3").ToString & "', " & _
                    "[Addr4] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr4").ToString & "', " & _
                    "[Addr5] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr5").ToString & "', " & _
                    "[Addr6] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr6").ToString & "', " & _
                    "[TSale] = '" & tDS.Tables("ACC_A").Rows(Y)("TSale").ToString & "', " & _
                    "[TSaleE] = '" & tDS.Tables("ACC_A").Rows(Y)("TSaleE").ToString & "', " & _
                    "[Discount] = " & tDS.Tables("ACC_A").Rows(Y)("Discount").ToString & ", " & _
                    "[Gift] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y)("Gift").ToString)) & ", " & _
                    "[TPay] = '" & tDS.Tables("ACC_A").Rows(Y)("TPay").ToString & "', " & _
                    "[TPayE] = '" & tDS.Tables("ACC_A").Rows(Y)("TPayE").ToString & "', " & _
                    "[Day] = '" & tDS.Tables("ACC_A").Rows(Y)("Day").ToString & "', " & _
                    "[PayPer] = " & tDS.Tables("ACC_A").Rows(Y)("PayPer").ToString & ", " & _
                    "[SP] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y)("SP").ToString)) & ", " & _
                    "[Tools] = " & Change_To_String(True) & ", " & _
                    "[UserName] = '" & tDS.Tables("ACC_A").Rows(Y)("UserName").ToString & "', " & _
                    "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_A").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                    " Where [Number] = " & CStr(NumRec))
            Case "ACC_B"
                ' ACC_B forces SP to True on the destination record instead of copying the source
                ' value.
                Data_UpDate("ACC_B", "[Code] = '" & tDS.Tables("ACC_B").Rows(Y)("Code").ToString & "', " & _
                    "[Name] = '" & tDS.Tables("ACC_B").Rows(Y)("Name").ToString & "', " & _
                    "[CodeR] = '" & tDS.Tables("ACC_B").Rows(Y)("CodeR").ToString & "', " & _
                    "[NameR] = '" & tDS.Tables("ACC_B").Rows(Y)("NameR").ToString & "', " & _
                    "[Mos] = " & tDS.Tables("ACC_B").Rows(Y)("Mos").ToString & ", " & _
                    "[NoName] = " & Change_To_String(CBool(tDS.Tables("ACC_B").Rows(Y)("NoName").ToString)) & ", " & _
                    "[SNoName] = '" & tDS.Tables("ACC_B").Rows(Y)("SNoName").ToString & "', " & _
                    "[SNoNameE] = '" & tDS.Tables("ACC_B").Rows(Y)("SNoNameE").ToString & "', " & _
                    "[FRased] = " & tDS.Tables("ACC_B").Rows(Y)("FRased").ToString & ", " & _
                    "[Money] = '" & tDS.Tables("ACC_B").Rows(Y)("Money").ToString & "', " & _
                    "[RMoney] = '" & tDS.Tables("ACC_B").Rows(Y)("RMoney").ToString & "', " & _
                    "[KindR] = '" & tDS.Tables("ACC_B").Rows(Y)("KindR").ToString & "', " & _
                    "[Note] = '" & tDS.Tables("ACC_B").Rows(Y)("Note").ToString & "', " & _
                    "[Nationality] = '" & tDS.Tables("ACC_B").Rows(Y)("Nationality").ToString & "', " & _
                    "[Phone1] = '" & tDS.Tables("ACC_B").Rows(Y)("Phone1").ToString & "', " & _
                    "[Phone2] = '" & tDS.Tables("ACC_B").Rows(Y)("Phone2").ToString & "', " & _
                    "[Phone3] = '" & tDS.Tables("ACC_B").Rows(Y)("Phone3").ToString & "', " & _
                    "[Fax] = '" & tDS.Tables("ACC_B").Rows(Y)("Fax").ToString & "', " & _
                    "[Identity] = '" & tDS.Tables("ACC_B").Rows(Y)("Identity").ToString & "', " & _
                    "[Addr1] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr1").ToString & "', " & _
                    "[Addr2] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr2").ToString & "', " & _
                    "[Addr3] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr3").ToString & "', " & _
                    "[Addr4] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr4").ToString & "', " & _
                    "[Addr5] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr5").ToString & "', " & _
                    "[Addr6] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr6").ToString & "', " & _
                    "[Allow] = " & tDS.Tables("ACC_B").Rows(Y)("Allow").ToString & ", " & _
                    "[SP] = " & Change_To_String(True) & ", " & _
                    "[UserName] = '" & tDS.Tables("ACC_B").Rows(Y)("UserName").ToString & "', " & _
                    "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_B").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                    " Where [Number] = " & CStr(NumRec))
            Case "ACC_S"
                ' NoInvE is not copied but derived from NoInv through To_English; SP is forced to
                ' True.
                Data_UpDate("ACC_S", "[Date] = '" & Format(CDate(tDS.Tables("ACC_S").Rows(Y)("Date").ToString), S_Date) & "', " & _
                    "[NumB] = " & tDS.Tables("ACC_S").Rows(Y)("NumB").ToString & ", " & _
                    "[NumInv] = '" & tDS.Tables("ACC_S").Rows(Y)("NumInv").ToString & "', " & _
                    "[CodeInv] = " & tDS.Tables("ACC_S").Rows(Y)("CodeInv").ToString & ", " & _
                    "[NoInv] = '" & tDS.Tables("ACC_S").Rows(Y)("NoInv").ToString & "', " & _
                    "[NoInvE] = '" & To_English(tDS.Tables("ACC_S").Rows(Y)("NoInv").ToString) & "', " & _
                    "[Total] = " & tDS.Tables("ACC_S").Rows(Y)("Total").ToString & ", " & _
                    "[NDoc] = " & tDS.Tables("ACC_S").Rows(Y)("NDoc").ToString & ", " & _
                    "[Money] = '" & tDS.Tables("ACC_S").Rows(Y)("Money").ToString & "', " & _
                    "[RMoney] = '" & tDS.Tables("ACC_S").Rows(Y)("RMoney").ToString & "', " & _
                    "[SolM] = " & tDS.Tables("ACC_S").Rows(Y)("SolM").ToString & ", " & _
                    "[NumCode1] = " & tDS.Tables("ACC_S").Rows(Y)("NumCode1").ToString & ", " & _
                    "[Code1] = '" & tDS.Tables("ACC_S").Rows(Y)("Code1").ToString & "', " & _
                    "[Name1] = '" & tDS.Tables("ACC_S").Rows(Y)("Name1").ToString & "', " & _
                    "[NumCode2] = " & tDS.Tables("ACC_S").Rows(Y)("NumCode2").ToString & ", " & _
                    "[Code2] = '" & tDS.Tables("ACC_S").Rows(Y)("Code2").ToString & "', " & _
                    "[Name2] = '" & tDS.Tables("ACC_S").Rows(Y)("Name2").ToString & "', " & _
                    "[Note] = '" & tDS.Tables("ACC_S").Rows(Y)("Note").ToString & "', " & _
                    "[Audit] = " & Change_To_String(CBool(tDS.Tables("ACC_S").Rows(Y)("Audit").ToString)) & ", " & _
                    "[SP] = " & Change_To_String(True) & ", " & _
                    "[Send] = " & Change_To_String(CBool(tDS.Tables("ACC_S").Rows(Y)("Send").ToString)) & ", " & _
                    "[SSend] = '" & tDS.Tables("ACC_S").Rows(Y)("SSend").ToString & "', " & _
                    "[SSendE] = '" & tDS.Tables("ACC_S").Rows(Y)("SSendE").ToString & "', " & _
                    "[UserName] = '" & tDS.Tables("ACC_S").Rows(Y)("UserName").ToString & "', " & _
                    "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_S").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                    " Where [Number] = " & CStr(NumRec))
            Case "ACC_X"
                ' ACC_X and ACC_Z write one descriptive column besides UserName and LastDate.
                ' CmdOk_Click matches ACC_X rows on UserName and ACC_Z rows on Ras.
                Data_UpDate("ACC_X", "[Note] = '" & tDS.Tables("ACC_X").Rows(Y)("Note").ToString & "', " & _
                    "[UserName] = '" & tDS.Tables("ACC_X").Rows(Y)("UserName").ToString & "', " & _
                    "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_X").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                    " Where [Number] = " & CStr(NumRec))
            Case "ACC_Z"
                Data_UpDate("ACC_Z", "[Ras] = '" & tDS.Tables("ACC_Z").Rows(Y)("Ras").ToString & "', " & _
                    "[UserName] = '" & tDS.Tables("ACC_Z").Rows(Y)("UserName").ToString & "', " & _
                    "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_Z").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                    " Where [Number] = " & CStr(NumRec))
            Case "Stock_A"
                ' Stock_A copies the item columns one by one, derives NoTKE from NoTK with
                ' To_English and forces SP to True. NumG is copied as it stands and is realigned
                ' to destination numbers by the pass that follows the Stock_A loop in CmdOk_Click.
                Data_UpDate("Stock_A", "[Code] = '" & tDS.Tables("Stock_A").Rows(Y)("Code").ToString & "', " & _
                    "[NameA] = '" & tDS.Tables("Stock_A").Rows(Y)("NameA").ToString & "', " & _
                    "[NameE] = '" & tDS.Tables("Stock_A").Rows(Y)("NameE").ToString & "', " & _
                    "[NoPec] = '" & tDS.Tables("Stock_A").Rows(Y)("NoPec").ToString & "', " & _
                    "[NoPecE] = '" & tDS.Tables("Stock_A").Rows(Y)("NoPecE").ToString & "', " & _
                    "[SGroup] = '" & tDS.Tables("Stock_A").Rows(Y)("SGroup").ToString & "', " & _
                    "[Gather] = " & Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y)("Gather").ToString)) & ", " & _
                    "[FileName] = '" & tDS.Tables("Stock_A").Rows(Y)("FileName").ToString & "', " & _
                    "[GNum] = " & tDS.Tables("Stock_A").Rows(Y)("GNum").ToString & ", " & _
                    "[GCode] = '" & tDS.Tables("Stock_A").Rows(Y)("GCode").ToString & "', " & _
                    "[Quality] = '" & tDS.Tables("Stock_A").Rows(Y)("Quality").ToString & "', " & _
                    "[Mensure] = '" & tDS.Tables("Stock_A").Rows(Y)("Mensure").ToString & "', " & _
                    "[Source] = '" & tDS.Tables("Stock_A").Rows(Y)("Source").ToString & "', " & _
                    "[Place] = '" & tDS.Tables("Stock_A").Rows(Y)("Place").ToString & "', " & _
                    "[Maker] = '" & tDS.Tables("Stock_A").Rows(Y)("Maker").ToString & "', " & _
                    "[Color] = '" & tDS.Tables("Stock_A").Rows(Y)("Color").ToString & "', " & _
                    "[Origin] = '" & tDS.Tables("Stock_A").Rows(Y)("Origin").ToString & "', " & _
                    "[Style] = '" & tDS.Tables("Stock_A").Rows(Y)("Style").ToString & "', " & _
                    "[Type1] = '" & tDS.Tables("Stock_A").Rows(Y)("Type1").ToString & "', " & _
                    "[Type2] = '" & tDS.Tables("Stock_A").Rows(Y)("Type2").ToString & "', " & _
                    "[Serial1] = '" & tDS.Tables("Stock_A").Rows(Y)("Serial1").ToString & "', " & _
                    "[Serial2] = '" & tDS.Tables("Stock_A").Rows(Y)("Serial2").ToString & "', " & _
                    "[NumType] = " & tDS.Tables("Stock_A").Rows(Y)("NumType").ToString & ", " & _
                    "[DefType] = " & Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y)("DefType").ToString)) & ", " & _
                    "[NumLow] = " & tDS.Tables("Stock_A").Rows(Y)("NumLow").ToString & ", " & _
                    "[NumHigh] = " & tDS.Tables("Stock_A").Rows(Y)("NumHigh").ToString & ", " & _
                    "[NH] = " & tDS.Tables("Stock_A").Rows(Y)("NH").ToString & ", " & _
                    "[VAT] = " & tDS.Tables("Stock_A").Rows(Y)("VAT").ToString & ", " & _
                    "[Gift] = " & tDS.Tables("Stock_A").Rows(Y)("Gift").ToString & ", " & _
                    "[NumG] = " & tDS.Tables("Stock_A").Rows(Y)("NumG").ToString & ", " & _
                    "[CodeG] = '" & tDS.Tables("Stock_A").Rows(Y)("CodeG").ToString & "', " & _
                    "[TypeG1] = '" & tDS.Tables("Stock_A").Rows(Y)("TypeG1").ToString & "', " & _
                    "[NumT] = " & tDS.Tables("Stock_A").Rows(Y)("NumT").ToString & ", " & _
                    "[TypeG2] = '" & tDS.Tables("Stock_A").Rows(Y)("TypeG2").ToString & "', " & _
                    "[Money] = '" & tDS.Tables("Stock_A").Rows(Y)("Money").ToString & "', " & _
                    "[RMoney] = '" & tDS.Tables("Stock_A").Rows(Y)("RMoney").ToString & "', " & _
                    "[NoTK] = '" & tDS.Tables("Stock_A").Rows(Y)("NoTK").ToString & "', " & _
                    "[NoTKE] = '" & To_English(tDS.Tables("Stock_A").Rows(Y)("NoTK").ToString) & "', " & _
                    "[Pur06] = " & tDS.Tables("Stock_A").Rows(Y)("Pur06").ToString & ", " & _
                    "[Pur16] = " & tDS.Tables("Stock_A").Rows(Y)("Pur16").ToString & ", " & _
                    "[Sale01] = " & tDS.Tables("Stock_A").Rows(Y)("Sale01").ToString & ", " & _
                    "[Sale02] = " & tDS.Tables("Stock_A").Rows(Y)("Sale02").ToString & ", " & _
                    "[Sale03] = " & tDS.Tables("Stock_A").Rows(Y)("Sale03").ToString & ", " & _
                    "[Sale04] = " & tDS.Tables("Stock_A").Rows(Y)("Sale04").ToString & ", " & _
                    "[Sale05] = " & tDS.Tables("Stock_A").Rows(Y)("Sale05").ToString & ", " & _
                    "[Sale06] = " & tDS.Tables("Stock_A").Rows(Y)("Sale06").ToString & ", " & _
                    "[Sale11] = " & tDS.Tables("Stock_A").Rows(Y)("Sale11").ToString & ", " & _
                    "[Sale12] = " & tDS.Tables("Stock_A").Rows(Y)("Sale12").ToString & ", " & _
                    "[Sale13] = " & tDS.Tables("Stock_A").Rows(Y)("Sale13").ToString & ", " & _
                    "[Sale14] = " & tDS.Tables("Stock_A").Rows(Y)("Sale14").ToString & ", " & _
                    "[Sale15] = " & tDS.Tables("Stock_A").Rows(Y)("Sale15").ToString & ", " & _
                    "[Sale16] = " & tDS.Tables("Stock_A").Rows(Y)("Sale16").ToString & ", " & _
                    "[LSale1] = " & tDS.Tables("Stock_A").Rows(Y)("LSale1").ToString & ", " & _
                    "[OSale1] = " & tDS.Tables("Stock_A").Rows(Y)("OSale1").ToString & ", " & _
                    "[WSale1] = " & tDS.Tables("Stock_A").Rows(Y)("WSale1").ToString & ", " & _
                    "[ASale1] = " & tDS.Tables("Stock_A").Rows(Y)("ASale1").ToString & ", " & _
                    "[LSale2] = " & tDS.Tables("Stock_A").Rows(Y)("LSale2").ToString & ", " & _
                    "[OSale2] = " & tDS.Tables("Stock_A").Rows(Y)("OSale2").ToString & ", " & _
                    "[WSale2] = " & tDS.Tables("Stock_A").Rows(Y)("WSale2").ToString & ", " & _
                    "[ASale2] = " & tDS.Tables("Stock_A").Rows(Y)("ASale2").ToString & ", " & _
                    "[SolRet] = " & tDS.Tables("Stock_A").Rows(Y)("SolRet").ToString & ", " & _
                    "[Note] = '" & tDS.Tables("Stock_A").Rows(Y)("Note").ToString & "', " & _
                    "[SP] = " & Change_To_String(True) & ", " & _
                    "[UserName] = '" & tDS.Tables("Stock_A").Rows(Y)("UserName").ToString & "', " & _
                    "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_A").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                    " Where [Number] = " & CStr(NumRec))
            Case "Stock_C"
                ' Stock_C rows are inserted, not updated, with NumRec as the Number of the
                ' destination Stock_A record that owns them. TPrice is written as text, while
                ' UPrice and Total are numeric.
                Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], " & _
                            "[Color], [Type], [Qty], [TPrice], [UPrice], [Total]", _
                            CStr(NumRec) & ", " & _
                            tDS.Tables("Stock_C").Rows(Y)("NumCode").ToString & ", '" & _
                            tDS.Tables("Stock_C").Rows(Y)("Code").ToString & "', '" & _
                            tDS.Tables("Stock_C").Rows(Y)("Name").ToString & "', '" & _
                            tDS.Tables("Stock_C").Rows(Y)("Mensure").ToString & "', '" & _
                            tDS.Tables("Stock_C").Rows(Y)("Color").ToString & "', '" & _
                            tDS.Tables("Stock_C").Rows(Y)("Type").ToString & "', " & _
                            tDS.Tables("Stock_C").Rows(Y)("Qty").ToString & ", '" & _
                            tDS.Tables("Stock_C").Rows(Y)("TPrice").ToString & "', " & _
                            tDS.Tables("Stock_C").Rows(Y)("UPrice").ToString & ", " & _
                            tDS.Tables("Stock_C").Rows(Y)("Total").ToString)
            Case "Stock_D"
                ' Stock_D takes its header values from the Stock_F row at FoFo and its line values
                ' from Stock_G row Y, so FoFo must point at the current invoice before this case
                ' runs. The Stock_F fields were already escaped when that row passed through this
                ' method; the Stock_G fields were not, so they go through SqlText here.
                Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], " & _
                            "[Money], [SolM], [Type]", _
                            CStr(NumRec) & ", '" & _
                            tDS.Tables("Stock_F").Rows(FoFo)("Code").ToString & "', '" & _
                            SqlText(tDS.Tables("Stock_G").Rows(Y)("Code")) & "', '" & _
                            Format(CDate(tDS.Tables("Stock_F").Rows(FoFo)("Date").ToString), S_Date) & "', " & _
                            tDS.Tables("Stock_G").Rows(Y)("UPrice").ToString & ", '" & _
                            tDS.Tables("Stock_F").Rows(FoFo)("Money").ToString & "', " & _
                            tDS.Tables("Stock_F").Rows(FoFo)("SolM").ToString & ", '" & _
                            SqlText(tDS.Tables("Stock_G").Rows(Y)("Type")) & "'")
            Case "Stock_F"
                ' The new invoice gets the NumB value held by the form, NumRec reset to 0 and SP
                ' set to False, followed by the source header columns. FPay and LastDate are
                ' reformatted as dates.
                Data_UpDate("Stock_F", "NumB = " & CStr(NumB) & ", " & _
                    "NumRec = 0, SP = " & Change_To_String(False) & ", " & _
                    "[Date] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("Date").ToString), S_Date) & "', " & _
                    "[NumInv] = '" & tDS.Tables("Stock_F").Rows(Y)("NumInv").ToString & "', " & _
                    "[NumOrder] = '" & tDS.Tables("Stock_F").Rows(Y)("NumOrder").ToString & "', " & _
                    "[CodeInv] = " & tDS.Tables("Stock_F").Rows(Y)("CodeInv").ToString & ", " & _
                    "[NoInv] = '" & tDS.Tables("Stock_F").Rows(Y)("NoInv").ToString & "', " & _
                    "[NoInvE] = '" & tDS.Tables("Stock_F").Rows(Y)("NoInvE").ToString & "', " & _
                    "[Total] = " & tDS.Tables("Stock_F").Rows(Y)("Total").ToString & ", " & _
                    "[SolNet] = " & tDS.Tables("Stock_F").Rows(Y)("SolNet").ToString & ", " & _
                    "[SolH] = " & tDS.Tables("Stock_F").Rows(Y)("SolH").ToString & ", " & _
                    "[SolOther] = " & tDS.Tables("Stock_F").Rows(Y)("SolOther").ToString & ", " & _
                    "[SolD] = " & tDS.Tables("Stock_F").Rows(Y)("SolD").ToString & ", " & _
                    "[SolPay] = " & tDS.Tables("Stock_F").Rows(Y)("SolPay").ToString & ", " & _
                    "[SolRet] = " & tDS.Tables("Stock_F").Rows(Y)("SolRet").ToString & ", " & _
                    "[MVAT] = " & tDS.Tables("Stock_F").Rows(Y)("MVAT").ToString & ", " & _
                    "[Discount] = " & tDS.Tables("Stock_F").Rows(Y)("Discount").ToString & ", " & _
                    "[Money] = '" & tDS.Tables("Stock_F").Rows(Y)("Money").ToString & "', " & _
                    "[RMoney] = '" & tDS.Tables("Stock_F").Rows(Y)("RMoney").ToString & "', " & _
                    "[SolM] = " & tDS.Tables("Stock_F").Rows(Y)("SolM").ToString & ", " & _
                    "[NumCode] = " & tDS.Tables("Stock_F").Rows(Y)("NumCode").ToString & ", " & _
                    "[Code] = '" & tDS.Tables("Stock_F").Rows(Y)("Code").ToString & "', " & _
                    "[Name] = '" & tDS.Tables("Stock_F").Rows(Y)("Name").ToString & "', " & _
                    "[NCustomer] = " & tDS.Tables("Stock_F").Rows(Y)("NCustomer").ToString & ", " & _
                    "[CCode] = '" & tDS.Tables("Stock_F").Rows(Y)("CCode").ToString & "', " & _
                    "[Customer] = '" & tDS.Tables("Stock_F").Rows(Y)("Customer").ToString & "', " & _
                    "[TSale] = '" & tDS.Tables("Stock_F").Rows(Y)("TSale").ToString & "', " & _
                    "[TSaleE] = '" & tDS.Tables("Stock_F").Rows(Y)("TSaleE").ToString & "', " & _
                    "[TPay] = '" & tDS.Tables("Stock_F").Rows(Y)("TPay").ToString & "', " & _
                    "[TPayE] = '" & tDS.Tables("Stock_F").Rows(Y)("TPayE").ToString & "', " & _
                    "[PayTime] = " & tDS.Tables("Stock_F").Rows(Y)("PayTime").ToString & ", " & _
                    "[Note] = '" & tDS.Tables("Stock_F").Rows(Y)("Note").ToString & "', " & _
                    "[SalesMan] = '" & tDS.Tables("Stock_F").Rows(Y)("SalesMan").ToString & "', " & _
                    "[Audit] = " & Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y)("Audit").ToString)) & ", " & _
                    "[Send] = " & Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y)("Send").ToString)) & ", " & _
                    "[SSend] = '" & tDS.Tables("Stock_F").Rows(Y)("SSend").ToString & "', " & _
                    "[SSendE] = '" & tDS.Tables("Stock_F").Rows(Y)("SSendE").ToString & "', " & _
                    "[Pay] = '" & tDS.Tables("Stock_F").Rows(Y)("Pay").ToString & "', " & _
                    "[PayE] = '" & tDS.Tables("Stock_F").Rows(Y)("PayE").ToString & "', " & _
                    "[Payment] = " & tDS.Tables("Stock_F").Rows(Y)("Payment").ToString & ", " & _
                    "[CPay] = " & tDS.Tables("Stock_F").Rows(Y)("CPay").ToString & ", " & _
                    "[FPay] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("FPay").ToString), S_Date) & "', " & _
                    "[UserName] = '" & tDS.Tables("Stock_F").Rows(Y)("UserName").ToString & "', " & _
                    "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                    " Where [Number] = " & CStr(NumRec))

            Case "Stock_J"
                ' Stock_J rows are inserted with NumRec, the destination ACC_S record number, in
                ' NumInv.
                Data_Insert("Stock_J", "[NumInv], [NumDoc], [NumCode], [Code], [CCode], " & _
                            "[Date], [Payment], [Note]", _
                            CStr(NumRec) & ", " & _
                            tDS.Tables("Stock_J").Rows(Y)("NumDoc").ToString & ", " & _
                            tDS.Tables("Stock_J").Rows(Y)("NumCode").ToString & ", '" & _
                            tDS.Tables("Stock_J").Rows(Y)("Code").ToString & "', '" & _
                            tDS.Tables("Stock_J").Rows(Y)("CCode").ToString & "', '" & _
                            Format(CDate(tDS.Tables("Stock_J").Rows(Y)("Date").ToString), S_Date) & "', " & _
                            tDS.Tables("Stock_J").Rows(Y)("Payment").ToString & ", '" & _
                            tDS.Tables("Stock_J").Rows(Y)("Note").ToString & "'")
            Case "Stock_V"
                ' Stock_V and Stock_W are written the same way: Code, Name, Note, UserName and
                ' LastDate.
                Data_UpDate("Stock_V", "[Code] = '" & tDS.Tables("Stock_V").Rows(Y)("Code").ToString & "', " & _
                    "[Name] = '" & tDS.Tables("Stock_V").Rows(Y)("Name").ToString & "', " & _
                    "[Note] = '" & tDS.Tables("Stock_V").Rows(Y)("Note").ToString & "', " & _
                    "[UserName] = '" & tDS.Tables("Stock_V").Rows(Y)("UserName").ToString & "', " & _
                    "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_V").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                    " Where [Number] = " & CStr(NumRec))
            Case "Stock_W"
                Data_UpDate("Stock_W", "[Code] = '" & tDS.Tables("Stock_W").Rows(Y)("Code").ToString & "', " & _
                    "[Name] = '" & tDS.Tables("Stock_W").Rows(Y)("Name").ToString & "', " & _
                    "[Note] = '" & tDS.Tables("Stock_W").Rows(Y)("Note").ToString & "', " & _
                    "[UserName] = '" & tDS.Tables("Stock_W").Rows(Y)("UserName").ToString & "', " & _
                    "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_W").Rows(Y)("LastDate").ToString), S_Date) & "'", _
                    " Where [Number] = " & CStr(NumRec))
        End Select
    End Sub
    '---------------------------------------------------------------------------
    Private Function SqlText(ByVal V As Object) As String
        ' Doubles every single quote so the text can sit inside a quoted SQL literal; for example,
        ' it's becomes it''s. A DBNull value yields an empty string.
        Return V.ToString.Replace("'", "''")
    End Function
    '---------------------------------------------------------------------------
    Private Function Dest_FileName() As String
        ' Returns a path in the Temp folder under the program folder with a random nine-digit
        ' name, drawing again while a file of that name exists. Random.Next excludes its upper
        ' bound, so names run from 100000000 to 999999998.
        Dest_FileName = ""
        Dim Generator As New Random
        Dest_FileName = Convert.ToString(Generator.Next(100000000, 999999999))
        Do While IO.File.Exists(Application.StartupPath & "\Temp\" & Dest_FileName)
            Dest_FileName = Convert.ToString(Generator.Next(100000000, 999999999))
        Loop
        Return (Application.StartupPath & "\Temp\" & Dest_FileName)
    End Function
    '---------------------------------------------------------------------------
    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOk.Click

        ' Runs the import in this order: optional wipe of the destination, opening of the source,
        ' then the CheckBox1 tables (ACC_A, ACC_B), the CheckBox2 tables (ACC_X, ACC_Z, Stock_A
        ' with Stock_C, Stock_V, Stock_W) and the CheckBox3 tables (ACC_S with Stock_J, Stock_F
        ' with Stock_G and Stock_D). Any runtime error jumps to ImportError.
        On Error GoTo ImportError
        ' The temporary path is chosen before the confirmation, but no file is created unless the
        ' user answers Yes and the source is a picked file.
        Dim Dest As String = Dest_FileName()
        If MsgBox(LMessage(16), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' All four buttons are disabled because the loops call Application.DoEvents, which
            ' would otherwise let a second click start another import or close the form partway.
            Me.CmdOk.Enabled = False
            Me.CmdCancel.Enabled = False
            Me.CmdEdit.Enabled = False
            Me.CmdServer.Enabled = False

            ' With Check2 cleared (full import), these 20 tables are emptied through Data_Delete
            ' with no Where clause, and every source row later gets a new record. With Check2 set,
            ' the tables are kept and rows are matched and overwritten.
            If Check2.Checked = False Then
                Data_Delete("ACC_A", "")
                Data_Delete("ACC_B", "")
                Data_Delete("ACC_D", "")
                Data_Delete("ACC_E", "")
                Data_Delete("ACC_K", "")
                Data_Delete("ACC_S", "")
                Data_Delete("ACC_X", "")
                Data_Delete("ACC_Y", "")
                Data_Delete("Stock_J", "")
                Data_Delete("ACC_Z", "")
                Data_Delete("Stock_A", "")
                Data_Delete("Stock_B", "")
                Data_Delete("Stock_C", "")
                Data_Delete("Stock_D", "")
                Data_Delete("Stock_F", "")
                Data_Delete("Stock_G", "")
                Data_Delete("Stock_L", "")
                Data_Delete("Stock_M", "")
                Data_Delete("Stock_V", "")
                Data_Delete("Stock_W", "")
            End If
            If Ext = False Then
                ' The target must not exist: JRO's CompactDatabase refuses an existing
                ' destination, and File.Copy without overwrite throws, so any leftover file is
                ' removed first.
                If IO.File.Exists(Dest) Then IO.File.Delete(Dest)
                If FrmMain.OpenFileDialog1.FilterIndex < 3 Then
                    Dim dbObject As Object
                    ' A picked Jet file is not read in place; it is compacted into the temporary
                    ' path through the JRO JetEngine COM object, which writes a fresh copy there.
                    ' Other files are copied unchanged.
                    dbObject = CreateObject("JRO.JetEngine")
                    dbObject.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.OpenFileDialog1.FileName, _
                    "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Dest)
                Else
                    IO.File.Copy(FrmMain.OpenFileDialog1.FileName, Dest)
                End If
            End If

            ' Opens the source. For a picked file, the temporary copy is opened and tDatabaseType
            ' is set to 1 for Jet or 3 for SQLite, replacing whatever Check_Connection stored. For
            ' a configured source, the server string built by Check_Connection is reused with
            ' FileName.Text as the database name or file path.
            If Ext = False Then
                If FrmMain.OpenFileDialog1.FilterIndex < 3 Then
                    tAccessConnection = New OleDb.OleDbConnection(("Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                                                  "Jet OLEDB:DataBase Password=DB_PASSWORD;" & _
                                                                  "Data Source=" & Dest & ";"))
                    tAccessConnection.Open()
                    tDatabaseType = 1
                Else
                    tSQLiteConnection.ConnectionString = "Data Source=" & Dest & ";Version=3;"
                    tSQLiteConnection.Open()
                    tDatabaseType = 3
                End If
            Else
                If tDatabaseType = 0 Then
                    tGSQLConnection.ConnectionString = tSrvrConnectionString & _
                    "Initial Catalog=" & FileName.Text & ";"
                    tGSQLConnection.Open()
                Else
                    If tDatabaseType = 1 Then
                        tAccessConnection = New OleDb.OleDbConnection(("Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                                                  "Jet OLEDB:DataBase Password=DB_PASSWORD;" & _
                                                                  "Data Source=" & FileName.Text & ";"))
                        tAccessConnection.Open()
                    Else
                        If tDatabaseType = 2 Then
                            tMySQLConnection.ConnectionString = tSrvrConnectionString & _
                                "Database=" & FileName.Text & ";"
                            tMySQLConnection.Open()
                        End If
                    End If
                End If
            End If

            If CheckBox1.Checked Then

                Label1.Text = "جاري استيراد جدول الحسابات"
                ' The date and flag filters differ by engine. Jet (1) needs # delimiters and a
                ' bare False, MySQL (2) takes quoted dates with a bare False, and the other
                ' engines (0 and 3) take quoted dates with the quoted text 'False'. Dates are
                ' formatted with R_Date, which Check_Connection or CmdEdit_Click set for that
                ' engine.
                If Check2.Checked = True Then
                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From ACC_A Where [LastDate] Between #" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "# And #" & Format(CDate(TDate.Value), R_Date) & "# And [Tools] = False Order By [Code]", _
                                                "ACC_A", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From ACC_A Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [Tools] = False Order By [Code]", _
                                                "ACC_A", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_A Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [Tools] = 'False' Order By [Code]", _
                                                "ACC_A", tDS)
                    End If
                Else
                    ' A full import reads the whole table without a date or flag filter.
                    tRead_To_DataSet("Select * From ACC_A Order By [Code]", "ACC_A", tDS)
                End If
                ' Bar1 counts the processed rows of the current table; its maximum and value are
                ' reset before each table.
                Bar1.Maximum = tDS.Tables("ACC_A").Rows.Count
                Bar1.Value = 0
                For Q As Integer = 0 To tDS.Tables("ACC_A").Rows.Count - 1
                    If Check2.Checked = True Then
                        ' An incremental run looks for a destination ACC_A with the same Code. If
                        ' one is found, its Number is reused and the record overwritten; otherwise
                        ' Add_Rec_Empty creates one. When several match, the first returned row is
                        ' used.
                        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, tDS.Tables("ACC_A").Rows(Q)("Code").ToString)
                        If DS.Tables("ACC_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(10, "ACC_A")
                        Else
                            T_NumRec = DS.Tables("ACC_A").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                    Else
                        T_NumRec = Add_Rec_Empty(10, "ACC_A")
                    End If
                    Add_To_Data(T_NumRec, "ACC_A", Q)
                    ' Unless Users_Check(8) is True, the source row gets Tools = True, the flag
                    ' the incremental filter tests, so the next incremental run skips it.
                    If Users_Check(8) = False Then
                        tData_UpDate("ACC_A", "[Tools] = " & tChange_To_String(True), _
                                                 " Where [Number] = " & tDS.Tables("ACC_A").Rows(Q)("Number").ToString)
                    End If
                    ' DoEvents lets the label and progress bar repaint during the long loop.
                    Application.DoEvents()
                    Bar1.Value = Bar1.Value + 1
                Next Q
                tDS.Clear()

                Label1.Text = "جاري استيراد جدول الزبائن"
                If Check2.Checked = True Then
                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From ACC_B Where [LastDate] Between #" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "# And #" & Format(CDate(TDate.Value), R_Date) & "# And [SP] = False Order By [Code]", _
                                                "ACC_B", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From ACC_B Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [SP] = False Order By [Code]", _
                                                "ACC_B", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_B Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [SP] = 'False' Order By [Code]", _
                                                "ACC_B", tDS)
                    End If
                Else
                    tRead_To_DataSet("Select * From ACC_B Order By [Code]", "ACC_B", tDS)
                End If
                Bar1.Maximum = tDS.Tables("ACC_B").Rows.Count
                Bar1.Value = 0
                For Q As Integer = 0 To tDS.Tables("ACC_B").Rows.Count - 1
                    If Check2.Checked = True Then
                        ' ACC_B follows the same pattern as ACC_A, matched on Code. The flag
                        ' written back to the source afterwards is SP.
                        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = @P0", "ACC_B", DS, tDS.Tables("ACC_B").Rows(Q)("Code").ToString)
                        If DS.Tables("ACC_B").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(19, "ACC_B")
                        Else
                            T_NumRec = DS.Tables("ACC_B").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                    Else
                        T_NumRec = Add_Rec_Empty(19, "ACC_B")
                    End If
                    Add_To_Data(T_NumRec, "ACC_B", Q)
                    If Users_Check(8) = False Then
                        tData_UpDate("ACC_B", "[SP] = " & tChange_To_String(True), _
                                                 " Where [Number] = " & tDS.Tables("ACC_B").Rows(Q)("Number").ToString)
                    End If
                    Application.DoEvents()
                    Bar1.Value = Bar1.Value + 1
                Next Q
                tDS.Clear()
            End If

            ' ACC_X, ACC_Z, Stock_V and Stock_W have no flag filter and get no flag written back.
            ' Every incremental run therefore re-reads all their rows whose LastDate falls in the
            ' range and overwrites the matched records.
            If CheckBox2.Checked Then

                Label1.Text = "جاري استيراد جدول الطاولات"
                If Check2.Checked = True Then
                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From ACC_X Where [LastDate] Between #" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "# And #" & Format(CDate(TDate.Value), R_Date) & "# Order By [Number]", _
                                                "ACC_X", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_X Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' Order By [Number]", _
                                                "ACC_X", tDS)
                    End If
                Else
                    tRead_To_DataSet("Select * From ACC_X Order By [Number]", "ACC_X", tDS)
                End If
                Bar1.Maximum = tDS.Tables("ACC_X").Rows.Count
                Bar1.Value = 0
                For Q As Integer = 0 To tDS.Tables("ACC_X").Rows.Count - 1
                    If Check2.Checked = True Then
                        ' ACC_X rows are matched on UserName, so source rows sharing a UserName
                        ' all map to the same destination record.
                        Read_To_DataSet("SELECT * FROM [ACC_X] Where [UserName] = @P0", "ACC_X", DS, tDS.Tables("ACC_X").Rows(Q)("UserName").ToString)
                        If DS.Tables("ACC_X").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(18, "ACC_X")
                        Else
                            T_NumRec = DS.Tables("ACC_X").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                    Else
                        T_NumRec = Add_Rec_Empty(18, "ACC_X")
                    End If
                    Add_To_Data(T_NumRec, "ACC_X", Q)
                    Application.DoEvents()
                    Bar1.Value = Bar1.Value + 1
                Next Q
                tDS.Clear()

                Label1.Text = "جاري استيراد جدول الأقسام"
                If Check2.Checked = True Then
                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From ACC_Z Where [LastDate] Between #" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "# And #" & Format(CDate(TDate.Value), R_Date) & "# Order By [Number]", _
                                                "ACC_Z", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_Z Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' Order By [Number]", _
                                                "ACC_Z", tDS)
                    End If
                Else
                    tRead_To_DataSet("Select * From ACC_Z Order By [Number]", "ACC_Z", tDS)
                End If
                Bar1.Maximum = tDS.Tables("ACC_Z").Rows.Count
                Bar1.Value = 0
                For Q As Integer = 0 To tDS.Tables("ACC_Z").Rows.Count - 1
                    If Check2.Checked = True Then
                        ' ACC_Z rows are matched on Ras.
                        Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = @P0", "ACC_Z", DS, tDS.Tables("ACC_Z").Rows(Q)("Ras").ToString)
                        If DS.Tables("ACC_Z").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                        Else
                            T_NumRec = DS.Tables("ACC_Z").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                    Else
                        T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                    End If
                    Add_To_Data(T_NumRec, "ACC_Z", Q)
                    Application.DoEvents()
                    Bar1.Value = Bar1.Value + 1
                Next Q
                tDS.Clear()

                Label1.Text = "جاري استيراد جداول المواد"
                If Check2.Checked = True Then
                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From Stock_A Where [LastDate] Between #" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "# And #" & Format(CDate(TDate.Value), R_Date) & "# And [SP] = False Order By [Code]", _
                                                "Stock_A", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From Stock_A Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [SP] = False Order By [Code]", _
                                                "Stock_A", tDS)
                    Else
                        tRead_To_DataSet("Select * From Stock_A Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [SP] = 'False' Order By [Code]", _
                                                "Stock_A", tDS)
                    End If
                Else
                    tRead_To_DataSet("Select * From Stock_A Order By [Code]", "Stock_A", tDS)
                End If
                Bar1.Maximum = tDS.Tables("Stock_A").Rows.Count
                Bar1.Value = 0
                For Q As Integer = 0 To tDS.Tables("Stock_A").Rows.Count - 1
                    If Check2.Checked = True Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, tDS.Tables("Stock_A").Rows(Q)("Code").ToString)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(1, "Stock_A")
                        Else
                            T_NumRec = DS.Tables("Stock_A").Rows(0)("Number").ToString
                            ' An existing item's destination Stock_C rows are deleted first,
                            ' because the loop below inserts the source's Stock_C rows again
                            ' rather than updating them.
                            Data_Delete("Stock_C", " Where [Number] = " & CStr(T_NumRec))
                        End If
                        DS.Clear()
                    Else
                        T_NumRec = Add_Rec_Empty(1, "Stock_A")
                    End If
                    Add_To_Data(T_NumRec, "Stock_A", Q)

                    ' Child rows are looked up by the item's source Number but inserted under the
                    ' destination number T_NumRec. Afterwards only the Stock_C table of tDS is
                    ' cleared, keeping the Stock_A rows the outer loop still indexes.
                    tRead_To_DataSet("Select * From Stock_C Where [Number] = " & tDS.Tables("Stock_A").Rows(Q)("Number").ToString, "Stock_C", tDS)
                    For W As Integer = 0 To tDS.Tables("Stock_C").Rows.Count - 1
                        Add_To_Data(T_NumRec, "Stock_C", W)
                    Next W
                    tDS.Tables("Stock_C").Clear()

                    If Users_Check(8) = False Then
                        tData_UpDate("Stock_A", "[SP] = " & tChange_To_String(True), _
                                                 " Where [Number] = " & tDS.Tables("Stock_A").Rows(Q)("Number").ToString)
                    End If
                    Application.DoEvents()
                    Bar1.Value = Bar1.Value + 1
                Next Q
                ' When any Stock_A rows were imported, every destination item is visited and its
                ' own Number is pushed into the rows that refer to it by code. This sets NumG of
                ' Stock_A rows whose CodeG equals the code, NumCode and Name of Stock_C rows with
                ' that Code and a nonzero NumCode, and NumCode, SGroup and Name of Stock_G rows
                ' with that Code and an SGroup other than '*'.
                If tDS.Tables("Stock_A").Rows.Count > 0 Then
                    Label1.Text = "جاري ترتيب أرقام المواد"
                    ' DS rows are not normalized by Add_To_Data, so the code and names read from
                    ' them go through SqlText below.
                    Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
                    Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
                    For Q As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1
                        tCode = DS.Tables("Stock_A").Rows(Q)("Code").ToString
                        T_NumRec = DS.Tables("Stock_A").Rows(Q)("Number").ToString

                        Data_UpDate("Stock_A", "[NumG] = " & CStr(T_NumRec), _
                                                 " Where [CodeG] = '" & SqlText(tCode) & "'")
                        Data_UpDate("Stock_C", "[NumCode] = " & CStr(T_NumRec) & _
                                               ", [Name] = '" & SqlText(DS.Tables("Stock_A").Rows(Q)("NameA")) & "'", _
                                               " Where [Code] = '" & SqlText(tCode) & "' And [NumCode] <> 0")
                        Data_UpDate("Stock_G", "[NumCode] = " & CStr(T_NumRec) & _
                                               ", [SGroup] = '" & SqlText(DS.Tables("Stock_A").Rows(Q)("SGroup")) & _
                                               "', [Name] = '" & SqlText(DS.Tables("Stock_A").Rows(Q)("NameA")) & "'", _
                                               " Where [Code] = '" & SqlText(tCode) & "' And [SGroup] <> '*'")
                        ' The bar tracks this pass by index; Maximum was set to the destination
                        ' item count just above.
                        Bar1.Value = Q + 1
                        Application.DoEvents()
                    Next Q
                    DS.Clear()
                End If
                tDS.Clear()

                Label1.Text = "جاري استيراد جدول المستودعات"
                If Check2.Checked = True Then
                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From Stock_V Where [LastDate] Between #" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "# And #" & Format(CDate(TDate.Value), R_Date) & "# Order By [Number]", _
                                                "Stock_V", tDS)
                    Else
                        tRead_To_DataSet("Select * From Stock_V Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' Order By [Number]", _
                                                "Stock_V", tDS)
                    End If
                Else
                    tRead_To_DataSet("Select * From Stock_V Order By [Number]", "Stock_V", tDS)
                End If
                Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count
                Bar1.Value = 0
                For Q As Integer = 0 To tDS.Tables("Stock_V").Rows.Count - 1
                    If Check2.Checked = True Then
                        ' Stock_V rows are matched on Name, as are Stock_W rows below; both create
                        ' new records with the same first Add_Rec_Empty argument.
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = @P0", "Stock_V", DS, tDS.Tables("Stock_V").Rows(Q)("Name").ToString)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                        Else
                            T_NumRec = DS.Tables("Stock_V").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                    Else
                        T_NumRec = Add_Rec_Empty(17, "Stock_V")
                    End If
                    Add_To_Data(T_NumRec, "Stock_V", Q)
                    Application.DoEvents()
                    Bar1.Value = Bar1.Value + 1
                Next Q
                tDS.Clear()

                Label1.Text = "جاري استيراد جدول المجموعات"
                If Check2.Checked = True Then
                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From Stock_W Where [LastDate] Between #" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "# And #" & Format(CDate(TDate.Value), R_Date) & "# Order By [Number]", _
                                                "Stock_W", tDS)
                    Else
                        tRead_To_DataSet("Select * From Stock_W Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' Order By [Number]", _
                                                "Stock_W", tDS)
                    End If
                Else
                    tRead_To_DataSet("Select * From Stock_W Order By [Number]", "Stock_W", tDS)
                End If
                Bar1.Maximum = tDS.Tables("Stock_W").Rows.Count
                Bar1.Value = 0
                For Q As Integer = 0 To tDS.Tables("Stock_W").Rows.Count - 1
                    If Check2.Checked = True Then
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = @P0", "Stock_W", DS, tDS.Tables("Stock_W").Rows(Q)("Name").ToString)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                        Else
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If
                        DS.Clear()
                    Else
                        T_NumRec = Add_Rec_Empty(17, "Stock_W")
                    End If
                    Add_To_Data(T_NumRec, "Stock_W", Q)
                    Application.DoEvents()
                    Bar1.Value = Bar1.Value + 1
                Next Q
                tDS.Clear()
            End If

            ' CheckBox3 covers ACC_S with its Stock_J rows, then the Stock_F invoices with their
            ' Stock_G lines and Stock_D rows.
            If CheckBox3.Checked Then
                Label1.Text = "جاري استيراد جدول تقارير المبيعات"
                If Check2.Checked = True Then
                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From ACC_S Where [LastDate] Between #" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "# And #" & Format(CDate(TDate.Value), R_Date) & "# And [SP] = False Order By [Date], [Number]", _
                                                "ACC_S", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From ACC_S Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [SP] = False Order By [Date], [Number]", _
                                                "ACC_S", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_S Where [LastDate] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [SP] = 'False' Order By [Date], [Number]", _
                                                "ACC_S", tDS)
                    End If
                Else
                    tRead_To_DataSet("Select * From ACC_S Order By [Date], [Number]", "ACC_S", tDS)
                End If
                Bar1.Maximum = tDS.Tables("ACC_S").Rows.Count
                Bar1.Value = 0
                For Q As Integer = 0 To tDS.Tables("ACC_S").Rows.Count - 1
                    If Check2.Checked = True Then
                        ' ACC_S rows are matched on NumInv. For a match, the destination Stock_J
                        ' rows under that record are deleted before the source ones are inserted
                        ' again.
                        Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = @P0", "ACC_S", DS, tDS.Tables("ACC_S").Rows(Q)("NumInv").ToString)
                        If DS.Tables("ACC_S").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(5, "ACC_S")
                        Else
                            T_NumRec = DS.Tables("ACC_S").Rows(0)("Number").ToString
                            Data_Delete("Stock_J", " Where [NumInv] = " & CStr(T_NumRec))
                        End If
                        DS.Clear()
                    Else
                        T_NumRec = Add_Rec_Empty(5, "ACC_S")
                    End If
                    Add_To_Data(T_NumRec, "ACC_S", Q)

                    ' Source Stock_J rows are found by the source ACC_S Number and inserted with
                    ' NumInv set to the destination number.
                    tRead_To_DataSet("Select * From Stock_J Where [NumInv] = " & tDS.Tables("ACC_S").Rows(Q)("Number").ToString, "Stock_J", tDS)
                    For W As Integer = 0 To tDS.Tables("Stock_J").Rows.Count - 1
                        Add_To_Data(T_NumRec, "Stock_J", W)
                    Next W
                    tDS.Tables("Stock_J").Clear()

                    If Users_Check(8) = False Then
                        tData_UpDate("ACC_S", "[SP] = " & tChange_To_String(True), _
                                                 " Where [Number] = " & tDS.Tables("ACC_S").Rows(Q)("Number").ToString)
                    End If
                    Application.DoEvents()
                    Bar1.Value = Bar1.Value + 1
                Next Q
                tDS.Clear()

                Label1.Text = "جاري استيراد جداول المبيعات"
                If Check2.Checked = True Then
                    If tDatabaseType = 1 Then
                        ' Only invoices with CodeInv of 8 or more, not yet flagged SP and whose
                        ' SSendE is not 'Draft' are taken, filtered on [Date] rather than
                        ' LastDate. A full import keeps only the CodeInv test.
                        tRead_To_DataSet("Select * From Stock_F Where [Date] Between #" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "# And #" & Format(CDate(TDate.Value), R_Date) & "# And [SP] = False And [CodeInv] >= 8 And SSendE <> 'Draft' Order By [Date], [Number]", _
                                                "Stock_F", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From Stock_F Where [Date] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [SP] = False And [CodeInv] >= 8 And SSendE <> 'Draft' Order By [Date], [Number]", _
                                                "Stock_F", tDS)
                    Else
                        tRead_To_DataSet("Select * From Stock_F Where [Date] Between '" & _
                                                Format(CDate(FDate.Value), R_Date) & _
                                                "' And '" & Format(CDate(TDate.Value), R_Date) & "' And [SP] = 'False' And [CodeInv] >= 8 And SSendE <> 'Draft' Order By [Date], [Number]", _
                                                "Stock_F", tDS)
                    End If
                Else
                    tRead_To_DataSet("Select * From Stock_F Where CodeInv >= 8 Order By [Date], [Number]", "Stock_F", tDS)
                End If
                Bar1.Maximum = tDS.Tables("Stock_F").Rows.Count
                Bar1.Value = 0
                For Z As Integer = 0 To tDS.Tables("Stock_F").Rows.Count - 1
                    ' Invoices are not matched against existing ones; each gets a fresh Stock_F
                    ' record from Add_Rec_Empty. What keeps an incremental run from reading the
                    ' same invoice again is the SP flag written back below. Read_NumB_Stock_F is
                    ' called with NumB before every invoice.
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")

                    tNumInv = Add_Rec_Empty(13, "Stock_F")
                    Add_To_Data(tNumInv, "Stock_F", Z)

                    ' NumP numbers this invoice's destination lines from 1. SO, SM, RM, Send and
                    ' DT1 cache header values that every line below uses.
                    Exporter = True : NumP = 1
                    SO = CDbl(tDS.Tables("Stock_F").Rows(Z)("SolM").ToString)
                    SM = tDS.Tables("Stock_F").Rows(Z)("Money").ToString
                    RM = tDS.Tables("Stock_F").Rows(Z)("RMoney").ToString
                    Send = tDS.Tables("Stock_F").Rows(Z)("Send").ToString
                    DT1 = Format(CDate(tDS.Tables("Stock_F").Rows(Z)("Date").ToString), S_Date)
                    ' Only lines whose TypeE is empty are read, in Num order. Lines are renumbered
                    ' through NumP, so destination Num values can differ from the source.
                    tRead_To_DataSet("Select * From Stock_G Where [Number] = " & tDS.Tables("Stock_F").Rows(Z)("Number").ToString & _
                                     " And [TypeE] = '' Order By [Num]", _
                                     "Stock_G", tDS)
                    For W As Integer = 0 To tDS.Tables("Stock_G").Rows.Count - 1
                        ' A gathered line adds an extra destination line before the copy of the
                        ' original. Its item is looked up in the destination Stock_A by Code, and
                        ' Rows(0) is used, so the item must already exist there, for example from
                        ' the CheckBox2 import.
                        If CBool(tDS.Tables("Stock_G").Rows(W)("Gather").ToString) Then
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, tDS.Tables("Stock_G").Rows(W)("Code").ToString)
                            ' The first Add_Items_Gather call passes False and empty mensure,
                            ' color and type, with SolRet among its arguments. The value SolRet
                            ' holds afterwards is treated as a total for the line's quantity
                            ' below.
                            Add_Items_Gather(tNumInv, "نقاط البيع", SM, SO, Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, tDS.Tables("Stock_G").Rows(W)("Stock").ToString, "", "", "", CDbl(tDS.Tables("Stock_G").Rows(W)("Qty").ToString), False, SolRet, True, CDate(tDS.Tables("Stock_F").Rows(Z)("Date").ToString), tDS.Tables("Stock_G").Rows(W)("Serial").ToString)
                            ' Turns SolRet into a per-unit amount rounded to Users_Digits. With
                            ' SolRet 30, Qty 4 and two digits, it becomes 7.5. A zero quantity
                            ' gives 0 instead of a division by zero.
                            If CDbl(tDS.Tables("Stock_G").Rows(W)("Qty").ToString) <> 0 Then
                                SolRet = Math.Round((SolRet / CDbl(tDS.Tables("Stock_G").Rows(W)("Qty").ToString)), Users_Digits)
                            Else
                                SolRet = 0
                            End If

                            ' The extra line has TypeE 'X', zero Discount, VAT, TVAT and SolRet,
                            ' and the destination item number as NumCode. UPrice is the per-unit
                            ' SolRet and Total is Qty times SolRet rounded: 4 × 7.5 = 30. Gather
                            ' is written as True.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], " & _
                                        "[Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], " & _
                                        "[Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], " & _
                                        "[Total], [TVAT], [SolRet], [Gather]", _
                                        CStr(tNumInv) & ", " & _
                                        CStr(NumP) & ", '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("Stock")) & "', '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("SGroup")) & "', " & _
                                        DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("Code")) & "', '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("Name")) & "', '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("Serial")) & "', '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("BarCode")) & "', '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("Note")) & "', '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("Mensure")) & "', '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("Color")) & "', '" & _
                                        DT1 & "', '" & _
                                        DT1 & "', '" & _
                                        SqlText(tDS.Tables("Stock_G").Rows(W)("Type")) & "', " & _
                                        "'X', 0, 0, " & _
                                        tDS.Tables("Stock_G").Rows(W)("Qty").ToString & ", " & _
                                        SolRet & ", " & Math.Round((CDbl(tDS.Tables("Stock_G").Rows(W)("Qty").ToString) * SolRet), Users_Digits) & ", 0, 0, " & _
                                        Change_To_String(True))

                            ' The second Add_Items_Gather call runs after the extra line is
                            ' written, now with True and the line's mensure, color and type. NumP
                            ' then advances so the copied original takes the next number.
                            Add_Items_Gather(tNumInv, "نقاط البيع", SM, SO, Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, tDS.Tables("Stock_G").Rows(W)("Stock").ToString, tDS.Tables("Stock_G").Rows(W)("Mensure").ToString, tDS.Tables("Stock_G").Rows(W)("Color").ToString, tDS.Tables("Stock_G").Rows(W)("Type").ToString, CDbl(tDS.Tables("Stock_G").Rows(W)("Qty").ToString), True, SolRet, True, CDate(tDS.Tables("Stock_F").Rows(Z)("Date").ToString), tDS.Tables("Stock_G").Rows(W)("Serial").ToString)
                            NumP = NumP + 1
                            DS.Tables("Stock_A").Clear()
                        End If
                        ' For every line, SolRet becomes the line's share of the invoice's
                        ' SolOther minus SolH, weighted by line Total over invoice Total. A line
                        ' of 200 in an invoice of 1000 with SolOther 15 and SolH 5 gets 200 × 10 /
                        ' 1000 = 2. An invoice Total of 0 gives 0.
                        If CDbl(tDS.Tables("Stock_F").Rows(Z)("Total").ToString) <> 0 Then
                            SolRet = Math.Round(CDbl(tDS.Tables("Stock_G").Rows(W)("Total").ToString) * (CDbl(tDS.Tables("Stock_F").Rows(Z)("SolOther").ToString) - CDbl(tDS.Tables("Stock_F").Rows(Z)("SolH").ToString)) / CDbl(tDS.Tables("Stock_F").Rows(Z)("Total").ToString), Users_Digits)
                        Else
                            SolRet = 0
                        End If
                        ' This SolRet is passed to Add_Items_Balance in two argument positions,
                        ' together with the line's code, stock, mensure, color, type, quantity,
                        ' unit price and total, the new invoice number and the invoice date.
                        Add_Items_Balance("نقاط البيع", SM, SO, SolRet, Send, tDS.Tables("Stock_G").Rows(W)("Code").ToString, tDS.Tables("Stock_G").Rows(W)("Stock").ToString, tDS.Tables("Stock_G").Rows(W)("Mensure").ToString, tDS.Tables("Stock_G").Rows(W)("Color").ToString, tDS.Tables("Stock_G").Rows(W)("Type").ToString, CDbl(tDS.Tables("Stock_G").Rows(W)("Qty").ToString), CDbl(tDS.Tables("Stock_G").Rows(W)("UPrice").ToString), CDbl(tDS.Tables("Stock_G").Rows(W)("Total").ToString), SolRet, tNumInv, CDate(tDS.Tables("Stock_F").Rows(Z)("Date").ToString))

                        ' The original line is copied with its own Discount, VAT, TVAT, SolRet and
                        ' NumCode from the source row; the SolRet computed above is not written
                        ' here. For a gathered item this row follows the 'X' row, so a gathered
                        ' line takes two Num values.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], " & _
                                    "[Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], " & _
                                    "[Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], " & _
                                    "[Total], [TVAT], [SolRet], [Gather]", _
                                    CStr(tNumInv) & ", " & _
                                    CStr(NumP) & ", '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("Stock")) & "', '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("SGroup")) & "', " & _
                                    tDS.Tables("Stock_G").Rows(W)("NumCode").ToString & ", '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("Code")) & "', '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("Name")) & "', '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("Serial")) & "', '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("BarCode")) & "', '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("Note")) & "', '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("Mensure")) & "', '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("Color")) & "', '" & _
                                    DT1 & "', '" & _
                                    DT1 & "', '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("Type")) & "', '" & _
                                    SqlText(tDS.Tables("Stock_G").Rows(W)("TypeE")) & "', " & _
                                    tDS.Tables("Stock_G").Rows(W)("Discount").ToString & ", " & _
                                    tDS.Tables("Stock_G").Rows(W)("VAT").ToString & ", " & _
                                    tDS.Tables("Stock_G").Rows(W)("Qty").ToString & ", " & _
                                    tDS.Tables("Stock_G").Rows(W)("UPrice").ToString & ", " & _
                                    tDS.Tables("Stock_G").Rows(W)("Total").ToString & ", " & _
                                    tDS.Tables("Stock_G").Rows(W)("TVAT").ToString & ", " & _
                                    tDS.Tables("Stock_G").Rows(W)("SolRet").ToString & ", " & _
                                    Change_To_String(CBool(tDS.Tables("Stock_G").Rows(W)("Gather").ToString)))
                        ' FoFo must point at the current invoice before Add_To_Data builds
                        ' Stock_D, which reads the header from Stock_F row FoFo and the line from
                        ' Stock_G row W.
                        FoFo = Z
                        Add_To_Data(tNumInv, "Stock_D", W)
                        NumP = NumP + 1
                    Next W
                    ' Only the line table is cleared; the Stock_F rows are still needed by the Z
                    ' loop.
                    tDS.Tables("Stock_G").Clear()

                    ' Unless Users_Check(8) is True, the source invoice is flagged SP = True,
                    ' which the incremental filter above excludes.
                    If Users_Check(8) = False Then
                        tData_UpDate("Stock_F", "[SP] = " & tChange_To_String(True), _
                                                 " Where [Number] = " & tDS.Tables("Stock_F").Rows(Z)("Number").ToString)
                    End If
                    Application.DoEvents()
                    Bar1.Value = Bar1.Value + 1
                    ' When Users_Check(21) is True, the invoice, its Stock_G lines and its Stock_D
                    ' rows are deleted through the t-prefixed helpers, keyed by the Number read
                    ' into tDS. This runs after the SP update, and the in-memory row stays
                    ' readable for the rest of the iteration.
                    If Users_Check(21) = True Then
                        tData_Delete("Stock_F", " Where [Number] = " & tDS.Tables("Stock_F").Rows(Z)("Number").ToString)
                        tData_Delete("Stock_G", " Where [Number] = " & tDS.Tables("Stock_F").Rows(Z)("Number").ToString)
                        tData_Delete("Stock_D", " Where [NumInv] = " & tDS.Tables("Stock_F").Rows(Z)("Number").ToString)
                    End If
                Next Z
                tDS.Clear()
            End If

            ' All four source connections are closed regardless of which was opened, so the
            ' temporary copy is no longer held open when it is deleted next.
            tGSQLConnection.Close()
            tAccessConnection.Close()
            tMySQLConnection.Close()
            tSQLiteConnection.Close()
            ' Only a picked file was copied to Dest; a configured source leaves no temporary file
            ' to remove.
            If Ext = False Then IO.File.Delete(Dest)
            Me.Cursor = Cursors.Default

            ' Exporter is set as soon as one invoice is imported, so an import without invoices
            ' skips this call.
            If Exporter = True Then
                POS_Export_Database_Access(True, False, False, True)
            End If

            MessageBox.Show("تمت عملية الإستيراد بنجاح", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.CmdOk.Enabled = True
            Me.CmdCancel.Enabled = True
            Me.CmdEdit.Enabled = True
            Me.CmdServer.Enabled = True
            ' Closing after success runs FormClosing, which restores R_Date.
            Me.Close()
        End If
        Exit Sub
' On error the cursor is reset, every source connection is closed and the error text is shown. The
' buttons are re-enabled and the form stays open, so the user can try again from the same state.
ImportError:
        Me.Cursor = Cursors.Default
        tGSQLConnection.Close()
        tAccessConnection.Close()
        tMySQLConnection.Close()
        tSQLiteConnection.Close()
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, STitle)
        Me.CmdOk.Enabled = True
        Me.CmdCancel.Enabled = True
        Me.CmdEdit.Enabled = True
        Me.CmdServer.Enabled = True
    End Sub
    '---------------------------------------------------------------------------
    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Close()
    End Sub
    '---------------------------------------------------------------------------
    Private Sub FrmImpA2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form starts in incremental mode (Check2 set) with today at both ends of the range
        ' and no source shown. It then tries the stored ConnectionImport settings at once; if they
        ' work, Check_Connection fills FileName, enables CmdOk and replaces the range.
        Label1.Text = "انتظار تحديد قاعدة البيانات الخارجية ..."
        Check2.Checked = True
        CmdServer.Enabled = True
        Bar1.Value = 0
        FileName.Text = ""
        CmdOk.Enabled = False
        FDate.Value = Now.Date
        TDate.Value = Now.Date
        Ext = False
        ' R_Date must be saved before Check_Connection runs, since that call overwrites it.
        tR_Date = R_Date
        Check_Connection()
    End Sub
    Private Sub FrmImpA2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Restores the date format that was current before this form switched it for the source
        ' engine.
        R_Date = tR_Date
    End Sub

    Private Sub Check2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.CheckedChanged
        ' The range pickers matter only in incremental mode; a full import reads whole tables and
        ' ignores them.
        If Check2.Checked = True Then
            FDate.Enabled = True
            TDate.Enabled = True
        Else
            FDate.Enabled = False
            TDate.Enabled = False
        End If
    End Sub
End Class
