Imports POS

''' <summary>Point Of Sale > Eat in (issue 7): FrmSNE1 / FrmQUABELIX1 and their dialogs.</summary>
Public Class EatInTests
    ''' <summary>
    ''' P1: an order of a scanned and a touched item with a discount goes to the kitchen (a ticket
    ''' per section), is held, reopened from the open-orders list, paid in cash with change
    ''' (bill printed, stock moved) and shows in the paid-invoices list.
    ''' </summary>
    <Theory>
    <InlineData(1)>
    Public Sub OrderSentHeldReopenedPaidInCash(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            Dim L As List(Of String()) = Nothing
            Dim P0 = EatIn.Printed(C), P1 = 0
            Ui.OnForm(Of FrmSME3)(Sub(F) EatIn.Touch(F.Panel1, EatIn.Table(C, 1)))
            Ui.OnForm(Of FrmSNE1)(Sub(F)
                                      EatIn.Scan(F, EatIn.BurgerBarCode)
                                      EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                      EatIn.Click(F.Label20)
                                  End Sub)
            Ui.OnForm(Of FrmCalc)(Sub(F)
                                      F.Text1.Text = "2"
                                      F.CmdOk.PerformClick()
                                  End Sub)
            Ui.OnForm(Of FrmSNE1)(Sub(F)
                                      L = EatIn.Lines(F)
                                      F.CmdPrint2.PerformClick()
                                      P1 = EatIn.Printed(C)
                                      F.CmdDraftSave.PerformClick()
                                      F.CmdExit.PerformClick()
                                  End Sub)
            Ui.Run(Sub() Company.Main.MenuI1.PerformClick())
            Assert.Equal({"Burger|1|12.5|12.5", "Cola|1|3.25|3.25"}, L.Select(Function(x) String.Join("|", x)).ToArray())
            Dim F1 = C.Query("SELECT * FROM Stock_F")
            Assert.Equal(1, F1.Rows.Count)
            Assert.Equal("Draft", F1.Rows(0)("SSendE"))
            Assert.Equal(EatIn.Table(C, 1), F1.Rows(0)("Customer"))
            Assert.Equal(15.75, CDbl(F1.Rows(0)("Total")), 2)
            Assert.Equal(2.0, CDbl(F1.Rows(0)("SolH")), 2)
            Assert.Equal(13.75, CDbl(F1.Rows(0)("SolNet")), 2)
            Assert.Equal(2L, C.Scalar("SELECT COUNT(*) FROM Stock_G"))
            Assert.Equal(P0 + 2, P1)

            ' Reopened from the open-orders list on another table's screen, paid 20 in cash.
            Dim Reopened As List(Of String()) = Nothing, Paid As String = "", Change = ""
            Ui.OnForm(Of FrmSME3)(Sub(F) EatIn.Touch(F.Panel1, EatIn.Table(C, 2)))
            Ui.OnForm(Of FrmSNE1)(Sub(F) F.CmdDraftList.PerformClick())
            Ui.OnForm(Of FrmSME1)(Sub(F) F.Panel1.Controls.OfType(Of Button)().Single().PerformClick())
            Ui.OnForm(Of FrmSNE1)(Sub(F)
                                      Reopened = EatIn.Lines(F)
                                      F.CmdCash.PerformClick()
                                  End Sub)
            Ui.OnForm(Of FrmSEE2)(Sub(F)
                                      F.SolD.Text = "20"
                                      Change = F.Balance.Text
                                      F.CmdPrint.PerformClick()
                                  End Sub)
            Ui.Run(Sub() Company.Main.MenuI1.PerformClick())
            Assert.Equal(2, Reopened.Count)
            Assert.Equal("6.25", Change)
            Dim P2 = EatIn.Printed(C)
            F1 = C.Query("SELECT * FROM Stock_F")
            Assert.Equal(1, F1.Rows.Count)
            Assert.Equal("Posted", F1.Rows(0)("SSendE"))
            Assert.Equal("Cash", F1.Rows(0)("PayE"))
            Assert.Equal(13.75, CDbl(F1.Rows(0)("SolNet")), 2)
            Assert.Equal(13.75, CDbl(F1.Rows(0)("SolD")), 2)
            Dim A = C.Query("SELECT NumOut1, NumNow1, UNumOut1, UNumNow1 FROM Stock_A ORDER BY Code")
            Dim B = C.Query("SELECT NumOut1, NumNow1, UNumOut1, UNumNow1 FROM Stock_B ORDER BY Code")
            Assert.Equal("1 99 1 99|1 99 1 99", String.Join("|", A.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))))
            Assert.Equal("1 -1 1 -1|1 -1 1 -1", String.Join("|", B.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))))
            Assert.Equal(P1 + 1, P2)

            ' The paid invoice is in the paid-invoices list.
            Dim PaidList As String() = Nothing
            Ui.OnForm(Of FrmSME3)(Sub(F) EatIn.Touch(F.Panel1, EatIn.Table(C, 3)))
            Ui.OnForm(Of FrmSNE1)(Sub(F) F.CmdInvList.PerformClick())
            Ui.OnForm(Of FrmSME2)(Sub(F)
                                      ' Before 06:00 a sale belongs to the day before.
                                      F.FDate.Value = Today.AddDays(-1)
                                      PaidList = F.Panel1.Controls.OfType(Of Button)().Select(Function(x) x.Text).ToArray()
                                      F.Close()
                                  End Sub)
            Ui.OnForm(Of FrmSNE1)(Sub(F) F.CmdExit.PerformClick())
            Ui.Run(Sub() Company.Main.MenuI1.PerformClick())
            Assert.Equal(1, PaidList.Length)
            Assert.Contains("13.75", PaidList(0))
        End Using
    End Sub
End Class
