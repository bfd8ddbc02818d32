Imports POS
Imports System.Drawing

''' <summary>Point Of Sale > Eat in: the bill, order rounds and moving an order to another table.</summary>
Public Class EatInTableTests
    ''' <summary>The colour of table n's button on the table map form F.</summary>
    Private Shared Function Colour(ByVal C As Company, ByVal F As Form, ByVal n As Integer) As Color
        ' Single requires exactly one button on the map with table n's name, so a missing or
        ' duplicated table fails here rather than returning some other button's colour.
        Return CType(EatIn.Field(F, "Panel1"), Panel).Controls.OfType(Of Button)().Single(Function(x) x.Text = EatIn.Table(C, n)).BackColor
    End Function

    ''' <summary>The bill goes to Printer 1, counts one copy in Stock_F.CPay, and the table turns pink on the map.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub PrintBillCountsACopyAndTurnsTheTablePink(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            ' Holding an order on table 1 makes the table busy before the map is first read, which
            ' is the state the GreenYellow check below expects.
            EatIn.Hold(C, lang, 1, EatIn.Burger, EatIn.Cola)
            ' P0 is taken after the hold so that only pages printed by the bill count. Before and
            ' After are filled inside the form callbacks and checked only once the run has
            ' finished.
            Dim P0 = EatIn.Printed(C), Before As Color, After As Color
            EatIn.OnForm(Of FrmSMA3, FrmSME3)(lang, Sub(F)
                                                        Before = Colour(C, F, 1)
                                                        ' Touching table 1 on the map opens its held order
                                                        ' on the Eat in screen handled next.
                                                        EatIn.Touch(EatIn.Field(F, "Panel1"), EatIn.Table(C, 1))
                                                    End Sub)
            EatIn.OnScreen(lang, Sub(F)
                                     ' CmdPrint1 prints the bill, and CmdExit leaves the screen so
                                     ' the run can end.
                                     EatIn.Press(F, "CmdPrint1")
                                     EatIn.Press(F, "CmdExit")
                                 End Sub)
            ' The callbacks queued above run in order once this menu click opens the table map.
            Ui.Run(Sub() Company.Main.MenuI1.PerformClick())
            ' Pages is given the expected count and must return it: exactly one page more than
            ' before the bill.
            Assert.Equal(P0 + 1, EatIn.Pages(C, P0 + 1))
            ' A single bill print counts as one copy in CPay.
            Assert.Equal(1, CInt(C.Scalar("SELECT CPay FROM Stock_F")))
            ' The map is opened a second time only to read the colour after the bill. Closing it
            ' ends this second run.
            EatIn.OnForm(Of FrmSMA3, FrmSME3)(lang, Sub(F)
                                                        After = Colour(C, F, 1)
                                                        F.Close()
                                                    End Sub)
            Ui.Run(Sub() Company.Main.MenuI1.PerformClick())
            ' GreenYellow marks a held table with no bill printed; Pink marks the same table once
            ' its bill is out.
            Assert.Equal(Color.GreenYellow, Before)
            Assert.Equal(Color.Pink, After)
        End Using
    End Sub

    ''' <summary>Add order moves the lines to the previous-orders grid; saving keeps both rounds.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub AddOrderMovesLinesToPreviousOrders(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            ' L, Old and Marked are set inside the screen callback and asserted after the run
            ' returns.
            Dim L As List(Of String()) = Nothing, Old As String = "", Marked As Color
            EatIn.OnTable(C, lang, 1, Sub() EatIn.OnScreen(lang, Sub(F)
                                                               EatIn.Scan(F, EatIn.BurgerBarCode)
                                                               ' CmdAddOrder takes the round rung so far off the
                                                               ' current lines and into OldDG.
                                                               EatIn.Press(F, "CmdAddOrder")
                                                               ' Read straight after Add order, so the current
                                                               ' lines are expected to be empty.
                                                               L = EatIn.Lines(F)
                                                               Dim DG As DataGridView = EatIn.Field(F, "OldDG")
                                                               ' Cells 3 and 8 are joined per row, and rows with
                                                               ' "|", so a one-line round reads "Burger 1".
                                                               Old = String.Join("|", DG.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(3).Value & " " & r.Cells(8).Value))
                                                               ' The Add order button turns yellow once a previous
                                                               ' round exists.
                                                               Marked = CType(EatIn.Field(F, "CmdAddOrder"), Button).BackColor
                                                               ' A second round (Cola) is rung and the order saved,
                                                               ' so the saved text should hold both rounds in
                                                               ' order.
                                                               EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                                               EatIn.Press(F, "CmdDraftSave")
                                                               EatIn.Press(F, "CmdExit")
                                                           End Sub))
            Assert.Empty(L)
            Assert.Equal("Burger 1", Old)
            Assert.Equal(Color.Yellow, Marked)
            Assert.Equal("Burger 1|Cola 1", EatIn.Saved(C, 1))
        End Using
    End Sub

    ''' <summary>
    ''' Change table offers only free tables (touching a busy one does nothing); the order moves
    ''' to the table picked, and each section's printer gets a "table changed" ticket.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ChangeTableMovesTheOrder(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            ' Tables 1 and 3 are made busy and table 2 stays free, so the map has one table that
            ' must be refused and one that must be accepted.
            EatIn.Hold(C, lang, 1, EatIn.Burger, EatIn.Cola)
            EatIn.Hold(C, lang, 3, EatIn.Burger, EatIn.Cola)
            ' P0 is taken after both holds, so only the table-changed tickets count toward the
            ' final page check.
            Dim P0 = EatIn.Printed(C), Busy As Boolean, Shown = ""
            EatIn.OnTable(C, lang, 1,
                    Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Press(F, "CmdCustomer")),
                    Sub() EatIn.OnForm(Of FrmSMA3, FrmSME3)(lang, Sub(F)
                                                                      ' Touching busy table 3 must leave the map open;
                                                                      ' Busy records whether the form is still visible.
                                                                      EatIn.Touch(EatIn.Field(F, "Panel1"), EatIn.Table(C, 3))
                                                                      Busy = F.Visible
                                                                      ' Touching free table 2 closes the map and moves
                                                                      ' table 1's order there.
                                                                      EatIn.Touch(EatIn.Field(F, "Panel1"), EatIn.Table(C, 2))
                                                                  End Sub),
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   ' The Customer field on the screen shows the name of
                                                   ' the table the order now belongs to.
                                                   Shown = EatIn.Field(F, "Customer").Text
                                                   EatIn.Press(F, "CmdDraftSave")
                                                   EatIn.Press(F, "CmdExit")
                                               End Sub))
            Assert.True(Busy)
            Assert.Equal(EatIn.Table(C, 2), Shown)
            Assert.Equal("", EatIn.Saved(C, 1))
            Assert.Equal("Burger 1|Cola 1", EatIn.Saved(C, 2))
            ' Exactly one Stock_F row must have Customer equal to the ACC_X UserName of its
            ' NCustomer row, and that name must be table 2's.
            Assert.Equal(1L, C.Scalar("SELECT COUNT(*) FROM Stock_F F JOIN ACC_X X ON X.Number = F.NCustomer WHERE F.Customer = X.UserName AND X.UserName = '" & EatIn.Table(C, 2) & "'"))
            ' Two new pages: one table-changed ticket for each section, Food for the Burger and
            ' Drinks for the Cola.
            Assert.Equal(P0 + 2, EatIn.Pages(C, P0 + 2))
        End Using
    End Sub
End Class
