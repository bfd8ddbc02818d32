Imports POS

''' <summary>Constants > Categories: the list FrmCAA3/FrmCAE3 and the card FrmDORLEZO3/FrmCNE3.</summary>
Public Class CategoryTests
    ''' <summary>
    ''' Runs Constants &gt; Categories end to end in the language lang picks. The handlers for the
    ''' list, the card and the message boxes are queued first and meet those forms in turn once the
    ''' menu click at the end opens the list. Categories are saved through the card, one is renamed
    ''' and two are deleted, and the grid's names column is captured on each visit to the list.
    ''' Afterwards the three refusal messages and the rows left in Stock_W are checked.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub CategoriesAreSavedListedEditedAndDeletedButNotOneInUse(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim Listed As List(Of String) = Nothing, Edited As List(Of String) = Nothing, Left As List(Of String) = Nothing
            ' P05 on the list opens an empty card for a new category.
            Screen.OnForm(lang, "FrmCAA3", "FrmCAE3", Sub(L) L("P05").PerformClick())
            Screen.OnForm(lang, "FrmDORLEZO3", "FrmCNE3",
                          Sub(K)
                              K("SName").Text = "Drinks"
                              K("CmdSave").PerformClick()
                              K("CmdNew").PerformClick()
                              K("SName").Text = "Food"
                              K("CmdSave").PerformClick()
                              K("CmdNew").PerformClick()
                              ' A name of one space is refused with the first message, which the
                              ' OnMessage after this handler answers. Nothing is saved, so Listed
                              ' holds only two names.
                              K("SName").Text = " "
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Ui.OnMessage()
            Screen.OnForm(lang, "FrmCAA3", "FrmCAE3",
                          Sub(L)
                              Listed = Screen.Column(L("DG"), 2)
                              ' Pick takes a grid row index, so the position of Drinks in column 2
                              ' is looked up rather than assumed.
                              Screen.Pick(L("DG"), Listed.IndexOf("Drinks"))
                              L("P04").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmDORLEZO3", "FrmCNE3",
                          Sub(K)
                              ' The name of another category is refused.
                              K("SName").Text = "Food"
                              K("CmdSave").PerformClick()
                              ' After the refusal the card is still on Drinks, so saving Drinks2
                              ' renames it rather than adding a row, as Edited shows.
                              K("SName").Text = "Drinks2"
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Ui.OnMessage()
            Screen.OnForm(lang, "FrmCAA3", "FrmCAE3",
                          Sub(L)
                              Edited = Screen.Column(L("DG"), 2)
                              ' A product of category Food, as the product card's category list keeps it.
                              C.Query("INSERT INTO Stock_A (Code, NameA, NameE, Gather, DefType, SP, GCode, SGroup) " &
                                      "SELECT '1', 'Tea', 'Tea', 0, 0, 0, Code, Name FROM Stock_W WHERE Name = 'Food'")
                              ' Drinks2 has no product, so its delete goes through. Food is looked
                              ' up again because the grid has changed, and its delete is refused
                              ' with the third message because of the Stock_A row inserted above.
                              Screen.Pick(L("DG"), Edited.IndexOf("Drinks2"))
                              L("P03").PerformClick()
                              Screen.Pick(L("DG"), Screen.Column(L("DG"), 2).IndexOf("Food"))
                              L("P03").PerformClick()
                              Left = Screen.Column(L("DG"), 2)
                              L("P01").PerformClick()
                          End Sub)
            Ui.OnMessage()
            ' Clearing after the handlers are queued but before the run leaves Messages holding
            ' only this run's three refusals, in order: blank name, duplicate name, category in
            ' use.
            Ui.Messages.Clear()
            Ui.Run(Sub() Company.Main.MenuC3.PerformClick())

            Assert.Equal({"Drinks", "Food"}, Listed)
            Assert.Equal({"Drinks2", "Food"}, Edited)
            Assert.Equal({"Food"}, Left)
            Assert.Contains(If(lang = 0, "إسم المجموعة", "Type the category name"), Ui.Messages(0))
            Assert.Contains(If(lang = 0, "موجود مسبقاً", "already exists"), Ui.Messages(1))
            Assert.Contains(If(lang = 0, "لا تستطيع حذف المجموعة", "You can't delete category"), Ui.Messages(2))
            ' Drinks was saved first with Code 1 and Food second with Code 2. Deleting Drinks
            ' leaves Food's code at 2.
            Assert.Equal("2|Food", String.Join("|", C.Query("SELECT Code, Name FROM Stock_W").Rows(0).ItemArray))
            Assert.Equal(1L, C.Scalar("SELECT COUNT(*) FROM Stock_W"))
        End Using
    End Sub
End Class
