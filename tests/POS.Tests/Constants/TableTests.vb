Imports POS

''' <summary>Constants > Tables: the list FrmCAA5/FrmCAE5 and the card FrmDORLEZO5/FrmCNE5.</summary>
Public Class TableTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub TablesAreSavedOneByOneAndInBulkListedEditedAndDeleted(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim Listed As List(Of String) = Nothing, Edited As List(Of String) = Nothing, Left As List(Of String) = Nothing
            Screen.OnForm(lang, "FrmCAA5", "FrmCAE5", Sub(L) L("P04").PerformClick())
            Screen.OnForm(lang, "FrmDORLEZO5", "FrmCNE5",
                          Sub(K)
                              ' Note 4 stays with T1 through the rename and is checked at the end
                              ' on the first row.
                              K("UserName").Text = "T1" : K("Note").Text = "4"
                              K("CmdSave").PerformClick()
                              K("CmdNew").PerformClick()
                              K("UserName").Text = "T2" : K("Note").Text = "2"
                              K("CmdSave").PerformClick()
                              K("CmdNew").PerformClick()
                              ' An empty name must not be saved; it raises the message checked as
                              ' Messages(0).
                              K("UserName").Text = ""
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Ui.OnMessage()
            Screen.OnForm(lang, "FrmCAA5", "FrmCAE5",
                          Sub(L)
                              Listed = Screen.Column(L("DG"), 1)
                              ' P03 opens T1's card, which is then renamed Window 1.
                              Screen.Pick(L("DG"), Listed.IndexOf("T1"))
                              L("P03").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmDORLEZO5", "FrmCNE5",
                          Sub(K)
                              K("UserName").Text = "Window 1"
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmCAA5", "FrmCAE5",
                          Sub(L)
                              Edited = Screen.Column(L("DG"), 1)
                              ' P06 is the bulk add. Its three InputBox questions (how many, name,
                              ' first number) are answered by the OnInput steps queued below, in
                              ' that order.
                              L("P06").PerformClick()
                              ' T2's index is looked up after P06, since the bulk add changed the
                              ' rows.
                              Screen.Pick(L("DG"), Screen.Column(L("DG"), 1).IndexOf("T2"))
                              L("P02").PerformClick()
                              Left = Screen.Column(L("DG"), 1)
                              L("P01").PerformClick()
                          End Sub)
            ' Three tables named Garden, numbered from 5.
            Screen.OnInput("3")
            Screen.OnInput("Garden")
            Screen.OnInput("5")
            ' Cleared so that Messages(0) is the empty-name message from this run.
            Ui.Messages.Clear()
            Ui.Run(Sub() Company.Main.MenuC5.PerformClick())

            Assert.Equal({"T1", "T2"}, Listed)
            Assert.Equal({"Window 1", "T2"}, Edited)
            ' Three tables from 5 give the name joined to 5, 6 and 7 with no space. T2 is gone
            ' because of the delete.
            Assert.Equal({"Window 1", "Garden5", "Garden6", "Garden7"}, Left)
            Assert.Contains(If(lang = 0, "أدخل الطاولة", "Type the table"), Ui.Messages(0))
            ' ORDER BY Number puts the first-saved table first; it kept Note 4 under its new name.
            Assert.Equal("Window 1|4", String.Join("|", C.Query("SELECT UserName, Note FROM ACC_X ORDER BY Number").Rows(0).ItemArray))
            ' Four rows remain: Window 1 and the three Garden tables.
            Assert.Equal(4L, C.Scalar("SELECT COUNT(*) FROM ACC_X"))
        End Using
    End Sub
End Class
