Imports POS

''' <summary>Point Of Sale > Eat in: FrmQUABELIX1 / FrmSNE1 and their dialogs.</summary>
Public Class EatInTests
    ''' <summary>Steps that ring Burger by its barcode and Cola from the touch menu.</summary>
    Private Shared Sub RingUp(ByVal F As Form)
        ' Burger is rung by its barcode and Cola through the Food > Drinks touch menu, so both
        ' ways of adding an item are covered.
        EatIn.Scan(F, EatIn.BurgerBarCode)
        EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
    End Sub

    ''' <summary>
    ''' An order of a scanned and a touched item with a discount goes to the kitchen (a ticket
    ''' per section), is held, reopened from the open-orders list, paid in cash with change
    ''' (bill printed, stock moved) and shows in the paid-invoices list.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub OrderSentHeldReopenedPaidInCash(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            Dim L As List(Of String()) = Nothing
            ' P0 is taken before anything prints. P1 is set inside the callback right after the
            ' kitchen print, which separates kitchen tickets from the later bill.
            Dim P0 = EatIn.Printed(C), P1 = 0
            EatIn.OnTable(C, lang, 1,
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   RingUp(F)
                                                   ' Clicking Label20 opens FrmCalc, and the next step
                                                   ' answers it with a discount of 2.
                                                   EatIn.Click(EatIn.Field(F, "Label20"))
                                               End Sub),
                    Sub() Ui.OnForm(Of FrmCalc)(Sub(F)
                                                    ' A discount of 2 on 12.5 + 3.25 = 15.75 gives SolH
                                                    ' 2 and SolNet 13.75, as checked below.
                                                    F.Text1.Text = "2"
                                                    F.CmdOk.PerformClick()
                                                End Sub),
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   ' Lines read before printing come back as name,
                                                   ' quantity, price and amount, joined with "|" in the
                                                   ' assert.
                                                   L = EatIn.Lines(F)
                                                   ' P1 = P0 + 2 shows that the kitchen print gave one
                                                   ' ticket per section.
                                                   EatIn.Press(F, "CmdPrint2")
                                                   P1 = EatIn.Printed(C)
                                                   EatIn.Press(F, "CmdDraftSave")
                                                   EatIn.Press(F, "CmdExit")
                                               End Sub))
            Assert.Equal({"Burger|1|12.5|12.5", "Cola|1|3.25|3.25"}, L.Select(Function(x) String.Join("|", x)).ToArray())
            Dim F1 = C.Query("SELECT * FROM Stock_F")
            Assert.Equal(1, F1.Rows.Count)
            Assert.Equal("Draft", F1.Rows(0)("SSendE"))
            Assert.Equal(EatIn.Table(C, 1), F1.Rows(0)("Customer"))
            Assert.Equal(15.75, CDbl(F1.Rows(0)("Total")), 2)
            Assert.Equal(2.0, CDbl(F1.Rows(0)("SolH")), 2)
            Assert.Equal(13.75, CDbl(F1.Rows(0)("SolNet")), 2)
            ' One Stock_G row per rung line.
            Assert.Equal(2L, C.Scalar("SELECT COUNT(*) FROM Stock_G"))
            Assert.Equal(P0 + 2, P1)

            ' Reopened from the open-orders list on another table's screen, paid 20 in cash.
            Dim Reopened As List(Of String()) = Nothing, Change = ""
            EatIn.OnTable(C, lang, 2,
                    Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Press(F, "CmdDraftList")),
                    Sub() EatIn.OnForm(Of FrmSMA1, FrmSME1)(lang, Sub(F) CType(EatIn.Field(F, "Panel1"), Panel).Controls.OfType(Of Button)().Single().PerformClick()),
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   Reopened = EatIn.Lines(F)
                                                   EatIn.Press(F, "CmdCash")
                                               End Sub),
                    Sub() EatIn.OnForm(Of FrmSEA2, FrmSEE2)(lang, Sub(F)
                                                                      ' 20 tendered against a net of 13.75 leaves 20 -
                                                                      ' 13.75 = 6.25 change in Balance.
                                                                      EatIn.Field(F, "SolD").Text = "20"
                                                                      Change = EatIn.Field(F, "Balance").Text
                                                                      EatIn.Press(F, "CmdPrint")
                                                                  End Sub))
            Assert.Equal(2, Reopened.Count)
            Assert.Equal("6.25", Change)
            Dim P2 = EatIn.Printed(C)
            F1 = C.Query("SELECT * FROM Stock_F")
            Assert.Equal(1, F1.Rows.Count)
            Assert.Equal("Posted", F1.Rows(0)("SSendE"))
            Assert.Equal("Cash", F1.Rows(0)("PayE"))
            Assert.Equal(13.75, CDbl(F1.Rows(0)("SolNet")), 2)
            ' SolD records the net of 13.75, not the 20 handed over.
            Assert.Equal(13.75, CDbl(F1.Rows(0)("SolD")), 2)
            Dim A = C.Query("SELECT NumOut1, NumNow1, UNumOut1, UNumNow1 FROM Stock_A ORDER BY Code")
            Dim B = C.Query("SELECT NumOut1, NumNow1, UNumOut1, UNumNow1 FROM Stock_B ORDER BY Code")
            ' Each product's Stock_A row shows 1 out and 99 now, and the unit columns match.
            Assert.Equal("1 99 1 99|1 99 1 99", String.Join("|", A.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))))
            ' In Stock_B each product shows 1 out and -1 now.
            Assert.Equal("1 -1 1 -1|1 -1 1 -1", String.Join("|", B.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))))
            ' The cash bill adds one page on top of the kitchen tickets counted in P1.
            Assert.Equal(P1 + 1, P2)

            ' The paid invoice is in the paid-invoices list.
            Dim PaidList As String() = Nothing
            EatIn.OnTable(C, lang, 3,
                    Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Press(F, "CmdInvList")),
                    Sub() EatIn.OnForm(Of FrmSMA2, FrmSME2)(lang, Sub(F)
                                                                      ' Before 06:00 a sale belongs to the day before.
                                                                      CType(EatIn.Field(F, "FDate"), DateTimePicker).Value = Today.AddDays(-1)
                                                                      ' Each button in the paid-invoices panel is one
                                                                      ' invoice. Its text is kept so the net can be
                                                                      ' searched for below.
                                                                      PaidList = CType(EatIn.Field(F, "Panel1"), Panel).Controls.OfType(Of Button)().Select(Function(x) x.Text).ToArray()
                                                                      ' Closing the list returns to the screen, where the
                                                                      ' last step presses Exit.
                                                                      F.Close()
                                                                  End Sub),
                    Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Press(F, "CmdExit")))
            Assert.Equal(1, PaidList.Length)
            ' The single paid invoice's button shows its net of 13.75.
            Assert.Contains("13.75", PaidList(0))
        End Using
    End Sub

    ''' <summary>The Open Drawer key (shown with option 9) sends "o" to the drawer's serial port (ACC_T row 1).</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub OpenDrawerSendsItsCode(ByVal lang As Integer)
        ' Row 1 of ACC_T points the drawer at the pseudo-terminal, and Check9 shows the Open
        ' Drawer key. Using disposes C before Drawer.
        Using Drawer As New Pty("/tmp/pe-drawer"), C = EatIn.Open(lang, "UPDATE Constants SET Check9 = 1; UPDATE ACC_T SET NumDoc = '/tmp/pe-drawer' WHERE Number = 1")
            EatIn.OnTable(C, lang, 1, Sub() EatIn.OnScreen(lang, Sub(F)
                                                               EatIn.Press(F, "CmdCashDrawer")
                                                               EatIn.Press(F, "CmdExit")
                                                           End Sub))
            ' The whole captured text must equal "o", so nothing else may be written to the
            ' drawer's port.
            Assert.Equal("o", Drawer.Text)
        End Using
    End Sub

    ''' <summary>The pole display (ACC_T rows 22-25) greets, then shows each line's price and the total.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub PoleDisplayShowsLineAndTotal(ByVal lang As Integer)
        ' Row 22 turns the pole on, with the greeting and the port; row 24 supplies the total
        ' caption.
        Using Pole As New Pty("/tmp/pe-pole"), C = EatIn.Open(lang, "UPDATE ACC_T SET Num = 1, Note = 'Welcome', NumDoc = '/tmp/pe-pole' WHERE Number = 22; UPDATE ACC_T SET Note = 'Total' WHERE Number = 24")
            EatIn.OnTable(C, lang, 1, Sub() EatIn.OnScreen(lang, Sub(F)
                                                               RingUp(F)
                                                               EatIn.Press(F, "CmdExit")
                                                           End Sub))
            Dim T = Pole.Text
            ' Two 20-character lines: the greeting padded inside the first, then a blank second
            ' line.
            Assert.StartsWith("       Welcome      " & Space(20), T)
            ' After the Burger the pole shows its price of 12.50 and a running total of 12.50.
            Assert.Contains("         $   12.50     Total $   12.50", T)
            ' After the Cola the running total becomes 12.50 + 3.25 = 15.75.
            Assert.Contains("         $    3.25     Total $   15.75", T)
        End Using
    End Sub

    ''' <summary>A code no product has adds no line, and the next scan still adds its product.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub UnknownBarCodeAddsNothing(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            ' Both counts start at -1, so a callback that never ran cannot pass as 0 or 1.
            Dim L0 As Integer = -1, L1 As Integer = -1
            EatIn.OnTable(C, lang, 1, Sub() EatIn.OnScreen(lang, Sub(F)
                                                               EatIn.Scan(F, "999999")
                                                               L0 = EatIn.Lines(F).Count
                                                               EatIn.Scan(F, EatIn.BurgerBarCode)
                                                               L1 = EatIn.Lines(F).Count
                                                               EatIn.Press(F, "CmdExit")
                                                           End Sub))
            ' The unknown code added no line, and the Burger scan that follows still added exactly
            ' one.
            Assert.Equal(0, L0)
            Assert.Equal(1, L1)
        End Using
    End Sub
End Class
