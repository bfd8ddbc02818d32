Imports System.IO
Imports System.Reflection
Imports POS

''' <summary>
''' The main window: sign-in by rights, clock, reminders, print
''' queue, language, toolbar chooser, Close Database, Exit, Calculator, About, cash drawer, and
''' every menu item opening its screen.
''' </summary>
Public Class MainTests
    Private Shared ReadOnly Property M As FrmMain
        Get
            Return Company.Main
        End Get
    End Property

    <Theory, InlineData(0), InlineData(1)>
    Public Sub LanguageSwitchRelabelsTheWindowAndTheNextScreensOpenInTheOtherLanguage(ByVal lang As Integer)
        Using C As New Company(lang)
            M.xLangMenu.PerformClick()
            Ui.Pump()
            Dim Other = 1 - lang
            Assert.Equal(Other, xLang)
            Assert.Equal(If(Other = 0, "الملفات", "Files"), M.FilesMenu.Text)
            Assert.Equal(If(Other = 0, "دليل الهاتف", "Telephone Book"), M.MenuZ4.Text)
            Assert.Equal(If(Other = 0, "قاعدة البيانات", "Database"), M.ToolF2.Text)
            Assert.Equal(If(Other = 0, RightToLeft.Yes, RightToLeft.No), M.RightToLeft)
            Assert.Equal(LMessage(0) & " < " & Company.User & " > - " & C.Name, M.Text)
            Assert.Equal(If(Other = 0, "مجموعة البرامج المطورة - برنامج نقاط البيع", "The Developed Software Group ( Point Of Sale Program )"), LMessage(0))
            ' The setting is kept for the next start.
            Assert.Equal(Other, CInt(SettingsScalar("Select [Lang] From [ConnectionToServer]")))
            If Other = 0 Then CloseWhenShown(Of FrmZAA4)() Else CloseWhenShown(Of FrmZAE4)()
            Ui.Run(Sub() M.MenuZ4.PerformClick())
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub StartShowsTheMainWindowOpensTheDefaultDatabaseAndAsksForSignIn(ByVal lang As Integer)
        Using C As New Company(lang, False)
            Dim Files = ""
            Dim Program As Process = Nothing
            SettingsExecute("Update [Files] Set [Type] = True Where [FileName] = '" & C.File & "'")
            Try
                ' The program as the start command runs it, on this display, in a process of its own.
                Dim Info As New ProcessStartInfo("mono", "POS.exe") With {.WorkingDirectory = Application.StartupPath, .UseShellExecute = False}
                Info.EnvironmentVariables("MONO_IOMAP") = "all"
                Program = Process.Start(Info)
                Dim Until = DateTime.Now.AddSeconds(60)
                Do
                    Threading.Thread.Sleep(500)
                    Files = Windows()
                Loop Until Files.Contains(If(lang = 0, "كلمة المرور ...", "Password ...")) Or DateTime.Now > Until Or Program.HasExited
                Assert.Contains(If(lang = 0, "مجموعة البرامج المطورة - برنامج نقاط البيع", "The Developed Software Group ( Point Of Sale Program )"), Files)
                Assert.Contains(If(lang = 0, "كلمة المرور ...", "Password ..."), Files)
            Finally
                If Program IsNot Nothing AndAlso Not Program.HasExited Then Program.Kill() : Program.WaitForExit()
                SettingsExecute("Update [Files] Set [Type] = False Where [FileName] = '" & C.File & "'")
            End Try
        End Using
    End Sub

    ''' <summary>The names of the windows on this display (xwininfo of x11-utils).</summary>
    Private Shared Function Windows() As String
        Dim I = New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        ' A locale the system has, so that xwininfo prints the Arabic titles as UTF-8.
        I.EnvironmentVariables("LC_ALL") = "C.UTF-8"
        Dim P = Process.Start(I)
        Dim S = P.StandardOutput.ReadToEnd()
        P.WaitForExit()
        Return S
    End Function

    <Theory, InlineData(0), InlineData(1)>
    Public Sub SignInSetsMenusAndToolbarByTheUsersRightsAndShowsUserAndDatabase(ByVal lang As Integer)
        Using C As New Company(lang)
            Assert.Equal(LMessage(0) & " < " & Company.User & " > - " & C.Name, M.Text)
            Assert.Equal("MySQL Server - " & C.File, M.SP1.Text)
            Assert.Equal(C.Name, M.SP7.Text)
            Assert.True(M.MenuF7.Available And M.MenuC2.Enabled And M.MenuI1.Enabled And M.ToolI1.Enabled And M.ToolS31.Enabled)
            ' The same user without the owner's, the files', the POS and the sales reports' rights,
            ' and with the options "POS" (no cards) and "POS Table" (daily reports menu).
            C.Query("UPDATE Users SET Code = 0, U169 = 0, U101 = 0, U165 = 0")
            C.Query("UPDATE Constants SET Check6 = 1, Check15 = 1")
            C.Open()
            For Each Item In {M.MenuF1, M.MenuF5, M.MenuF6, M.MenuF8, M.MenuC2, M.MenuI1, M.MenuI2, M.MenuI3, M.MenuS1, M.MenuS3, M.MenuS4}
                Assert.False(Item.Enabled, Item.Name & " is enabled")
            Next
            For Each Item In {M.MenuF2, M.MenuF3, M.MenuF4, M.MenuC1, M.MenuC3, M.MenuA1, M.MenuB1, M.MenuS2, M.MenuZ2, M.MenuZ4}
                Assert.True(Item.Enabled, Item.Name & " is disabled")
            Next
            For Each Tool In {M.ToolI1, M.ToolI2, M.ToolI3, M.ToolS31, M.ToolS32}
                Assert.False(Tool.Enabled, Tool.Name & " is enabled")
            Next
            Assert.False(M.MenuF7.Available)
            Assert.False(M.MenuF9.Available)
            Assert.False(M.CardsMenu.Available)
            Assert.True(M.ReportsMenu.Available)
            Assert.False(M.ToolS1.Available)
            Assert.False(M.ToolS33.Available)
            Assert.Equal(LMessage(0) & " < " & Company.User & " > - " & C.Name, M.Text)
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub CloseDatabaseLocksTheMenus(ByVal lang As Integer)
        Using C As New Company(lang)
            Assert.True(M.MenuA1.Enabled)
            M.MenuF3.PerformClick()
            Assert.Equal("", DataName)
            Assert.Equal(ConnectionState.Closed, MySQLConnection.State)
            For Each Item In {M.MenuF1, M.MenuF3, M.MenuF4, M.MenuF5, M.MenuF6, M.MenuF8, M.MenuC1, M.MenuC2, M.MenuC4, _
                              M.MenuA1, M.MenuB1, M.MenuI1, M.MenuI2, M.MenuI3, M.MenuZ2, M.MenuZ4}
                Assert.False(Item.Enabled, Item.Name & " is still enabled")
            Next
            Assert.False(M.ToolI1.Enabled)
            Assert.False(M.CardsMenu.Available)
            Assert.False(M.MenuF7.Available)
            Assert.True(M.MenuF2.Enabled)
            Assert.Equal("Ready", M.SP1.Text)
            Assert.Equal(LMessage(0), M.Text)
        End Using
    End Sub

    <Fact>
    Public Sub StatusBarClockRuns()
        Dim First = M.SP5.Text
        Dim Until = DateTime.Now.AddSeconds(3)
        Do While M.SP5.Text = First And DateTime.Now < Until
            Ui.Pump()
            Threading.Thread.Sleep(50)
        Loop
        Assert.NotEqual(First, M.SP5.Text)
        Assert.True(Math.Abs((DateTime.Parse(M.SP5.Text) - DateTime.Now).TotalSeconds) < 3, M.SP5.Text & " is not the time")
        Assert.Equal(Format(Now, "dd/MM/yyyy"), M.SP6.Text)
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub AboutShowsTheProgramAndItsVersion(ByVal lang As Integer)
        Company.SetLanguage(lang)
        Dim Shown = ""
        Ui.OnForm(Of FrmAbout)(Sub(F)
                                   Shown = F.Text & "|" & F.Label1.Text & "|" & F.Label2.Text
                                   F.CmdOk.PerformClick()
                               End Sub)
        Ui.Run(Sub() M.MenuZ3.PerformClick())
        Assert.Contains(LMessage(0), Shown)
        Assert.Matches(If(lang = 0, "الإصدار : ", "Version : ") & "\d+\.\d+\.\d+\.\d+$", Shown)
        Assert.Contains(If(lang = 0, "حول البرنامج", "About Program"), Shown)
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ExitAskedAndAnsweredNoKeepsTheProgramOpen(ByVal lang As Integer)
        Using C As New Company(lang)
            Ui.Messages.Clear()
            Ui.OnMessage(DialogResult.No)
            Ui.Run(Sub() M.MenuExit.PerformClick())
            Assert.Equal(LMessage(3), Ui.Messages.Single())
            Assert.True(M.Visible)
            Assert.Equal(C.File, DataName)
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ReminderSavedInTheEditorScrollsInTheTicker(ByVal lang As Integer)
        ' The editor shows and reads dates day first, as the regional setting the program is made
        ' for does (the start command sets LANG=en_GB.UTF-8).
        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Using C As New Company(lang)
                Dim Text = "Reminder " & C.File
                Dim Due = Now.Date.AddDays(3)
                Dim Fill As Action(Of DataGridView, Button, Button) = Sub(DG, Save, Leave)
                                                                         DG.Item(0, 0).Value = Text
                                                                         DG.Item(1, 0).Value = "Licence"
                                                                         DG.Item(2, 0).Value = Format(Due, "dd/MM/yyyy")
                                                                         DG.Item(3, 0).Value = If(lang = 0, "قبل", "Before")
                                                                         DG.Item(4, 0).Value = "7"
                                                                         Save.PerformClick()
                                                                         Leave.PerformClick()
                                                                     End Sub
                If lang = 0 Then
                    Ui.OnForm(Of FrmPanelA)(Sub(F) Fill(F.DG, F.CmdSave, F.CmdExit))
                Else
                    Ui.OnForm(Of FrmPanelE)(Sub(F) Fill(F.DG, F.CmdSave, F.CmdExit))
                End If
                ' The editor opens on a double click on the ticker.
                Ui.Run(Sub() DoubleClick(M.Label1))
                Dim Row = C.Query("SELECT * FROM Panel").Rows.Cast(Of DataRow).Single()
                Assert.Equal(Text, Row("SDesc"))
                Assert.Equal(Due, CDate(Row("Date")))
                Assert.Equal(7, CInt(Row("Alert")))
                ' The next tick of the clock puts it on the ticker, which then moves.
                Dim Until = DateTime.Now.AddSeconds(5)
                Do While Not M.Label1.Text.Contains(Text) And DateTime.Now < Until
                    Ui.Pump()
                    Threading.Thread.Sleep(50)
                Loop
                Assert.Contains(Text, M.Label1.Text)
                Dim Days = Due.DayOfYear - Now.Date.DayOfYear
                Assert.Contains(If(lang = 0, " متبقي " & Days & " يوم", " Remaining " & Days & " Days"), M.Label1.Text)
                Dim Left = M.Label1.Left
                Until = DateTime.Now.AddSeconds(2)
                Do While M.Label1.Left = Left And DateTime.Now < Until
                    Ui.Pump()
                    Threading.Thread.Sleep(20)
                Loop
                Assert.True(M.Label1.Left > Left, "The ticker does not move")
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

    ''' <summary>
    ''' The clock's timer looks at the queue on seconds 0, 10, 20...; a tick that comes late under load
    ''' misses one of those seconds, so the order may wait for the next.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub PhoneOrderInThePrintQueuePrintsOnATenSecondTick(ByVal lang As Integer)
        Using C As New Company(lang)
            ' "Enable Print Invoices & Orders From Smart Phones" (ACC_T row 1 Note), read at sign-in.
            C.Query("UPDATE ACC_T SET Note = 'X' WHERE Number = 1")
            C.Open()
            ' A phone order as a phone leaves it: its header, its lines and a queue entry. The
            ' customer is named by the letters of the company's name alone: the Arabic page's font
            ' writes some digits in a way pdftotext does not read back.
            Dim Guest = "Guest " & New String(C.File.Where(AddressOf Char.IsLetter).ToArray())
            C.Query("INSERT INTO Stock_L (Date, NumInv, Customer, Note, SalesMan, UserName, LastDate, Total, SolNet, SolH, SolD, Audit, SP, Send) " &
                    "VALUES (CURDATE(), '17', '" & Guest & "', '', '', 'phone', CURDATE(), 12, 12, 0, 0, 0, 0, 0)")
            Dim Number = C.Scalar("SELECT MAX(Number) FROM Stock_L")
            C.Query("INSERT INTO Stock_M (Number, Num, Name, Qty, UPrice, Total, Note) VALUES (" & Number & ", 1, 'Pizza', 2, 6, 12, 'No onions')")
            C.Query("INSERT INTO Temp (Number, Text06, Text10) VALUES (" & Number & ", 'X', '')")
            Dim Started = DateTime.Now
            Dim Until = Started.AddSeconds(45)
            Do While CInt(C.Scalar("SELECT COUNT(*) FROM Temp")) > 0 And DateTime.Now < Until
                Ui.Pump()
                Threading.Thread.Sleep(100)
            Loop
            Assert.Equal(0, CInt(C.Scalar("SELECT COUNT(*) FROM Temp")))
            Assert.Equal(0, CInt(C.Scalar("SELECT COUNT(*) FROM Stock_L")))
            Assert.Equal(0, CInt(C.Scalar("SELECT COUNT(*) FROM Stock_M")))
            Dim Page = NewPdfShowing(Guest, Started)
            Assert.True(Page IsNot Nothing, "No new PDF in /root/PDF shows the order")
            Assert.Contains("Pizza", Page)
            Assert.Contains("No onion", Page)
        End Using
    End Sub

    ''' <summary>
    ''' The text of a PDF printed since started that shows text, or Nothing after three minutes (the
    ''' printer works through the pages the earlier tests sent first).
    ''' </summary>
    Private Shared Function NewPdfShowing(ByVal text As String, ByVal started As DateTime) As String
        Dim Until = DateTime.Now.AddSeconds(180)
        Do
            For Each Pdf In New DirectoryInfo("/root/PDF").GetFiles("*.pdf").Where(Function(x) x.LastWriteTime >= started.AddSeconds(-1))
                Dim P = Process.Start(New ProcessStartInfo("pdftotext", """" & Pdf.FullName & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Dim S = P.StandardOutput.ReadToEnd()
                P.WaitForExit()
                If S.Contains(text) Then Return S
            Next
            Threading.Thread.Sleep(1000)
        Loop While DateTime.Now < Until
        Return Nothing
    End Function

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ToolbarChooserHidesAButtonAndShowsItAgain(ByVal lang As Integer)
        Company.SetLanguage(lang)
        ' The chooser lists the Tools rows in order: the seventh is the Summary button.
        Dim Tick As Action(Of CheckedListBox, Button, Boolean) = Sub(List, Ok, Shown)
                                                                     Assert.Equal(9, List.Items.Count)
                                                                     List.SetItemChecked(6, Shown)
                                                                     Ok.PerformClick()
                                                                 End Sub
        Dim Choose As Action(Of Boolean) = Sub(Shown)
                                               If lang = 0 Then
                                                   Ui.OnForm(Of FrmFixed1)(Sub(F) Tick(F.List1, F.CmdOk, Shown))
                                               Else
                                                   Ui.OnForm(Of FrmFixed2)(Sub(F) Tick(F.List1, F.CmdOk, Shown))
                                               End If
                                               Ui.OnMessage(DialogResult.Yes)
                                               Ui.Run(Sub() DoubleClick(M.ToolStrip1))
                                           End Sub
        Try
            Assert.True(M.ToolS32.Available)
            Choose(False)
            Assert.False(M.ToolS32.Available)
            Assert.True(M.ToolS31.Available)
            Assert.Equal(0, CInt(SettingsScalar("Select [" & If(lang = 0, "Tool_Width", "Def_Tool_Width") & "] From [Tools] Where [Tool_Name] = 'ToolS32'")))
            ' It stays hidden when the toolbar is read again, here by switching the language twice.
            M.xLangMenu.PerformClick()
            M.xLangMenu.PerformClick()
            Assert.False(M.ToolS32.Available)
            ' Ticked again with no width typed, it is shown again at the seeded width.
            Choose(True)
            Assert.True(M.ToolS32.Available)
            Assert.Equal(80, CInt(SettingsScalar("Select [" & If(lang = 0, "Tool_Width", "Def_Tool_Width") & "] From [Tools] Where [Tool_Name] = 'ToolS32'")))
        Finally
            SettingsExecute("Update [Tools] Set [Tool_Width] = 80, [Def_Tool_Width] = 80 Where [Tool_Name] = 'ToolS32'")
            M.xLangMenu.PerformClick()
            M.xLangMenu.PerformClick()
        End Try
        Assert.True(M.ToolS32.Available)
    End Sub

    <Fact>
    Public Sub CalculatorStartsTheCalculatorOnThePath()
        Dim Stubs = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "..", "..", "..", "stubs", "Calc"))
        Dim OldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", Stubs & ":" & OldPath)
        Dim Before = Children()
        Dim Started As New List(Of Integer)
        Try
            M.MenuZ1.PerformClick()
            Dim Until = DateTime.Now.AddSeconds(10)
            Do While Started.Count = 0 And DateTime.Now < Until
                Threading.Thread.Sleep(100)
                Started = Children().Except(Before).ToList()
            Loop
            Assert.True(Started.Count > 0, "Calc.exe started no process")
            Threading.Thread.Sleep(500)
            Assert.Contains(Started, Function(P) CommandLine(P).Contains("galculator"))
        Finally
            Environment.SetEnvironmentVariable("PATH", OldPath)
            For Each P In Started
                Try
                    Process.GetProcessById(P).Kill()
                Catch ex As Exception
                End Try
            Next
        End Try
    End Sub

    <Fact>
    Public Sub CashDrawerItemSendsTheOpenCodeToTheDrawersPort()
        Using C As New Company(1)
            Dim Pair = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=/tmp/tmdrawer pty,raw,echo=0,link=/tmp/tmdrawer-peer") With {.UseShellExecute = False})
            Try
                Dim Until = DateTime.Now.AddSeconds(10)
                Do While Not (File.Exists("/tmp/tmdrawer") And File.Exists("/tmp/tmdrawer-peer")) And DateTime.Now < Until
                    Threading.Thread.Sleep(50)
                Loop
                ' The drawer's port is a setting of the company (ACC_T row 1, at most 15 characters), read at sign-in.
                C.Query("UPDATE ACC_T SET NumDoc = '/tmp/tmdrawer' WHERE Number = 1")
                C.Open()
                Using Peer As New FileStream("/tmp/tmdrawer-peer", FileMode.Open, FileAccess.Read)
                    Dim Got = New Threading.Tasks.Task(Of Integer)(Function() Peer.ReadByte())
                    Got.Start()
                    ' The item is hidden: its shortcut Alt+X is the way to it.
                    PressKeys(Keys.Alt Or Keys.X)
                    Assert.True(Got.Wait(5000), "Nothing reached the drawer")
                    Assert.Equal(AscW("o"c), Got.Result)
                End Using
            Finally
                Pair.Kill()
                Pair.WaitForExit()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Public Constants closed with Esc while the pointer rests on the main window: the window manager
    ''' of tests/run gives the X input focus back to the main window, so that Alt+X opens the drawer.
    ''' The keys are pressed on the keyboard (xdotool), since the keys Mono's SendKeys queues carry no
    ''' modifier state; menu shortcuts are read in a message loop (Application.Run), not in DoEvents.
    ''' </summary>
    <Fact>
    Public Sub AfterPublicConstantsClosedWithEscapeAltXOpensTheDrawer()
        Using Drawer As New Pty("/tmp/tmescdraw"), C As New Company(1)
            C.Query("UPDATE ACC_T SET NumDoc = '/tmp/tmescdraw' WHERE Number = 1")
            C.Open()
            ' The pointer rests on the main window's menu bar, as after using the menu.
            Process.Start("xdotool", "mousemove 20 10").WaitForExit()
            Ui.OnForm(Of FrmCNE1)(Sub(F)
                                      F.Activate()
                                      Process.Start("xdotool", "key Escape").WaitForExit()
                                  End Sub)
            Ui.Run(Sub() M.MenuC1.PerformClick())
            Dim Context As New ApplicationContext
            Dim Ticks = 0
            Dim Tm As New Timer With {.Interval = 1000}
            AddHandler Tm.Tick, Sub()
                                    Ticks += 1
                                    If Ticks = 1 Then Process.Start("xdotool", "key alt+x").WaitForExit() Else Tm.Stop() : Context.ExitThread()
                                End Sub
            Tm.Start()
            Application.Run(Context)
            Tm.Dispose()
            Assert.Equal("o", Drawer.Text)
        End Using
    End Sub

    ''' <summary>The ids of the processes this test process started.</summary>
    Private Shared Function Children() As List(Of Integer)
        Dim Self = Process.GetCurrentProcess().Id
        Dim L As New List(Of Integer)
        For Each D In Directory.GetDirectories("/proc")
            Dim Id As Integer
            If Not Integer.TryParse(Path.GetFileName(D), Id) Then Continue For
            Try
                Dim S = File.ReadAllText(D & "/stat")
                Dim Fields = S.Substring(S.LastIndexOf(")"c) + 2).Split(" "c)
                If CInt(Fields(1)) = Self Then L.Add(Id)
            Catch ex As Exception
            End Try
        Next
        Return L
    End Function

    Private Shared Sub PressKeys(ByVal keys As Keys)
        Dim Msg = Message.Create(M.Handle, &H104, New IntPtr(keys And Keys.KeyCode), IntPtr.Zero)
        Dim Handled = GetType(Form).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(M, New Object() {Msg, keys})
        Assert.True(CBool(Handled), keys.ToString() & " did nothing")
    End Sub

    Private Shared Sub DoubleClick(ByVal C As Control)
        GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(C, New Object() {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)})
    End Sub

    Private Shared Sub SettingsExecute(ByVal sql As String)
        Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Try
            Cmd.Connection = Cn
            Cmd.CommandText = sql
            Cmd.Parameters.Clear()
            Cmd.ExecuteNonQuery()
        Finally
            CLose_DataBaseAccess(Cn)
        End Try
    End Sub

    Private Shared Function CommandLine(ByVal id As Integer) As String
        Try
            Return File.ReadAllText("/proc/" & id & "/cmdline").Replace(ChrW(0), " ")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    <Theory, InlineData(0), InlineData(1)>
    Public Sub EveryMenuItemAndToolbarButtonOpensItsScreen(ByVal lang As Integer)
        Using C As New Company(lang)
            ' The option "POS Table" shows the Daily Reports menu.
            C.Query("UPDATE Constants SET Check15 = 1")
            C.Open()
            Dim Screens As New List(Of KeyValuePair(Of ToolStripItem, Action)) From {
                Opens(M.MenuF4, Sub() Ui.OnMessage(DialogResult.No)),
                Opens(M.MenuF5, AddressOf CloseWhenShown(Of FrmImp1)),
                Opens(M.MenuF6, AddressOf CancelFileDialog),
                Opens(M.MenuF8, AddressOf CancelFileDialog),
                Opens(M.MenuF7, Screen(Of FrmImpA2, FrmImpE2)(lang)),
                Opens(M.MenuF9, Screen(Of FrmExpA1, FrmExpE1)(lang)),
                Opens(M.MenuC1, Screen(Of FrmDORLEZO1, FrmCNE1)(lang)),
                Opens(M.MenuC2, Screen(Of FrmDORLEZO2, FrmCNE2)(lang)),
                Opens(M.MenuC4, Screen(Of FrmCAA4, FrmCAE4)(lang)),
                Opens(M.MenuA1, Screen(Of FrmAAA1, FrmAAE1)(lang)),
                Opens(M.MenuA5, Screen(Of FrmAAA5, FrmAAE5)(lang)),
                Opens(M.MenuB1, Screen(Of FrmBAA1, FrmBAE1)(lang)),
                Opens(M.MenuC3, Screen(Of FrmCAA3, FrmCAE3)(lang)),
                Opens(M.MenuC7, Screen(Of FrmCAA7, FrmCAE7)(lang)),
                Opens(M.MenuC5, Screen(Of FrmCAA5, FrmCAE5)(lang)),
                Opens(M.MenuI1, TableMap(lang)),
                Opens(M.ToolI1, TableMap(lang)),
                Opens(M.MenuI2, Screen(Of FrmQUABELIX2, FrmSNE2)(lang)),
                Opens(M.ToolI2, Screen(Of FrmQUABELIX2, FrmSNE2)(lang)),
                Opens(M.MenuI3, Screen(Of FrmQUABELIX3, FrmSNE3)(lang)),
                Opens(M.ToolI3, Screen(Of FrmQUABELIX3, FrmSNE3)(lang)),
                Opens(M.MenuS11, Screen(Of FrmIAA1, FrmIAE1)(lang)),
                Opens(M.MenuS12, Screen(Of FrmIAA1, FrmIAE1)(lang)),
                Opens(M.MenuS13, Screen(Of FrmIAA1, FrmIAE1)(lang)),
                Opens(M.MenuS14, Screen(Of FrmIAA1, FrmIAE1)(lang)),
                Opens(M.ToolS1, Screen(Of FrmIAA1, FrmIAE1)(lang)),
                Opens(M.MenuS21, Screen(Of FrmIAA21, FrmIAE21)(lang)),
                Opens(M.MenuS22, Screen(Of FrmIAA22, FrmIAE22)(lang)),
                Opens(M.MenuS24, Screen(Of FrmIAA24, FrmIAE24)(lang)),
                Opens(M.MenuS25, Screen(Of FrmIAA25, FrmIAE25)(lang)),
                Opens(M.MenuS27, Screen(Of FrmIAA27, FrmIAE27)(lang)),
                Opens(M.MenuS28, Screen(Of FrmIAA28, FrmIAE28)(lang)),
                Opens(M.MenuS31, Screen(Of FrmIAA31, FrmIAE31)(lang)),
                Opens(M.ToolS31, Screen(Of FrmIAA31, FrmIAE31)(lang)),
                Opens(M.MenuS32, Screen(Of FrmIAA32, FrmIAE32)(lang)),
                Opens(M.ToolS32, Screen(Of FrmIAA32, FrmIAE32)(lang)),
                Opens(M.MenuS33, Screen(Of FrmIAA33, FrmIAE33)(lang)),
                Opens(M.ToolS33, Screen(Of FrmIAA33, FrmIAE33)(lang)),
                Opens(M.MenuS34, Screen(Of FrmIAA34, FrmIAE34)(lang)),
                Opens(M.MenuS4, Screen(Of FrmIAA4, FrmIAE4)(lang)),
                Opens(M.MenuZ2, Screen(Of FrmStrA, FrmStrE)(lang)),
                Opens(M.MenuZ3, AddressOf CloseWhenShown(Of FrmAbout)),
                Opens(M.MenuZ4, Screen(Of FrmZAA4, FrmZAE4)(lang)),
                Opens(M.MenuF1, Screen(Of FrmNewA, FrmNewE)(lang)),
                Opens(M.ToolF2, Screen(Of FrmOpenA, FrmOpenE)(lang))}
            Dim Failed As New List(Of String)
            For Each S In Screens
                Try
                    Assert.True(S.Key.Enabled And S.Key.Available, "it is not there to click")
                    Dim Dialogs = FileDialogs
                    S.Value.Invoke()
                    Ui.Run(Sub() S.Key.PerformClick(), 30)
                    If S.Value.Method.Name = "CancelFileDialog" Then Assert.True(FileDialogs = Dialogs + 1, "no file dialog was shown")
                Catch ex As Exception
                    Failed.Add(S.Key.Name & ": " & If(ex.InnerException, ex).Message)
                End Try
            Next
            Assert.True(Failed.Count = 0, String.Join(vbLf, Failed))
        End Using
    End Sub

    Private Shared Function Opens(ByVal item As ToolStripItem, ByVal steps As Action) As KeyValuePair(Of ToolStripItem, Action)
        Return New KeyValuePair(Of ToolStripItem, Action)(item, steps)
    End Function

    ''' <summary>The steps that close the Arabic screen TA or the English TE, by language.</summary>
    Private Shared Function Screen(Of TA As Form, TE As Form)(ByVal lang As Integer) As Action
        If lang = 0 Then Return AddressOf CloseWhenShown(Of TA)
        Return AddressOf CloseWhenShown(Of TE)
    End Function

    ''' <summary>
    ''' The eat-in screen opens on its table map: the steps close the map, and the screen with it,
    ''' after checking that the map belongs to the eat-in screen of the language.
    ''' </summary>
    Private Shared Function TableMap(ByVal lang As Integer) As Action
        If lang = 0 Then Return Sub() Ui.OnForm(Of FrmSMA3)(Sub(F) CloseMapOf(Of FrmQUABELIX1)(F))
        Return Sub() Ui.OnForm(Of FrmSME3)(Sub(F) CloseMapOf(Of FrmSNE1)(F))
    End Function

    Private Shared Sub CloseMapOf(Of T As Form)(ByVal map As Form)
        Assert.IsType(Of T)(map.Owner)
        map.Close()
    End Sub

    ''' <summary>
    ''' Cancels the next file dialog (Mono's CommonDialog+DialogForm) from a timer of its own,
    ''' counted in FileDialogs: the dialog's form belongs to FrmMain's SaveFileDialog1 and is shown
    ''' again next time, so it must not be disposed with the dialogs the Ui steps touched.
    ''' </summary>
    Private Shared Sub CancelFileDialog()
        Dim Kind = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic)
        Dim Tm As New Timer With {.Interval = 50}
        Dim Ends = DateTime.Now.AddSeconds(20)
        AddHandler Tm.Tick, Sub()
                                Dim F = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso Kind.IsInstanceOfType(x))
                                If F IsNot Nothing Then
                                    FileDialogs += 1
                                    F.DialogResult = DialogResult.Cancel
                                End If
                                If F IsNot Nothing Or DateTime.Now > Ends Then Tm.Stop() : Tm.Dispose()
                            End Sub
        Tm.Start()
    End Sub

    Private Shared FileDialogs As Integer

    ''' <summary>Queues a step that closes the screen T once it is shown; the run fails if it never is.</summary>
    Private Shared Sub CloseWhenShown(Of T As Form)()
        Ui.OnForm(Of T)(Sub(F) F.Close())
    End Sub

    ''' <summary>The settings file's value for sql, read the way the program reads it.</summary>
    Private Shared Function SettingsScalar(ByVal sql As String) As Object
        Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")
        Try
            Cmd.Connection = Cn
            Cmd.CommandText = sql
            Cmd.Parameters.Clear()
            Return Cmd.ExecuteScalar()
        Finally
            CLose_DataBaseAccess(Cn)
        End Try
    End Function
End Class
