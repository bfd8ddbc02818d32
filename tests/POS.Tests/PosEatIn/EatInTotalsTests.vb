Imports POS

''' <summary>Point Of Sale > Eat in: finding and tidying lines, the VIP discount and rounding the total.</summary>
Public Class EatInTotalsTests
    ''' <summary>Queues typing Text in the on-screen keyboard FrmKey and OK.</summary>
    Private Shared Sub Type(ByVal Text As String)
        Ui.OnForm(Of FrmKey)(Sub(K)
                                 K.Text1.Text = Text
                                 K.CmdOk.PerformClick()
                             End Sub)
    End Sub

    Private Shared Function Grid(ByVal F As Form) As DataGridView
        Return EatIn.Field(F, "DG1")
    End Function

    ''' <summary>Presses a key on the screen (its KeyDown handler, as with KeyPreview).</summary>
    Private Shared Sub Key(ByVal F As Form, ByVal K As Keys)
        EatIn.Invoke(F, "OnKeyDown", New KeyEventArgs(K))
    End Sub

    ''' <summary>
    ''' Find (text typed in FrmKey) selects the next line holding it, and F11 finds it again from
    ''' where the cursor is; Sort orders the lines by name and removes the empty rows.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub FindSelectsTheLineAndSortCompacts(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            Dim Found = False, Again = False, Names As String() = Nothing, Rows = 0
            EatIn.OnTable(C, lang, 1,
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                                   EatIn.Scan(F, EatIn.BurgerBarCode)
                                                   Grid(F).CurrentCell = Grid(F).Rows(0).Cells(3)
                                                   ' Read in this step, once the search (FrmKey answered below) has returned.
                                                   EatIn.Press(F, "CmdFind")
                                                   Dim DG = Grid(F)
                                                   Found = DG.Item(3, 1).Selected
                                                   DG.CurrentCell = DG.Rows(0).Cells(3)
                                                   Key(F, Keys.F11)
                                                   Again = DG.Item(3, 1).Selected
                                                   ' Insert leaves an empty row under the Cola line.
                                                   EatIn.Invoke(DG, "OnKeyDown", New KeyEventArgs(Keys.Insert))
                                                   EatIn.Press(F, "CmdRef")
                                                   Names = Enumerable.Range(0, 3).Select(Function(i) CStr(DG.Item(3, i).Value & "")).ToArray()
                                                   Rows = DG.RowCount
                                                   EatIn.Press(F, "CmdExit")
                                               End Sub),
                    Sub() Type("Burg"))
            Assert.True(Found)
            Assert.True(Again)
            Assert.Equal({EatIn.Burger, EatIn.Cola, ""}, Names)
            ' The two lines and 50 empty rows for new entries.
            Assert.Equal(52, Rows)
        End Using
    End Sub

    ''' <summary>
    ''' A customer code or ID typed after a double-click on the VIP box gives the customer's
    ''' percent (ACC_B.KindR) off the order; the held order keeps it.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub VipCodeGivesTheCustomersDiscount(ByVal lang As Integer)
        Using C = EatIn.Open(lang, "INSERT INTO ACC_B (Code, Name, CodeR, KindR, Identity, NoName, SP) VALUES ('C1', 'Sara', '', '20', 'ID1', 0, 0)")
            Dim Box = "", SolH = "", SolNet = ""
            EatIn.OnTable(C, lang, 1,
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   EatIn.Scan(F, EatIn.BurgerBarCode)
                                                   EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                                   EatIn.Invoke(EatIn.Field(F, "GroupBox3"), "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                                               End Sub),
                    Sub() Type("ID1"),
                    Sub() EatIn.OnScreen(lang, Sub(F)
                                                   Box = EatIn.Field(F, "GroupBox3").Text
                                                   SolH = EatIn.Field(F, "SolH").Text
                                                   SolNet = EatIn.Field(F, "SolNet").Text
                                                   EatIn.Press(F, "CmdDraftSave")
                                                   EatIn.Press(F, "CmdExit")
                                               End Sub))
            Assert.Equal("Sara", Box)
            Assert.Equal(3.15, Val(SolH), 2)
            Assert.Equal(12.6, Val(SolNet), 2)
            Dim H = C.Query("SELECT F.Discount, F.SolH, F.SolNet, F.Pay = B.Number AS Same FROM Stock_F F, ACC_B B").Rows(0)
            Assert.Equal(20.0, CDbl(H("Discount")), 2)
            Assert.Equal(3.15, CDbl(H("SolH")), 2)
            Assert.Equal(12.6, CDbl(H("SolNet")), 2)
            Assert.Equal(1L, CLng(H("Same")))
        End Using
    End Sub

    ''' <summary>
    ''' With option 23 the Round key (and Alt+S) brings the net to the nearest multiple of the
    ''' step in ACC_T row 7, the difference kept as Payment: 15.75 to 15, then 28.25 to 30.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub RoundBringsTheNetToTheStep(ByVal lang As Integer)
        Using C = EatIn.Open(lang, "UPDATE Constants SET Check23 = 1; UPDATE ACC_T SET Num = 5 WHERE Number = 7")
            Dim First = "", Second = ""
            EatIn.OnTable(C, lang, 1, Sub() EatIn.OnScreen(lang, Sub(F)
                                                            EatIn.Scan(F, EatIn.BurgerBarCode)
                                                            EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                                            EatIn.Press(F, "CmdRound")
                                                            First = EatIn.Field(F, "SolNet").Text
                                                            EatIn.Scan(F, EatIn.BurgerBarCode)
                                                            Key(F, Keys.Alt Or Keys.S)
                                                            Second = EatIn.Field(F, "SolNet").Text
                                                            EatIn.Press(F, "CmdDraftSave")
                                                            EatIn.Press(F, "CmdExit")
                                                        End Sub))
            Assert.Equal(15.0, Val(First), 2)
            Assert.Equal(30.0, Val(Second), 2)
            Dim H = C.Query("SELECT Total, Payment, SolNet FROM Stock_F").Rows(0)
            Assert.Equal(28.25, CDbl(H("Total")), 2)
            Assert.Equal(1.75, CDbl(H("Payment")), 2)
            Assert.Equal(30.0, CDbl(H("SolNet")), 2)
        End Using
    End Sub
End Class
