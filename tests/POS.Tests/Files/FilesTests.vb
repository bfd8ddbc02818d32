Imports System.Data.SQLite
Imports POS

''' <summary>
''' The Files menu: Repair, Backup and Restore, the daily backup, Copy to Access and to
''' SQLite, Import and Export, in Arabic (0) and English (1), on a company holding a few cards and
''' POS invoices written the way the program's screens write them.
''' </summary>
Public Class FilesTests
    Implements IDisposable

    ' Tables of a company that Copy to Access / Copy to SQLite carry over.
    Private Shared ReadOnly CopiedTables As String() = {"ACC_A", "ACC_B", "ACC_D", "ACC_E", "ACC_K", "ACC_S", "ACC_T", "ACC_X", "ACC_Y", "ACC_Z", "Employee", "Emp_A", "Emp_B", "Emp_C", "Emp_S", "Phones", "Constants", "Others", "Users", "Emp_Users", "List", "Panel", "Stock_A", "Stock_B", "Stock_C", "Stock_D", "Stock_F", "Stock_G", "Stock_I", "Stock_J", "Stock_L", "Stock_M", "Stock_V", "Stock_W"}

    Private Shared Function TempFile(ByVal ext As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "pos-files-" & Guid.NewGuid().ToString("N").Substring(0, 8) & ext)
    End Function

    Private Shared Function Folder(ByVal name As String) As String
        Dim P = IO.Path.Combine(Application.StartupPath, name)
        ' The install ships these folders beside POS.exe; the test output folder gets them here.
        IO.Directory.CreateDirectory(P)
        Return P
    End Function

    ''' <summary>
    ''' Two accounts, a customer, a category and two products saved on their cards, and three
    ''' takeaway sales paid in cash (one, two and three teas: 15 in all), made on the screens the
    ''' way a user makes them; the till takes the cash box and warehouse of the user's constants.
    ''' </summary>
    Public Shared Sub Seed(ByVal C As Company)
        Card(Of FrmAAA1, FrmAAE1, FrmANA1, FrmANE1)(Company.Main.MenuA1, {"SCode", "SName"}, {"1101", "Cash box"}, {"1201", "Card sales"})
        Card(Of FrmAAA5, FrmAAE5, FrmANA5, FrmANE5)(Company.Main.MenuA5, {"SCode", "SName"}, {"B1", "Walk-in Ann"})
        Card(Of FrmCAA3, FrmCAE3, FrmDORLEZO3, FrmCNE3)(Company.Main.MenuC3, {"SName"}, {"Drinks"})
        Card(Of FrmBAA1, FrmBAE1, FrmBNA1, FrmBNE1)(Company.Main.MenuB1, {"SCode", "NameA", "NameE", "SGroup", "Serial1", "Sale01", "Sale02"},
                                                    {"P1", "Tea", "Tea", "Drinks", "101", "2.5", "2.5"}, {"P2", "Coffee", "Coffee", "Drinks", "102", "3", "3"})
        C.Query("UPDATE Constants SET Code3 = '1101', Name3 = 'Cash box', NumCode3 = (SELECT Number FROM ACC_A WHERE Code = '1101'), Stock = 'Main'")
        C.Open()
        For I = 1 To 3
            Dim Teas = I
            PosKit.OnScreen(False, Sub(F)
                                       For Q = 1 To Teas : PosKit.Scan(F, "101") : Next
                                       PosKit.Press(F, "CmdCash")
                                   End Sub)
            ' The sale warns that the tea's stock goes below zero.
            Ui.OnMessage()
            PosKit.OnDialog(Of FrmSEA2, FrmSEE2)(Sub(P) PosKit.Press(P, "CmdPrint"))
        Next
        PosKit.Leave(False)
        PosKit.Open(False)
    End Sub

    ''' <summary>
    ''' Opens the list of menu, presses New and saves a card for each of rows, its values typed
    ''' into the controls named in fields.
    ''' </summary>
    Public Shared Sub Card(Of LA As Form, LE As Form, KA As Form, KE As Form)(ByVal menu As ToolStripMenuItem, ByVal fields As String(), ByVal ParamArray rows()() As String)
        Cards.OnForm(Of LA, LE)(xLang, Sub(F) Cards.Click(F, "P05"))
        Cards.OnForm(Of KA, KE)(xLang, Sub(F)
                                           For Each R In rows
                                               For I = 0 To fields.Length - 1
                                                   Cards.SetText(F, fields(I), R(I))
                                               Next
                                               Cards.Click(F, "CmdSave")
                                               Cards.Click(F, "CmdNew")
                                           Next
                                           Cards.Click(F, "CmdExit")
                                       End Sub)
        Cards.OnForm(Of LA, LE)(xLang, Sub(F) Cards.Click(F, "P01"))
        Cards.Run(Sub() menu.PerformClick())
    End Sub

    Private Shared Function Rows(ByVal C As Company) As Dictionary(Of String, Long)
        Dim R As New Dictionary(Of String, Long)
        For Each T In CopiedTables
            R(T) = CLng(C.Scalar("SELECT COUNT(*) FROM " & T))
        Next
        Return R
    End Function

    Private Shared Function FileRows(ByVal path As String) As Dictionary(Of String, Long)
        Dim R As New Dictionary(Of String, Long)
        Using Con As New SQLiteConnection("Data Source=" & path & ";Version=3;")
            Con.Open()
            For Each T In CopiedTables
                Using K As New SQLiteCommand("SELECT COUNT(*) FROM [" & T & "]", Con)
                    R(T) = CLng(K.ExecuteScalar())
                End Using
            Next
        End Using
        Return R
    End Function

    Private Shared Function FileScalar(ByVal path As String, ByVal sql As String) As Object
        Using Con As New SQLiteConnection("Data Source=" & path & ";Version=3;")
            Con.Open()
            Using K As New SQLiteCommand(sql, Con)
                Return K.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal F As Form, ByVal name As String) As T
        Return CType(F.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Points the server settings (FrmCServer) at database name on the local MariaDB.</summary>
    Private Shared Sub ServerSettings(ByVal F As FrmCServer, ByVal name As String)
        F.Option6.Checked = True
        F.Option2.Checked = True
        F.ServerIPAddress.Text = "127.0.0.1"
        F.UserName.Text = "pos"
        F.UserPassword.Text = "pos"
        F.ServerName.Text = name
        F.CmdOk.PerformClick()
    End Sub

    ''' <summary>
    ''' The copy jobs paint FrmMain's progress bar, which keeps a back buffer while the main window
    ''' stays open for the whole run. Mono frees that buffer from the finalizer when the test domain
    ''' unloads, after the X display is gone, and the run then ends without its summary; so it is
    ''' freed here while the display is still up.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim Bar = Company.Main.Bar1.ProgressBar
        GetType(Control).GetMethod("DisposeBackBuffer", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Bar, Nothing)
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub RepairEmptiesTheReportAndTempFiles(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim Report = IO.Path.Combine(Folder("Report"), "Report.mdb")
            Dim Temp = IO.Path.Combine(Folder("Temp"), "Temp.mdb")
            Dim Stray = IO.Path.Combine(Folder("Temp"), "12345.tmp")
            Using Con As New SQLiteConnection("Data Source=" & Report & ";Version=3;")
                Con.Open()
                For Each S In {"INSERT INTO [ACC_A] ([Number]) VALUES (1)", "INSERT INTO [Stock_F] ([Number]) VALUES (1)", "INSERT INTO [Temp] ([Number]) VALUES (1)"}
                    Using K As New SQLiteCommand(S, Con) : K.ExecuteNonQuery() : End Using
                Next
            End Using
            Using Con As New SQLiteConnection("Data Source=" & Temp & ";Version=3;")
                Con.Open()
                ' A work table of a statement, listed in Temp the way Get_TableName lists it.
                For Each S In {"CREATE TABLE [987654] ([Code] nvarchar (20))", "INSERT INTO [Temp] ([Number]) VALUES (987654)", "INSERT INTO [Save] ([SName]) VALUES ('x')"}
                    Using K As New SQLiteCommand(S, Con) : K.ExecuteNonQuery() : End Using
                Next
            End Using
            IO.File.WriteAllText(Stray, "work")
            Ui.Messages.Clear()
            Ui.OnMessage(DialogResult.Yes)
            Ui.Run(Sub() Company.Main.MenuF4.PerformClick())
            Assert.Equal(1, Ui.Messages.Count)
            Assert.Equal(0L, CLng(FileScalar(Report, "SELECT (SELECT COUNT(*) FROM [ACC_A]) + (SELECT COUNT(*) FROM [Stock_F]) + (SELECT COUNT(*) FROM [Temp])")))
            Assert.Equal(0L, CLng(FileScalar(Temp, "SELECT (SELECT COUNT(*) FROM [Temp]) + (SELECT COUNT(*) FROM [Save]) + (SELECT COUNT(*) FROM sqlite_master WHERE name = '987654')")))
            Assert.False(IO.File.Exists(Stray))
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub BackupThenRestoreBringsTheBackedUpRowsBack(ByVal lang As Integer)
        Using C As New Company(lang)
            Seed(C)
            Dim Path = TempFile(".BAK")
            Ui.OnForm(Of FrmImp1)(Sub(F) F.CmdBackup.PerformClick())
            FileDialogs.Answer(Path)
            Ui.OnMessage()
            Ui.Run(Sub() Company.Main.MenuF5.PerformClick())
            Assert.Equal(0, FileDialogs.Left())
            Assert.True(IO.File.Exists(Path))
            Dim Before = Rows(C)

            C.Query("DELETE FROM ACC_A WHERE Code = '1201'")
            C.Query("UPDATE Stock_A SET NameE = 'Green tea' WHERE Code = 'P1'")
            C.Query("INSERT INTO ACC_Z (Ras, UserName) VALUES ('Terrace', 'admin')")

            Ui.Messages.Clear()
            Ui.OnForm(Of FrmImp1)(Sub(F) F.CmdRestore.PerformClick())
            FileDialogs.Answer(Path)
            Ui.OnMessage()
            Ui.Run(Sub() Company.Main.MenuF5.PerformClick())
            Assert.Equal(0, FileDialogs.Left())
            Assert.Equal(LMessage(10), Ui.Messages.Single())
            Assert.Equal(Before, Rows(C))
            Assert.Equal("Tea", C.Scalar("SELECT NameE FROM Stock_A WHERE Code = 'P1'"))
            Assert.Equal(0L, CLng(C.Scalar("SELECT COUNT(*) FROM ACC_Z WHERE Ras = 'Terrace'")))
            IO.File.Delete(Path)
        End Using
    End Sub

    <Fact>
    Public Sub RestoringAFileThatIsNoBackupFailsAndKeepsTheData()
        Using C As New Company(1)
            Seed(C)
            Dim Before = Rows(C)
            Dim Path = TempFile(".BAK")
            IO.File.WriteAllText(Path, "not a backup")
            Ui.Messages.Clear()
            Ui.OnForm(Of FrmImp1)(Sub(F) F.CmdRestore.PerformClick())
            FileDialogs.Answer(Path)
            Ui.OnMessage()
            Ui.OnMessage()
            Ui.Run(Sub() Company.Main.MenuF5.PerformClick())
            ' The MySQL branch reports the failure with the backup-failure text, then FrmImp1
            ' shows its usual closing message.
            Assert.StartsWith(LMessage(13), Ui.Messages(0))
            Assert.Equal(LMessage(10), Ui.Messages(1))
            Assert.Equal(Before, Rows(C))
            IO.File.Delete(Path)
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub SigningInWritesTheDailyBackupOnce(ByVal lang As Integer)
        Using C As New Company(lang)
            Seed(C)
            Dim Path = IO.Path.Combine(Folder("BackUp"), C.File & "_" & Format(Now, "ddMMyyyy") & ".BAK")
            Assert.False(IO.File.Exists(Path))
            C.Query("UPDATE Constants SET Check2 = 1 WHERE Number = 1")
            C.Open()
            Assert.True(IO.File.Exists(Path))
            Assert.Contains("INSERT INTO `stock_f`", IO.File.ReadAllText(Path))
            IO.File.AppendAllText(Path, "-- first" & vbLf)
            C.Open()
            Assert.EndsWith("-- first" & vbLf, IO.File.ReadAllText(Path))
            IO.File.Delete(Path)
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub CopyToAccessWritesEveryTableAndRow(ByVal lang As Integer)
        Using C As New Company(lang)
            Seed(C)
            Dim Path = TempFile(".MDB")
            FileDialogs.Answer(Path)
            Ui.OnMessage()
            Ui.Run(Sub() Company.Main.MenuF6.PerformClick())
            Assert.Equal(0, FileDialogs.Left())
            Assert.Equal(Rows(C), FileRows(Path))
            Assert.Equal(3.0, CDbl(FileScalar(Path, "SELECT [Sale01] FROM [Stock_A] WHERE [Code] = 'P2'")))
            Assert.Equal(15.0, CDbl(FileScalar(Path, "SELECT SUM([Total]) FROM [Stock_F]")))
            IO.File.Delete(Path)
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub CopyToSQLiteWritesEveryTableAndRow(ByVal lang As Integer)
        Using C As New Company(lang)
            Seed(C)
            Dim Path = TempFile(".DB")
            FileDialogs.Answer(Path)
            Ui.OnMessage()
            Ui.Run(Sub() Company.Main.MenuF8.PerformClick())
            Assert.Equal(0, FileDialogs.Left())
            Assert.Equal(Rows(C), FileRows(Path))
            Assert.Equal(3.0, CDbl(FileScalar(Path, "SELECT [Sale01] FROM [Stock_A] WHERE [Code] = 'P2'")))
            Assert.Equal(15.0, CDbl(FileScalar(Path, "SELECT SUM([Total]) FROM [Stock_F]")))
            IO.File.Delete(Path)
        End Using
    End Sub

    ''' <summary>
    ''' Opens Import (FrmImpA2/FrmImpE2), picks the source with pick, checks every group, syncs (or
    ''' not) over the days from three days ago to today and answers the confirmation and the
    ''' closing message.
    ''' </summary>
    Private Shared Sub Import(ByVal pick As Action(Of Form), Optional ByVal dialogs As Action = Nothing, Optional ByVal sync As Boolean = True)
        Folder("Export")
        Dim Act As Action(Of Form) = Sub(F)
                                         pick(F)
                                         Ctl(Of CheckBox)(F, "CheckBox1").Checked = True
                                         Ctl(Of CheckBox)(F, "CheckBox2").Checked = True
                                         Ctl(Of CheckBox)(F, "CheckBox3").Checked = True
                                         Ctl(Of CheckBox)(F, "Check2").Checked = sync
                                         Ctl(Of DateTimePicker)(F, "FDate").Value = Now.Date.AddDays(-3)
                                         Ctl(Of DateTimePicker)(F, "TDate").Value = Now.Date
                                         Ctl(Of Button)(F, "CmdOk").PerformClick()
                                     End Sub
        If xLang = 0 Then Ui.OnForm(Of FrmImpA2)(Act) Else Ui.OnForm(Of FrmImpE2)(Act)
        If dialogs IsNot Nothing Then dialogs()
        Ui.OnMessage(DialogResult.Yes)
        Ui.OnMessage()
        Ui.Run(Sub() Company.Main.MenuF7.PerformClick())
    End Sub

    ''' <summary>What an import of the seeded company into one holding an older P1 must leave.</summary>
    Private Shared Sub AssertMerged(ByVal B As Company)
        ' The cards arrive with their codes, names and prices, P1 over the local one.
        Assert.Equal(2L, CLng(B.Scalar("SELECT COUNT(*) FROM Stock_A")))
        Assert.Equal("Tea", B.Scalar("SELECT NameE FROM Stock_A WHERE Code = 'P1'"))
        Assert.Equal(3.0, CDbl(B.Scalar("SELECT Sale01 FROM Stock_A WHERE Code = 'P2'")))
        Assert.Equal("Cash box|Card sales", String.Join("|", B.Query("SELECT Name FROM ACC_A ORDER BY Code").Rows.Cast(Of DataRow)().Select(Function(R) R(0))))
        Assert.Equal("Walk-in Ann", B.Scalar("SELECT Name FROM ACC_B WHERE Code = 'B1'"))
        Assert.Equal("Drinks", B.Scalar("SELECT Name FROM Stock_W"))
        ' The takeaway sales come in as new invoices of the cash box with their totals and lines.
        Assert.Equal(3L, CLng(B.Scalar("SELECT COUNT(*) FROM Stock_F WHERE Code = '1101' AND Name = 'Cash box'")))
        Assert.Equal(15.0, CDbl(B.Scalar("SELECT SUM(Total) FROM Stock_F")))
        Assert.Equal(6.0, CDbl(B.Scalar("SELECT SUM(Qty) FROM Stock_G WHERE Code = 'P1'")))
        ' A copy of the imported sales is written to Export\.
        Assert.True(IO.File.Exists(IO.Path.Combine(Folder("Export"), B.File & Format(Now, "ddMMyyyy") & ".MDB")))
    End Sub

    ''' <summary>
    ''' Import from a copy made by Files > Copy to SQLite (.DB) or Copy to Access (.MDB), syncing or
    ''' (sync False) emptying the local tables first.
    ''' </summary>
    <Theory, InlineData(0, ".DB", True), InlineData(1, ".DB", True), InlineData(1, ".MDB", True), InlineData(0, ".MDB", False)>
    Public Sub ImportReadsACopiedFileAndMerges(ByVal lang As Integer, ByVal ext As String, ByVal sync As Boolean)
        Dim Path = TempFile(ext)
        Using A As New Company(lang)
            Seed(A)
            FileDialogs.Answer(Path)
            Ui.OnMessage()
            Ui.Run(Sub() If ext = ".DB" Then Company.Main.MenuF8.PerformClick() Else Company.Main.MenuF6.PerformClick())
            Using B As New Company(lang)
                B.Query("INSERT INTO Stock_A (Code, NameA, NameE, SP, LastDate) VALUES ('P1', 'Old tea', 'Old tea', 0, CURDATE())")
                ' Browse, file type "Microsoft Office Access Files (*.MDB)" or "Database SQLite Files (*.DB)".
                FileDialogs.Answer(Path, If(ext = ".DB", 3, 1))
                Import(Sub(F) Ctl(Of Button)(F, "CmdEdit").PerformClick(), sync:=sync)
                Assert.Equal(0, FileDialogs.Left())
                AssertMerged(B)
            End Using
        End Using
        IO.File.Delete(Path)
    End Sub

    ''' <summary>
    ''' An invoice of the source file with no payment date (FPay empty) comes in with its own
    ''' values, not as an empty invoice.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub ImportTakesAnInvoiceWithAnEmptyPaymentDate(ByVal lang As Integer)
        Dim Path = TempFile(".DB")
        Using A As New Company(lang)
            Seed(A)
            FileDialogs.Answer(Path)
            Ui.OnMessage()
            Ui.Run(Sub() Company.Main.MenuF8.PerformClick())
            FileScalar(Path, "UPDATE [Stock_F] SET [FPay] = NULL WHERE [Total] = 7.5")
            Using B As New Company(lang)
                FileDialogs.Answer(Path, 3)
                Import(Sub(F) Ctl(Of Button)(F, "CmdEdit").PerformClick())
                Assert.Equal(0, FileDialogs.Left())
                Assert.Equal(1L, CLng(B.Scalar("SELECT COUNT(*) FROM Stock_F WHERE Total = 7.5 AND Code = '1101' AND Name = 'Cash box'")))
                Assert.Equal(15.0, CDbl(B.Scalar("SELECT SUM(Total) FROM Stock_F")))
            End Using
        End Using
        IO.File.Delete(Path)
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ImportReadsTheServerDatabaseAndMerges(ByVal lang As Integer)
        Using A As New Company(lang)
            Seed(A)
            Using B As New Company(lang)
                B.Query("INSERT INTO Stock_A (Code, NameA, NameE, SP, LastDate) VALUES ('P1', 'Old tea', 'Old tea', 0, CURDATE())")
                Import(Sub(F) Ctl(Of Button)(F, "CmdServer").PerformClick(), Sub() Ui.OnForm(Of FrmCServer)(Sub(F) ServerSettings(F, A.File)))
                AssertMerged(B)
                ' The server's rows are marked as taken.
                Assert.Equal(0L, CLng(A.Scalar("SELECT COUNT(*) FROM Stock_F WHERE SP = 0")))
            End Using
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ExportWritesTheGroupsToTheServerAndToAnAccessFile(ByVal lang As Integer)
        Using S As New Company(lang, False)
            Using C As New Company(lang)
                Seed(C)
                ' Export to the server database.
                Dim Go As Action(Of Form) = Sub(F)
                                                Ctl(Of Button)(F, "CmdServer").PerformClick()
                                                Ctl(Of CheckBox)(F, "CheckBox1").Checked = True
                                                Ctl(Of CheckBox)(F, "CheckBox2").Checked = True
                                                Ctl(Of Button)(F, "CmdOk").PerformClick()
                                            End Sub
                If lang = 0 Then Ui.OnForm(Of FrmExpA1)(Go) Else Ui.OnForm(Of FrmExpE1)(Go)
                Ui.OnForm(Of FrmCServer)(Sub(F) ServerSettings(F, S.File))
                Ui.OnMessage(DialogResult.Yes)
                Ui.OnMessage()
                Ui.Run(Sub() Company.Main.MenuF9.PerformClick())
                Assert.Equal("Cash box|Card sales", String.Join("|", S.Query("SELECT Name FROM ACC_A ORDER BY Code").Rows.Cast(Of DataRow)().Select(Function(R) R(0))))
                Assert.Equal("Walk-in Ann", S.Scalar("SELECT Name FROM ACC_B WHERE Code = 'B1'"))
                Assert.Equal(3.0, CDbl(S.Scalar("SELECT Sale01 FROM Stock_A WHERE Code = 'P2'")))
                Assert.Equal(1L, CLng(S.Scalar("SELECT COUNT(*) FROM Stock_W WHERE Name = 'Drinks'")))
                Assert.Equal(0L, CLng(S.Scalar("SELECT COUNT(*) FROM Stock_F")))
                ' The local rows are marked as exported (option 8 off), and the database is open again.
                Assert.Equal(0L, CLng(C.Scalar("SELECT COUNT(*) FROM ACC_A WHERE Tools = 0")))
                Assert.Equal(C.File, MySQLConnection.Database, ignoreCase:=True)

                ' Save the chosen groups, POS sales too, to an Access file: only what has not gone
                ' out yet, so of the accounts only the one added since.
                Card(Of FrmAAA1, FrmAAE1, FrmANA1, FrmANE1)(Company.Main.MenuA1, {"SCode", "SName"}, {"1301", "Bank"})
                Dim Path = TempFile(".MDB")
                Dim Save As Action(Of Form) = Sub(F)
                                                  Ctl(Of CheckBox)(F, "CheckBox1").Checked = True
                                                  Ctl(Of CheckBox)(F, "CheckBox2").Checked = False
                                                  Ctl(Of CheckBox)(F, "CheckBox3").Checked = True
                                                  Ctl(Of Button)(F, "CmdSave").PerformClick()
                                              End Sub
                If lang = 0 Then Ui.OnForm(Of FrmExpA1)(Save) Else Ui.OnForm(Of FrmExpE1)(Save)
                FileDialogs.Answer(Path)
                Ui.OnMessage()
                Ui.Run(Sub() Company.Main.MenuF9.PerformClick())
                Assert.Equal(0, FileDialogs.Left())
                Assert.Equal("Bank", FileScalar(Path, "SELECT group_concat([Name]) FROM [ACC_A]"))
                Assert.Equal(0L, CLng(FileScalar(Path, "SELECT COUNT(*) FROM [ACC_B]")))
                Assert.Equal(0L, CLng(FileScalar(Path, "SELECT COUNT(*) FROM [Stock_A]")))
                Assert.Equal(15.0, CDbl(FileScalar(Path, "SELECT SUM([Total]) FROM [Stock_F]")))
                Assert.Equal(3L, CLng(FileScalar(Path, "SELECT COUNT(*) FROM [Stock_G]")))
                Assert.Equal(0L, CLng(C.Scalar("SELECT COUNT(*) FROM Stock_F WHERE SP = 0")))
                IO.File.Delete(Path)
            End Using
        End Using
    End Sub
End Class
