Imports POS

''' <summary>Constants > Sections: the list FrmCAA7/FrmCAE7 and the card FrmDORLEZO7/FrmCNE7.</summary>
Public Class SectionTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub SectionsAreSavedWithTheirPrinterListedEditedAndDeletedButNotOneInUse(ByVal lang As Integer)
        Using C As New Company(lang)
            ' Filled inside the steps and checked only after the run, because the steps execute
            ' during the menu click.
            Dim Listed As List(Of String) = Nothing, Edited As List(Of String) = Nothing, Left As List(Of String) = Nothing
            Dim Printers As List(Of String) = Nothing
            Screen.OnForm(lang, "FrmCAA7", "FrmCAE7", Sub(L) L("P04").PerformClick())
            Screen.OnForm(lang, "FrmDORLEZO7", "FrmCNE7",
                          Sub(K)
                              ' Two sections share printer PDF. The third is saved with an empty
                              ' Ras, which gives the message checked first at the end.
                              K("Ras").Text = "Kitchen" : K("UserName").Text = "PDF"
                              K("CmdSave").PerformClick()
                              K("CmdNew").PerformClick()
                              K("Ras").Text = "Bar" : K("UserName").Text = "PDF"
                              K("CmdSave").PerformClick()
                              K("CmdNew").PerformClick()
                              K("Ras").Text = ""
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            ' Answers that one empty-name message.
            Ui.OnMessage()
            Screen.OnForm(lang, "FrmCAA7", "FrmCAE7",
                          Sub(L)
                              ' Column 1 holds the section names and column 2 their printers. Bar
                              ' is expected before Kitchen even though Kitchen was saved first.
                              Listed = Screen.Column(L("DG"), 1)
                              Printers = Screen.Column(L("DG"), 2)
                              ' Rows are picked by name, never by a fixed index, because the
                              ' list's order decides where Bar sits.
                              Screen.Pick(L("DG"), Listed.IndexOf("Bar"))
                              L("P03").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmDORLEZO7", "FrmCNE7",
                          Sub(K)
                              ' P03 opened Bar's card, so this save renames Bar to Grill.
                              K("Ras").Text = "Grill"
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmCAA7", "FrmCAE7",
                          Sub(L)
                              Edited = Screen.Column(L("DG"), 1)
                              ' A product made in section Kitchen, as the product card keeps it.
                              C.Query("INSERT INTO Stock_A (Code, NameA, NameE, Gather, DefType, SP, Mensure) VALUES ('1', 'Tea', 'Tea', 0, 0, 0, 'Kitchen')")
                              ' Grill is named by no product and is deleted. Kitchen is Tea's
                              ' Mensure, so its delete is refused and it stays.
                              Screen.Pick(L("DG"), Edited.IndexOf("Grill"))
                              L("P02").PerformClick()
                              ' The index is looked up again after the first delete, because the
                              ' rows have shifted.
                              Screen.Pick(L("DG"), Screen.Column(L("DG"), 1).IndexOf("Kitchen"))
                              L("P02").PerformClick()
                              Left = Screen.Column(L("DG"), 1)
                              L("P01").PerformClick()
                          End Sub)
            ' Answers the refused delete of Kitchen, the second message.
            Ui.OnMessage()
            Ui.Messages.Clear()
            Ui.Run(Sub() Company.Main.MenuC7.PerformClick())

            Assert.Equal({"Bar", "Kitchen"}, Listed)
            Assert.Equal({"PDF", "PDF"}, Printers)
            Assert.Equal({"Grill", "Kitchen"}, Edited)
            Assert.Equal({"Kitchen"}, Left)
            Assert.Contains(If(lang = 0, "إسم القسم", "Type the section name"), Ui.Messages(0))
            Assert.Contains(If(lang = 0, "لا تستطيع حذف القسم", "You can't delete section"), Ui.Messages(1))
            ' ACC_Z ends with only Kitchen on PDF: the empty section was never saved, and Grill
            ' (once Bar) was deleted.
            Assert.Equal("Kitchen|PDF", String.Join("|", C.Query("SELECT Ras, UserName FROM ACC_Z").Rows(0).ItemArray))
            Assert.Equal(1L, C.Scalar("SELECT COUNT(*) FROM ACC_Z"))
        End Using
    End Sub
End Class
