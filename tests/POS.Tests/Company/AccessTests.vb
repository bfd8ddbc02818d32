Imports POS

Partial Public Class DatabaseTests

    ''' <summary>
    ''' A company on the Access engine: Open Database's "Database Access" option, Create,
    ''' open and sign in; a takeaway sale saved on the screen prints its line on the bill and shows
    ''' in the detailed daily sales (the program writes its dates as dd/MM/yyyy text there).
    ''' </summary>
    <Fact>
    Public Sub AccessCompanyKeepsATakeawaySale()
        OnAccessCompany(Sub(File)
                            FilesTests.Card(Of FrmAAA1, FrmAAE1, FrmANA1, FrmANE1)(Company.Main.MenuA1, {"SCode", "SName"}, {"1101", "Cash box"})
                            Screen.OnForm(1, "FrmDORLEZO1", "FrmCNE1", Sub(K)
                                                                         K("Code3").Text = "1101" : K("Name3").Text = "Cash box"
                                                                         K("CmdSave").PerformClick() : K("CmdExit").PerformClick()
                                                                     End Sub)
                            Ui.Run(Sub() Company.Main.MenuC1.PerformClick())
                            FilesTests.Card(Of FrmCAA3, FrmCAE3, FrmDORLEZO3, FrmCNE3)(Company.Main.MenuC3, {"SName"}, {"Drinks"})
                            FilesTests.Card(Of FrmBAA1, FrmBAE1, FrmBNA1, FrmBNE1)(Company.Main.MenuB1, {"SCode", "NameA", "NameE", "SGroup", "Serial1", "Sale01", "Sale02"}, {"P1", File, File, "Drinks", "101", "2.5", "2.5"})
                            Dim Start = DateTime.Now
                            PosKit.OnScreen(False, Sub(F)
                                                       PosKit.Scan(F, "101")
                                                       PosKit.Press(F, "CmdCash")
                                                   End Sub)
                            ' The sale warns that the stock goes below zero.
                            Ui.OnMessage()
                            PosKit.OnDialog(Of FrmSEA2, FrmSEE2)(Sub(P) PosKit.Press(P, "CmdPrint"))
                            PosKit.Leave(False)
                            PosKit.Open(False)
                            ' The bill's line: product, quantity, price, amount.
                            Assert.Single(Pdfs.Since(Start, File & "12.502.50"))
                            Dim Seen = ""
                            Rpt.OnForm(Of FrmIAA31, FrmIAE31)(1, Sub(F)
                                                                   Seen = Rpt.Snap(F, "TCash", "TTotal")
                                                                   F.Close()
                                                               End Sub)
                            Ui.Run(Sub() Company.Main.ToolS31.PerformClick())
                            Assert.Equal("1|2.5|2.5", Seen)
                        End Sub)
    End Sub

    ''' <summary>
    ''' Backup &amp; Restore on the Access engine: an account saved after the backup is
    ''' gone once the backup is restored, and only the usual closing message shows.
    ''' </summary>
    <Fact>
    Public Sub AccessCompanyRestoresItsBackup()
        OnAccessCompany(Sub(File)
                            Dim Bak = IO.Path.Combine(IO.Path.GetTempPath(), File & ".BAK")
                            Dim Names = Function()
                                            Dim T As New DataTable
                                            Call New System.Data.SQLite.SQLiteDataAdapter("SELECT Name FROM ACC_A ORDER BY Number", "Data Source=" & IO.Path.Combine(Application.StartupPath, "Data", File & ".DAT")).Fill(T)
                                            Return String.Join("|", T.Rows.Cast(Of DataRow).Select(Function(R) R(0)))
                                        End Function
                            Ui.OnForm(Of FrmImp1)(Sub(F) F.CmdBackup.PerformClick())
                            FileDialogs.Answer(Bak)
                            Ui.OnMessage()
                            Ui.Run(Sub() Company.Main.MenuF5.PerformClick())
                            FilesTests.Card(Of FrmAAA1, FrmAAE1, FrmANA1, FrmANE1)(Company.Main.MenuA1, {"SCode", "SName"}, {"1101", "After Backup"})
                            Assert.Equal("After Backup", Names())
                            Ui.Messages.Clear()
                            Ui.OnForm(Of FrmImp1)(Sub(F) F.CmdRestore.PerformClick())
                            FileDialogs.Answer(Bak)
                            Ui.OnMessage()
                            Ui.Run(Sub() Company.Main.MenuF5.PerformClick())
                            Assert.Equal(LMessage(10), Ui.Messages.Single())
                            Assert.Equal("", Names())
                            IO.File.Delete(Bak)
                        End Sub)
    End Sub

    ''' <summary>
    ''' Creates a company on the Access engine through Open Database's "Database Access" option,
    ''' opens it and signs in as boss in English, runs act with its file name, then drops it.
    ''' </summary>
    Private Shared Sub OnAccessCompany(ByVal act As Action(Of String))
        Dim File = "T" & Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper()
        Dim Path = UCase(Application.StartupPath & "\Data\" & File & ".DAT")
        Company.SetLanguage(1)
        Dim Was = DatabaseType
        Try
            Ui.OnForm(Of FrmOpenE)(Sub(F)
                                       F.Option2.Checked = True
                                       F.CmdNew.PerformClick()
                                       PickAndOpen(F, Path)
                                   End Sub)
            OnNew(1, Sub(F) FillNew(F, "Access " & File, File, "boss"))
            Ui.OnMessage(DialogResult.Yes)
            OnPass(1, Sub(F) SignIn(F, "boss", "9"))
            Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
            Assert.Equal(Path, DataName)

            act(File)
        Finally
            AccessConnection.Close()
            DataName = ""
            DatabaseType = Was
            SetSetting("SType", Was)
            ' Backup & Restore read the server settings for the Access engine, which leaves none.
            Read_SrvrConnectionString()
            DeleteFilesRows(Path)
            IO.File.Delete(IO.Path.Combine(Application.StartupPath, "Data", File & ".DAT"))
        End Try
    End Sub
End Class
