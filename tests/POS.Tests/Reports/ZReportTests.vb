Imports POS

''' <summary>
''' Daily Reports: the Z report and the Z reports table. The Save button of the Z
''' report is shown only with the flag ELVIZA22, which nothing in the program sets; the tests set
''' it for the screen's life, as the missing code that grants it would.
''' </summary>
Public Class ZReportTests
    ''' <summary>
    ''' Opens the Z report from the toolbar on today's sales, notes what it shows and saves it; with
    ''' slip, prints the saved report (P10) and adds its page's text.
    ''' </summary>
    Public Shared Function Save_Z(ByVal lang As Integer, Optional ByVal slip As Boolean = False) As List(Of String)
        Dim Seen As New List(Of String)
        ELVIZA22 = True
        Try
            Rpt.OnForm(Of FrmIAA33, FrmIAE33)(lang, Sub(F)
                                                        Seen.Add(CType(Rpt.G(F, "DG"), DataGridView).RowCount & "|" & Val(Rpt.G(F, "Total").Text) & "|" & Val(Rpt.G(F, "Money").Text) & "|" & Val(Rpt.G(F, "SolM").Text) & "|" & Val(Rpt.G(F, "RMoney").Text))
                                                        Rpt.G(F, "CmdSave").PerformClick()
                                                    End Sub)
            Ui.OnMessage(DialogResult.Yes)
            Rpt.OnForm(Of FrmIAA33, FrmIAE33)(lang, Sub(F)
                                                        Seen.Add(Rpt.G(F, "NumInv").Text)
                                                        If slip Then Seen.AddRange(DailySalesTests.Pages(1, Sub() Rpt.G(F, "P10").PerformClick()))
                                                        F.Close()
                                                    End Sub)
            Ui.Run(Sub() Company.Main.ToolS33.PerformClick())
        Finally
            ELVIZA22 = False
        End Try
        Return Seen
    End Function

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ZReportIsComputedAndSavedAndWithTheOptionRemovesTheDaysSalesWithTheirStock(ByVal lang As Integer)
        Using C As New Company(lang)
            ' Option M99: delete the day's sales once its Z report is saved.
            C.Query("UPDATE Emp_Users SET U99 = 1")
            C.Open()
            ReportSales.DaySales(C, Today)
            Assert.Equal(-9.0, CDbl(C.Scalar("SELECT NumNow1 FROM Stock_A WHERE Code = 'P1'")))
            Dim Seen = Save_Z(lang)
            ' One line per category, service type and payment: 9. The Z report splits by the
            ' invoices' payment kind, and a held order keeps the screen's default "Cash": cash 72 +
            ' 18 held, card 30, grand total 120.
            Assert.Equal({"9|120|90|30|0", "Z1"}, Seen.ToArray())
            Dim Z = C.Query("SELECT * FROM ACC_S")
            Assert.Equal(1, Z.Rows.Count)
            Assert.Equal("Z1", Z.Rows(0)("NumInv"))
            Assert.Equal(120.0, CDbl(Z.Rows(0)("Total")))
            Assert.Equal(9L, CLng(C.Scalar("SELECT Count(*) FROM Stock_J WHERE NumInv = " & Z.Rows(0)("Number"))))
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_F")))
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_G")))
            Assert.Equal(0.0, CDbl(C.Scalar("SELECT NumNow1 FROM Stock_A WHERE Code = 'P1'")))
            Assert.Equal(0.0, CDbl(C.Scalar("SELECT UNumNow1 FROM Stock_A WHERE Code = 'P2'")))
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ZReportsTableListsTheSavedZAndTheDailyTotals(ByVal lang As Integer)
        Using C = PosTableTests.ReportsCompany(lang)
            Dim Z = Save_Z(lang, True)
            ' The slip of Z1: each category's sales and each type's total, cash (with the held
            ' order), card and the grand total. The Arabic words do not read back from the page.
            Assert.Equal("", DailySalesTests.Lacks(Z.Last(), If(lang = 1, {"Z.Report:Z1", "Drinks8.00", "Food30.00", "EatinTotal38.00", "Cash90.00", "CreditCard30.00", "GrandTotal120.00"}, {"Z1:", "8Drinks", "30Food", "38", "90", "120"})))
            ' Without option M99 the sales stay.
            Assert.Equal(9L, CLng(C.Scalar("SELECT Count(*) FROM Stock_F")))
            Dim Seen As New List(Of String)
            Rpt.OnForm(Of FrmIAA34, FrmIAE34)(lang, Sub(F)
                                                        Dim DG As DataGridView = Rpt.G(F, "DG")
                                                        Seen.Add(DG.RowCount & "|" & Rpt.Amount(Rpt.G(F, "TQty")) & "|" & CStr(DG.Rows(0).Cells("NumInv").Value) & "|" & Val(CStr(DG.Rows(0).Cells("Total").Value)))
                                                        Rpt.G(F, "Option2").Checked = True
                                                        Seen.Add(DG.RowCount & "|" & Val(CStr(DG.Rows(0).Cells("STotal").Value)) & "|" & Val(CStr(DG.Rows(0).Cells("SEatin").Value)) & "|" & Val(CStr(DG.Rows(0).Cells("STakeaway").Value)) & "|" & Val(CStr(DG.Rows(0).Cells("SDelivery").Value)))
                                                        Rpt.Empty_Range(F)
                                                        Seen.Add(CStr(DG.RowCount))
                                                        F.Close()
                                                    End Sub)
            Ui.Run(Sub() Company.Main.MenuS34.PerformClick())
            ' One Z report of 120; the day's totals: eat in 22 + 10 + 6, takeaway 24 + 10 + 6,
            ' delivery 26 + 10 + 6.
            Assert.Equal({"1|1|Z1|120", "1|120|38|40|42", "0"}, Seen.ToArray())
        End Using
    End Sub
End Class
