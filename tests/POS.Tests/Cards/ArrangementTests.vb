Imports POS

''' <summary>Services > Arrangement (MenuZ2): FrmStrA/FrmStrE re-links numbers and rebuilds stock balances from the saved invoices.</summary>
Public Class ArrangementTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ArrangementRebuildsBalancesFromSavedInvoices(ByVal lang As Integer)
        Using C As New Company(lang)
            ' An account and a stock product (cost 2 a cup) whose counters and balance rows are wrong.
            Cards.Exec(C, "INSERT INTO ACC_A (Code, Name, NoName, Gift, SP, Tools) VALUES ('1', 'Cash', 0, 0, 0, 0)")
            Cards.Exec(C, "INSERT INTO Stock_A (Code, NameA, SGroup, NoPec, Type1, NumType, Pur06, Money, Gather, DefType, SP, NumOut1, NumNow1, UNumOut1, UNumNow1, SolRet) " &
                          "VALUES ('P1', 'Tea', 'Drinks', 'مخزنية', 'Cup', 1, 2, 'Dollar', 0, 0, 0, 99, -99, 99, -99, 500)")
            Cards.Exec(C, "INSERT INTO Stock_B (Number, Code, Stock, Mensure, Color, NumOut1) VALUES (999, 'X', '', '', '', 7)")
            Dim Product = CLng(C.Scalar("SELECT Number FROM Stock_A WHERE Code = 'P1'"))
            Dim Account = CLng(C.Scalar("SELECT Number FROM ACC_A WHERE Code = '1'"))
            ' Two paid takeaway invoices as the POS screen saves them: 3 cups for 30 and 2 cups for 20,
            ' their account and product numbers left at 0.
            For Each Inv In {New With {.N = 1, .Qty = 3}, New With {.N = 2, .Qty = 2}}
                Cards.Exec(C, "INSERT INTO Stock_F (Number, CodeInv, Date, NoInv, NoInvE, Total, SolNet, SolH, SolOther, SolRet, Money, SolM, NumCode, Code, Name, Audit, Send, SP) " &
                              "VALUES (" & Inv.N & ", 9, CURDATE(), 'نقاط البيع', 'POS Cash', " & Inv.Qty * 10 & ", " & Inv.Qty * 10 & ", 0, 0, 0, 'Dollar', 1, 0, '1', 'Cash', 0, 1, 0)")
                Cards.Exec(C, "INSERT INTO Stock_G (Number, Num, Stock, SGroup, NumCode, Code, Name, Mensure, Color, Type, TypeE, Discount, VAT, Qty, UPrice, Total, TVAT, SolRet, Gather) " &
                              "VALUES (" & Inv.N & ", 1, '', 'Drinks', 0, 'P1', 'Tea', '', '', 'Cup', '', 0, 0, " & Inv.Qty & ", 10, " & Inv.Qty * 10 & ", 0, 0, 0)")
            Next

            If lang = 0 Then
                Ui.OnForm(Of FrmStrA)(Sub(F) F.CmdOk.PerformClick())
            Else
                Ui.OnForm(Of FrmStrE)(Sub(F) F.CmdOk.PerformClick())
            End If
            Cards.Run(Sub() Company.Main.MenuZ2.PerformClick())

            Dim A = C.Query("SELECT NumOut1, NumNow1, UNumOut1, UNumNow1, SolRet, LSale1 FROM Stock_A WHERE Code = 'P1'").Rows(0)
            Assert.Equal({5.0, -5.0, 5.0, -5.0, 40.0, 10.0}, A.ItemArray.Select(Function(x) CDbl(x)).ToArray())
            Dim B = C.Query("SELECT Number, NumOut1, NumNow1 FROM Stock_B")
            Assert.Equal(1, B.Rows.Count)
            Assert.Equal({CDbl(Product), 5.0, -5.0}, B.Rows(0).ItemArray.Select(Function(x) CDbl(x)).ToArray())
            ' Each invoice and line keeps its profit: the total less 2 a cup.
            Assert.Equal("24,16", CStr(C.Scalar("SELECT group_concat(SolRet ORDER BY Number) FROM Stock_F")))
            Assert.Equal("24,16", CStr(C.Scalar("SELECT group_concat(SolRet ORDER BY Number) FROM Stock_G")))
            ' The invoices point at the account's and the product's numbers again.
            Assert.Equal(Account & "," & Account, CStr(C.Scalar("SELECT group_concat(NumCode ORDER BY Number) FROM Stock_F")))
            Assert.Equal(Product & "," & Product, CStr(C.Scalar("SELECT group_concat(NumCode ORDER BY Number) FROM Stock_G")))
        End Using
    End Sub
End Class
