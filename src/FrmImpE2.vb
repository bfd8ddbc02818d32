Imports System.Data.OleDb

''' <summary>
''' Copies records from a source database into the tables written by Data_UpDate, Data_Insert and
''' Data_Delete. The source is either the connection stored in the ConnectionImport settings row,
''' opened automatically on load, or an Access or SQLite file chosen with CmdEdit. Check2 picks
''' incremental mode, which limits rows to the FDate–TDate range and reuses matching target records,
''' or full mode, which empties the target tables first. CheckBox1, CheckBox2 and CheckBox3 pick
''' which table groups are copied.
''' </summary>
Public Class FrmImpE2

    ''' <summary>
    ''' True only after Check_Connection has opened the configured source and read it without error.
    ''' CmdEdit_Click and CmdServer_Click reset it to False. CmdOk_Click uses it to choose between
    ''' reopening the configured source and working on a temporary copy of the picked file.
    ''' </summary>
    Dim Ext As Boolean
    Dim NumQ, NumB As Integer
    ''' <summary>
    ''' Holds the Send flag of the POS invoice being copied, converted with CBool. It is passed to
    ''' Add_Items_Gather and Add_Items_Balance for every line of that invoice.
    ''' </summary>
    Dim Send As Boolean

    ''' <summary>
    ''' DS receives the Read_To_DataSet lookups that find an existing record by its key, and it is
    ''' cleared after each lookup. tDS receives the source rows from tRead_To_DataSet, one table per
    ''' section, and it is cleared between sections.
    ''' </summary>
    Dim DS As New DataSet, tDS As New DataSet

    ''' <summary>
    ''' SO holds the current invoice's SolM. SolRet is a working value that is reused twice per
    ''' line: first as the unit price of a gathered item, then as that line's share of the invoice's
    ''' SolOther minus SolH.
    ''' </summary>
    Dim SO, SolRet As Double
    ''' <summary>
    ''' SM and RM take the invoice's Money and RMoney. DT1 is the invoice date formatted with
    ''' S_Date, and it is written into Date1 and Date2 of every line inserted for that invoice.
    ''' </summary>
    Dim RM, SM, DT1 As String

    ''' <summary>
    ''' Check_Connection and CmdEdit_Click overwrite the global R_Date with the source's
    ''' date-literal format. This value is kept so FrmImpE2_FormClosing can restore it.
    ''' FrmImpE2_Load captures it again before the first overwrite.
    ''' </summary>
    Dim DT2 As String, tR_Date As String = R_Date

    ''' <summary>
    ''' Set to True once any POS invoice has been imported in this form instance. It gates the
    ''' POS_Export_Database_Access call at the end of CmdOk_Click.
    ''' </summary>
    Dim Exporter As Boolean = False
    ''' <summary>
    ''' Holds only the server and credential part of the connection string, and always ends with a
    ''' semicolon. CmdOk_Click appends "Initial Catalog=" or "Database=" plus FileName.Text to it to
    ''' reopen the same source.
    ''' </summary>
    Dim tSrvrConnectionString As String = ""

    ''' <summary>
    ''' Reads the stored import settings, opens the source they describe and checks it by reading
    ''' pending Stock_F rows. The dates of those rows preset the FDate–TDate range. On success it
    ''' sets Ext and enables CmdOk. On any failure inside the Try it blanks FileName, which disables
    ''' import.
    ''' </summary>
    Private Sub Check_Connection()
        ' The settings live in DataBase.Mdb in the application's startup folder, not in the source
        ' database.
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")

        Cmd.CommandText = "SELECT * FROM ConnectionImport"
        ' Only the first ConnectionImport row is read, so the settings are expected to be held in
        ' a single row.
        Cmd.Connection = Cn : DR = Cmd.ExecuteReader : DR.Read()
        ' SType selects the provider. 0 builds SQL Server connection keywords, 1 opens a Jet file
        ' whose path is in ServerName, and 2 builds a MySQL-style string on port 3306. Any other
        ' value matches no branch, so no source is opened here.
        tDatabaseType = DR("SType")

        Try

            If tDatabaseType = 0 Then

                ' Three SQL Server variants are possible. A local server uses Windows
                ' authentication with this machine's name. OnComputerServer uses the DBMSSOCN
                ' (TCP/IP) library with the stored user name and password. Otherwise the
                ' SQLExpress named instance at the stored address is used.
                If DR("OnLocalComputer") = True Then
                    tSrvrConnectionString = "Data Source=" & My.Computer.Name & ";Integrated " & _
                                            "Security=SSPI;"
                Else

                    If DR("OnComputerServer") = True Then
                        tSrvrConnectionString = "Data Source=" + DR("ServerIPAddress") + ";Network Library=" & _
                                                "DBMSSOCN;User Id=" & DR("UserName") & ";Password=" & _
                                                DR("UserPassword") & ";"
                    Else
                        tSrvrConnectionString = "Data Source=" + DR("ServerIPAddress") + "\SQLExpress;Integrated " & _
                                                "Security=SSPI;User Id=" & DR("UserName") & ";Password=" & _
                                                DR("UserPassword") & ";"
                    End If

                End If

                ' ServerName is used as the database name. It is also shown in FileName, which
                ' CmdOk_Click later appends to tSrvrConnectionString to reconnect.
                tGSQLConnection.ConnectionString = tSrvrConnectionString & "Initial Catalog=" & DR("ServerName") & ";"
                tGSQLConnection.Open()

                FileName.Text = DR("ServerName")
                ' R_Date is the format later used for FDate and TDate inside source queries. SQL
                ' Server gets MM/dd/yyyy, and this branch compares SP with the quoted string
                ' 'False' instead of a bare False.
                R_Date = "MM/dd/yyyy"
                ' The pending invoices are read here only to preset the date range. The rows are
                ' discarded right after.
                tRead_To_DataSet("SELECT * FROM Stock_F Where [SP] = 'False' Order By [Date]", "Stock_F", tDS)

            ElseIf tDatabaseType = 1 Then

                ' For a Jet source, ServerName holds the file path rather than a server name.
                tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=PASSWORD_PLACEHOLDER;Data Source=" & DR("ServerName") & ";")
                tAccessConnection.Open()

                FileName.Text = DR("ServerName")
                R_Date = "MM/dd/yyyy"
                tRead_To_DataSet("SELECT * FROM Stock_F Where [SP] = False Order By [Date]", "Stock_F", tDS)

            ElseIf tDatabaseType = 2 Then

                If DR("OnLocalComputer") = True Then
                    ' Both remote branches below build the same string, so only the address and
                    ' credentials vary. The port is always 3306.
                    tSrvrConnectionString = "Server=localhost;Port=3306;User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                Else

                    If DR("OnComputerServer") = True Then
                        tSrvrConnectionString = "Server=" + DR("ServerIPAddress") + ";Port=3306;User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                    Else
                        tSrvrConnectionString = "Server=" + DR("ServerIPAddress") + ";Port=3306;User Id=" & DR("UserName") & ";Pwd=" & DR("UserPassword") & ";"
                    End If
                End If

                tMySQLConnection.ConnectionString = tSrvrConnectionString & "Database=" & DR("ServerName") & ";"
                tMySQLConnection.Open()

                FileName.Text = DR("ServerName")
                ' The MySQL branch uses the ISO-style yyyy-MM-dd format for date literals.
                R_Date = "yyyy-MM-dd"
                tRead_To_DataSet("SELECT * FROM Stock_F Where [SP] = False Order By [Date]", "Stock_F", tDS)

            End If

            ' The query orders rows by Date, so the first row gives the earliest pending day and
            ' the last row the latest. With no pending rows, both pickers fall back to today.
            If tDS.Tables("Stock_F").Rows.Count > 0 Then
                FDate.Value = tDS.Tables("Stock_F").Rows(0)("Date").ToString
                TDate.Value = tDS.Tables("Stock_F").Rows(tDS.Tables("Stock_F").Rows.Count - 1)("Date").ToString
            Else
                FDate.Value = Now.Date : TDate.Value = Now.Date
            End If

            ' The end date is moved back one day. If the earliest pending invoice is on day 1 and
            ' the latest on day 10, the range becomes day 1 to day 9. With no pending rows, it
            ' becomes yesterday to today, with FDate after TDate.
            TDate.Value = DateAdd("D", -1, TDate.Value)
            ' Clear removes the rows but keeps the Stock_F table in tDS.
            tDS.Clear()

            ' This line is reached only when the source opened and its query ran without error.
            Ext = True : CmdOk.Enabled = True
        Catch ex As Exception
            ' A blank FileName is the failure signal. The check after End Try turns it into a
            ' disabled CmdOk.
            FileName.Text = ""
        End Try

        If FileName.Text = "" Then CmdOk.Enabled = False Else CmdOk.Enabled = True
        ' Every connection is closed here, including those this path never opened. CmdOk_Click
        ' must therefore reopen the source itself from tSrvrConnectionString and FileName.Text.
        DR.Close() : Cn.Close() : tGSQLConnection.Close() : tAccessConnection.Close() : tMySQLConnection.Close()
    End Sub

    ''' <summary>
    ''' Clears the current source first, so a cancelled or failed reconfiguration leaves import
    ''' disabled. Check_Connection runs again only when FrmCServer returns OK.
    ''' </summary>
    Private Sub CmdServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdServer.Click
        Bar1.Value = 0 : FileName.Text = "" : CmdOk.Enabled = False : Ext = False
        If FrmCServer.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Call Check_Connection()
    End Sub

    ''' <summary>
    ''' Lets the user pick an Access or SQLite file as the source. The file is checked by opening it
    ''' and querying its Users table, and R_Date is set to that engine's date format.
    ''' </summary>
    Private Sub CmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdEdit.Click
        Dim Rs As New ADODB.Recordset
        ' FilterIndex is 1-based. Indexes 1 and 2 are Jet files (.MDB and .BAK), and 3 and 4 are
        ' SQLite files (.DB and .BAK). CmdOk_Click later reads FileName and FilterIndex from this
        ' same FrmMain dialog, so the dialog must not be reused for something else before import.
        FrmMain.OpenFileDialog1.Filter = "Microsoft Office Access Files (*.MDB) | *.MDB|Database Backup Files (*.BAK) | *.BAK|Database SQLite Files (*.DB) | *.DB|Database SQLite Backup Files (*.BAK) | *.BAK"
        FrmMain.OpenFileDialog1.FileName = "" : FrmMain.OpenFileDialog1.Title = LMessage(5) : FrmMain.OpenFileDialog1.InitialDirectory = ""
        FrmMain.OpenFileDialog1.ValidateNames = False : FrmMain.OpenFileDialog1.ShowDialog()

        ' FileName was set to "" just before showing the dialog. If the user cancels, SafeFileName
        ' stays empty and nothing changes.
        If FrmMain.OpenFileDialog1.SafeFileName <> "" Then

            Try

                If FrmMain.OpenFileDialog1.FilterIndex < 3 Then
                    ' The Users query only proves the file opens and has that table. Any failure
                    ' falls to the Catch, which disables CmdOk.
                    dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.OpenFileDialog1.FileName)
                    Open_Rec(dbTemp, Rs, "Select * From [Users]") : Rs.Close() : dbTemp.Close() : CmdOk.Enabled = True : R_Date = "MM/dd/yyyy"
                Else
                    ' The SQLite check opens the file, runs the same Users query and closes the
                    ' reader at once. No rows are used.
                    tSQLiteConnection.ConnectionString = "Data Source=" & FrmMain.OpenFileDialog1.FileName & ";Version=3;"
                    tSQLiteConnection.Open() : tSQLiteDR = Nothing : tSQLiteCmd.CommandType = CommandType.Text
                    tSQLiteCmd.CommandText = ("SELECT * FROM [Users]") : tSQLiteDR = tSQLiteCmd.ExecuteReader()
                    tSQLiteDR.Close() : tSQLiteConnection.Close() : CmdOk.Enabled = True : R_Date = "yyyy-MM-dd"
                End If
                ' The upper-cased path is for display only. CmdOk_Click takes the path from the
                ' dialog itself.
                FileName.Text = FrmMain.OpenFileDialog1.FileName.ToUpper
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, STitle) : CmdOk.Enabled = False
            Finally
                ' Ext becomes False in every outcome, so picking a file, even a bad one, replaces
                ' the configured source as the import route.
                Ext = False : If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
                If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
                If tSQLiteConnection.State = ConnectionState.Open Then tSQLiteConnection.Close()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Writes source row Y of tDS table S into the target record numbered NumRec. For Stock_C,
    ''' Stock_D and Stock_J it inserts a new row linked to NumRec instead. The caller must already
    ''' have created or found NumRec and loaded S into tDS. Row values are spliced directly into the
    ''' SQL text.
    ''' </summary>
    Private Sub Add_To_Data(ByVal NumRec As Integer, ByVal S As String, ByVal Y As Integer)
        ' Turns off any error handler in this procedure. A failure here is therefore raised into
        ' CmdOk_Click, whose ImportError handler ends the import.
        On Error GoTo 0
        ' A record number of 0 means there is no target record, so nothing is written.
        If NumRec = 0 Then Exit Sub
        ' Only tables loaded into tDS are normalised. Stock_D is never loaded, so its case escapes
        ' the Stock_G values it uses by itself.
        If tDS.Tables.Contains(S) Then
            Dim tRow As DataRow = tDS.Tables(S).Rows(Y)
            For Each tCol As DataColumn In tDS.Tables(S).Columns
                ' Doubles each single quote in place in the tDS row, so a value spliced between
                ' quotes stays one literal: it's becomes it''s. Because the row is changed in
                ' place, a row must pass through here only once. Later reads of the same row, such
                ' as the Stock_D case reading Stock_F row FoFo, already get escaped text.
                If tCol.DataType Is GetType(String) AndAlso Not tCol.ReadOnly AndAlso Not IsDBNull(tRow(tCol)) Then tRow(tCol) = tRow(tCol).ToString.Replace("'", "''")
                ' An empty flag, number or date is read as the empty record holds it: False, 0, today.
                If IsDBNull(tRow(tCol)) AndAlso tCol.DataType Is GetType(Boolean) Then tRow(tCol) = False
                ' The Date and Boolean values below go through CDate and CBool on their ToString
                ' text. A DBNull would give "" there and raise an error, so these defaults keep
                ' the conversions valid.
                If IsDBNull(tRow(tCol)) AndAlso tCol.DataType Is GetType(Date) Then tRow(tCol) = Today
                ' TypeCode SByte through Decimal covers every integer, floating-point and decimal
                ' column. Numbers are spliced without quotes, so a DBNull left as "" would produce
                ' text such as "[Mos] = ," and break the statement.
                If IsDBNull(tRow(tCol)) AndAlso Type.GetTypeCode(tCol.DataType) >= TypeCode.SByte AndAlso Type.GetTypeCode(tCol.DataType) <= TypeCode.Decimal Then tRow(tCol) = 0
            Next
        End If

        ' Each case builds a SET list for one table and targets the record with Where [Number] =
        ' NumRec. A table name not listed here writes nothing.
        Select Case S

            Case "ACC_A"

                ' Copies account columns from the source row. Tools is always set to True on the
                ' target, while SP keeps the source's value. Date and LastDate are formatted with
                ' S_Date, the target's format, not R_Date.
                Data_UpDate("ACC_A", "[Code] = '" & tDS.Tables("ACC_A").Rows(Y)("Code").ToString & "', " &
                                     "[Name] = '" & tDS.Tables("ACC_A").Rows(Y)("Name").ToString & "', " &
                                     "[CodeR] = '" & tDS.Tables("ACC_A").Rows(Y)("CodeR").ToString & "', " &
                                     "[NameR] = '" & tDS.Tables("ACC_A").Rows(Y)("NameR").ToString & "', " &
                                     "[Mos] = " & tDS.Tables("ACC_A").Rows(Y)("Mos").ToString & ", " &
                                     "[NoName] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y)("NoName").ToString)) & ", " &
                                     "[SNoName] = '" & tDS.Tables("ACC_A").Rows(Y)("SNoName").ToString & "', " &
                                     "[SNoNameE] = '" & tDS.Tables("ACC_A").Rows(Y)("SNoNameE").ToString & "', " &
                                     "[NameKh] = '" & tDS.Tables("ACC_A").Rows(Y)("NameKh").ToString & "', " &
                                     "[NameKhE] = '" & tDS.Tables("ACC_A").Rows(Y)("NameKhE").ToString & "', " &
                                     "[Sol] = " & tDS.Tables("ACC_A").Rows(Y)("Sol").ToString & ", " &
                                     "[Money] = '" & tDS.Tables("ACC_A").Rows(Y)("Money").ToString & "', " &
                                     "[RMoney] = '" & tDS.Tables("ACC_A").Rows(Y)("RMoney").ToString & "', " &
                                     "[Kind] = '" & tDS.Tables("ACC_A").Rows(Y)("Kind").ToString & "', " &
                                     "[KindE] = '" & tDS.Tables("ACC_A").Rows(Y)("KindE").ToString & "', " &
                                     "[KindR] = '" & tDS.Tables("ACC_A").Rows(Y)("KindR").ToString & "', " &
                                     "[Date] = '" & Format(CDate(tDS.Tables("ACC_A").Rows(Y)("Date").ToString), S_Date) & "', " &
                                     "[Note] = '" & tDS.Tables("ACC_A").Rows(Y)("Note").ToString & "', " &
                                     "[Nationality] = '" & tDS.Tables("ACC_A").Rows(Y)("Nationality").ToString & "', " &
                                     "[Phone1] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone1").ToString & "', " &
                                     "[Phone2] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone2").ToString & "', " &
                                     "[Phone3] = '" & tDS.Tables("ACC_A").Rows(Y)("Phone3").ToString & "', " &
                                     "[Fax] = '" & tDS.Tables("ACC_A").Rows(Y)("Fax").ToString & "', " &
                                     "[Identity] = '" & tDS.Tables("ACC_A").Rows(Y)("Identity").ToString & "', " &
                                     "[EMail] = '" & tDS.Tables("ACC_A").Rows(Y)("EMail").ToString & "', " &
                                     "[Web] = '" & tDS.Tables("ACC_A").Rows(Y)("Web").ToString & "', " &
                                     "[Addr1] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr1").ToString & "', " &
                                     "[Addr2] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr2").ToString & "', " &
                                     "[Addr3] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr3").ToString & "', " &
                                     "[Addr4] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr4").ToString & "', " &
                                     "[Addr5] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr5").ToString & "', " &
                                     "[Addr6] = '" & tDS.Tables("ACC_A").Rows(Y)("Addr6").ToString & "', " &
                                     "[TSale] = '" & tDS.Tables("ACC_A").Rows(Y)("TSale").ToString & "', " &
                                     "[TSaleE] = '" & tDS.Tables("ACC_A").Rows(Y)("TSaleE").ToString & "', " &
                                     "[Discount] = " & tDS.Tables("ACC_A").Rows(Y)("Discount").ToString & ", " &
                                     "[Gift] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y)("Gift").ToString)) & ", " &
                                     "[TPay] = '" & tDS.Tables("ACC_A").Rows(Y)("TPay").ToString & "', " &
                                     "[TPayE] = '" & tDS.Tables("ACC_A").Rows(Y)("TPayE").ToString & "', " &
                                     "[Day] = '" & tDS.Tables("ACC_A").Rows(Y)("Day").ToString & "', " &
                                     "[PayPer] = " & tDS.Tables("ACC_A").Rows(Y)("PayPer").ToString & ", " &
                                     "[SP] = " & Change_To_String(CBool(tDS.Tables("ACC_A").Rows(Y)("SP").ToString)) & ", " &
                                     "[Tools] = " & Change_To_String(True) & ", " &
                                     "[UserName] = '" & tDS.Tables("ACC_A").Rows(Y)("UserName").ToString & "', " &
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_A").Rows(Y)("LastDate").ToString), S_Date) & "'",
                                     " Where [Number] = " & NumRec)

            Case "ACC_B"

                ' Customers get SP forced to True on the target. Unlike ACC_A, there is no Date
                ' column.
                Data_UpDate("ACC_B", "[Code] = '" & tDS.Tables("ACC_B").Rows(Y)("Code").ToString & "', " &
                                     "[Name] = '" & tDS.Tables("ACC_B").Rows(Y)("Name").ToString & "', " &
                                     "[CodeR] = '" & tDS.Tables("ACC_B").Rows(Y)("CodeR").ToString & "', " &
                                     "[NameR] = '" & tDS.Tables("ACC_B").Rows(Y)("NameR").ToString & "', " &
                                     "[Mos] = " & tDS.Tables("ACC_B").Rows(Y)("Mos").ToString & ", " &
                                     "[NoName] = " & Change_To_String(CBool(tDS.Tables("ACC_B").Rows(Y)("NoName").ToString)) & ", " &
                                     "[SNoName] = '" & tDS.Tables("ACC_B").Rows(Y)("SNoName").ToString & "', " &
                                     "[SNoNameE] = '" & tDS.Tables("ACC_B").Rows(Y)("SNoNameE").ToString & "', " &
                                     "[FRased] = " & tDS.Tables("ACC_B").Rows(Y)("FRased").ToString & ", " &
                                     "[Money] = '" & tDS.Tables("ACC_B").Rows(Y)("Money").ToString & "', " &
                                     "[RMoney] = '" & tDS.Tables("ACC_B").Rows(Y)("RMoney").ToString & "', " &
                                     "[KindR] = '" & tDS.Tables("ACC_B").Rows(Y)("KindR").ToString & "', " &
                                     "[Note] = '" & tDS.Tables("ACC_B").Rows(Y)("Note").ToString & "', " &
                                     "[Nationality] = '" & tDS.Tables("ACC_B").Rows(Y)("Nationality").ToString & "', " &
                                     "[Phone1] = '" & tDS.Tables("ACC_B").Rows(Y)("Phone1").ToString & "', " &
                                     "[Phone2] = '" & tDS.Tables("ACC_B").Rows(Y)("Phone2").ToString & "', " &
                                     "[Phone3] = '" & tDS.Tables("ACC_B").Rows(Y)("Phone3").ToString & "', " &
                                     "[Fax] = '" & tDS.Tables("ACC_B").Rows(Y)("Fax").ToString & "', " &
                                     "[Identity] = '" & tDS.Tables("ACC_B").Rows(Y)("Identity").ToString & "', " &
                                     "[Addr1] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr1").ToString & "', " &
                                     "[Addr2] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr2").ToString & "', " &
                                     "[Addr3] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr3").ToString & "', " &
                                     "[Addr4] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr4").ToString & "', " &
                                     "[Addr5] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr5").ToString & "', " &
                                     "[Addr6] = '" & tDS.Tables("ACC_B").Rows(Y)("Addr6").ToString & "', " &
                                     "[Allow] = " & tDS.Tables("ACC_B").Rows(Y)("Allow").ToString & ", " &
                                     "[SP] = " & Change_To_String(True) & ", " &
                                     "[UserName] = '" & tDS.Tables("ACC_B").Rows(Y)("UserName").ToString & "', " &
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_B").Rows(Y)("LastDate").ToString), S_Date) & "'",
                                     " Where [Number] = " & NumRec)

            Case "ACC_S"

                ' NoInvE is rebuilt with To_English from NoInv rather than copied from the
                ' source's NoInvE. SP is forced to True.
                Data_UpDate("ACC_S", "[Date] = '" & Format(CDate(tDS.Tables("ACC_S").Rows(Y)("Date").ToString), S_Date) & "', " &
                                     "[NumB] = " & tDS.Tables("ACC_S").Rows(Y)("NumB").ToString & ", " &
                                     "[NumInv] = '" & tDS.Tables("ACC_S").Rows(Y)("NumInv").ToString & "', " &
                                     "[CodeInv] = " & tDS.Tables("ACC_S").Rows(Y)("CodeInv").ToString & ", " &
                                     "[NoInv] = '" & tDS.Tables("ACC_S").Rows(Y)("NoInv").ToString & "', " &
                                     "[NoInvE] = '" & To_English(tDS.Tables("ACC_S").Rows(Y)("NoInv").ToString) & "', " &
                                     "[Total] = " & tDS.Tables("ACC_S").Rows(Y)("Total").ToString & ", " &
                                     "[NDoc] = " & tDS.Tables("ACC_S").Rows(Y)("NDoc").ToString & ", " &
                                     "[Money] = '" & tDS.Tables("ACC_S").Rows(Y)("Money").ToString & "', " &
                                     "[RMoney] = '" & tDS.Tables("ACC_S").Rows(Y)("RMoney").ToString & "', " &
                                     "[SolM] = " & tDS.Tables("ACC_S").Rows(Y)("SolM").ToString & ", " &
                                     "[NumCode1] = " & tDS.Tables("ACC_S").Rows(Y)("NumCode1").ToString & ", " &
                                     "[Code1] = '" & tDS.Tables("ACC_S").Rows(Y)("Code1").ToString & "', " &
                                     "[Name1] = '" & tDS.Tables("ACC_S").Rows(Y)("Name1").ToString & "', " &
                                     "[NumCode2] = " & tDS.Tables("ACC_S").Rows(Y)("NumCode2").ToString & ", " &
                                     "[Code2] = '" & tDS.Tables("ACC_S").Rows(Y)("Code2").ToString & "', " &
                                     "[Name2] = '" & tDS.Tables("ACC_S").Rows(Y)("Name2").ToString & "', " &
                                     "[Note] = '" & tDS.Tables("ACC_S").Rows(Y)("Note").ToString & "', " &
                                     "[Audit] = " & Change_To_String(CBool(tDS.Tables("ACC_S").Rows(Y)("Audit").ToString)) & ", " &
                                     "[SP] = " & Change_To_String(True) & ", " &
                                     "[Send] = " & Change_To_String(CBool(tDS.Tables("ACC_S").Rows(Y)("Send").ToString)) & ", " &
                                     "[SSend] = '" & tDS.Tables("ACC_S").Rows(Y)("SSend").ToString & "', " &
                                     "[SSendE] = '" & tDS.Tables("ACC_S").Rows(Y)("SSendE").ToString & "', " &
                                     "[UserName] = '" & tDS.Tables("ACC_S").Rows(Y)("UserName").ToString & "', " &
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_S").Rows(Y)("LastDate").ToString), S_Date) & "'",
                                     " Where [Number] = " & NumRec)

            Case "ACC_X"

                ' Only Note, UserName and LastDate are written. In incremental mode UserName is
                ' also the key used to find this record.
                Data_UpDate("ACC_X", "[Note] = '" & tDS.Tables("ACC_X").Rows(Y)("Note").ToString & "', " &
                                     "[UserName] = '" & tDS.Tables("ACC_X").Rows(Y)("UserName").ToString & "', " &
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_X").Rows(Y)("LastDate").ToString), S_Date) & "'",
                                     " Where [Number] = " & NumRec)

            Case "ACC_Z"

                ' Ras is both the copied value and the incremental match key for this table.
                Data_UpDate("ACC_Z", "[Ras] = '" & tDS.Tables("ACC_Z").Rows(Y)("Ras").ToString & "', " &
                                     "[UserName] = '" & tDS.Tables("ACC_Z").Rows(Y)("UserName").ToString & "', " &
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("ACC_Z").Rows(Y)("LastDate").ToString), S_Date) & "'",
                                     " Where [Number] = " & NumRec)

            Case "Stock_A"

                ' NoTKE is rebuilt with To_English from NoTK. NumG and GNum are copied as the
                ' source holds them. The relinking pass in CmdOk_Click later rewrites NumG by
                ' CodeG, but not GNum.
                Data_UpDate("Stock_A", "[Code] = '" & tDS.Tables("Stock_A").Rows(Y)("Code").ToString & "', " &
                                     "[NameA] = '" & tDS.Tables("Stock_A").Rows(Y)("NameA").ToString & "', " &
                                     "[NameE] = '" & tDS.Tables("Stock_A").Rows(Y)("NameE").ToString & "', " &
                                     "[NoPec] = '" & tDS.Tables("Stock_A").Rows(Y)("NoPec").ToString & "', " &
                                     "[NoPecE] = '" & tDS.Tables("Stock_A").Rows(Y)("NoPecE").ToString & "', " &
                                     "[SGroup] = '" & tDS.Tables("Stock_A").Rows(Y)("SGroup").ToString & "', " &
                                     "[Gather] = " & Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y)("Gather").ToString)) & ", " &
                                     "[FileName] = '" & tDS.Tables("Stock_A").Rows(Y)("FileName").ToString & "', " &
                                     "[GNum] = " & tDS.Tables("Stock_A").Rows(Y)("GNum").ToString & ", " &
                                     "[GCode] = '" & tDS.Tables("Stock_A").Rows(Y)("GCode").ToString & "', " &
                                     "[Quality] = '" & tDS.Tables("Stock_A").Rows(Y)("Quality").ToString & "', " &
                                     "[Mensure] = '" & tDS.Tables("Stock_A").Rows(Y)("Mensure").ToString & "', " &
                                     "[Source] = '" & tDS.Tables("Stock_A").Rows(Y)("Source").ToString & "', " &
                                     "[Place] = '" & tDS.Tables("Stock_A").Rows(Y)("Place").ToString & "', " &
                                     "[Maker] = '" & tDS.Tables("Stock_A").Rows(Y)("Maker").ToString & "', " &
                                     "[Color] = '" & tDS.Tables("Stock_A").Rows(Y)("Color").ToString & "', " &
                                     "[Origin] = '" & tDS.Tables("Stock_A").Rows(Y)("Origin").ToString & "', " &
                                     "[Style] = '" & tDS.Tables("Stock_A").Rows(Y)("Style").ToString & "', " &
                                     "[Type1] = '" & tDS.Tables("Stock_A").Rows(Y)("Type1").ToString & "', " &
                                     "[Type2] = '" & tDS.Tables("Stock_A").Rows(Y)("Type2").ToString & "', " &
                                     "[Serial1] = '" & tDS.Tables("Stock_A").Rows(Y)("Serial1").ToString & "', " &
                                     "[Serial2] = '" & tDS.Tables("Stock_A").Rows(Y)("Serial2").ToString & "', " &
                                     "[NumType] = " & tDS.Tables("Stock_A").Rows(Y)("NumType").ToString & ", " &
                                     "[DefType] = " & Change_To_String(CBool(tDS.Tables("Stock_A").Rows(Y)("DefType").ToString)) & ", " &
                                     "[NumLow] = " & tDS.Tables("Stock_A").Rows(Y)("NumLow").ToString & ", " &
                                     "[NumHigh] = " & tDS.Tables("Stock_A").Rows(Y)("NumHigh").ToString & ", " &
                                     "[NH] = " & tDS.Tables("Stock_A").Rows(Y)("NH").ToString & ", " &
                                     "[VAT] = " & tDS.Tables("Stock_A").Rows(Y)("VAT").ToString & ", " &
                                     "[Gift] = " & tDS.Tables("Stock_A").Rows(Y)("Gift").ToString & ", " &
                                     "[NumG] = " & tDS.Tables("Stock_A").Rows(Y)("NumG").ToString & ", " &
                                     "[CodeG] = '" & tDS.Tables("Stock_A").Rows(Y)("CodeG").ToString & "', " &
                                     "[TypeG1] = '" & tDS.Tables("Stock_A").Rows(Y)("TypeG1").ToString & "', " &
                                     "[NumT] = " & tDS.Tables("Stock_A").Rows(Y)("NumT").ToString & ", " &
                                     "[TypeG2] = '" & tDS.Tables("Stock_A").Rows(Y)("TypeG2").ToString & "', " &
                                     "[Money] = '" & tDS.Tables("Stock_A").Rows(Y)("Money").ToString & "', " &
                                     "[RMoney] = '" & tDS.Tables("Stock_A").Rows(Y)("RMoney").ToString & "', " &
                                     "[NoTK] = '" & tDS.Tables("Stock_A").Rows(Y)("NoTK").ToString & "', " &
                                     "[NoTKE] = '" & To_English(tDS.Tables("Stock_A").Rows(Y)("NoTK").ToString) & "', " &
                                     "[Pur06] = " & tDS.Tables("Stock_A").Rows(Y)("Pur06").ToString & ", " &
                                     "[Pur16] = " & tDS.Tables("Stock_A").Rows(Y)("Pur16").ToString & ", " &
                                     "[Sale01] = " & tDS.Tables("Stock_A").Rows(Y)("Sale01").ToString & ", " &
                                     "[Sale02] = " & tDS.Tables("Stock_A").Rows(Y)("Sale02").ToString & ", " &
                                     "[Sale03] = " & tDS.Tables("Stock_A").Rows(Y)("Sale03").ToString & ", " &
                                     "[Sale04] = " & tDS.Tables("Stock_A").Rows(Y)("Sale04").ToString & ", " &
                                     "[Sale05] = " & tDS.Tables("Stock_A").Rows(Y)("Sale05").ToString & ", " &
                                     "[Sale06] = " & tDS.Tables("Stock_A").Rows(Y)("Sale06").ToString & ", " &
                                     "[Sale11] = " & tDS.Tables("Stock_A").Rows(Y)("Sale11").ToString & ", " &
                                     "[Sale12] = " & tDS.Tables("Stock_A").Rows(Y)("Sale12").ToString & ", " &
                                     "[Sale13] = " & tDS.Tables("Stock_A").Rows(Y)("Sale13").ToString & ", " &
                                     "[Sale14] = " & tDS.Tables("Stock_A").Rows(Y)("Sale14").ToString & ", " &
                                     "[Sale15] = " & tDS.Tables("Stock_A").Rows(Y)("Sale15").ToString & ", " &
                                     "[Sale16] = " & tDS.Tables("Stock_A").Rows(Y)("Sale16").ToString & ", " &
                                     "[LSale1] = " & tDS.Tables("Stock_A").Rows(Y)("LSale1").ToString & ", " &
                                     "[OSale1] = " & tDS.Tables("Stock_A").Rows(Y)("OSale1").ToString & ", " &
                                     "[WSale1] = " & tDS.Tables("Stock_A").Rows(Y)("WSale1").ToString & ", " &
                                     "[ASale1] = " & tDS.Tables("Stock_A").Rows(Y)("ASale1").ToString & ", " &
                                     "[LSale2] = " & tDS.Tables("Stock_A").Rows(Y)("LSale2").ToString & ", " &
                                     "[OSale2] = " & tDS.Tables("Stock_A").Rows(Y)("OSale2").ToString & ", " &
                                     "[WSale2] = " & tDS.Tables("Stock_A").Rows(Y)("WSale2").ToString & ", " &
                                     "[ASale2] = " & tDS.Tables("Stock_A").Rows(Y)("ASale2").ToString & ", " &
                                     "[SolRet] = " & tDS.Tables("Stock_A").Rows(Y)("SolRet").ToString & ", " &
                                     "[Note] = '" & tDS.Tables("Stock_A").Rows(Y)("Note").ToString & "', " &
                                     "[SP] = " & Change_To_String(True) & ", " &
                                     "[UserName] = '" & tDS.Tables("Stock_A").Rows(Y)("UserName").ToString & "', " &
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_A").Rows(Y)("LastDate").ToString), S_Date) & "'",
                                     " Where [Number] = " & NumRec)

            Case "Stock_C"

                ' Component rows are inserted rather than updated. Number = NumRec ties them to
                ' the target product, and NumCode keeps the source value until the relinking pass
                ' updates rows whose NumCode is not 0.
                Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]",
                            NumRec & ", " & tDS.Tables("Stock_C").Rows(Y)("NumCode").ToString & ", '" & tDS.Tables("Stock_C").Rows(Y)("Code").ToString & "', '" & tDS.Tables("Stock_C").Rows(Y)("Name").ToString & "', " &
                            "'" & tDS.Tables("Stock_C").Rows(Y)("Mensure").ToString & "', '" & tDS.Tables("Stock_C").Rows(Y)("Color").ToString & "', " &
                            "'" & tDS.Tables("Stock_C").Rows(Y)("Type").ToString & "', " & tDS.Tables("Stock_C").Rows(Y)("Qty").ToString & ", " &
                            "'" & tDS.Tables("Stock_C").Rows(Y)("TPrice").ToString & "', " & tDS.Tables("Stock_C").Rows(Y)("UPrice").ToString & ", " &
                            tDS.Tables("Stock_C").Rows(Y)("Total").ToString)

            Case "Stock_D"

                ' Takes the invoice header from Stock_F row FoFo, which the caller sets just
                ' before, and the line from Stock_G row Y. Stock_G rows never pass through the
                ' escaping loop, so Code and Type are escaped here. The Stock_F values were
                ' already escaped when that row went through the Stock_F case.
                Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]",
                            NumRec & ", '" & tDS.Tables("Stock_F").Rows(FoFo)("Code").ToString & "', '" & tDS.Tables("Stock_G").Rows(Y)("Code").ToString.Replace("'", "''") & "', '" & Format(CDate(tDS.Tables("Stock_F").Rows(FoFo)("Date").ToString), S_Date) & "', " &
                            tDS.Tables("Stock_G").Rows(Y)("UPrice").ToString & ", '" & tDS.Tables("Stock_F").Rows(FoFo)("Money").ToString & "', " & tDS.Tables("Stock_F").Rows(FoFo)("SolM").ToString & ", '" & tDS.Tables("Stock_G").Rows(Y)("Type").ToString.Replace("'", "''") & "'")

            Case "Stock_F"

                ' NumB comes from the form field filled by Read_NumB_Stock_F before this call.
                ' NumRec is reset to 0 and SP is set to False on the new target invoice. FPay and
                ' LastDate go through CDate, which works because empty dates were replaced by
                ' Today above.
                Data_UpDate("Stock_F", "NumB = " & NumB & ", NumRec = 0, SP = " & Change_To_String(False) & ", " &
                                     "[Date] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("Date").ToString), S_Date) & "', " &
                                     "[NumInv] = '" & tDS.Tables("Stock_F").Rows(Y)("NumInv").ToString & "', " &
                                     "[NumOrder] = '" & tDS.Tables("Stock_F").Rows(Y)("NumOrder").ToString & "', " &
                                     "[CodeInv] = " & tDS.Tables("Stock_F").Rows(Y)("CodeInv").ToString & ", " &
                                     "[NoInv] = '" & tDS.Tables("Stock_F").Rows(Y)("NoInv").ToString & "', " &
                                     "[NoInvE] = '" & tDS.Tables("Stock_F").Rows(Y)("NoInvE").ToString & "', " &
                                     "[Total] = " & tDS.Tables("Stock_F").Rows(Y)("Total").ToString & ", " &
                                     "[SolNet] = " & tDS.Tables("Stock_F").Rows(Y)("SolNet").ToString & ", " &
                                     "[SolH] = " & tDS.Tables("Stock_F").Rows(Y)("SolH").ToString & ", " &
                                     "[SolOther] = " & tDS.Tables("Stock_F").Rows(Y)("SolOther").ToString & ", " &
                                     "[SolD] = " & tDS.Tables("Stock_F").Rows(Y)("SolD").ToString & ", " &
                                     "[SolPay] = " & tDS.Tables("Stock_F").Rows(Y)("SolPay").ToString & ", " &
                                     "[SolRet] = " & tDS.Tables("Stock_F").Rows(Y)("SolRet").ToString & ", " &
                                     "[MVAT] = " & tDS.Tables("Stock_F").Rows(Y)("MVAT").ToString & ", " &
                                     "[Discount] = " & tDS.Tables("Stock_F").Rows(Y)("Discount").ToString & ", " &
                                     "[Money] = '" & tDS.Tables("Stock_F").Rows(Y)("Money").ToString & "', " &
                                     "[RMoney] = '" & tDS.Tables("Stock_F").Rows(Y)("RMoney").ToString & "', " &
                                     "[SolM] = " & tDS.Tables("Stock_F").Rows(Y)("SolM").ToString & ", " &
                                     "[NumCode] = " & tDS.Tables("Stock_F").Rows(Y)("NumCode").ToString & ", " &
                                     "[Code] = '" & tDS.Tables("Stock_F").Rows(Y)("Code").ToString & "', " &
                                     "[Name] = '" & tDS.Tables("Stock_F").Rows(Y)("Name").ToString & "', " &
                                     "[NCustomer] = " & tDS.Tables("Stock_F").Rows(Y)("NCustomer").ToString & ", " &
                                     "[CCode] = '" & tDS.Tables("Stock_F").Rows(Y)("CCode").ToString & "', " &
                                     "[Customer] = '" & tDS.Tables("Stock_F").Rows(Y)("Customer").ToString & "', " &
                                     "[TSale] = '" & tDS.Tables("Stock_F").Rows(Y)("TSale").ToString & "', " &
                                     "[TSaleE] = '" & tDS.Tables("Stock_F").Rows(Y)("TSaleE").ToString & "', " &
                                     "[TPay] = '" & tDS.Tables("Stock_F").Rows(Y)("TPay").ToString & "', " &
                                     "[TPayE] = '" & tDS.Tables("Stock_F").Rows(Y)("TPayE").ToString & "', " &
                                     "[PayTime] = " & tDS.Tables("Stock_F").Rows(Y)("PayTime").ToString & ", " &
                                     "[Note] = '" & tDS.Tables("Stock_F").Rows(Y)("Note").ToString & "', " &
                                     "[SalesMan] = '" & tDS.Tables("Stock_F").Rows(Y)("SalesMan").ToString & "', " &
                                     "[Audit] = " & Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y)("Audit").ToString)) & ", " &
                                     "[Send] = " & Change_To_String(CBool(tDS.Tables("Stock_F").Rows(Y)("Send").ToString)) & ", " &
                                     "[SSend] = '" & tDS.Tables("Stock_F").Rows(Y)("SSend").ToString & "', " &
                                     "[SSendE] = '" & tDS.Tables("Stock_F").Rows(Y)("SSendE").ToString & "', " &
                                     "[Pay] = '" & tDS.Tables("Stock_F").Rows(Y)("Pay").ToString & "', " &
                                     "[PayE] = '" & tDS.Tables("Stock_F").Rows(Y)("PayE").ToString & "', " &
                                     "[Payment] = " & tDS.Tables("Stock_F").Rows(Y)("Payment").ToString & ", " &
                                     "[CPay] = " & tDS.Tables("Stock_F").Rows(Y)("CPay").ToString & ", " &
                                     "[FPay] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("FPay").ToString), S_Date) & "', " &
                                     "[UserName] = '" & tDS.Tables("Stock_F").Rows(Y)("UserName").ToString & "', " &
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_F").Rows(Y)("LastDate").ToString), S_Date) & "'",
                                     " Where [Number] = " & NumRec)

            Case "Stock_J"

                ' Each journal row is inserted with NumInv = NumRec, linking it to the target
                ' ACC_S record, not to the source's number.
                Data_Insert("Stock_J", "[NumInv], [NumDoc], [NumCode], [Code], [CCode], [Date], [Payment], [Note]",
                            NumRec & ", " & tDS.Tables("Stock_J").Rows(Y)("NumDoc").ToString & ", " & tDS.Tables("Stock_J").Rows(Y)("NumCode").ToString & ", '" & tDS.Tables("Stock_J").Rows(Y)("Code").ToString & "', " &
                            "'" & tDS.Tables("Stock_J").Rows(Y)("CCode").ToString & "', '" & Format(CDate(tDS.Tables("Stock_J").Rows(Y)("Date").ToString), S_Date) & "', " &
                            tDS.Tables("Stock_J").Rows(Y)("Payment").ToString & ", '" & tDS.Tables("Stock_J").Rows(Y)("Note").ToString & "'")

            Case "Stock_V"

                ' Warehouses are matched by Name in incremental mode, and Name is overwritten here
                ' with the source value.
                Data_UpDate("Stock_V", "[Code] = '" & tDS.Tables("Stock_V").Rows(Y)("Code").ToString & "', " &
                                     "[Name] = '" & tDS.Tables("Stock_V").Rows(Y)("Name").ToString & "', " &
                                     "[Note] = '" & tDS.Tables("Stock_V").Rows(Y)("Note").ToString & "', " &
                                     "[UserName] = '" & tDS.Tables("Stock_V").Rows(Y)("UserName").ToString & "', " &
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_V").Rows(Y)("LastDate").ToString), S_Date) & "'",
                                     " Where [Number] = " & NumRec)

            Case "Stock_W"

                ' Categories follow the same pattern as Stock_V, with Name as the incremental
                ' match key.
                Data_UpDate("Stock_W", "[Code] = '" & tDS.Tables("Stock_W").Rows(Y)("Code").ToString & "', " &
                                     "[Name] = '" & tDS.Tables("Stock_W").Rows(Y)("Name").ToString & "', " &
                                     "[Note] = '" & tDS.Tables("Stock_W").Rows(Y)("Note").ToString & "', " &
                                     "[UserName] = '" & tDS.Tables("Stock_W").Rows(Y)("UserName").ToString & "', " &
                                     "[LastDate] = '" & Format(CDate(tDS.Tables("Stock_W").Rows(Y)("LastDate").ToString), S_Date) & "'",
                                     " Where [Number] = " & NumRec)

        End Select

    End Sub

    ''' <summary>
    ''' Returns a path in the Temp folder under the startup path, named with a random 9-digit number
    ''' from 100000000 to 999999998 because Random.Next excludes its upper bound. It draws again
    ''' while that file exists, so the returned path is not in use at the time of the check. The
    ''' name has no extension.
    ''' </summary>
    Private Function Dest_FileName() As String
        Dim S As String = ""
        Dim R As New Random : S = Convert.ToString(R.Next(100000000, 999999999))
        While System.IO.File.Exists(Application.StartupPath & "\Temp\" & S)
            S = Convert.ToString(R.Next(100000000, 999999999))
        End While
        Return Application.StartupPath & "\Temp\" & S
    End Function

    ''' <summary>
    ''' Runs the import after confirmation. It optionally empties the target, opens the source (a
    ''' temporary copy for picked files), copies each checked table group, then closes the source,
    ''' deletes the copy and runs POS_Export_Database_Access if invoices came in. Buttons stay
    ''' disabled throughout, and DoEvents keeps the progress bar painting.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' Every runtime error in this procedure, including those raised inside Add_To_Data, jumps
        ' to ImportError.
        On Error GoTo ImportError

        ' Only a name is chosen here. No file exists until the compact or copy step.
        Dim RndNumber As String : RndNumber = Dest_FileName()

        If MsgBox(LMessage(16), vbQuestion + vbYesNo, STitle) = vbYes Then
            Cursor = Cursors.WaitCursor : CmdOk.Enabled = False : CmdCancel.Enabled = False
            CmdEdit.Enabled = False : CmdServer.Enabled = False

            ' Full mode (Check2 unchecked) empties these 20 target tables. Every source row then
            ' gets a new record, and no key lookups are made.
            If Check2.Checked = False Then
                Data_Delete("ACC_A", "") : Data_Delete("ACC_B", "") : Data_Delete("ACC_D", "") : Data_Delete("ACC_E", "")
                Data_Delete("ACC_K", "") : Data_Delete("ACC_S", "") : Data_Delete("ACC_X", "") : Data_Delete("ACC_Y", "")
                Data_Delete("Stock_J", "") : Data_Delete("ACC_Z", "") : Data_Delete("Stock_A", "") : Data_Delete("Stock_B", "")
                Data_Delete("Stock_C", "") : Data_Delete("Stock_D", "") : Data_Delete("Stock_F", "") : Data_Delete("Stock_G", "")
                Data_Delete("Stock_L", "") : Data_Delete("Stock_M", "") : Data_Delete("Stock_V", "") : Data_Delete("Stock_W", "")
            End If

            Dim NewDB As Object

            ' On the file route the picked file is never read directly. A copy at RndNumber is
            ' opened instead and deleted at the end.
            If Ext = False Then

                ' Both CompactDatabase and File.Copy without overwrite fail if the destination
                ' already exists.
                If System.IO.File.Exists(RndNumber) Then System.IO.File.Delete(RndNumber)

                If FrmMain.OpenFileDialog1.FilterIndex < 3 Then
                    ' JRO is late bound through CreateObject. CompactDatabase writes a compacted
                    ' copy of the Jet file to the temporary path.
                    NewDB = CreateObject("JRO.JetEngine")
                    NewDB.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FrmMain.OpenFileDialog1.FileName,
                                          "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & RndNumber)
                Else
                    System.IO.File.Copy(FrmMain.OpenFileDialog1.FileName, RndNumber)
                End If

                If FrmMain.OpenFileDialog1.FilterIndex < 3 Then
                    ' tDatabaseType drives the query syntax below. Type 1 gets # date delimiters
                    ' and a bare False. Type 3 (SQLite) falls into the Else branches, which use
                    ' quoted dates and 'False'.
                    tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=PASSWORD_PLACEHOLDER;Data Source=" & RndNumber & ";")
                    tAccessConnection.Open() : tDatabaseType = 1
                Else
                    tSQLiteConnection.ConnectionString = "Data Source=" & RndNumber & ";Version=3;" : tSQLiteConnection.Open() : tDatabaseType = 3
                End If
            Else

                ' On the configured route, FileName.Text holds the ServerName that
                ' Check_Connection stored. For type 1 that is the Jet file path.
                If tDatabaseType = 0 Then
                    tGSQLConnection.ConnectionString = tSrvrConnectionString & "Initial Catalog=" & FileName.Text & ";" : tGSQLConnection.Open()
                Else

                    If tDatabaseType = 1 Then
                        tAccessConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:DataBase Password=PASSWORD_PLACEHOLDER;Data Source=" & FileName.Text & ";")
                        tAccessConnection.Open()
                    ElseIf tDatabaseType = 2 Then
                        tMySQLConnection.ConnectionString = tSrvrConnectionString & "Database=" & FileName.Text & ";" : tMySQLConnection.Open()
                    End If

                End If

            End If

            ' The accounts group copies ACC_A and then ACC_B.
            If CheckBox1.Checked Then
                Label1.Text = "Import Accounts Table ..."

                ' Incremental rows must have a LastDate inside the picker range, formatted with
                ' R_Date, and must not yet be flagged. The Access branch uses #...#, type 2 uses
                ' quoted dates with a bare False, and types 0 and 3 use quoted dates with the
                ' string 'False'.
                If Check2.Checked Then

                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From ACC_A Where [LastDate] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# And [Tools] = False Order By [Code]", "ACC_A", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From ACC_A Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [Tools] = False Order By [Code]", "ACC_A", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_A Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [Tools] = 'False' Order By [Code]", "ACC_A", tDS)
                    End If

                Else
                    ' Full mode copies every source row in code order.
                    tRead_To_DataSet("Select * From ACC_A Order By [Code]", "ACC_A", tDS)
                End If

                Bar1.Maximum = tDS.Tables("ACC_A").Rows.Count : Bar1.Value = 0

                ' For each source row the loop finds or creates the target record, overwrites it
                ' with Add_To_Data, then may flag the source row as copied.
                For I As Integer = 0 To tDS.Tables("ACC_A").Rows.Count - 1

                    If Check2.Checked Then
                        ' In incremental mode an existing target account with the same Code is
                        ' reused. Otherwise Add_Rec_Empty creates a blank one and returns its
                        ' number.
                        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, tDS.Tables("ACC_A").Rows(I)("Code").ToString)

                        If DS.Tables("ACC_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(10, "ACC_A")
                        Else : T_NumRec = DS.Tables("ACC_A").Rows(0)("Number").ToString
                        End If

                        ' DS is cleared after each lookup, so the next lookup's row count and
                        ' Rows(0) describe only that code.
                        DS.Clear()
                    Else : T_NumRec = Add_Rec_Empty(10, "ACC_A")
                    End If

                    ' T_NumRec was filled from a string, and it is converted implicitly when
                    ' passed as the Integer record number.
                    Add_To_Data(T_NumRec, "ACC_A", I)

                    ' When Users_Check(8) is False, the source row is flagged Tools = True so the
                    ' next incremental run skips it. When it is True, the source stays unflagged
                    ' and the same rows return next time.
                    If Users_Check(8) = False Then
                        tData_UpDate("ACC_A", "[Tools] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("ACC_A").Rows(I)("Number").ToString)
                    End If

                    ' DoEvents lets the form repaint the progress bar. Re-entry is blocked because
                    ' the action buttons were disabled above.
                    Application.DoEvents() : Bar1.Value += 1
                Next

                tDS.Clear()
                Label1.Text = "Import Customers Table ..."

                ' Customers are filtered and flagged by SP, and new records are created with
                ' Add_Rec_Empty(19, ...).
                If Check2.Checked Then

                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From ACC_B Where [LastDate] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# And [SP] = False Order By [Code]", "ACC_B", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From ACC_B Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [SP] = False Order By [Code]", "ACC_B", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_B Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [SP] = 'False' Order By [Code]", "ACC_B", tDS)
                    End If

                Else
                    tRead_To_DataSet("Select * From ACC_B Order By [Code]", "ACC_B", tDS)
                End If

                Bar1.Maximum = tDS.Tables("ACC_B").Rows.Count : Bar1.Value = 0

                For J As Integer = 0 To tDS.Tables("ACC_B").Rows.Count - 1

                    If Check2.Checked Then
                        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = @P0", "ACC_B", DS, tDS.Tables("ACC_B").Rows(J)("Code").ToString)

                        If DS.Tables("ACC_B").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(19, "ACC_B")
                        Else : T_NumRec = DS.Tables("ACC_B").Rows(0)("Number").ToString
                        End If

                        DS.Clear()
                    Else : T_NumRec = Add_Rec_Empty(19, "ACC_B")
                    End If

                    Add_To_Data(T_NumRec, "ACC_B", J)

                    If Users_Check(8) = False Then
                        ' Flags the source customer as copied by its source Number, unless
                        ' Users_Check(8) is True.
                        tData_UpDate("ACC_B", "[SP] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("ACC_B").Rows(J)("Number").ToString)
                    End If
                    Application.DoEvents()
                    Bar1.Value += 1

                Next

                tDS.Clear()
            End If

            ' This group copies the tables list, sections, products with their components,
            ' warehouses and categories. None of these except Stock_A is flagged in the source
            ' afterwards.
            If CheckBox2.Checked Then
                Label1.Text = "Import Tables List ..."

                If Check2.Checked Then

                    If tDatabaseType = 1 Then
                        ' ACC_X has no flag filter, so only Access needs a different date syntax.
                        ' All other types use quoted dates.
                        tRead_To_DataSet("Select * From ACC_X Where [LastDate] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# Order By [Number]", "ACC_X", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_X Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' Order By [Number]", "ACC_X", tDS)
                    End If

                Else
                    tRead_To_DataSet("Select * From ACC_X Order By [Number]", "ACC_X", tDS)
                End If

                Bar1.Maximum = tDS.Tables("ACC_X").Rows.Count : Bar1.Value = 0

                For I As Integer = 0 To tDS.Tables("ACC_X").Rows.Count - 1

                    If Check2.Checked Then
                        ' Existing tables-list records are matched by UserName.
                        Read_To_DataSet("SELECT * FROM [ACC_X] Where [UserName] = @P0", "ACC_X", DS, tDS.Tables("ACC_X").Rows(I)("UserName").ToString)

                        If DS.Tables("ACC_X").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(18, "ACC_X")
                        Else : T_NumRec = DS.Tables("ACC_X").Rows(0)("Number").ToString
                        End If

                        DS.Clear()
                    Else : T_NumRec = Add_Rec_Empty(18, "ACC_X")
                    End If

                    Add_To_Data(T_NumRec, "ACC_X", I)

                    Application.DoEvents() : Bar1.Value += 1

                Next

                tDS.Clear()
                Label1.Text = "Import Sections Table ..."

                If Check2.Checked Then

                    If tDatabaseType = 1 Then
                        ' Sections are chosen by LastDate only and ordered by their source Number.
                        tRead_To_DataSet("Select * From ACC_Z Where [LastDate] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# Order By [Number]", "ACC_Z", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_Z Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' Order By [Number]", "ACC_Z", tDS)
                    End If

                Else
                    tRead_To_DataSet("Select * From ACC_Z Order By [Number]", "ACC_Z", tDS)
                End If

                Bar1.Maximum = tDS.Tables("ACC_Z").Rows.Count : Bar1.Value = 0

                For J As Integer = 0 To tDS.Tables("ACC_Z").Rows.Count - 1

                    If Check2.Checked Then
                        ' Existing sections are matched by Ras.
                        Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = @P0", "ACC_Z", DS, tDS.Tables("ACC_Z").Rows(J)("Ras").ToString)

                        If DS.Tables("ACC_Z").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                        Else : T_NumRec = DS.Tables("ACC_Z").Rows(0)("Number").ToString
                        End If

                        DS.Clear()
                    Else : T_NumRec = Add_Rec_Empty(9, "ACC_Z")
                    End If

                    Add_To_Data(T_NumRec, "ACC_Z", J)
                    Application.DoEvents() : Bar1.Value += 1

                Next

                tDS.Clear()
                Label1.Text = "Import Products Tables ..."

                If Check2.Checked Then

                    If tDatabaseType = 1 Then
                        ' Products use the same three-way syntax split as ACC_A, with SP as the
                        ' flag.
                        tRead_To_DataSet("Select * From Stock_A Where [LastDate] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# And [SP] = False Order By [Code]", "Stock_A", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From Stock_A Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [SP] = False Order By [Code]", "Stock_A", tDS)
                    Else
                        tRead_To_DataSet("Select * From Stock_A Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [SP] = 'False' Order By [Code]", "Stock_A", tDS)
                    End If

                Else
                    tRead_To_DataSet("Select * From Stock_A Order By [Code]", "Stock_A", tDS)
                End If

                Bar1.Maximum = tDS.Tables("Stock_A").Rows.Count : Bar1.Value = 0

                For J As Integer = 0 To tDS.Tables("Stock_A").Rows.Count - 1

                    If Check2.Checked Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, tDS.Tables("Stock_A").Rows(J)("Code").ToString)

                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(1, "Stock_A")
                        Else

                            ' For an existing product, its target Stock_C rows are deleted first
                            ' so the re-insert below does not duplicate them. In full mode the
                            ' whole table was already emptied.
                            T_NumRec = DS.Tables("Stock_A").Rows(0)("Number").ToString
                            Data_Delete("Stock_C", " Where [Number] = " & T_NumRec)

                        End If

                        DS.Clear()
                    Else : T_NumRec = Add_Rec_Empty(1, "Stock_A")
                    End If

                    Add_To_Data(T_NumRec, "Stock_A", J)

                    ' Components are read by the source product's Number but inserted under
                    ' T_NumRec, the target number.
                    tRead_To_DataSet("Select * From Stock_C Where [Number] = " & tDS.Tables("Stock_A").Rows(J)("Number").ToString, "Stock_C", tDS)

                    ' The Stock_C table in tDS is cleared after this loop, so the next product's
                    ' read starts empty.
                    For I As Integer = 0 To tDS.Tables("Stock_C").Rows.Count - 1
                        Add_To_Data(T_NumRec, "Stock_C", I)
                    Next : tDS.Tables("Stock_C").Clear()

                    If Users_Check(8) = False Then
                        tData_UpDate("Stock_A", "[SP] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("Stock_A").Rows(J)("Number").ToString)
                    End If

                    Application.DoEvents()
                    Bar1.Value += 1

                Next

                ' Relinking runs only if this run brought in at least one product, but it then
                ' walks all target products, not only the imported ones.
                If tDS.Tables("Stock_A").Rows.Count > 0 Then

                    Label1.Text = "Arrangement Products Numbers ..."

                    Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)

                    Bar1.Maximum = DS.Tables("Stock_A").Rows.Count

                    For I As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1

                        tCode = DS.Tables("Stock_A").Rows(I)("Code").ToString
                        T_NumRec = DS.Tables("Stock_A").Rows(I)("Number").ToString

                        ' Rewrites number links by code. If product A1 has target Number 57, every
                        ' Stock_A row with CodeG 'A1' gets NumG 57, Stock_C rows with Code 'A1'
                        ' and NumCode not 0 get NumCode 57 and its name, and Stock_G rows with
                        ' Code 'A1' except SGroup '*' get 57, its SGroup and its name.
                        Data_UpDate("Stock_A", "[NumG] = " & T_NumRec, " Where [CodeG] = '" & Replace(tCode, "'", "''") & "'")
                        Data_UpDate("Stock_C", "[NumCode] = " & T_NumRec & ", [Name] = '" & DS.Tables("Stock_A").Rows(I)("NameA").ToString.Replace("'", "''") & "'", " Where [Code] = '" & Replace(tCode, "'", "''") & "' And [NumCode] <> 0")
                        Data_UpDate("Stock_G", "[NumCode] = " & T_NumRec & ", [SGroup] = '" & DS.Tables("Stock_A").Rows(I)("SGroup").ToString.Replace("'", "''") & "', " &
                                           "[Name] = '" & DS.Tables("Stock_A").Rows(I)("NameA").ToString.Replace("'", "''") & "'",
                                           " Where [Code] = '" & Replace(tCode, "'", "''") & "' And [SGroup] <> '*'")
                        ' Setting Value to I + 1 never passes Maximum, which is the row count.
                        ' This is why Value need not be reset before the loop.
                        Bar1.Value = I + 1 : Application.DoEvents()

                    Next

                    DS.Clear()

                End If

                ' Warehouses are matched by Name and created with Add_Rec_Empty(17, ...).
                ' Categories below use the same kind number.
                tDS.Clear() : Label1.Text = "Import Warehouses Tables ..."

                If Check2.Checked Then

                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From Stock_V Where [LastDate] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# Order By [Number]", "Stock_V", tDS)
                    Else
                        tRead_To_DataSet("Select * From Stock_V Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' Order By [Number]", "Stock_V", tDS)
                    End If

                Else
                    tRead_To_DataSet("Select * From Stock_V Order By [Number]", "Stock_V", tDS)
                End If

                Bar1.Maximum = tDS.Tables("Stock_V").Rows.Count : Bar1.Value = 0

                For I As Integer = 0 To tDS.Tables("Stock_V").Rows.Count - 1

                    If Check2.Checked Then
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = @P0", "Stock_V", DS, tDS.Tables("Stock_V").Rows(I)("Name").ToString)

                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                        Else : T_NumRec = DS.Tables("Stock_V").Rows(0)("Number").ToString
                        End If

                        DS.Clear()
                    Else : T_NumRec = Add_Rec_Empty(17, "Stock_V")
                    End If

                    Add_To_Data(T_NumRec, "Stock_V", I)
                    Application.DoEvents() : Bar1.Value += 1

                Next

                tDS.Clear()
                Label1.Text = "Import Categoris Tables ..."

                If Check2.Checked Then

                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From Stock_W Where [LastDate] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# Order By [Number]", "Stock_W", tDS)
                    Else
                        tRead_To_DataSet("Select * From Stock_W Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' Order By [Number]", "Stock_W", tDS)
                    End If

                Else
                    tRead_To_DataSet("Select * From Stock_W Order By [Number]", "Stock_W", tDS)
                End If

                Bar1.Maximum = tDS.Tables("Stock_W").Rows.Count : Bar1.Value = 0

                For I As Integer = 0 To tDS.Tables("Stock_W").Rows.Count - 1

                    If Check2.Checked Then
                        ' Existing categories are matched by Name, like warehouses.
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = @P0", "Stock_W", DS, tDS.Tables("Stock_W").Rows(I)("Name").ToString)

                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                        Else : T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If

                        DS.Clear()
                    Else : T_NumRec = Add_Rec_Empty(17, "Stock_W")
                    End If

                    Add_To_Data(T_NumRec, "Stock_W", I)
                    Application.DoEvents() : Bar1.Value += 1

                Next

                tDS.Clear()
            End If

            ' This group copies Z-report records with their journal rows, then point-of-sale
            ' invoices with their lines.
            If CheckBox3.Checked Then

                Label1.Text = "Import Z. Report Tables ..."

                If Check2.Checked Then

                    If tDatabaseType = 1 Then
                        tRead_To_DataSet("Select * From ACC_S Where [LastDate] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# And [SP] = False Order By [Date], [Number]", "ACC_S", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From ACC_S Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [SP] = False Order By [Date], [Number]", "ACC_S", tDS)
                    Else
                        tRead_To_DataSet("Select * From ACC_S Where [LastDate] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [SP] = 'False' Order By [Date], [Number]", "ACC_S", tDS)
                    End If

                Else
                    tRead_To_DataSet("Select * From ACC_S Order By [Date], [Number]", "ACC_S", tDS)
                End If

                Bar1.Maximum = tDS.Tables("ACC_S").Rows.Count : Bar1.Value = 0

                For J As Integer = 0 To tDS.Tables("ACC_S").Rows.Count - 1

                    If Check2.Checked Then
                        ' Existing Z-reports are matched by NumInv. A match also has its target
                        ' Stock_J rows deleted so the re-insert below does not duplicate them.
                        Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = @P0", "ACC_S", DS, tDS.Tables("ACC_S").Rows(J)("NumInv").ToString)

                        If DS.Tables("ACC_S").Rows.Count = 0 Then
                            T_NumRec = Add_Rec_Empty(5, "ACC_S")
                        Else

                            T_NumRec = DS.Tables("ACC_S").Rows(0)("Number").ToString
                            Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)

                        End If

                        DS.Clear()
                    Else : T_NumRec = Add_Rec_Empty(5, "ACC_S")
                    End If

                    Add_To_Data(T_NumRec, "ACC_S", J)

                    ' Journal rows are read by the source record's Number and inserted under
                    ' T_NumRec. The tDS table is cleared after the inner loop so rows do not carry
                    ' over to the next report.
                    tRead_To_DataSet("Select * From Stock_J Where [NumInv] = " & tDS.Tables("ACC_S").Rows(J)("Number").ToString, "Stock_J", tDS)

                    For I As Integer = 0 To tDS.Tables("Stock_J").Rows.Count - 1
                        Add_To_Data(T_NumRec, "Stock_J", I)
                    Next : tDS.Tables("Stock_J").Clear()

                    If Users_Check(8) = False Then
                        tData_UpDate("ACC_S", "[SP] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("ACC_S").Rows(J)("Number").ToString)
                    End If

                    Application.DoEvents() : Bar1.Value += 1

                Next

                tDS.Clear()
                Label1.Text = "Import Point Of Sale Tables ..."

                If Check2.Checked Then

                    If tDatabaseType = 1 Then
                        ' Invoices are chosen by their [Date], not LastDate. They must be
                        ' unflagged, have CodeInv 8 or higher, and have SSendE other than 'Draft'.
                        ' In full mode only the CodeInv condition applies.
                        tRead_To_DataSet("Select * From Stock_F Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "# And [SP] = False And [CodeInv] >= 8 And SSendE <> 'Draft' Order By [Date], [Number]", "Stock_F", tDS)
                    ElseIf tDatabaseType = 2 Then
                        tRead_To_DataSet("Select * From Stock_F Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [SP] = False And [CodeInv] >= 8 And SSendE <> 'Draft' Order By [Date], [Number]", "Stock_F", tDS)
                    Else
                        tRead_To_DataSet("Select * From Stock_F Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "' And [SP] = 'False' And [CodeInv] >= 8 And SSendE <> 'Draft' Order By [Date], [Number]", "Stock_F", tDS)
                    End If

                Else
                    tRead_To_DataSet("Select * From Stock_F Where CodeInv >= 8 Order By [Date], [Number]", "Stock_F", tDS)
                End If

                Bar1.Maximum = tDS.Tables("Stock_F").Rows.Count : Bar1.Value = 0

                ' Every source invoice becomes a new target invoice, even in incremental mode,
                ' because no lookup is done here.
                For J As Integer = 0 To tDS.Tables("Stock_F").Rows.Count - 1

                    ' Read_NumB_Stock_F is called with the fixed label string, the same label
                    ' later passed to Add_Items_Gather and Add_Items_Balance. The form's NumB is
                    ' then written into the new invoice by the Stock_F case of Add_To_Data.
                    Call Read_NumB_Stock_F("نقاط البيع", NumB, "") : tNumInv = Add_Rec_Empty(13, "Stock_F")
                    Add_To_Data(tNumInv, "Stock_F", J)
                    ' Marks that at least one invoice was imported, so the export runs after all
                    ' groups finish.
                    Exporter = True

                    ' NumP numbers the new invoice's lines from 1. A gathered item takes two
                    ' numbers: its summary row and then its copied line. So a gathered line
                    ' followed by a plain line gets 1, 2 and 3.
                    NumP = 1 : SO = tDS.Tables("Stock_F").Rows(J)("SolM").ToString
                    SM = tDS.Tables("Stock_F").Rows(J)("Money").ToString : RM = tDS.Tables("Stock_F").Rows(J)("RMoney").ToString
                    Send = CBool(tDS.Tables("Stock_F").Rows(J)("Send").ToString)
                    DT1 = Format(CDate(tDS.Tables("Stock_F").Rows(J)("Date").ToString), S_Date)

                    ' Only lines with an empty TypeE are copied, in their original Num order.
                    tRead_To_DataSet("Select * From Stock_G Where [Number] = " & tDS.Tables("Stock_F").Rows(J)("Number").ToString & " And [TypeE] = ''" & " Order By [Num]", "Stock_G", tDS)

                    For I As Integer = 0 To tDS.Tables("Stock_G").Rows.Count - 1

                        ' For a gathered item the product must already exist in the target under
                        ' the same Code. Otherwise Rows(0) raises and ImportError ends the import.
                        If CBool(tDS.Tables("Stock_G").Rows(I)("Gather").ToString) = True Then

                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, tDS.Tables("Stock_G").Rows(I)("Code").ToString)
                            ' The first Add_Items_Gather call passes False with empty measure,
                            ' colour and type. SolRet, as it is after this call, is then turned
                            ' into a unit price.
                            Add_Items_Gather(tNumInv, "نقاط البيع", SM, SO, Send, DS.Tables("Stock_A").Rows(0)("Number").ToString,
                                             tDS.Tables("Stock_G").Rows(I)("Stock").ToString, "", "", "", tDS.Tables("Stock_G").Rows(I)("Qty").ToString, False, SolRet, True, CDate(tDS.Tables("Stock_F").Rows(J)("Date").ToString), tDS.Tables("Stock_G").Rows(I)("Serial").ToString)

                            ' Divides by quantity and rounds to Users_Digits. With SolRet 30, Qty
                            ' 4 and 2 digits this gives 7.5. A zero quantity gives 0 and avoids
                            ' dividing by zero.
                            If tDS.Tables("Stock_G").Rows(I)("Qty").ToString <> 0 Then
                                SolRet = Math.Round(SolRet / tDS.Tables("Stock_G").Rows(I)("Qty").ToString, Users_Digits)
                            Else : SolRet = 0
                            End If

                            ' Inserts a summary row marked TypeE 'X', with Discount, VAT, TVAT and
                            ' SolRet all 0, Gather True and NumCode set to the target product's
                            ' Number. Its UPrice is the unit price and its Total is Qty times
                            ' that, rounded: 4 × 7.5 = 30.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                                        tNumInv & ", " & NumP & ", '" & tDS.Tables("Stock_G").Rows(I)("Stock").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("SGroup").ToString.Replace("'", "''") & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & tDS.Tables("Stock_G").Rows(I)("Code").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Name").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Serial").ToString.Replace("'", "''") & "', " &
                                       "'" & tDS.Tables("Stock_G").Rows(I)("BarCode").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Note").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Mensure").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Color").ToString.Replace("'", "''") & "', '" & DT1 & "', '" & DT1 & "', '" & tDS.Tables("Stock_G").Rows(I)("Type").ToString.Replace("'", "''") & "', " &
                                       "'X', 0, 0, " & tDS.Tables("Stock_G").Rows(I)("Qty").ToString & ", " & SolRet & ", " & Math.Round(tDS.Tables("Stock_G").Rows(I)("Qty").ToString * SolRet, Users_Digits) & ", 0, 0, " & Change_To_String(True))

                            ' The second Add_Items_Gather call passes True together with the
                            ' line's measure, colour and type.
                            Add_Items_Gather(tNumInv, "نقاط البيع", SM, SO, Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, tDS.Tables("Stock_G").Rows(I)("Stock").ToString,
                                             tDS.Tables("Stock_G").Rows(I)("Mensure").ToString, tDS.Tables("Stock_G").Rows(I)("Color").ToString, tDS.Tables("Stock_G").Rows(I)("Type").ToString, tDS.Tables("Stock_G").Rows(I)("Qty").ToString, True, SolRet, True, CDate(tDS.Tables("Stock_F").Rows(J)("Date").ToString), tDS.Tables("Stock_G").Rows(I)("Serial").ToString)
                            ' Clearing DS's Stock_A table makes the next gathered line's lookup
                            ' start empty, so Rows(0) is that line's product.
                            NumP += 1 : DS.Tables("Stock_A").Clear()
                        End If

                        ' Gives the line its share of SolOther minus SolH, in proportion to its
                        ' Total. A 200 line on a 1000 invoice with SolOther 50 and SolH 10 gets
                        ' 200 × 40 / 1000 = 8. An invoice Total of 0 gives 0.
                        If tDS.Tables("Stock_F").Rows(J)("Total").ToString <> 0 Then
                            SolRet = Math.Round(tDS.Tables("Stock_G").Rows(I)("Total").ToString * (tDS.Tables("Stock_F").Rows(J)("SolOther").ToString - tDS.Tables("Stock_F").Rows(J)("SolH").ToString) / tDS.Tables("Stock_F").Rows(J)("Total").ToString, Users_Digits)
                        Else : SolRet = 0
                        End If

                        ' Passes SolRet in two argument positions, along with the new invoice
                        ' number and the source invoice date.
                        Add_Items_Balance("نقاط البيع", SM, SO, SolRet, Send, tDS.Tables("Stock_G").Rows(I)("Code").ToString, tDS.Tables("Stock_G").Rows(I)("Stock").ToString, tDS.Tables("Stock_G").Rows(I)("Mensure").ToString, tDS.Tables("Stock_G").Rows(I)("Color").ToString, tDS.Tables("Stock_G").Rows(I)("Type").ToString, tDS.Tables("Stock_G").Rows(I)("Qty").ToString, tDS.Tables("Stock_G").Rows(I)("UPrice").ToString, tDS.Tables("Stock_G").Rows(I)("Total").ToString, SolRet, tNumInv, CDate(tDS.Tables("Stock_F").Rows(J)("Date").ToString))

                        ' Copies the source line under the new invoice with the next NumP. NumCode
                        ' keeps the source value. The Stock_G relinking in the product group runs
                        ' before this group, so these lines are not relinked in the same run.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                                        tNumInv & ", " & NumP & ", '" & tDS.Tables("Stock_G").Rows(I)("Stock").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("SGroup").ToString.Replace("'", "''") & "', " & tDS.Tables("Stock_G").Rows(I)("NumCode").ToString & ", '" & tDS.Tables("Stock_G").Rows(I)("Code").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Name").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Serial").ToString.Replace("'", "''") & "', " &
                                       "'" & tDS.Tables("Stock_G").Rows(I)("BarCode").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Note").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Mensure").ToString.Replace("'", "''") & "', '" & tDS.Tables("Stock_G").Rows(I)("Color").ToString.Replace("'", "''") & "', '" & DT1 & "', '" & DT1 & "', '" & tDS.Tables("Stock_G").Rows(I)("Type").ToString.Replace("'", "''") & "', " &
                                       "'" & tDS.Tables("Stock_G").Rows(I)("TypeE").ToString.Replace("'", "''") & "', " & tDS.Tables("Stock_G").Rows(I)("Discount").ToString & ", " & tDS.Tables("Stock_G").Rows(I)("VAT").ToString & ", " & tDS.Tables("Stock_G").Rows(I)("Qty").ToString & ", " & tDS.Tables("Stock_G").Rows(I)("UPrice").ToString & ", " & tDS.Tables("Stock_G").Rows(I)("Total").ToString & ", " &
                                       tDS.Tables("Stock_G").Rows(I)("TVAT").ToString & ", " & tDS.Tables("Stock_G").Rows(I)("SolRet").ToString & ", " & Change_To_String(CBool(tDS.Tables("Stock_G").Rows(I)("Gather").ToString)))

                        ' FoFo must point at this invoice before the Stock_D case runs, because
                        ' that case reads its header values from Stock_F row FoFo.
                        FoFo = J

                        ' Adds one Stock_D row per copied line, linked to the new invoice number.
                        Add_To_Data(tNumInv, "Stock_D", I) : NumP += 1

                    Next : tDS.Tables("Stock_G").Clear()

                    ' Flags the source invoice as copied so the SP = False filter skips it next
                    ' time, unless Users_Check(8) is True.
                    If Users_Check(8) = False Then
                        tData_UpDate("Stock_F", "[SP] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("Stock_F").Rows(J)("Number").ToString)
                    End If

                    Application.DoEvents() : Bar1.Value += 1

                    ' When Users_Check(21) is True, the invoice, its lines and its Stock_D rows
                    ' are deleted by the source Number after being copied.
                    If Users_Check(21) = True Then
                        tData_Delete("Stock_F", " Where [Number] = " & tDS.Tables("Stock_F").Rows(J)("Number").ToString)
                        tData_Delete("Stock_G", " Where [Number] = " & tDS.Tables("Stock_F").Rows(J)("Number").ToString)
                        tData_Delete("Stock_D", " Where [NumInv] = " & tDS.Tables("Stock_F").Rows(J)("Number").ToString)
                    End If

                Next

                tDS.Clear()

            End If

            ' Every source connection is closed, whichever one was used. On the file route the
            ' temporary copy is deleted next.
            tGSQLConnection.Close() : tAccessConnection.Close() : tMySQLConnection.Close() : tSQLiteConnection.Close()
            If Ext = False Then System.IO.File.Delete(RndNumber)
            Cursor = Cursors.Default

            ' Exporter stays True after any earlier successful run in this form instance too.
            If Exporter = True Then Call POS_Export_Database_Access(True, False, False, True)

            MessageBox.Show("The import process was successful", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Closing the form raises FormClosing, which restores R_Date.
            CmdOk.Enabled = True : CmdCancel.Enabled = True : CmdEdit.Enabled = True : CmdServer.Enabled = True : Me.Close()

        End If
        Exit Sub
' Restores the cursor, closes the source connections, shows the error text and re-enables the
' buttons so the user can try again. Nothing written to the target before the error is undone
' here.
ImportError:
        Cursor = Cursors.Default
        tGSQLConnection.Close() : tAccessConnection.Close() : tMySQLConnection.Close() : tSQLiteConnection.Close()
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, STitle)
        CmdOk.Enabled = True : CmdCancel.Enabled = True : CmdEdit.Enabled = True : CmdServer.Enabled = True
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts in incremental mode with today's dates, then tries the configured source at once.
    ''' When that works, it replaces the dates and enables CmdOk. R_Date is saved before
    ''' Check_Connection can change it.
    ''' </summary>
    Private Sub FrmImpE2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "Pending The Identification Of The External Database ..." : Check2.Checked = True
        CmdServer.Enabled = True : Bar1.Value = 0 : FileName.Text = "" : CmdOk.Enabled = False
        FDate.Value = Now.Date : TDate.Value = Now.Date : Ext = False
        tR_Date = R_Date : Call Check_Connection()
    End Sub

    ''' <summary>
    ''' Restores the R_Date value saved on load, undoing the source-specific format set by
    ''' Check_Connection or CmdEdit_Click.
    ''' </summary>
    Private Sub FrmImpE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        R_Date = tR_Date
    End Sub

    ''' <summary>
    ''' The date pickers only affect incremental mode. Full mode ignores the range, so they are
    ''' disabled when Check2 is unchecked.
    ''' </summary>
    Private Sub Check2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.CheckedChanged
        If Check2.Checked = True Then
            FDate.Enabled = True : TDate.Enabled = True
        Else : FDate.Enabled = False : TDate.Enabled = False
        End If
    End Sub

End Class
