Imports POS

''' <summary>
''' The cards of categories, sections and currencies carry a rename to the products and settings
''' that name them, and refuse a second category or currency of the same name.
''' </summary>
Public Class RenameTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub RenamesReachTheProductsAndSettingsAndDuplicatesAreRefused(ByVal lang As Integer)
        ' Tea is written straight into Stock_A naming category Drinks, section Kitchen and
        ' currency Euro, and Constants names Drinks too. Each rename below therefore has rows to
        ' reach.
        Using C As New Company(lang)
            C.Query("INSERT INTO Stock_A (Code, NameA, NameE, Gather, DefType, SP, GCode, SGroup, Mensure, Money) " &
                    "VALUES ('1', 'Tea', 'Tea', 0, 0, 0, '1', 'Drinks', 'Kitchen', 'Euro')")
            C.Query("UPDATE Constants SET SGroup = 'Drinks'")

            Screen.OnForm(lang, "FrmCAA3", "FrmCAE3", Sub(L) L("P05").PerformClick())
            Screen.OnForm(lang, "FrmDORLEZO3", "FrmCNE3",
                          Sub(K)
                              ' Drinks is saved, then the same card is renamed to Beverages.
                              ' CmdNew then tries a second Beverages, which must be refused with
                              ' the message checked below.
                              K("SName").Text = "Drinks"
                              K("CmdSave").PerformClick()
                              K("SName").Text = "Beverages"
                              K("CmdSave").PerformClick()
                              K("CmdNew").PerformClick()
                              K("SName").Text = "Beverages"
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            ' The refused duplicate raises one message box, answered here in queue order.
            Ui.OnMessage()
            Screen.OnForm(lang, "FrmCAA3", "FrmCAE3", Sub(L) L("P01").PerformClick())
            ' Cleared just before the run, so Messages(0) is the refusal and not an earlier
            ' message.
            Ui.Messages.Clear()
            Ui.Run(Sub() Company.Main.MenuC3.PerformClick())
            Assert.Contains(If(lang = 0, "موجود مسبقاً", "already exists"), Ui.Messages(0))
            ' A single category row shows that the rename changed the saved row instead of adding
            ' one, and that the duplicate was not stored.
            Assert.Equal(1L, C.Scalar("SELECT COUNT(*) FROM Stock_W"))

            ' Sections get only a rename here: Kitchen is saved, then the same card becomes Grill.
            Screen.OnForm(lang, "FrmCAA7", "FrmCAE7", Sub(L) L("P04").PerformClick())
            Screen.OnForm(lang, "FrmDORLEZO7", "FrmCNE7",
                          Sub(K)
                              K("Ras").Text = "Kitchen"
                              K("CmdSave").PerformClick()
                              K("Ras").Text = "Grill"
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmCAA7", "FrmCAE7", Sub(L) L("P01").PerformClick())
            Ui.Run(Sub() Company.Main.MenuC7.PerformClick())

            Screen.OnForm(lang, "FrmCAA4", "FrmCAE4", Sub(L) L("P04").PerformClick())
            Screen.OnForm(lang, "FrmDORLEZO4", "FrmCNE4",
                          Sub(K)
                              ' Currency Euro is saved with RMoney E, renamed to Euro2, and a
                              ' second Euro2 is then refused just like the category.
                              K("Money").Text = "Euro" : K("RMoney").Text = "E"
                              K("CmdSave").PerformClick()
                              K("Money").Text = "Euro2"
                              K("CmdSave").PerformClick()
                              K("CmdNew").PerformClick()
                              K("Money").Text = "Euro2"
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Ui.OnMessage()
            Screen.OnForm(lang, "FrmCAA4", "FrmCAE4", Sub(L) L("P01").PerformClick())
            Ui.Messages.Clear()
            Ui.Run(Sub() Company.Main.MenuC4.PerformClick())
            Assert.Contains(If(lang = 0, "موجودة مسبقاً", "already exists"), Ui.Messages(0))
            ' The count stays at 2 after the refused Euro2, so the duplicate added no row.
            Assert.Equal(2L, C.Scalar("SELECT COUNT(*) FROM ACC_Y"))

            ' Tea's row ends with all three new names, and Constants.SGroup follows the category
            ' rename as well.
            Assert.Equal("Beverages|Grill|Euro2", String.Join("|", C.Query("SELECT SGroup, Mensure, Money FROM Stock_A").Rows(0).ItemArray))
            Assert.Equal("Beverages", C.Scalar("SELECT SGroup FROM Constants"))
        End Using
    End Sub
End Class
