Imports POS

''' <summary>Files > New Database, Open Database and sign-in.</summary>
Partial Public Class DatabaseTests

    ''' <summary>
    ''' Files > New Database: FrmNewA/E makes a company with every table and view, listed in the
    ''' Open list, that opens and signs its first user in with every right.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub NewDatabaseFormMakesACompanyThatOpens(ByVal lang As Integer)
        Dim File = "T" & Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper()
        Try
            Using C As New Company(lang)
                Ui.Messages.Clear()
                OnNew(lang, Sub(F) FillNew(F, "New " & File, File, "boss"))
                Ui.OnMessage(DialogResult.Yes)
                Ui.Run(Sub() Company.Main.MenuF1.PerformClick())
                Assert.Equal(LMessage(8), Ui.Messages.Single())
                Assert.Equal("", DataName)
                Assert.False(Company.Main.MenuC2.Enabled)

                OnOpen(lang, Sub(F) PickAndOpen(F, File))
                OnPass(lang, Sub(F) SignIn(F, "boss", "9"))
                Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
                Assert.Equal(File, DataName)
                Assert.Equal("boss", Users_UserName)
                Assert.True(Users_CheckL(0))
                Assert.True(Company.Main.MenuF1.Enabled And Company.Main.MenuC2.Enabled)
                Assert.Equal("New " & File, FilesRows(File).Rows(0)("DataName"))
                Dim Kinds = C.Query("SELECT TABLE_TYPE, COUNT(*) FROM information_schema.TABLES Where TABLE_SCHEMA = '" & File & "' Group By TABLE_TYPE Order By TABLE_TYPE")
                Assert.Equal({"BASE TABLE 36", "VIEW 6"}, Kinds.Rows.Cast(Of DataRow).Select(Function(R) CStr(R(0)) & " " & CStr(R(1))))
            End Using
        Finally
            DropCompany(File)
        End Try
    End Sub

    ''' <summary>
    ''' FrmNewA/E refuse an empty database name, file or user name, and a database that is
    ''' already there, and make nothing.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub NewDatabaseFormRefusesEmptyNamesAndAnExistingDatabase(ByVal lang As Integer)
        Using C As New Company(lang)
            Ui.Messages.Clear()
            OnNew(lang, Sub(F) Click(F, "CmdOk"))
            Ui.OnMessage()
            OnNew(lang, Sub(F)
                            Ctl(F, "SName").Text = "Again"
                            Click(F, "CmdOk")
                        End Sub)
            Ui.OnMessage()
            OnNew(lang, Sub(F)
                            Ctl(F, "SFile").Text = C.File
                            Click(F, "CmdOk")
                        End Sub)
            Ui.OnMessage()
            OnNew(lang, Sub(F)
                            Ctl(F, "UserName").Text = "x"
                            Click(F, "CmdOk")
                        End Sub)
            Ui.OnMessage(DialogResult.Yes)
            Ui.OnMessage()
            OnNew(lang, Sub(F) Click(F, "CmdCancel"))
            Ui.Run(Sub() Company.Main.MenuF1.PerformClick())
            Assert.Equal(5, Ui.Messages.Count)
            Assert.Equal({LMessage(8), LMessage(26)}, Ui.Messages.Skip(3))
            Assert.Equal(1, FilesRows(C.File).Rows.Count)
            Assert.Equal(1, CInt(C.Scalar("SELECT COUNT(*) FROM Users")))
        End Using
    End Sub

    ''' <summary>
    ''' Sign-in refuses a wrong password and an empty user name with LMessage(7); cancelled, the
    ''' database is left closed and the menus locked.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub SignInRefusesAWrongPasswordAndAnEmptyUserName(ByVal lang As Integer)
        Using C As New Company(lang, False)
            Ui.Messages.Clear()
            OnOpen(lang, Sub(F) PickAndOpen(F, C.File))
            OnPass(lang, Sub(F) SignIn(F, Company.User, "2"))
            Ui.OnMessage()
            OnPass(lang, Sub(F) SignIn(F, "", Company.Password))
            Ui.OnMessage()
            OnPass(lang, Sub(F) Click(F, "CmdCancel"))
            OnOpen(lang, Sub(F) Click(F, "CmdCancel"))
            Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
            Assert.Equal({LMessage(7), LMessage(7)}, Ui.Messages)
            Assert.Equal("", DataName)
            Assert.Equal(ConnectionState.Closed, MySQLConnection.State)
            Assert.False(Company.Main.MenuC2.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The licence check on opening: with no key and no licence value, a company with 101
    ''' invoices is refused with LMessage(1) before sign-in; with 100 it opens.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub MoreThan100InvoicesDoNotOpenWithoutALicence(ByVal lang As Integer)
        Using C As New Company(lang, False)
            AddInvoices(C, 101)
            Ui.Messages.Clear()
            OnOpen(lang, Sub(F) PickAndOpen(F, C.File))
            Ui.OnMessage()
            OnOpen(lang, Sub(F) Click(F, "CmdCancel"))
            Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
            Assert.Equal(LMessage(1), Ui.Messages.Single())
            Assert.Equal("", DataName)
            Assert.Equal(ConnectionState.Closed, MySQLConnection.State)
            Assert.False(Company.Main.MenuC2.Enabled)

            C.Query("DELETE FROM Stock_F WHERE NumB = 101")
            C.Open()
            Assert.True(Users_CheckL(0))
        End Using
    End Sub

    ''' <summary>
    ''' The Open list's upkeep: the engine buttons list that engine's databases, a double-click on
    ''' the name renames the entry, Browse points it at another server database (FrmLServer),
    ''' Create makes a company through FrmNewA/E that joins the list, and Delete takes an entry off
    ''' the list without dropping its database.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub OpenListRenamesBrowsesCreatesAndDeletes(ByVal lang As Integer)
        Dim NewFile = "T" & Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper()
        Try
            Using C As New Company(lang), D As New Company(lang, False)
                Ui.Messages.Clear()
                ' Each click below returns once the dialog it opens is answered by the steps after.
                OnOpen(lang, Sub(F)
                                 Dim DG = DirectCast(Ctl(F, "DG"), DataGridView)
                                 DirectCast(Ctl(F, "Option2"), RadioButton).PerformClick()
                                 Assert.Equal(1, DatabaseType)
                                 Assert.Equal(-1, RowOf(DG, C.File))
                                 DirectCast(Ctl(F, "Option3"), RadioButton).PerformClick()
                                 Assert.Equal(2, DatabaseType)
                                 AnswerInputBox("Renamed", Sub() DoubleClickCell(DG, 1, RowOf(DG, C.File)))
                                 Assert.Equal("Renamed", DG.Item(1, RowOf(DG, C.File)).Value)
                                 DG.CurrentCell = DG.Item(1, RowOf(DG, C.File))
                                 Click(F, "CmdEdit")
                                 Click(F, "CmdNew")
                                 Assert.True(RowOf(DG, NewFile) >= 0, NewFile & " is not in the Open list")
                                 DG.CurrentCell = DG.Item(1, RowOf(DG, NewFile))
                                 Click(F, "CmdDel")
                                 Assert.Equal(-1, RowOf(DG, NewFile))
                                 Click(F, "CmdCancel")
                             End Sub)
                Ui.OnForm(Of FrmLServer)(Sub(F)
                                             F.List1.SelectedIndex = F.List1.Items.Cast(Of String)().ToList().FindIndex(Function(x) UCase(x) = D.File)
                                             F.CmdOk.PerformClick()
                                         End Sub)
                OnNew(lang, Sub(F) FillNew(F, "Made here", NewFile, "boss"))
                Ui.OnMessage(DialogResult.Yes)
                Ui.OnMessage(DialogResult.Yes)
                Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
                Assert.Equal({LMessage(8), LMessage(6)}, Ui.Messages)
                Assert.Equal(0, FilesRows(C.File).Rows.Count)
                Dim Rows = FilesRows(D.File).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("DataName"))).ToList()
                Assert.Contains("Renamed", Rows)
                Assert.Equal(0, FilesRows(NewFile).Rows.Count)
                Assert.Equal(1, CInt(C.Scalar("SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = '" & NewFile & "'")))
            End Using
        Finally
            If DatabaseType <> 2 Then
                DatabaseType = 2
                SetSetting("SType", 2)
            End If
            DropCompany(NewFile)
        End Try
    End Sub

    ''' <summary>
    ''' The Open list's Access engine: Create (FrmNewA/E) makes the company's file under Data and
    ''' lists it under its path in upper case, not the case of the folders on disk, and it opens
    ''' and signs its user in; a second Create of that file, typed in lower case, is refused with
    ''' LMessage(26) and lists nothing more.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub AccessCompanyIsCreatedOnceAndOpensUnderItsUpperCaseName(ByVal lang As Integer)
        Dim File = "T" & Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper()
        Dim Dat = UCase(Application.StartupPath & "\Data\" & File & ".DAT")
        Try
            Using C As New Company(lang)
                Ui.Messages.Clear()
                OnOpen(lang, Sub(F)
                                 DirectCast(Ctl(F, "Option2"), RadioButton).PerformClick()
                                 Click(F, "CmdNew")
                                 Click(F, "CmdNew")
                                 PickAndOpen(F, Dat)
                             End Sub)
                OnNew(lang, Sub(F) FillNew(F, "Access " & File, File, "boss"))
                Ui.OnMessage(DialogResult.Yes)
                OnNew(lang, Sub(F) FillNew(F, "Again", LCase(File), "boss"))
                Ui.OnMessage(DialogResult.Yes)
                Ui.OnMessage()
                OnNew(lang, Sub(F) Click(F, "CmdCancel"))
                OnPass(lang, Sub(F) SignIn(F, "boss", "9"))
                Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
                Assert.Equal({LMessage(8), LMessage(8), LMessage(26)}, Ui.Messages)
                Assert.Equal(Dat, DataName)
                Assert.Equal("boss", Users_UserName)
                Assert.Equal("Access " & File, FilesRows(Dat).Rows.Cast(Of DataRow).Single()("DataName"))
            End Using
        Finally
            DatabaseType = 2
            SetSetting("SType", 2)
            DeleteFilesRows(Dat)
            IO.File.Delete(Application.StartupPath & "/Data/" & File & ".DAT")
        End Try
    End Sub

    ''' <summary>
    ''' Data Server Options (FrmServer) shows the server settings and saves them: the next open
    ''' connects with what was saved, so a wrong password fails with LMessage(28) and the right
    ''' one opens again.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub ServerOptionsAreSavedAndUsedToConnect(ByVal lang As Integer)
        Using C As New Company(lang, False)
            Dim Pwd As String = Nothing
            Ui.Messages.Clear()
            Try
                OnOpen(lang, Sub(F) Click(F, "CmdServer"))
                Ui.OnForm(Of FrmServer)(Sub(F)
                                            Pwd = F.UserPassword.Text
                                            Assert.Equal("pos", F.UserName.Text)
                                            F.UserPassword.Text = "wrong"
                                            F.CmdOk.PerformClick()
                                        End Sub)
                OnOpen(lang, Sub(F) PickAndOpen(F, C.File))
                Ui.OnMessage()
                OnOpen(lang, Sub(F) Click(F, "CmdServer"))
                Ui.OnForm(Of FrmServer)(Sub(F)
                                            Assert.Equal("wrong", F.UserPassword.Text)
                                            F.UserPassword.Text = Pwd
                                            F.CmdOk.PerformClick()
                                        End Sub)
                OnOpen(lang, Sub(F) PickAndOpen(F, C.File))
                OnPass(lang, Sub(F) SignIn(F, Company.User, Company.Password))
                Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
                Assert.StartsWith(LMessage(28), Ui.Messages.Single())
                Assert.Equal(C.File, DataName)
            Finally
                If Pwd IsNot Nothing Then SetSetting("UserPassword", Pwd)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Start-up (the main window's first timer tick) opens the database marked default in the
    ''' Open list (a double-click on its Default cell) and signs its user in; with 101 invoices
    ''' and no licence it is refused with LMessage(1) instead.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub StartUpOpensTheDefaultDatabase(ByVal lang As Integer)
        Using C As New Company(lang, False)
            OnOpen(lang, Sub(F)
                             Dim DG = DirectCast(Ctl(F, "DG"), DataGridView)
                             DoubleClickCell(DG, 3, RowOf(DG, C.File))
                             Click(F, "CmdCancel")
                         End Sub)
            Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
            Assert.True(CBool(FilesRows(C.File).Rows(0)("Type")))

            AddInvoices(C, 101)
            Ui.Messages.Clear()
            Ui.OnMessage()
            Ui.Run(AddressOf StartUp)
            Assert.Equal(LMessage(1), Ui.Messages.Single())
            Assert.Equal("", DataName)
            Assert.False(Company.Main.MenuC2.Enabled)

            C.Query("DELETE FROM Stock_F WHERE NumB = 101")
            OnPass(lang, Sub(F) SignIn(F, Company.User, Company.Password))
            Ui.Run(AddressOf StartUp)
            Assert.Equal(C.File, DataName)
            Assert.True(Users_CheckL(0))
            Assert.True(Company.Main.MenuC2.Enabled)
        End Using
    End Sub

    ''' <summary>Lets FrmMain's timer open the default database as it does at start-up.</summary>
    Private Shared Sub StartUp()
        SetDefOpen()
        Dim Until = DateTime.Now.AddSeconds(20)
        Do While (DefOpen() OrElse Not Company.Main.Timer1.Enabled) AndAlso DateTime.Now < Until
            Ui.Pump()
            Threading.Thread.Sleep(20)
        Loop
        Assert.False(DefOpen(), "the timer did not open the default database")
    End Sub

    Private Shared Sub OnNew(ByVal lang As Integer, ByVal act As Action(Of Form))
        If lang = 0 Then Ui.OnForm(Of FrmNewA)(act) Else Ui.OnForm(Of FrmNewE)(act)
    End Sub

    Private Shared Sub OnOpen(ByVal lang As Integer, ByVal act As Action(Of Form))
        If lang = 0 Then Ui.OnForm(Of FrmOpenA)(act) Else Ui.OnForm(Of FrmOpenE)(act)
    End Sub

    Private Shared Sub OnPass(ByVal lang As Integer, ByVal act As Action(Of Form))
        If lang = 0 Then Ui.OnForm(Of FrmPassA)(act) Else Ui.OnForm(Of FrmPassE)(act)
    End Sub

    Private Shared Function Ctl(ByVal F As Form, ByVal name As String) As Control
        Return F.Controls.Find(name, True).Single()
    End Function

    Private Shared Sub Click(ByVal F As Form, ByVal name As String)
        DirectCast(Ctl(F, name), Button).PerformClick()
    End Sub

    Private Shared Sub FillNew(ByVal F As Form, ByVal name As String, ByVal file As String, ByVal user As String)
        Ctl(F, "SName").Text = name
        Ctl(F, "SFile").Text = file
        Ctl(F, "UserName").Text = user
        Ctl(F, "PassWord").Text = "9"
        Click(F, "CmdOk")
    End Sub

    Private Shared Sub PickAndOpen(ByVal F As Form, ByVal file As String)
        Dim DG = DirectCast(Ctl(F, "DG"), DataGridView)
        Dim R = RowOf(DG, file)
        If R < 0 Then Throw New Exception(file & " is not in the Open list")
        DG.CurrentCell = DG.Item(1, R)
        Click(F, "CmdOk")
    End Sub

    Private Shared Sub SignIn(ByVal F As Form, ByVal user As String, ByVal pass As String)
        Ctl(F, "UserName").Text = user
        Ctl(F, "PassWord").Text = pass
        Click(F, "CmdOk")
    End Sub
End Class
