Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports System.Data.SqlClient

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every Timer1 tick. It refreshes the lock-key colours and the clock, opens the
    ''' default database once when Def_Open is set, rebuilds the alert text after a date change, and
    ''' every tenth second checks for queued printing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If My.Computer.Keyboard.CapsLock = True Then SP2.ForeColor = Color.Black Else SP2.ForeColor = Color.LightSlateGray
        If My.Computer.Keyboard.NumLock = True Then SP3.ForeColor = Color.Black Else SP3.ForeColor = Color.LightSlateGray
        If My.Computer.Keyboard.ScrollLock = True Then SP4.ForeColor = Color.Black Else SP4.ForeColor = Color.LightSlateGray
        SP5.Text = Format(Now, "T")
        SP6.Text = Format(Now, "dd/MM/yyyy")
        If Def_Open = True Then
            ' The timer is stopped so that no second tick can enter this block while the login
            ' dialog is shown. Def_Open is cleared so the default database is opened only once.
            Timer1.Enabled = False
            Def_Open = False
            ' The row in Files with Type = True for the current DatabaseType names the default
            ' database. Only the first matching row is read.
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
            If DataName <> "" Then
                GeneralConnection(DataName, True)
                '-------------------------------------------------
                If PassGo = True Then
                    ' When Get_Flash_Serial returns an empty string, Stock_F may hold at most 100
                    ' rows. For example, 100 rows passes and 101 rows fails unless the registry
                    ' value matches.
                    If Get_Flash_Serial() = "" Then
                        '-------------------------------------------------
                        Dim DTT As New DataTable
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
                            ' If the Num value is absent, the registry read returns "0".
                            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\" & STitle, "Num", "0") = Get_Serial(MacAddress()) Then PassGo = True
                        End If
                    End If
                    ' LPass is cleared before either language's dialog is shown. If PassGo ends up
                    ' False, all three connections are closed and DataName is emptied so that
                    ' nothing later treats a database as open.
                    If PassGo = True Then
                        If xLang = 0 Then
                            LPass = False
                            FrmPassA.ShowDialog(Me)
                        Else
                            LPass = False
                            FrmPassE.ShowDialog(Me)
                        End If
                        If PassGo = False Then
                            DataName = ""
                            GSQLConnection.Close()
                            AccessConnection.Close()
                            MySQLConnection.Close()
                        Else
                            Backup_Dealy()
                        End If
                    Else
                        DataName = ""
                        GSQLConnection.Close()
                        AccessConnection.Close()
                        MySQLConnection.Close()
                        MsgBox(LMessage(1), MsgBoxStyle.Exclamation, STitle)
                    End If
                Else
                    DataName = ""
                End If
            End If
            ' Open_AC runs only when a database is still open after the licence check and login.
            If DataName <> "" Then Open_AC()
        End If
        '-------------------------------------------------------------------------------------------------
        If Panel_Open = True And DataName <> "" Then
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
            ' Num1 is the number of days to the alert date, taken as a day-of-year difference. For
            ' example, a date on day 40 and today on day 35 gives Num1 = 5.
            For ID As Integer = 0 To DS.Tables("Panel").Rows.Count - 1
                Dim ADate As Date = CDate(DS.Tables("Panel").Rows(ID).Item("Date").ToString)
                Dim Num1 As Integer = CInt(ADate.DayOfYear - Now.Date.DayOfYear)
                Dim Num2 As Integer = Val(DS.Tables("Panel").Rows(ID).Item("Alert").ToString)
                ' Both the Arabic and the English SAlert values are accepted.
                If DS.Tables("Panel").Rows(ID).Item("SAlert").ToString = "قبل" Or _
                    DS.Tables("Panel").Rows(ID).Item("SAlert").ToString = "Before" Then
                    ' "Before" shows the alert when Alert >= Num1. With Alert 7, it appears from 7
                    ' days ahead, and it keeps appearing after the date has passed because Num1 is
                    ' then negative.
                    If Num2 >= Num1 Then
                        If Label1.Text = "" Then
                            If xLang = 0 Then
                                ' In VB, & binds more loosely than -, so the day difference is
                                ' worked out before it is joined to the text.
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
                                ' Each alert after the first is joined on with ten spaces, " ^_^
                                ' ", and ten more spaces.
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
                    ' "After" compares against the distance in either direction. With Alert 3, the
                    ' alert shows whenever the date is 3 or more days away.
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
                    ' An empty SAlert shows the alert only on the exact day where Alert equals
                    ' Num1. For example, Alert 0 shows on the date itself.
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
            ' Clearing DS stops the next day's Fill from adding rows on top of today's Panel rows.
            DS.Clear()
            ' The label starts just off the left edge. Timer2 then moves it one pixel right per
            ' tick.
            Label1.Left = 0 - Label1.Width
            If Label1.Text <> "" Then Timer2.Enabled = True
        End If
        ' SDate starts at Date.MinValue, so the first tick always counts as a date change.
        ' Scrolling stops until the new text is built.
        If SDate <> Now.Date Then
            SDate = Now.Date
            Panel_Open = True
            Timer2.Enabled = False
        End If
        ' This runs at seconds 0, 10, 20 and so on, only while a database is open and
        ' Users_ACC_T_Note1 is "X". Timer1 is paused so the printing check cannot overlap with
        ' another tick.
        If DataName <> "" And Val(Now.Second.ToString) Mod 10 = 0 And Users_ACC_T_Note1 = "X" Then
            Timer1.Enabled = False
            Check_Temp_For_Printing()
            Timer1.Enabled = True
        End If
        ' The timer is always re-enabled here, including after the default-open block turned it
        ' off.
        Timer1.Enabled = True
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If Label1.Text <> "" Then
            ' The label wraps back to the left once it has fully passed the right edge of Panel1.
            If Label1.Left >= Panel1.Width Then Label1.Left = 0 - Label1.Width
            Label1.Left += 1
        End If
    End Sub

    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any step that fails is skipped, and loading carries on.
        On Error Resume Next
        ' The second form is placed at the top-left corner of the last screen in the list.
        If Screen.AllScreens.Length > 1 Then
            Second_Screen.Location = _
            Screen.AllScreens(UBound(Screen.AllScreens)).Bounds.Location + _
            New Point(0, 0)
            Second_Screen.Show(Me)
        End If
        View_By_Lang()
        Read_Tools()
        DataName = ""
        GetConnection()
        Dorrivia()
        Timer1.Enabled = True
    End Sub

    Private Sub FrmMain_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        AnalogClock1.Left = Me.Width - AnalogClock1.Width - 30
        AnalogClock1.Top = Me.Height - AnalogClock1.Height - 120
        ' The background is reloaded from back.jpg on every resize. Image.FromFile throws if the
        ' file is missing.
        Me.BackgroundImage = System.Drawing.Image.FromFile _
        (Application.StartupPath & "\back.jpg")
    End Sub

    ''' <summary>
    ''' End stops the whole process right after the connections close, so other open forms such as
    ''' Second_Screen cannot keep the application running.
    ''' </summary>
    Private Sub FrmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()
        End
    End Sub

    ''' <summary>
    ''' All three connections are closed before the new-database dialog, so no earlier database
    ''' stays open.
    ''' </summary>
    Private Sub MenuF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF1.Click
        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()
        Dorrivia()
        DataName = ""
        If xLang = 0 Then
            FrmNewA.ShowDialog(Me)
        Else
            FrmNewE.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' The open dialog is expected to set DataName, and Open_AC runs only if it did.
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
    ''' Closing a company means closing all connections and emptying DataName. The timer paths check
    ''' DataName before they touch the database.
    ''' </summary>
    Private Sub MenuF3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuF3.Click
        GSQLConnection.Close()
        AccessConnection.Close()
        MySQLConnection.Close()
        Dorrivia()
        DataName = ""
    End Sub

    ''' <summary>
    ''' Drops every table whose name is listed in the Number column of Temp. Then it deletes every
    ''' file in the Temp folder except Temp.mdb and its Access lock file, Temp.ldb.
    ''' </summary>
    Private Sub Delete_Temp_Tables()
        ' A drop or delete that fails is skipped, and the remaining items are still processed.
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
            If _tempFile.Name <> "Temp.mdb" And _tempFile.Name <> "Temp.ldb" Then
                IO.File.Delete(Application.StartupPath + "\Temp\" & _tempFile.Name)
            End If
        Next
    End Sub

End Class
