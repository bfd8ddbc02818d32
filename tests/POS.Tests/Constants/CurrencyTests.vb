Imports POS

''' <summary>Constants > Currencies: the list FrmCAA4/FrmCAE4 and the card FrmDORLEZO4/FrmCNE4.</summary>
Public Class CurrencyTests
    ''' <summary>
    ''' Runs Constants &gt; Currencies in the language lang picks. Two currencies are added through
    ''' the card, one is renamed, one is deleted, and the company's first currency is refused
    ''' deletion. The list's names, the single message and ACC_Y's rows are then checked.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub CurrenciesAreSavedListedEditedAndDeletedButNotTheFirst(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim Listed As List(Of String) = Nothing, Edited As List(Of String) = Nothing, Left As List(Of String) = Nothing
            Screen.OnForm(lang, "FrmCAA4", "FrmCAE4", Sub(L) L("P04").PerformClick())
            Screen.OnForm(lang, "FrmDORLEZO4", "FrmCNE4",
                          Sub(K)
                              ' Money, RMoney and SolM are filled together; the final query reads
                              ' all three back from the row numbered 2.
                              K("Money").Text = "Euro" : K("RMoney").Text = "EUR" : K("SolM").Text = "1.5"
                              K("CmdSave").PerformClick()
                              K("CmdNew").PerformClick()
                              K("Money").Text = "Pound" : K("RMoney").Text = "GBP" : K("SolM").Text = "2"
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmCAA4", "FrmCAE4",
                          Sub(L)
                              Listed = Screen.Column(L("DG"), 1)
                              Screen.Pick(L("DG"), Listed.IndexOf("Euro"))
                              ' P03 opens the card on the picked row for editing, whereas P04
                              ' opened it blank.
                              L("P03").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmDORLEZO4", "FrmCNE4",
                          Sub(K)
                              ' Only Money changes; RMoney and SolM must survive the save, which
                              ' the ACC_Y assert checks as Euro2|EUR|1.5.
                              K("Money").Text = "Euro2"
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmCAA4", "FrmCAE4",
                          Sub(L)
                              Edited = Screen.Column(L("DG"), 1)
                              Screen.Pick(L("DG"), Edited.IndexOf("Pound"))
                              L("P02").PerformClick()
                              ' Row 0 is the currency the company starts with, named according to
                              ' lang, and its delete is the one that is refused.
                              Screen.Pick(L("DG"), 0)
                              L("P02").PerformClick()
                              Left = Screen.Column(L("DG"), 1)
                              L("P01").PerformClick()
                          End Sub)
            ' Cleared before the run, so Messages(0) is that refusal, the only message box
            ' answered here.
            Ui.Messages.Clear()
            Ui.OnMessage()
            Ui.Run(Sub() Company.Main.MenuC4.PerformClick())

            Dim First = If(lang = 0, "دولار", "Dollar")
            Assert.Equal({First, "Euro", "Pound"}, Listed)
            Assert.Equal({First, "Euro2", "Pound"}, Edited)
            Assert.Equal({First, "Euro2"}, Left)
            Assert.Contains(If(lang = 0, "لا تستطيع حذف هذه العملة", "You can't delete this currency"), Ui.Messages(0))
            Assert.Equal("Euro2|EUR|1.5", String.Join("|", C.Query("SELECT Money, RMoney, SolM FROM ACC_Y WHERE Number = 2").Rows(0).ItemArray))
            ' A count of 2 means Pound's row is gone while the first currency and Euro2 remain.
            Assert.Equal(2L, C.Scalar("SELECT COUNT(*) FROM ACC_Y"))
        End Using
    End Sub
End Class
