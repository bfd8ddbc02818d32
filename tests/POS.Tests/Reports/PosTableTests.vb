Imports POS

''' <summary>Daily Reports: the POS invoice table and what it opens.</summary>
Public Class PosTableTests
    ''' <summary>A company whose user has option 15 "POS Table" (the Daily Reports menu), with the day's sales.</summary>
    Public Shared Function ReportsCompany(ByVal lang As Integer, Optional ByVal sales As Boolean = True) As Company
        ' Each call builds a fresh company in the given language, so tests do not share data.
        Dim C As New Company(lang)
        ' These writes run before Open below, so the opened company already has option 15, the PDF
        ' receipt printer and the header note set.
        C.Query("UPDATE Constants SET Check15 = 1")
        ' Printer 1 (receipts) is the CUPS PDF printer.
        C.Query("UPDATE Others SET Text01 = 'PDF'")
        ' The slips' header: the company's file name, which tells its pages from other tests'.
        C.Query("UPDATE ACC_T SET Note = '" & C.File & "' WHERE Number = 7")
        C.Open()
        ' Passes if either the Daily Reports menu is visible or the user check for option 15
        ' succeeds.
        Assert.True(Company.Main.ReportsMenu.Visible Or Users_Check(15))
        ' With sales False, the company opens with no invoices for the day.
        If sales Then ReportSales.DaySales(C, Today)
        Return C
    End Function

    ''' <summary>The number after the last ':' of a total label.</summary>
    Public Shared Function Amount(ByVal L As Object) As Double
        ' For "Total: 120", LastIndexOf finds the colon, the substring " 120" is trimmed and Val
        ' gives 120. With no colon, LastIndexOf returns -1, so the whole text goes to Val, which
        ' yields 0 if the text does not start with a number.
        Return Val(L.Text.Substring(L.Text.LastIndexOf(":") + 1).Trim())
    End Function

    ''' <summary>
    ''' lang 0 is the Arabic form and lang 1 the English one, as the payment header looked up below
    ''' shows.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub PosTableListsTheInvoicesWithTheirTotalsAndItsFiltersNarrowThem(ByVal lang As Integer)
        Using C = ReportsCompany(lang)
            Dim Seen As New List(Of String)
            ' Takes the controls one by one because the Arabic and English tables are separate
            ' form types, so one lambda serves both.
            Dim Check = Sub(DG As DataGridView, CodeInv As ComboBox, Drafts As CheckBox, TQty As Object, STotal As Object, TCash As Object, TCredit As Object, TDebit As Object)
                            Seen.Add(DG.RowCount & "|" & Amount(TQty) & "|" & Amount(STotal) & "|" & Amount(TCash) & "|" & Amount(TCredit) & "|" & Amount(TDebit))
                            ' Finds the payment column by its header text in the form's language
                            ' rather than by a fixed position.
                            Dim Pay = DG.Columns.Cast(Of DataGridViewColumn).First(Function(X) X.HeaderText = If(lang = 0, "الدفع", "Payment")).Index
                            Seen.Add(String.Join(",", DG.Rows.Cast(Of DataGridViewRow).Select(Function(R) CStr(R.Cells(Pay).Value)).Distinct().OrderBy(Function(X) X)))
                            ' Index 2 is the takeaway filter; the expected "3|40" counts its rows
                            ' and total.
                            CodeInv.SelectedIndex = 2
                            Seen.Add(DG.RowCount & "|" & Amount(STotal))
                            ' The code never resets the takeaway filter, so the drafts box narrows
                            ' that result further, to one invoice of 6. Counts are read right
                            ' after each change, with no refresh call.
                            Drafts.Checked = True
                            Seen.Add(DG.RowCount & "|" & Amount(STotal))
                        End Sub
            If lang = 0 Then
                Ui.OnForm(Of FrmIAA1)(Sub(F)
                                          Check(F.DG, F.CodeInv, F.CheckBox2, F.TQty, F.STotal, F.TCash, F.TCredit, F.TDebit)
                                          F.Close()
                                      End Sub)
            Else
                Ui.OnForm(Of FrmIAE1)(Sub(F)
                                          Check(F.DG, F.CodeInv, F.CheckBox2, F.TQty, F.STotal, F.TCash, F.TCredit, F.TDebit)
                                          F.Close()
                                      End Sub)
            End If
            ' The handlers above are registered first; the click opens the table, and Run returns
            ' once the handler has closed it.
            Ui.Run(Sub() Company.Main.MenuS14.PerformClick())
            ' All 9 invoices: cash 72, card 30, held and on account 18, total 120, each with its kind of
            ' payment; takeaway only: 3 invoices, 24 + 10 + 6; takeaway drafts: 1 invoice of 6.
            Assert.Equal({"9|9|120|72|30|18", "Cash,Credit", "3|40", "1|6"}, Seen.ToArray())
        End Using
    End Sub
    ''' <summary>Runs act with the flag SAMER22 (Edit, Delete, Collect, Renumber of the POS table), which nothing in the program sets.</summary>
    Private Shared Sub With_SAMER22(ByVal act As Action)
        ' Finally clears the flag even when act throws, so a failing test cannot leave the flag
        ' set for later tests.
        SAMER22 = True
        Try
            act()
        Finally
            SAMER22 = False
        End Try
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub FindInvoiceByDateAndDailyNumberOpensItInItsPosScreen(ByVal lang As Integer)
        ' Without option 15 the toolbar's POS button opens the search by daily number.
        Using C As New Company(lang)
            ' A plain company without ReportsCompany's settings, so option 15 is off and the
            ' toolbar's POS button opens the search form.
            ReportSales.DaySales(C, Today)
            Dim Seen As New List(Of String)
            ' Daily number 4 is the day's first takeaway invoice (2 Burgers, 2 Colas: 24).
            Rpt.OnForm(Of FrmIAA23, FrmIAE23)(lang, Sub(F)
                                                        Rpt.G(F, "NumInv").Text = "4"
                                                        Rpt.G(F, "CmdOk").PerformClick()
                                                    End Sub)
            ' Handles the POS screen that a found invoice opens; Seen records its type and its
            ' total of 24.
            Rpt.OnForm(Of FrmQUABELIX2, FrmSNE2)(lang, Sub(F)
                                                           Seen.Add(F.GetType().Name & "|" & Val(Rpt.G(F, "Total").Text))
                                                           F.Close()
                                                       End Sub)
            Ui.Run(Sub() Company.Main.ToolS1.PerformClick())
            ' OK closes the search (its DialogResult); an unknown number is told.
            Rpt.OnForm(Of FrmIAA23, FrmIAE23)(lang, Sub(F)
                                                        ' 99 matches no invoice of the day, so no POS screen
                                                        ' opens and Seen keeps one entry.
                                                        Rpt.G(F, "NumInv").Text = "99"
                                                        Rpt.G(F, "CmdOk").PerformClick()
                                                    End Sub)
            Ui.OnMessage()
            ' Clears earlier messages so the count checked below holds only the unknown-number
            ' message from the second run.
            Ui.Messages.Clear()
            Ui.Run(Sub() Company.Main.ToolS1.PerformClick())
            Assert.Equal({If(lang = 0, "FrmQUABELIX2", "FrmSNE2") & "|24"}, Seen.ToArray())
            Assert.Equal(1, Ui.Messages.Count)
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub PosTableOpensAnInvoiceInItsPosScreen(ByVal lang As Integer)
        Using C = ReportsCompany(lang)
            Dim Seen As New List(Of String)
            ' Delivery only: its first invoice is the cash one of 26.
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F)
                                                      Dim DG As DataGridView = Rpt.G(F, "DG")
                                                      ' Setting the current cell makes row 0 the row that
                                                      ' P04 acts on.
                                                      DG.CurrentCell = DG.Rows(0).Cells(1)
                                                      Rpt.G(F, "P04").PerformClick()
                                                  End Sub)
            Rpt.OnForm(Of FrmQUABELIX3, FrmSNE3)(lang, Sub(F)
                                                           Seen.Add(F.GetType().Name & "|" & Val(Rpt.G(F, "Total").Text))
                                                           F.Close()
                                                       End Sub)
            ' A second table handler closes the table after the POS screen has closed, so Run can
            ' return.
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F) F.Close())
            ' The POS table's Edit, Delete, Collect and Renumber act only while SAMER22 is set.
            With_SAMER22(Sub() Ui.Run(Sub() Company.Main.MenuS13.PerformClick()))
            Assert.Equal({If(lang = 0, "FrmQUABELIX3", "FrmSNE3") & "|26"}, Seen.ToArray())
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub PosTableDeletesTheSelectedInvoice(ByVal lang As Integer)
        Using C = ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Dim Gone As Long = 0
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F)
                                                      Dim DG As DataGridView = Rpt.G(F, "DG")
                                                      DG.ClearSelection()
                                                      DG.Rows(0).Selected = True
                                                      ' Reads the invoice number before the delete,
                                                      ' because the row is gone afterwards.
                                                      Gone = CLng(DG.Rows(0).Cells(0).Value)
                                                      Rpt.G(F, "P03").PerformClick()
                                                      ' The deleted invoice of 22 leaves 8 rows, quantity
                                                      ' 8 and a total of 120 - 22 = 98.
                                                      Seen.Add(Rpt.Snap(F, "TQty", "STotal"))
                                                      F.Close()
                                                  End Sub)
            With_SAMER22(Sub() Ui.Run(Sub() Company.Main.MenuS14.PerformClick()))
            ' The first invoice (eat-in cash, 22) is gone with its lines and price rows.
            Assert.Equal({"8|8|98"}, Seen.ToArray())
            Assert.Equal(8L, CLng(C.Scalar("SELECT Count(*) FROM Stock_F")))
            ' Its lines (Stock_G by Number) and its price rows (Stock_D by NumInv) must both be
            ' gone with the invoice.
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_G WHERE Number = " & Gone)))
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_D WHERE NumInv = " & Gone)))
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub CollectMergesTheDaysLikeInvoices(ByVal lang As Integer)
        Using C = ReportsCompany(lang)
            ' A second takeaway cash invoice (1 Burger: 10) joins the first (24) when collected.
            ReportSales.Sell(9, Today, "Cash", {ReportSales.Burger, 1, 10})
            Dim Seen As New List(Of String)
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F)
                                                      Seen.Add(Rpt.Snap(F, "TQty", "STotal", "TCash"))
                                                      Rpt.G(F, "P10").PerformClick()
                                                  End Sub)
            Rpt.OnForm(Of FrmCollA, FrmCollE)(lang, Sub(F) Rpt.G(F, "CmdOk").PerformClick())
            Ui.OnMessage(DialogResult.Yes)
            ' The table is read again once the collecting dialog has closed.
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F) Rpt.When_(Function() Not Application.OpenForms.OfType(Of FrmCollA).Any() And Not Application.OpenForms.OfType(Of FrmCollE).Any(),
                                                                   Sub()
                                                                       Seen.Add(Rpt.Snap(F, "TQty", "STotal", "TCash"))
                                                                       F.Close()
                                                                   End Sub))
            With_SAMER22(Sub() Ui.Run(Sub() Company.Main.MenuS12.PerformClick()))
            ' Collecting removes one row while the quantity, the total of 50 and cash of 34 stay
            ' the same.
            Assert.Equal({"4|4|50|34", "3|3|50|34"}, Seen.ToArray())
            ' The surviving takeaway cash invoice now carries 24 + 10 = 34.
            Assert.Equal(34.0, CDbl(C.Scalar("SELECT SolNet FROM Stock_F WHERE CodeInv = 9 And PayE = 'Cash' And Send = 1")))
            ' The Burger lines join into one of 3; the 2 Colas stay.
            Assert.Equal("3|2", String.Join("|", C.Query("SELECT G.Qty FROM Stock_G G JOIN Stock_F F ON F.Number = G.Number WHERE F.CodeInv = 9 And F.PayE = 'Cash' And F.Send = 1 ORDER BY G.Code").Rows.Cast(Of DataRow).Select(Function(R) CStr(R(0)))))
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub CollectMergesTheLinesOfAProductCodeWithAnApostrophe(ByVal lang As Integer)
        Using C = ReportsCompany(lang)
            ' Fries, code P'3 as typed on its product card, on two more takeaway cash invoices: 1 (5), 2 (10).
            C.Query("INSERT INTO Stock_A (Code, NameA, NameE, NoPec, NoPecE, Gather, SGroup, Type1, NumType, DefType, Sale01, Pur01, Money, RMoney, SP) VALUES ('P''3', 'Fries', 'Fries', 'مخزنية', 'Stock', 0, 'Food', 'Piece', 1, 0, 5, 1, 'Dollar', '$', 0)")
            ' Both sales use a code with an apostrophe, so collecting must handle that code in its
            ' own queries.
            ReportSales.Sell(9, Today, "Cash", {"P'3", 1, 5})
            ReportSales.Sell(9, Today, "Cash", {"P'3", 2, 5})
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F) Rpt.G(F, "P10").PerformClick())
            Rpt.OnForm(Of FrmCollA, FrmCollE)(lang, Sub(F) Rpt.G(F, "CmdOk").PerformClick())
            Ui.OnMessage(DialogResult.Yes)
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F) Rpt.When_(Function() Not Application.OpenForms.OfType(Of FrmCollA).Any() And Not Application.OpenForms.OfType(Of FrmCollE).Any(), Sub() F.Close()))
            With_SAMER22(Sub() Ui.Run(Sub() Company.Main.MenuS12.PerformClick()))
            ' Both join the day's takeaway cash invoice (24): 39, the Fries one line of 3 (15) that keeps its price row.
            Dim Survivor = " FROM Stock_F F JOIN Stock_G G ON F.Number = G.Number WHERE F.CodeInv = 9 And F.PayE = 'Cash' And F.Send = 1 And G.Code = 'P''3'"
            ' 24 + 5 + 10 gives 39; the two Fries lines merge into quantity 1 + 2 = 3 and total 5
            ' + 10 = 15.
            Assert.Equal("39|3|15", String.Join("|", C.Query("SELECT F.SolNet, G.Qty, G.Total" & Survivor).Rows.Cast(Of DataRow).Select(Function(R) R(0) & "|" & R(1) & "|" & R(2))))
            ' After the merge, exactly one price row for P'3 is left on the surviving invoice.
            Assert.Equal(1L, CLng(C.Scalar("SELECT Count(*) FROM Stock_D D JOIN Stock_F F ON F.Number = D.NumInv WHERE F.CodeInv = 9 And F.PayE = 'Cash' And F.Send = 1 And D.CodeB = 'P''3'")))
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub RenumberGivesThePosInvoicesConsecutiveNumbers(ByVal lang As Integer)
        Using C = ReportsCompany(lang)
            ' P11 asks for confirmation, and the Yes handler below answers it.
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F) Rpt.G(F, "P11").PerformClick())
            Ui.OnMessage(DialogResult.Yes)
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F) F.Close())
            ' Paid and held orders are numbered apart when saved, so numbers repeat.
            Assert.NotEqual(9L, CLng(C.Scalar("SELECT Count(DISTINCT NumB) FROM Stock_F")))
            With_SAMER22(Sub() Ui.Run(Sub() Company.Main.MenuS14.PerformClick()))
            Dim T = C.Query("SELECT NumB FROM Stock_F ORDER BY Number")
            ' After renumbering, NumB follows Number order from 1 to 9 with no repeats.
            Assert.Equal("1,2,3,4,5,6,7,8,9", String.Join(",", T.Rows.Cast(Of DataRow).Select(Function(R) CStr(R(0)))))
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub PosTableReportShowsTheListedInvoices(ByVal lang As Integer)
        Using C = ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F) Rpt.G(F, "P05").PerformClick())
            Ui.OnForm(Of FrmReport)(Sub(F)
                                        Dim T = Rpt.Viewer_Table(F)
                                        ' Counts the rows in the viewer's data table and sums
                                        ' their SolNet.
                                        Seen.Add(T.Rows.Count & "|" & T.Rows.Cast(Of DataRow).Sum(Function(R) CDbl(R("SolNet"))))
                                        F.Close()
                                    End Sub)
            Rpt.OnForm(Of FrmIAA1, FrmIAE1)(lang, Sub(F) F.Close())
            ' MenuS11 shows the eat-in invoices, so the report holds 3 rows of 22 + 10 + 6 = 38.
            Ui.Run(Sub() Company.Main.MenuS11.PerformClick())
            ' Eat in only: 22 + 10 + 6.
            Assert.Equal({"3|38"}, Seen.ToArray())
        End Using
    End Sub
End Class
