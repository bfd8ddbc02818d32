Imports POS

''' <summary>Point Of Sale > Eat in: paying by card or on account, and leaving the screen.</summary>
Public Class EatInPayTests
    ' Burger 12.5 + Cola 3.25.
    Private Const Net As Double = 15.75

    ''' <summary>Opens Point Of Sale > Eat in on table n, rings Burger and Cola, runs act on the screen, then the further steps.</summary>
    Private Shared Sub Order(ByVal C As Company, ByVal lang As Integer, ByVal n As Integer, ByVal act As Action(Of Form), ByVal ParamArray Steps() As Action)
        EatIn.PickTable(lang, EatIn.Table(C, n))
        EatIn.OnScreen(lang, Sub(F)
                                 EatIn.Scan(F, EatIn.BurgerBarCode)
                                 EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                 act(F)
                             End Sub)
        For Each S In Steps
            S()
        Next
        Ui.Run(Sub() Company.Main.MenuI1.PerformClick())
    End Sub

    ''' <summary>Card payment (FrmSEE1 / FrmSEA1) posts the order as paid by card and prints the bill; the screen closes.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub PaysByCard(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            Dim P0 = EatIn.Printed(C)
            Order(C, lang, 1, Sub(F) EatIn.Press(F, "CmdCredit"),
                  Sub() EatIn.OnForm(Of FrmSEA1, FrmSEE1)(lang, Sub(P) EatIn.Press(P, "CmdPrint")))
            Dim H = C.Query("SELECT * FROM Stock_F").Rows(0)
            Assert.Equal({"Posted", "Credit", "8"}, {H("SSendE"), H("PayE"), CStr(H("CodeInv"))})
            Assert.Equal({0, Net, Net}, {CDbl(H("SolD")), CDbl(H("SolPay")), CDbl(H("SolNet"))})
            Assert.Equal(P0 + 1, EatIn.Printed(C))
        End Using
    End Sub

    ''' <summary>
    ''' Split payment (FrmSEE3 / FrmSEA3): 5 in cash, 3 by card, the rest on an account chosen
    ''' in FrmALE1 / FrmALA1; one copy of the bill.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub PaysSplitInCashByCardAndOnAccount(ByVal lang As Integer)
        Using C = EatIn.Open(lang, "INSERT INTO ACC_A (Code, Name, CodeR, NoName, Gift, SP, Tools, Maden, Daen, Rased, Money, RMoney, UserName, LastDate) VALUES ('102', 'Sara account', '', 0, 0, 0, 0, 0, 0, 0, 'Dollar', '$', 'admin', CURDATE())")
            Dim P0 = EatIn.Printed(C), Due = ""
            Order(C, lang, 1, Sub(F) EatIn.Press(F, "CmdAccount"),
                  Sub() EatIn.OnForm(Of FrmSEA3, FrmSEE3)(lang, Sub(P)
                                                                    EatIn.Field(P, "Cash").Text = "5"
                                                                    EatIn.Field(P, "Credit").Text = "3"
                                                                    Due = EatIn.Field(P, "Debit").Text
                                                                    EatIn.Press(P, "CmdAccount")
                                                                End Sub),
                  Sub() EatIn.OnForm(Of FrmALA1, FrmALE1)(lang, Sub(L) PosKit.Pick(L, 1, "102")),
                  Sub() EatIn.OnForm(Of FrmSEA3, FrmSEE3)(lang, Sub(P)
                                                                    EatIn.Field(P, "CPrint").Text = "1"
                                                                    EatIn.Press(P, "CmdPrint")
                                                                End Sub))
            Assert.Equal(Net - 8, Val(Due))
            Dim H = C.Query("SELECT * FROM Stock_F").Rows(0)
            Assert.Equal({"Posted", "Debit", "102"}, {H("SSendE"), H("PayE"), H("Code")})
            Assert.Equal({5, 8, Net}, {CDbl(H("SolD")), CDbl(H("SolPay")), CDbl(H("SolNet"))})
            Assert.Equal(P0 + 1, EatIn.Printed(C))
        End Using
    End Sub

    ''' <summary>
    ''' Leaving a held order with a line added saves it without asking under option 12; without
    ''' it, option 3 asks, and Yes saves.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub LeavingSavesTheHeldOrder(ByVal lang As Integer)
        Using C = EatIn.Open(lang, "UPDATE Constants SET Check12 = 1")
            Dim HoldAddLeave = Sub(F As Form)
                                   EatIn.Press(F, "CmdDraftSave")
                                   EatIn.Scan(F, EatIn.BurgerBarCode)
                                   EatIn.Press(F, "CmdExit")
                               End Sub
            Order(C, lang, 1, HoldAddLeave)
            C.Query("UPDATE Constants SET Check12 = 0, Check3 = 1")
            C.Open()
            Order(C, lang, 2, HoldAddLeave, Sub() Ui.OnMessage(DialogResult.Yes))
            Dim T = C.Query("SELECT G.Qty, F.SolNet FROM Stock_F F JOIN Stock_G G ON G.Number = F.Number WHERE G.Name = '" & EatIn.Burger & "' ORDER BY F.Customer")
            Assert.Equal(2, T.Rows.Count)
            For Each R As DataRow In T.Rows
                Assert.Equal({2.0, Net + EatIn.BurgerPrice}, {CDbl(R("Qty")), CDbl(R("SolNet"))})
            Next
        End Using
    End Sub
End Class
