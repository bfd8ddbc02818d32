Partial Module Module5

    ''' <summary>
    ''' Copies the chosen groups into a new Access file built from Backup.dat. Check1 is accounts
    ''' and customers, Check2 is tables, sections, products and categories, and Check3 is unsent
    ''' daily sales. Exporter True names the file by database and day with no dialog or message. On
    ''' Error Resume Next means a failed step is skipped and the export carries on.
    ''' </summary>
    Public Sub POS_Export_Database_Access(ByVal Exporter As Boolean, ByVal Check1 As Boolean, ByVal Check2 As Boolean, ByVal Check3 As Boolean)
        On Error Resume Next

        Dim DataJet As String = ""
        Dim JRO As Object, Hide_Item As Boolean, i As Integer, ii As Integer
        If Exporter = True Then
            ' Day and month are padded to two digits, so the name ends in a fixed DDMMYYYY block.
            ' For example, day 5 of month 3 gives 0503 followed by the year.
            DataJet = Application.StartupPath & "\Export\" & Safe_Datafile(DataName).ToUpper & Format(Now.Day, "00") & Format(Now.Month, "00") & Format(Now.Year, "0000") & ".MDB"
        Else
            With FrmMain.SaveFileDialog1
                .Filter = "Microsoft Office Access Files (*.MDB) | *.MDB"
                ' Cleared first so a cancelled dialog leaves the name empty and the block below is
                ' skipped.
                .FileName = ""
                .Title = FrmMain.MenuF6.Text
                .InitialDirectory = ""
                .ValidateNames = False
                .ShowDialog()
                DataJet = .FileName
            End With
        End If
        If DataJet <> "" Then

            Hide_Item = True
            ' Only an exact upper-case .MDB ending is kept as it is. Any other ending gets .MDB
            ' added.
            If Mid(DataJet, Len(DataJet) - 3, 4) <> ".MDB" Then
                DataJet = DataJet & ".MDB"
            End If
            ' CompactDatabase will not write over an existing file, so a same-day or chosen file
            ' is replaced.
            If System.IO.File.Exists(DataJet) = True Then
                System.IO.File.Delete(DataJet)
            End If
            FrmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
            JRO = CreateObject("JRO.JetEngine")
            ' Compacting the Backup.dat template into the target gives the new file its tables
            ' before any rows are added.
            JRO.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Backup.dat", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataJet)

            FrmMain.Bar1.Visible = True
            ' dbTemp is shared, so a connection left open (State 1) is closed before the new file
            ' is opened.
            If dbTemp.State = 1 Then dbTemp.Close()
            dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataJet, "", "", -1)
            If Check1 = True Then
                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول الحسابات"
                Else
                    FrmMain.SP7.Text = "Copying Accounts Table ..."
                End If
                ' Each target recordset is opened before its rows are read and closed only after
                ' its loop. DS is cleared after each table so the next table starts empty.
                Open_Rec(dbTemp, TDataRc, "Select * From ACC_A")
                ' DatabaseType 0 compares the flag with the string 'False'. The other types use a
                ' boolean literal.
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where Tools = 'False'", "ACC_A", DS)
                Else
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where Tools = False", "ACC_A", DS)
                End If
                ' With zero rows the maximum is 0 and the loop does not run.
                FrmMain.Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
                For i = 0 To DS.Tables("ACC_A").Rows.Count - 1
                    Add_To_Temp(i, "ACC_A")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
                ' The empty condition marks every account as sent, not only the rows copied above.
                ' Users_Check(8) True leaves the flags unchanged, so the same rows go out again
                ' next time.
                If Users_Check(8) = False Then Data_UpDate("ACC_A", "[Tools] = " & Change_To_String(True), "")

                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول الزبائن"
                Else
                    FrmMain.SP7.Text = "Copying Customers Table ..."
                End If
                Open_Rec(dbTemp, TDataRc, "Select * From ACC_B")
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [ACC_B] Where SP = 'False'", "ACC_B", DS)
                Else
                    Read_To_DataSet("SELECT * FROM [ACC_B] Where SP = False", "ACC_B", DS)
                End If
                FrmMain.Bar1.Maximum = DS.Tables("ACC_B").Rows.Count
                For i = 0 To DS.Tables("ACC_B").Rows.Count - 1
                    Add_To_Temp(i, "ACC_B")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
                If Users_Check(8) = False Then Data_UpDate("ACC_B", "[SP] = " & Change_To_String(True), "")
            End If

            If Check2 = True Then
                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول الطاولات"
                Else
                    FrmMain.SP7.Text = "Copying Tables List ..."
                End If
                ' Tables, sections, categories and Stock_C/Stock_V have no sent flag, so every
                ' export copies them in full.
                Open_Rec(dbTemp, TDataRc, "Select * From ACC_X")
                Read_To_DataSet("SELECT * FROM [ACC_X]", "ACC_X", DS)
                FrmMain.Bar1.Maximum = DS.Tables("ACC_X").Rows.Count
                For i = 0 To DS.Tables("ACC_X").Rows.Count - 1
                    Add_To_Temp(i, "ACC_X")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()

                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول الأقسام"
                Else
                    FrmMain.SP7.Text = "Copying Sections Table ..."
                End If
                Open_Rec(dbTemp, TDataRc, "Select * From ACC_Z")
                Read_To_DataSet("SELECT * FROM [ACC_Z]", "ACC_Z", DS)
                FrmMain.Bar1.Maximum = DS.Tables("ACC_Z").Rows.Count
                For i = 0 To DS.Tables("ACC_Z").Rows.Count - 1
                    Add_To_Temp(i, "ACC_Z")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()

                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جداول المواد"
                Else
                    FrmMain.SP7.Text = "Copying Products Tables ..."
                End If
                Open_Rec(dbTemp, TDataRc, "Select * From Stock_A")
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where SP = 'False'", "Stock_A", DS)
                Else
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where SP = False", "Stock_A", DS)
                End If
                FrmMain.Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
                For i = 0 To DS.Tables("Stock_A").Rows.Count - 1
                    Add_To_Temp(i, "Stock_A")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
                Open_Rec(dbTemp, TDataRc, "Select * From Stock_C")
                Read_To_DataSet("SELECT * FROM [Stock_C]", "Stock_C", DS)
                FrmMain.Bar1.Maximum = DS.Tables("Stock_C").Rows.Count
                For i = 0 To DS.Tables("Stock_C").Rows.Count - 1
                    Add_To_Temp(i, "Stock_C")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
                ' Products are marked only after both Stock_A and Stock_C have been copied.
                If Users_Check(8) = False Then Data_UpDate("Stock_A", "[SP] = " & Change_To_String(True), "")

                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جدول المجموعات"
                Else
                    FrmMain.SP7.Text = "Copying Categoris Tables ..."
                End If
                Open_Rec(dbTemp, TDataRc, "Select * From Stock_W")
                Read_To_DataSet("SELECT * FROM [Stock_W]", "Stock_W", DS)
                FrmMain.Bar1.Maximum = DS.Tables("Stock_W").Rows.Count
                For i = 0 To DS.Tables("Stock_W").Rows.Count - 1
                    Add_To_Temp(i, "Stock_W")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()

                Open_Rec(dbTemp, TDataRc, "Select * From Stock_V")
                Read_To_DataSet("SELECT * FROM [Stock_V]", "Stock_V", DS)
                FrmMain.Bar1.Maximum = DS.Tables("Stock_V").Rows.Count
                For i = 0 To DS.Tables("Stock_V").Rows.Count - 1
                    Add_To_Temp(i, "Stock_V")
                    FrmMain.Bar1.Value = i + 1
                    Application.DoEvents()
                Next
                TDataRc.Close()
                DS.Clear()
            End If

            If Check3 = True Then
                If xLang = 0 Then
                    FrmMain.SP7.Text = "جاري نسخ جداول المبيعات اليومية"
                Else
                    FrmMain.SP7.Text = "Copying Point Of Sale Tables ..."
                End If
                Open_Rec(dbTemp, TDataRc, "Select * From Stock_F")
                ' Stock_G lines go through their own recordset, so both recordsets stay open for
                ' the whole sales loop.
                Open_Rec(dbTemp, TDataRc1, "Select * From Stock_G")
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [Stock_F] Where [SP] = 'False'", "Stock_F", DS)
                Else
                    Read_To_DataSet("SELECT * FROM [Stock_F] Where [SP] = False", "Stock_F", DS)
                End If
                FrmMain.Bar1.Maximum = DS.Tables("Stock_F").Rows.Count
                For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
                    Add_To_Temp(i, "Stock_F")
                    FrmMain.Bar1.Value = i + 1
                    ' Number is joined into the SQL without quotes, so it must be numeric. Lines
                    ' are copied in Num order.
                    Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & " Order By [Num]", "Stock_G", DS)
                    For ii = 0 To DS.Tables("Stock_G").Rows.Count - 1
                        Add_To_Temp1(ii, "Stock_G")
                    Next
                    ' Cleared so the next header's read starts from an empty Stock_G table.
                    DS.Tables("Stock_G").Clear()
                    Application.DoEvents()
                    ' Unlike the other tables, sales are marked one header at a time, right after
                    ' that header's lines are copied.
                    If Users_Check(8) = False Then
                        Data_UpDate("Stock_F", "[SP] = " & Change_To_String(True), " Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
                    End If
                Next
                TDataRc.Close()
                TDataRc1.Close()
                DS.Clear()
            End If
            dbTemp.Close()
            FrmMain.Cursor = System.Windows.Forms.Cursors.Default
            FrmMain.Bar1.Visible = False
            FrmMain.SP7.Text = NameData
            ' Only the interactive export shows the completion message.
            If Exporter = False Then MessageBox.Show(LMessage(12), STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' For Access (DatabaseType 1), DataName is a file path, and this returns the text between the
    ''' last backslash and the last dot. For example, a path ending in \Shop.mdb gives Shop. Other
    ''' types return the name unchanged. A path with no dot gives an empty result.
    ''' </summary>
    Private Function Safe_Datafile(ByVal SFile As String) As String
        On Error Resume Next
        Dim i As Integer, Start_Safe As Integer, Finish_Safe As Integer, Safe_Text As String

        If DatabaseType <> 1 Then
            Safe_Datafile = SFile
            Exit Function
        End If

        Safe_Text = ""
        i = Len(SFile)
        Do While i >= 1
            If Mid(SFile, i, 1) = "\" Then
                Start_Safe = i + 1
                Exit Do
            End If
            i = i - 1
        Loop
        i = Len(SFile)
        Do While i >= 1
            If Mid(SFile, i, 1) = "." Then
                Finish_Safe = i - 1
                Exit Do
            End If
            i = i - 1
        Loop
        For i = Start_Safe To Finish_Safe
            Safe_Text = Safe_Text & Mid(SFile, i, 1)
        Next
        Safe_Datafile = Safe_Text
    End Function

    ''' <summary>
    ''' Returns True only when a backup attempt failed. An existing file at SS means nothing is
    ''' written and the result is False.
    ''' </summary>
    Public Function Database_BackUp(ByVal SS As String) As Boolean
        Database_BackUp = False
        If System.IO.File.Exists(SS) = False Then
            If DatabaseType = 0 Then
                Dim SqlCon = New SqlClient.SqlConnection(SrvrConnectionString)
                Dim ManageComputer As New Microsoft.SqlServer.Management.Common.ServerConnection(SqlCon)
                Dim ManageServer As New Microsoft.SqlServer.Management.Smo.Server(ManageComputer)
                Dim databackup = New Microsoft.SqlServer.Management.Smo.Backup()
                databackup.Action = Microsoft.SqlServer.Management.Smo.BackupActionType.Database
                databackup.Database = DataName
                databackup.BackupSetDescription = "Database " & DataName & " Backup " & Date.Today().ToShortDateString
                databackup.BackupSetName = DataName & "_backup"
                databackup.Incremental = False
                ' A full backup with page checksums.
                databackup.Checksum = True
                databackup.LogTruncation = Microsoft.SqlServer.Management.Smo.BackupTruncateLogType.TruncateOnly
                Dim bckdevice As New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(SS, Microsoft.SqlServer.Management.Smo.DeviceType.File)
                databackup.Devices.Add(bckdevice)
                Try
                    databackup.SqlBackup(ManageServer)
                Catch ex As Exception
                    MessageBox.Show(LMessage(13) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Database_BackUp = True
                End Try
            ElseIf DatabaseType = 1 Then
                Try
                    Dim JRO As Object = CreateObject("JRO.JetEngine")
                    ' Jet compaction needs the source file closed. The connection is reopened on
                    ' both success and failure.
                    AccessConnection.Close()
                    JRO.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SS)
                    GeneralConnection(DataName, False)
                Catch ex As Exception
                    MessageBox.Show(LMessage(13) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    GeneralConnection(DataName, False)
                    Database_BackUp = True
                End Try

            ElseIf DatabaseType = 2 Then
                Try
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand()
                        Using mb As New MySql.Data.MySqlClient.MySqlBackup(cmd)
                            ' The connection is set after MySqlBackup wraps the command but before
                            ' the export.
                            cmd.Connection = MySQLConnection
                            mb.ExportToFile(SS)
                        End Using
                    End Using
                Catch ex As Exception
                    MessageBox.Show(LMessage(13) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Database_BackUp = True
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the restore raised an error. The backup file at SS replaces the
    ''' current database.
    ''' </summary>
    Public Function Database_Restore(ByVal SS As String) As Boolean
        Database_Restore = False
        If DatabaseType = 0 Then
            Dim SqlCon = New SqlClient.SqlConnection(SrvrConnectionString)
            Dim ManageComputer As New Microsoft.SqlServer.Management.Common.ServerConnection(SqlCon)
            Dim ManageServer As New Microsoft.SqlServer.Management.Smo.Server(ManageComputer)
            Dim dataRestore As New Microsoft.SqlServer.Management.Smo.Restore()
            dataRestore.Action = Microsoft.SqlServer.Management.Smo.RestoreActionType.Database
            dataRestore.Checksum = True
            dataRestore.ContinueAfterError = True
            dataRestore.Database = DataName
            dataRestore.Devices.Add(New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(SS, Microsoft.SqlServer.Management.Smo.DeviceType.File))
            dataRestore.ReplaceDatabase = True
            dataRestore.Partial = False
            Try
                ' A file that fails verification is skipped without any message, and the result
                ' stays False.
                If dataRestore.SqlVerify(ManageServer) = True Then
                    ' Sessions are ended and the database detached so SqlRestore can replace it.
                    ManageServer.KillAllProcesses(DataName)
                    ManageServer.DetachDatabase(DataName, True)
                    dataRestore.SqlRestore(ManageServer)
                End If
            Catch ex As Exception
                MessageBox.Show(LMessage(14) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Database_Restore = True
            End Try
        ElseIf DatabaseType = 1 Then
            Try
                Dim JRO As Object = CreateObject("JRO.JetEngine")
                AccessConnection.Close()
                ' The live file is deleted first because CompactDatabase cannot write over an
                ' existing file.
                If System.IO.File.Exists(DataName) = True Then System.IO.File.Delete(DataName)
                JRO.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SS, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataName)
                GeneralConnection(DataName, False)
            Catch ex As Exception
                MessageBox.Show(LMessage(14) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                GeneralConnection(DataName, False)
                Database_Restore = True
            End Try
        ElseIf DatabaseType = 2 Then
            Try
                Using cmd As New MySql.Data.MySqlClient.MySqlCommand()
                    Using mb As New MySql.Data.MySqlClient.MySqlBackup(cmd)
                        cmd.Connection = MySQLConnection
                        mb.ImportFromFile(SS)
                    End Using
                End Using
            Catch ex As Exception
                MessageBox.Show(LMessage(13) & vbCrLf & "Exception message :" & vbCrLf & Chr(9) & ex.Message, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Database_Restore = True
            End Try
        End If
    End Function

    ''' <summary>
    ''' Runs only when Users_Check(2) is True. It writes at most one backup per day, to
    ''' BackUp\&lt;name&gt;_DDMMYYYY.BAK under the startup folder.
    ''' </summary>
    Public Sub Backup_Dealy()
        If Users_Check(2) = False Then Exit Sub
        Dim DateA As Date = DateAdd("D", -15, Now.Date)
        Dim FileName As String
        Dim n1 As String
        Dim n2 As String
        Dim n3 As String
        FrmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor
        FileName = Safe_Datafile(DataName)
        n1 = Format(Now.Day, "00")
        n2 = Format(Now.Month, "00")
        n3 = Format(Now.Year, "0000")

        ' The day-stamped name makes this check skip a second run on the same day. Database_BackUp
        ' repeats the check, and its result is not used here.
        If System.IO.File.Exists(Application.StartupPath & "\BackUp\" & FileName & "_" & n1 & n2 & n3 & ".BAK") = False Then
            Database_BackUp(Application.StartupPath & "\BackUp\" & FileName & "_" & n1 & n2 & n3 & ".BAK")
        End If
        FrmMain.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Module
