Imports POS

''' <summary>
''' Point Of Sale > Takeaway (FrmSNE2/FrmQUABELIX2) and Delivery (FrmSNE3/FrmQUABELIX3), jobs P2,
''' P3 and the inner jobs of those screens. Each theory runs on the four screens: language 1
''' English, 0 Arabic; delivery False takeaway, True delivery.
''' </summary>
Public Class TakeawayTests
    ' The order's net: burger and cola at the takeaway (10 + 3) or delivery (11 + 3.5) price, less
    ' a discount of 2, plus the delivery fee.
    Private Shared Function Net(ByVal delivery As Boolean) As Double
        Return If(delivery, 11 + 3.5 - 2 + PosKit.Fee, 10 + 3 - 2)
    End Function

    Private Shared Function Fee(ByVal delivery As Boolean) As Double
        Return If(delivery, PosKit.Fee, 0)
    End Function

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
            Dim Price = If(delivery, {"11", "3.5"}, {"10", "3"})
            Assert.Equal({"11 x1 @" & Price(0) & " =" & Price(0), "21 x1 @" & Price(1) & " =" & Price(1)}, Lines)
            Assert.Equal(Fee(delivery), Val(Extra))
        End Using
    End Sub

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
            Dim Start = DateTime.Now
            PosKit.TwoItems(delivery)
            PosKit.Discount(delivery, "2")
            PosKit.OnScreen(delivery, Sub(F) PosKit.Press(F, "CmdPrint2"))
            PosKit.Leave(delivery)
            PosKit.Open(delivery)
            Dim Tickets = Pdfs.Since(Start, C.File, 2)
            Assert.Equal(2, Tickets.Count)
            Assert.Single(Tickets, Function(t) t.Contains("*Kitchen" & C.File & "*") And t.Contains(PosKit.Burger) And Not t.Contains(PosKit.Cola))
            Assert.Single(Tickets, Function(t) t.Contains("*Bar" & C.File & "*") And t.Contains(PosKit.Cola) And Not t.Contains(PosKit.Burger))
            ' The sent order is kept as a draft with its discount; its lines are marked printed.
            Dim H = C.Query("SELECT SSendE, SolH, SolNet FROM Stock_F").Rows(0)
            Assert.Equal("Draft", H("SSendE"))
            Assert.Equal(2.0, CDbl(H("SolH")))
            Assert.Equal(Net(delivery), CDbl(H("SolNet")))
            Assert.Equal(2L, CLng(C.Scalar("SELECT Count(*) FROM Stock_G WHERE Serial = 'P'")))
        End Using
    End Sub
End Class
