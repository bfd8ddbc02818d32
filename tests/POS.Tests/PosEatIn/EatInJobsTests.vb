' Each test queues its steps, in the order the screen and its dialogs are expected to appear, and
' hands them to EatIn.OnTable, which opens table n's order screen and plays them. The screen steps
' ring items and press buttons, and the steps between them answer message boxes, sign-ins or
' pickers. Afterwards the test checks the lines read from the grid and the rows left in Stock_F
' (orders), Stock_G (lines), Stock_D and Stock_M (the deletion log). Each test runs for both
' languages, 0 and 1, which decide whether the A or the E form of a dialog is expected.
Imports POS

''' <summary>Point Of Sale > Eat in: the screen's jobs on lines, tables and orders.</summary>
Public Class EatInJobsTests
    ''' <summary>
    ''' A line sent to the kitchen is deleted only once a supervisor (a user with option 20)
    ''' signs in FrmPassE/A for a user without option 20, who is refused there; the saved invoice logs it in Stock_M.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub DeletingAPrintedLineNeedsASupervisorAndIsLogged(ByVal lang As Integer)
        ' The signed-in user loses option 20, and user 2, "boss" with password "9", gets its own
        ' Constants row with Check20 = 1, so only boss can approve the deletion.
        Using C = EatIn.Open(lang, "UPDATE Constants SET Check20 = 0; INSERT INTO Users (Number, UserName, PassWord) VALUES (2, 'boss', '9'); INSERT INTO Constants (Number, Check20) VALUES (2, 1)")
            Dim L As List(Of String()) = Nothing
            EatIn.OnTable(C, lang, 1,
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   EatIn.Scan(F, EatIn.BurgerBarCode)
                                                   EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                                   ' Sending to the kitchen is what makes the Burger
                                                   ' line a printed line, so deleting it has to go
                                                   ' through the supervisor check.
                                                   EatIn.Press(F, "CmdPrint2")
                                                   Dim DG As DataGridView = EatIn.Field(F, "DG1")
                                                   ' Sending reloads the order, so the Burger line is found by its name.
                                                   DG.CurrentCell = DG.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(3).Value) = EatIn.Burger).Cells(3)
                                                   ' Delete opens the supervisor check. The queued
                                                   ' steps first sign in the current user, answer the
                                                   ' refusal message, and then sign in as boss.
                                                   EatIn.Press(F, "CmdDel")
                                               End Sub),
                    Sub() Supervisor(lang, Company.User, Company.Password),
                    Sub() Ui.OnMessage(),
                    Sub() Supervisor(lang, "boss", "9"),
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   ' The grid is read before the draft save, so it
                                                   ' shows the order as it stands once the delete has
                                                   ' gone through.
                                                   L = EatIn.Lines(F)
                                                   EatIn.Press(F, "CmdDraftSave")
                                                   EatIn.Press(F, "CmdExit")
                                               End Sub))
            ' The signed-in user, without option 20, is refused first.
            Assert.Equal(LMessage(35), Ui.Messages.Last())
            Assert.Equal({"Cola|1|3.25|3.25"}, L.Select(Function(x) String.Join("|", x)).ToArray())
            ' EatIn.Saved gives the saved lines of the table's order as "name quantity", so the
            ' Burger line must be gone from Stock_G and not just from the grid.
            Assert.Equal("Cola 1", EatIn.Saved(C, 1))
            ' Exactly one Stock_M row records the deleted line, with the line's total of 12.5
            ' checked to 2 decimal places and a note that begins with the approving supervisor's
            ' name.
            Dim M = C.Query("SELECT * FROM Stock_M")
            Assert.Equal(1, M.Rows.Count)
            Assert.Equal(EatIn.Burger, M.Rows(0)("Name"))
            Assert.Equal(12.5, CDbl(M.Rows(0)("Total")), 2)
            Assert.StartsWith("boss - ", CStr(M.Rows(0)("Note")))
        End Using
    End Sub

    ''' <summary>Queues a sign-in of that user in the supervisor check FrmPassA / FrmPassE.</summary>
    Private Shared Sub Supervisor(ByVal lang As Integer, ByVal Name As String, ByVal Pass As String)
        ' One lambda serves both sign-in forms, because FrmPassA and FrmPassE are different types
        ' whose fields carry the same names; UserName is taken as a Control so either form's field
        ' fits.
        Dim Act = Sub(UserName As Control, PassWord As TextBox, Ok As Button)
                      UserName.Text = Name
                      PassWord.Text = Pass
                      Ok.PerformClick()
                  End Sub
        ' Language 0 expects the A form and any other language the E form, the same pairing as the
        ' two type arguments of EatIn.OnForm.
        If lang = 0 Then Ui.OnForm(Of FrmPassA)(Sub(F) Act(F.UserName, F.PassWord, F.CmdOk)) Else Ui.OnForm(Of FrmPassE)(Sub(F) Act(F.UserName, F.PassWord, F.CmdOk))
    End Sub

    ''' <summary>
    ''' A unit moved in FrmTransferE/A goes to the order of the table picked (a new one on a free table); the
    ''' picked table's screen opens over this one, and each is left by Exit. On a busy table (busy) the
    ''' unit joins its order, numbered after the order's own line.
    ''' </summary>
    <Theory>
    <InlineData(0, False)>
    <InlineData(1, False)>
    <InlineData(0, True)>
    <InlineData(1, True)>
    Public Sub TransferMovesUnitsToAnotherTable(ByVal lang As Integer, ByVal busy As Boolean)
        Using C = EatIn.Open(lang)
            ' Table 1 holds Burger and Cola; in the busy case table 2 already holds its own Cola
            ' before the transfer.
            EatIn.Hold(C, lang, 1, EatIn.Burger, EatIn.Cola)
            If busy Then EatIn.Hold(C, lang, 2, EatIn.Cola)
            Dim Listed As String() = Nothing
            EatIn.OnTable(C, lang, 1,
                    Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Press(F, "CmdTransfer")),
                    Sub() EatIn.OnForm(Of FrmTransferA, FrmTransferE)(lang, Sub(F)
                                                                              ' The list shows "category - name" entries, with
                                                                              ' Cola first, so index 0 moves the Cola unit.
                                                                              Dim L1 As ListBox = EatIn.Field(F, "List1")
                                                                              Listed = L1.Items.Cast(Of Object).Select(Function(x) CStr(x)).ToArray()
                                                                              L1.SelectedIndex = 0
                                                                              EatIn.Press(F, "Btn1")
                                                                              EatIn.Press(F, "OK_Button")
                                                                          End Sub),
                    Sub() EatIn.PickTable(lang, EatIn.Table(C, 2)),
                    Sub() Ui.OnMessage(DialogResult.Yes),
                    Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Press(F, "CmdExit")),
                    Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Press(F, "CmdExit")))
            Assert.Equal({"Drinks - Cola", "Meals - Burger"}, Listed)
            Assert.Equal("Burger 1", EatIn.Saved(C, 1))
            ' On a busy table the moved Cola stays a separate line and is not merged into a
            ' quantity of 2.
            Assert.Equal(If(busy, "Cola 1|Cola 1", "Cola 1"), EatIn.Saved(C, 2))
            ' The Num values of table 2's lines show that the moved unit is numbered 2, after the
            ' line already there.
            Dim Nums = C.Query("SELECT G.Num FROM Stock_G G JOIN Stock_F F ON F.Number = G.Number WHERE F.Customer = '" & EatIn.Table(C, 2) & "' ORDER BY G.Num")
            Assert.Equal(If(busy, "1|2", "1"), String.Join("|", Nums.Rows.Cast(Of DataRow).Select(Function(r) r("Num").ToString)))
        End Using
    End Sub

    ''' <summary>Combining (option 30) takes the other table's lines into this order and deletes the other order.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub CombineJoinsTheOtherTablesOrder(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            EatIn.Hold(C, lang, 1, EatIn.Burger)
            EatIn.Hold(C, lang, 2, EatIn.Cola)
            ' The other order's number is read before combining, because afterwards its Stock_F
            ' row is gone and only this number can find leftovers in Stock_G and Stock_D.
            Dim Other = C.Scalar("SELECT Number FROM Stock_F WHERE Customer = '" & EatIn.Table(C, 2) & "'")
            Dim L As List(Of String()) = Nothing
            EatIn.OnTable(C, lang, 1,
                    Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Press(F, "CmdCombine")),
                    Sub() EatIn.OnForm(Of FrmSMA1, FrmSME1)(lang, Sub(F)
                                                                      Dim Bs = CType(EatIn.Field(F, "Panel1"), Panel).Controls.OfType(Of Button)().ToList()
                                                                      ' The trailing space stops "T2 " from matching
                                                                      ' another table whose label only starts with T2,
                                                                      ' such as T20; the exception lists every button text
                                                                      ' so a failed match shows what was offered.
                                                                      Dim B = Bs.FirstOrDefault(Function(x) x.Text.Contains("T2 "))
                                                                      If B Is Nothing Then Throw New Exception("No T2 in " & String.Join(", ", Bs.Select(Function(x) x.Text)))
                                                                      B.PerformClick()
                                                                  End Sub),
                    Sub() Ui.OnMessage(DialogResult.Yes),
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   L = EatIn.Lines(F)
                                                   EatIn.Press(F, "CmdDraftSave")
                                                   EatIn.Press(F, "CmdExit")
                                               End Sub))
            Assert.Equal(2, L.Count)
            Assert.Equal("Burger 1|Cola 1", EatIn.Saved(C, 1))
            ' A single Stock_F row, with no Stock_G lines or Stock_D rows left under the old
            ' number, shows that the other order was deleted, not just emptied.
            Assert.Equal(1L, C.Scalar("SELECT COUNT(*) FROM Stock_F"))
            Assert.Equal(0L, C.Scalar("SELECT COUNT(*) FROM Stock_G WHERE Number = " & Other))
            Assert.Equal(0L, C.Scalar("SELECT COUNT(*) FROM Stock_D WHERE NumInv = " & Other))
        End Using
    End Sub

    ''' <summary>Cancelling a held order (option 20) deletes its rows and closes the screen.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub CancelDeletesTheOrder(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            EatIn.Hold(C, lang, 1, EatIn.Burger, EatIn.Cola)
            ' The precondition that two lines are held makes the later zero counts prove a
            ' deletion rather than an order that never existed.
            Assert.Equal(2L, C.Scalar("SELECT COUNT(*) FROM Stock_G"))
            EatIn.OnTable(C, lang, 1,
                    Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Press(F, "CmdCancel")),
                    Sub() Ui.OnMessage(DialogResult.Yes))
            ' Cancelling must clear the order from Stock_F, Stock_G and Stock_D alike.
            Assert.Equal(0L, C.Scalar("SELECT COUNT(*) FROM Stock_F"))
            Assert.Equal(0L, C.Scalar("SELECT COUNT(*) FROM Stock_G"))
            Assert.Equal(0L, C.Scalar("SELECT COUNT(*) FROM Stock_D"))
        End Using
    End Sub

    ''' <summary>New order leaves the held order and starts an empty one on the table picked.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub NewOrderStartsOnTheTablePicked(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            Dim L As List(Of String()) = Nothing
            EatIn.OnTable(C, lang, 1,
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   EatIn.Scan(F, EatIn.BurgerBarCode)
                                                   ' The draft is saved before New so that the Burger
                                                   ' stays on table 1; the next queued step picks table
                                                   ' 2 for the new order.
                                                   EatIn.Press(F, "CmdDraftSave")
                                                   EatIn.Press(F, "CmdNew")
                                               End Sub),
                    Sub() EatIn.PickTable(lang, EatIn.Table(C, 2)),
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   L = EatIn.Lines(F)
                                                   EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                                   EatIn.Press(F, "CmdDraftSave")
                                                   EatIn.Press(F, "CmdExit")
                                               End Sub))
            ' The new screen starts with an empty grid. Each table then keeps only its own line,
            ' so nothing carried over between the two orders.
            Assert.Empty(L)
            Assert.Equal("Burger 1", EatIn.Saved(C, 1))
            Assert.Equal("Cola 1", EatIn.Saved(C, 2))
        End Using
    End Sub
End Class
