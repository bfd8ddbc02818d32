Imports POS

''' <summary>
''' Point Of Sale > Takeaway (FrmSNE2/FrmQUABELIX2) and Delivery (FrmSNE3/FrmQUABELIX3), and
''' the inner jobs of those screens. Each theory runs on the four screens: language 1
''' English, 0 Arabic; delivery False takeaway, True delivery.
''' </summary>
Public Class TakeawayTests
    ' The order's net: burger and cola at the takeaway (10 + 3) or delivery (11 + 3.5) price, less
    ' a discount of 2, plus the delivery fee.
    Private Shared Function Net(ByVal delivery As Boolean) As Double
        ' Takeaway prices burger 10 and cola 3, so 10 + 3 - 2 = 11; delivery prices them 11 and
        ' 3.5, so 11 + 3.5 - 2 + 4 = 16.5.
        Return If(delivery, 11 + 3.5 - 2 + PosKit.Fee, 10 + 3 - 2)
    End Function

    ''' <summary>
    ''' The delivery fee that the delivery screens add to every order (4), and 0 on takeaway.
    ''' </summary>
    Private Shared Function Fee(ByVal delivery As Boolean) As Double
        Return If(delivery, PosKit.Fee, 0)
    End Function

    ''' <summary>
    ''' TwoItems and the step after it are only queued; PosKit.Open then runs them in order on the
    ''' screen it opens, so every capture is read only after Open returns.
    ''' </summary>
    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub AddsItemsByBarcodeAndTouchMenu(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Lines As List(Of String) = Nothing, Extra As String = ""
            PosKit.TwoItems(delivery)
            PosKit.OnScreen(delivery, Sub(F)
                                          Lines = PosKit.Lines(F)
                                          Extra = PosKit.Text(F, "SolOther")
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            ' Each line reads as "code xqty @price =total"; burger is code 11 and cola 21, and the
            ' delivery screens charge the higher price for each.
            Dim Price = If(delivery, {"11", "3.5"}, {"10", "3"})
            Assert.Equal({"11 x1 @" & Price(0) & " =" & Price(0), "21 x1 @" & Price(1) & " =" & Price(1)}, Lines)
            ' Val reads the leading number of the box text, so the fee box is expected to show 4
            ' on delivery and 0 on takeaway.
            Assert.Equal(Fee(delivery), Val(Extra))
        End Using
    End Sub

    ''' <summary>
    ''' 999999 matches no product's barcode, so the grid stays empty and the barcode box is still
    ''' cleared for the next scan.
    ''' </summary>
    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub UnknownBarcodeAddsNothing(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Lines As List(Of String) = Nothing, Box As String = Nothing
            PosKit.OnScreen(delivery, Sub(F)
                                          PosKit.Scan(F, "999999")
                                          Lines = PosKit.Lines(F)
                                          Box = PosKit.Text(F, "BBarCode")
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            Assert.Empty(Lines)
            Assert.Equal("", Box)
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub DiscountedOrderGoesToTheKitchenOneTicketPerSection(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            ' Since only keeps pages written from a second before Start, so pages printed by other
            ' tests are ignored.
            Dim Start = DateTime.Now
            PosKit.TwoItems(delivery)
            PosKit.Discount(delivery, "2")
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdPrint2"))
            PosKit.Leave(delivery)
            PosKit.Open(delivery)
            ' Waits up to 30 seconds for two pages carrying this company's file name, one for each
            ' kitchen section.
            Dim Tickets = Pdfs.Since(Start, C.File, 2)
            Assert.Equal(2, Tickets.Count)
            ' Section names come out wrapped in asterisks; the burger belongs to the Kitchen
            ' section and the cola to the Bar section, so each ticket must hold only its own item.
            Assert.Single(Tickets, Function(t) t.Contains("*Kitchen" & C.File & "*") And t.Contains(PosKit.Burger) And Not t.Contains(PosKit.Cola))
            Assert.Single(Tickets, Function(t) t.Contains("*Bar" & C.File & "*") And t.Contains(PosKit.Cola) And Not t.Contains(PosKit.Burger))
            ' The sent order is kept as a draft with its discount; its lines are marked printed.
            Dim H = C.Query("SELECT SSendE, SolH, SolNet FROM Stock_F").Rows(0)
            Assert.Equal("Draft", H("SSendE"))
            ' The typed discount of 2 is stored on the held order, and SolNet equals Net, for
            ' example 11 on takeaway.
            Assert.Equal(2.0, CDbl(H("SolH")))
            Assert.Equal(Net(delivery), CDbl(H("SolNet")))
            ' Both lines carry Serial 'P' once their tickets have been sent.
            Assert.Equal(2L, CLng(C.Scalar("SELECT Count(*) FROM Stock_G WHERE Serial = 'P'")))
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub HeldOrderReopensFromTheOpenOrdersList(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            ' Listed and the other captures are written by queued steps, so they hold their values
            ' only after Open returns.
            Dim Cleared As List(Of String) = Nothing, Listed As Integer, Lines As List(Of String) = Nothing, Disc As String = ""
            PosKit.TwoItems(delivery)
            PosKit.Discount(delivery, "2")
            ' Holding the order and then pressing New must empty the grid before the open-orders
            ' list is opened from the same screen.
            PosKit.OnScreen(delivery, Sub(F)
                                          PosKit.Press(F, "CmdDraftSave")
                                          PosKit.Press(F, "CmdNew")
                                          Cleared = PosKit.Lines(F)
                                          PosKit.Press(F, "CmdDraftList")
                                      End Sub)
            ' The list shows one button per held order; clicking the only one reloads that order
            ' back onto the screen, which the next queued step then reads.
            PosKit.OnDialog(Of FrmSMA1, FrmSME1)(Sub(L)
                                                    Listed = PosKit.Orders(L).Count
                                                    PosKit.Orders(L)(0).PerformClick()
                                                End Sub)
            PosKit.OnScreen(delivery, Sub(F)
                                          Lines = PosKit.Lines(F)
                                          Disc = PosKit.Text(F, "SolH")
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            Assert.Empty(Cleared)
            Assert.Equal(1, Listed)
            Assert.Equal(2, Lines.Count)
            Assert.Equal(2.0, Val(Disc))
            ' Reopening the order does not post it: the header is still a draft.
            Assert.Equal("Draft", C.Scalar("SELECT SSendE FROM Stock_F"))
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub PaysInCashWithChange(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Start = DateTime.Now, Change As String = "", After As List(Of String) = Nothing
            PosKit.TwoItems(delivery)
            PosKit.Discount(delivery, "2")
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdCash"))
            ' With 20 tendered, the change is 20 - 11 = 9 on takeaway and 20 - 16.5 = 3.5 on
            ' delivery.
            PosKit.OnDialog(Of FrmSEA2, FrmSEE2)(Sub(P)
                                                    PosKit.Ctl(Of TextBox)(P, "SolD").Text = "20"
                                                    Change = PosKit.Text(P, "Balance")
                                                    PosKit.Press(P, "CmdPrint")
                                                End Sub)
            PosKit.OnScreen(delivery, Sub(F)
                                          After = PosKit.Lines(F)
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            Assert.Equal(20 - Net(delivery), Val(Change))
            ' A paid order leaves an empty grid, ready for the next order.
            Assert.Empty(After)
            Dim H = C.Query("SELECT * FROM Stock_F").Rows(0)
            Assert.Equal({"Posted", "Cash", If(delivery, "10", "9")}, {H("SSendE"), H("PayE"), CStr(H("CodeInv"))})
            ' Total is the line sum before discount and fee, 13 on takeaway and 14.5 on delivery;
            ' SolD, the cash received, and SolPay, the amount paid, are both recorded as the net,
            ' not the 20 tendered.
            Assert.Equal({Net(delivery) + 2 - Fee(delivery), 2, Fee(delivery), Net(delivery), Net(delivery), Net(delivery)},
                         {CDbl(H("Total")), CDbl(H("SolH")), CDbl(H("SolOther")), CDbl(H("SolNet")), CDbl(H("SolD")), CDbl(H("SolPay"))})
            Assert.Equal(Net(delivery) + 2 - Fee(delivery), CDbl(C.Scalar("SELECT Sum(Total) FROM Stock_G")))
            Assert.Equal(2L, CLng(C.Scalar("SELECT Count(*) FROM Stock_G")))
            ' One of each product went out of the stock of 50.
            Assert.Equal(4L, CLng(C.Scalar("SELECT (SELECT Count(*) FROM Stock_A WHERE NumNow1 = 49 And NumOut1 = 1) + (SELECT Count(*) FROM Stock_B WHERE NumNow1 = 49 And NumOut1 = 1)")))
            Dim Bill = Pdfs.Since(Start, C.File)
            Assert.Single(Bill)
            Assert.Contains(PosKit.Burger, Bill(0))
            Assert.Contains(PosKit.Cola, Bill(0))
            ' The printed bill shows the change, for example "9" or "3.5", and since spaces are
            ' removed the plain text can be matched.
            Assert.Contains(CStr(20 - Net(delivery)), Bill(0))
        End Using
    End Sub

    ''' <summary>
    ''' Keys the screens pass on with SendKeys, which reach the focused control only through the
    ''' X input focus that the window manager of tests/run gives: a quantity typed straight onto
    ''' the cola line's Qty cell, and the tendered amount on the keypad of the cash dialog.
    ''' </summary>
    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub TypesTheQuantityAndTheAmountTendered(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Lines As List(Of String) = Nothing, Change As String = ""
            PosKit.TwoItems(delivery)
            PosKit.OnScreen(delivery, Sub(F)
                                          Dim DG = PosKit.Ctl(Of DataGridView)(F, "DG1")
                                          F.Activate()
                                          DG.Focus()
                                          ' Column 8 of row 1 is the cola line's quantity cell;
                                          ' the form is activated and the grid focused so that the
                                          ' keys the screen sends on reach that cell.
                                          DG.CurrentCell = DG.Item(8, 1)
                                          PosKit.Press(DG, "2"c)
                                          ' Pumping messages lets the screen's SendKeys keystrokes
                                          ' arrive before the Enter below.
                                          Ui.Pump()
                                          PosKit.Press(PosKit.Ctl(Of TextBox)(F, "Text1"), Keys.Enter)
                                          Lines = PosKit.Lines(F)
                                          PosKit.Press(F, "CmdCash")
                                      End Sub)
            PosKit.OnDialog(Of FrmSEA2, FrmSEE2)(Sub(P)
                                                    P.Activate()
                                                    PosKit.Ctl(Of TextBox)(P, "SolD").Focus()
                                                    ' Clicks the keypad's "2" and then its "0" buttons,
                                                    ' with a pump after each so the keys land in the
                                                    ' focused SolD box as 20.
                                                    For Each K In "20"
                                                        P.Controls.OfType(Of Button)().First(Function(b) b.Text = K).PerformClick()
                                                        Ui.Pump()
                                                    Next
                                                    Change = PosKit.Text(P, "Balance")
                                                    ' The dialog is left without paying; the queued
                                                    ' Leave then closes the screen.
                                                    PosKit.Press(P, "CmdExit")
                                                End Sub)
            PosKit.Leave(delivery)
            PosKit.Open(delivery)
            Dim Price = If(delivery, {"11", "3.5"}, {"10", "3"})
            Assert.Equal({"11 x1 @" & Price(0) & " =" & Price(0), "21 x2 @" & Price(1) & " =" & 2 * Price(1)}, Lines)
            ' No discount here: takeaway 20 - 10 - 6 - 0 = 4, delivery 20 - 11 - 7 - 4 = -2.
            Assert.Equal(20 - Price(0) - 2 * Price(1) - Fee(delivery), Val(Change))
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub PaysByCard(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Start = DateTime.Now
            PosKit.TwoItems(delivery)
            PosKit.Discount(delivery, "2")
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdCredit"))
            PosKit.OnDialog(Of FrmSEA1, FrmSEE1)(Sub(P) PosKit.Press(P, "CmdPrint"))
            PosKit.Leave(delivery)
            PosKit.Open(delivery)
            Dim H = C.Query("SELECT * FROM Stock_F").Rows(0)
            Assert.Equal({"Posted", "Credit"}, {H("SSendE"), H("PayE")})
            ' A card payment records no cash received, and the whole net as paid.
            Assert.Equal({0, Net(delivery), Net(delivery)}, {CDbl(H("SolD")), CDbl(H("SolPay")), CDbl(H("SolNet"))})
            Assert.Single(Pdfs.Since(Start, C.File))
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub PaysSplitInCashByCardAndOnAccount(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Start = DateTime.Now, Due As String = ""
            PosKit.TwoItems(delivery)
            PosKit.Discount(delivery, "2")
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdAccount"))
            PosKit.OnDialog(Of FrmSEA3, FrmSEE3)(Sub(P)
                                                    ' 5 in cash and 3 by card leave Net - 8 due: 3 on
                                                    ' takeaway and 8.5 on delivery.
                                                    PosKit.Ctl(Of TextBox)(P, "Cash").Text = "5"
                                                    PosKit.Ctl(Of TextBox)(P, "Credit").Text = "3"
                                                    Due = PosKit.Text(P, "Debit")
                                                    PosKit.Press(P, "CmdAccount")
                                                End Sub)
            ' Column 1 of the account list holds the code, and 102 is the second account
            ' NewCompany creates; after the pick the payment dialog comes back, so a second step
            ' is queued for it.
            PosKit.OnDialog(Of FrmALA1, FrmALE1)(Sub(L) PosKit.Pick(L, 1, "102"))
            PosKit.OnDialog(Of FrmSEA3, FrmSEE3)(Sub(P)
                                                    ' This dialog starts at no copies of the bill.
                                                    PosKit.Ctl(Of TextBox)(P, "CPrint").Text = "1"
                                                    PosKit.Press(P, "CmdPrint")
                                                End Sub)
            PosKit.Leave(delivery)
            PosKit.Open(delivery)
            Assert.Equal(Net(delivery) - 8, Val(Due))
            Dim H = C.Query("SELECT * FROM Stock_F").Rows(0)
            ' The order is posted on account and records the chosen account's code.
            Assert.Equal({"Posted", "Debit", "102"}, {H("SSendE"), H("PayE"), H("Code")})
            ' Paid: 5 in cash, 8 in cash and card; the rest stays on the account.
            Assert.Equal({5, 8, Net(delivery)}, {CDbl(H("SolD")), CDbl(H("SolPay")), CDbl(H("SolNet"))})
            Assert.Single(Pdfs.Since(Start, C.File))
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub PaidOrderAppearsInTheInvoicesList(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            ' No amount is tendered before the cash dialog prints, and the test only needs the
            ' order to be posted.
            Dim Listed As New List(Of String), Lines As List(Of String) = Nothing, CanHold As Boolean = True
            PosKit.TwoItems(delivery)
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdCash"))
            PosKit.OnDialog(Of FrmSEA2, FrmSEE2)(Sub(P) PosKit.Press(P, "CmdPrint"))
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdInvList"))
            PosKit.OnDialog(Of FrmSMA2, FrmSME2)(Sub(L)
                                                    ' Orders before 06:00 belong to the day before.
                                                    PosKit.Ctl(Of DateTimePicker)(L, "FDate").Value = Now.Date.AddDays(-1)
                                                    ' Captures every order button's caption before
                                                    ' opening the first one, so the test can check there
                                                    ' is exactly one.
                                                    Listed.AddRange(PosKit.Orders(L).Select(Function(b) b.Text))
                                                    PosKit.Orders(L)(0).PerformClick()
                                                End Sub)
            PosKit.OnScreen(delivery, Sub(F)
                                          Lines = PosKit.Lines(F)
                                          CanHold = PosKit.Ctl(Of Button)(F, "CmdDraftSave").Enabled
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            Assert.Single(Listed)
            Assert.Equal(2, Lines.Count)
            ' A posted invoice reopened from the list can no longer be held, so the hold button is
            ' disabled.
            Assert.False(CanHold)
        End Using
    End Sub
    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub ChoosesACustomerWithHerDiscount(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Name As String = "", Disc As String = ""
            PosKit.TwoItems(delivery)
            ' The customer list's column 1 holds the code; C1 is the customer NewCompany creates.
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdCustomer"))
            PosKit.OnDialog(Of FrmALA5, FrmALE5)(Sub(L) PosKit.Pick(L, 1, "C1"))
            PosKit.OnScreen(delivery, Sub(F)
                                          Name = PosKit.Text(F, "Customer")
                                          Disc = PosKit.Text(F, "SolH")
                                          PosKit.Press(F, "CmdDraftSave")
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            ' The expected discount is a tenth of the line total: 13 gives 1.3 on takeaway, and
            ' 14.5 gives 1.45 on delivery.
            Dim Total = Net(delivery) + 2 - Fee(delivery)
            Assert.Equal("Sara", Name)
            Assert.Equal(Math.Round(Total * 0.1, 2), Val(Disc))
            ' Each table has one row here, so the join pairs the held order with the customer;
            ' Same is 1 when the order's NCustomer is that customer's Number.
            Dim H = C.Query("SELECT F.Customer, F.CCode, F.NCustomer = B.Number AS Same FROM Stock_F F, ACC_B B").Rows(0)
            Assert.Equal({"Sara", "C1", "1"}, {H("Customer"), H("CCode"), CStr(H("Same"))})
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub PrintsTheAlternateBill(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Start = DateTime.Now
            PosKit.TwoItems(delivery)
            ' The alternate bill prints at once, without payment, and must carry both items on one
            ' page.
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdPrint4"))
            PosKit.Leave(delivery)
            PosKit.Open(delivery)
            Dim Bill = Pdfs.Since(Start, C.File)
            Assert.Single(Bill)
            Assert.Contains(PosKit.Burger, Bill(0))
            Assert.Contains(PosKit.Cola, Bill(0))
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub CancelsAHeldOrderWithATicketPerSection(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            ' Start is set inside the step, after the hold, so only pages printed from the cancel
            ' onward are counted.
            Dim Start = DateTime.MinValue, Lines As List(Of String) = Nothing
            PosKit.TwoItems(delivery)
            PosKit.OnScreen(delivery, Sub(F)
                                          PosKit.Press(F, "CmdDraftSave")
                                          Start = DateTime.Now
                                          PosKit.Press(F, "CmdCancel")
                                      End Sub)
            ' Answers Yes to the confirmation the cancel raises, queued between the two screen
            ' steps it falls between.
            Ui.OnMessage(DialogResult.Yes)
            PosKit.OnScreen(delivery, Sub(F)
                                          Lines = PosKit.Lines(F)
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            Assert.Empty(Lines)
            ' Cancelling a held order removes its header, its lines and every Stock_D row.
            Assert.Equal(0L, CLng(C.Scalar("SELECT (SELECT Count(*) FROM Stock_F) + (SELECT Count(*) FROM Stock_G) + (SELECT Count(*) FROM Stock_D)")))
            Dim Tickets = Pdfs.Since(Start, C.File, 2)
            Assert.Equal(2, Tickets.Count)
            Assert.Single(Tickets, Function(t) t.Contains("*Kitchen" & C.File & "*"))
            Assert.Single(Tickets, Function(t) t.Contains("*Bar" & C.File & "*"))
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub NewOrderClearsTheScreen(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Lines As List(Of String) = Nothing, Extra As String = ""
            PosKit.TwoItems(delivery)
            PosKit.OnScreen(delivery, Sub(F)
                                          ' New clears the lines without saving anything, but the
                                          ' delivery screens keep the fee in place for the next
                                          ' order.
                                          PosKit.Press(F, "CmdNew")
                                          Lines = PosKit.Lines(F)
                                          Extra = PosKit.Text(F, "SolOther")
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            Assert.Empty(Lines)
            Assert.Equal(Fee(delivery), Val(Extra))
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_F")))
        End Using
    End Sub

    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub LeavingSavesTheHeldOrder(ByVal lang As Integer, ByVal delivery As Boolean)
        ' Option 12: save on leaving without asking.
        Using C = PosKit.NewCompany(lang, 12)
            ' After the hold, a second burger scan raises the burger line to quantity 2, and
            ' option 12 saves this change on exit without a prompt.
            PosKit.TwoItems(delivery)
            PosKit.OnScreen(delivery, Sub(F)
                                          PosKit.Press(F, "CmdDraftSave")
                                          PosKit.Scan(F, PosKit.BurgerBarcode)
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            Assert.Equal(2.0, CDbl(C.Scalar("SELECT Qty FROM Stock_G WHERE Code = '11'")))
            ' No discount here, so the + 2 cancels the one in Net, and the extra burger is added:
            ' 11 + 2 + 10 = 23 on takeaway, 16.5 + 2 + 11 = 29.5 on delivery.
            Assert.Equal(Net(delivery) + 2 + If(delivery, 11, 10), CDbl(C.Scalar("SELECT SolNet FROM Stock_F")))
        End Using
    End Sub
    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub EditsLinesWithTheKeypadANoteAndDelete(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Lines As List(Of String) = Nothing
            PosKit.TwoItems(delivery)
            PosKit.OnScreen(delivery, Sub(F)
                                          Dim DG = PosKit.Ctl(Of DataGridView)(F, "DG1")
                                          ' Selects the cola line's quantity cell, so the
                                          ' calculator's 3 sets that line to 3 and the note that
                                          ' follows is attached to it.
                                          DG.CurrentCell = DG.Item(8, 1)
                                          PosKit.Press(F, "CmdCalc")
                                      End Sub)
            Ui.OnForm(Of Calculator)(Sub(K)
                                         K.Cmd3.PerformClick()
                                         K.CmdOk.PerformClick()
                                     End Sub)
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdAddNote"))
            Ui.OnForm(Of FrmKey)(Sub(K)
                                     K.Text1.Text = "no ice"
                                     K.CmdOk.PerformClick()
                                 End Sub)
            PosKit.OnScreen(delivery, Sub(F)
                                          Dim DG = PosKit.Ctl(Of DataGridView)(F, "DG1")
                                          ' Moving to row 0 makes the burger line current, so
                                          ' Delete removes it and the cola line is left.
                                          DG.CurrentCell = DG.Item(3, 0)
                                          PosKit.Press(F, "CmdDel")
                                          Lines = PosKit.Lines(F)
                                          PosKit.Press(F, "CmdDraftSave")
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            Dim Price = If(delivery, 3.5, 3)
            ' Three colas: 9 on takeaway and 10.5 on delivery.
            Assert.Equal({"21 x3 @" & Price & " =" & 3 * Price}, Lines)
            Dim G = C.Query("SELECT Code, Qty, Total, Note FROM Stock_G").Rows
            Assert.Equal(1, G.Count)
            Assert.Equal({"21", "3", CStr(3 * Price), "no ice"}, {G(0)("Code"), CStr(G(0)("Qty")), CStr(G(0)("Total")), G(0)("Note")})
        End Using
    End Sub
    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub RefusesToHoldAnEmptyOrderOrOneWithoutTheCashAccount(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            ' Clearing first means the count below only includes the two refusals raised here.
            Ui.Messages.Clear()
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdDraftSave"))
            ' Dismisses the message raised by holding an empty order.
            Ui.OnMessage()
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdExit"))
            PosKit.Open(delivery)
            ' Without the takeaway account of the user's constants.
            C.Query("UPDATE Constants SET Code3 = ''")
            ' As in NewCompany, the constants change is followed by C.Open().
            C.Open()
            PosKit.TwoItems(delivery)
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdDraftSave"))
            Ui.OnMessage()
            PosKit.Leave(delivery)
            PosKit.Open(delivery)
            Assert.Equal(2, Ui.Messages.Count)
            ' The two refusals must differ: one for the empty order and one for the missing cash
            ' account.
            Assert.NotEqual(Ui.Messages(0), Ui.Messages(1))
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_F")))
        End Using
    End Sub

    ''' <summary>The Sort key orders the lines by name and leaves them with the 50 empty rows for new entries.</summary>
    <Theory>
    <InlineData(1, False)>
    <InlineData(1, True)>
    <InlineData(0, False)>
    <InlineData(0, True)>
    Public Sub SortKeepsTheLinesAndFiftyEmptyRows(ByVal lang As Integer, ByVal delivery As Boolean)
        Using C = PosKit.NewCompany(lang)
            Dim Rows = 0, Lines As List(Of String) = Nothing
            PosKit.TwoItems(delivery)
            PosKit.OnScreen(delivery, Sub(F)
                                          PosKit.Press(F, "CmdRef")
                                          Rows = PosKit.Ctl(Of DataGridView)(F, "DG1").RowCount
                                          Lines = PosKit.Lines(F)
                                          PosKit.Press(F, "CmdExit")
                                      End Sub)
            PosKit.Open(delivery)
            Assert.Equal(2, Lines.Count)
            ' Two filled lines plus the 50 empty rows make 52.
            Assert.Equal(52, Rows)
        End Using
    End Sub
End Class
