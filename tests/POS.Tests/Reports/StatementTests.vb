Imports POS

''' <summary>Daily Reports: statements and movements.</summary>
Public Class StatementTests
    ' The day's sales (ReportSales.DaySales): 12 lines; 9 Burgers (90, cost 36) and 15 Colas (30, cost 7.5).

    <Theory, InlineData(0), InlineData(1)>
    Public Sub DailyProductsStatementListsTheLinesAndNarrowsToACategory(ByVal lang As Integer)
        ' Each test runs twice: lang 0 waits for the Arabic screen and lang 1 for the English one,
        ' since Rpt.OnForm picks the form type by lang.
        Using C = PosTableTests.ReportsCompany(lang)
            Dim Seen As New List(Of String)
            ' The step is only queued here. It runs after the menu click at the end opens the
            ' screen and Ui.Run's timer finds that screen visible and enabled.
            Rpt.OnForm(Of FrmIAA21, FrmIAE21)(lang, Sub(F)
                                                        ' These are the day's totals over its 12 lines. The
                                                        ' quantity is 9 Burgers + 15 Colas = 24, sales are
                                                        ' 90 + 30 = 120, and SumRet is 76.5, which is 120
                                                        ' less the costs 36 and 7.5.
                                                        Seen.Add(Rpt.Snap(F, "TQtyOut", "SumOut", "SumRet"))
                                                        Rpt.G(F, "SGroup").Text = "Food"
                                                        ' The category is typed in, and then the screen's
                                                        ' own reload routine is called by reflection, as its
                                                        ' keys or buttons would call it.
                                                        Rpt.Call_(F, "Flex_Ref")
                                                        ' With Food only, each service type gives 2 Burger
                                                        ' lines, one cash and one card, so 6 lines. That is
                                                        ' 9 Burgers and 90 in sales, and 90 − 36 = 54.
                                                        Seen.Add(Rpt.Snap(F, "TQtyOut", "SumOut", "SumRet"))
                                                        ' Empty_Range moves the dates to a window 30 to 20
                                                        ' days back, where every total is expected to be
                                                        ' zero.
                                                        Rpt.Empty_Range(F)
                                                        Seen.Add(Rpt.Snap(F, "TQtyOut", "SumOut", "SumRet"))
                                                        ' Closing the screen lets the menu click return, so
                                                        ' the run ends before its time limit.
                                                        F.Close()
                                                    End Sub)
            ' Ui.Run fails if a queued step never ran or if one of them threw.
            Ui.Run(Sub() Company.Main.MenuS21.PerformClick())
            ' There is one snapshot per state, in order: the whole day, Food only, then the empty
            ' range.
            Assert.Equal({"12|24|120|76.5", "6|9|90|54", "0|0|0|0"}, Seen.ToArray())
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub DailyCategoriesStatementListsTheLines(ByVal lang As Integer)
        Using C = PosTableTests.ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Rpt.OnForm(Of FrmIAA22, FrmIAE22)(lang, Sub(F)
                                                        ' The categories statement gives the same day totals
                                                        ' as the products statement.
                                                        Seen.Add(Rpt.Snap(F, "TQtyOut", "SumOut", "SumRet"))
                                                        Rpt.Empty_Range(F)
                                                        Seen.Add(Rpt.Snap(F, "TQtyOut", "SumOut", "SumRet"))
                                                        F.Close()
                                                    End Sub)
            Ui.Run(Sub() Company.Main.MenuS22.PerformClick())
            Assert.Equal({"12|24|120|76.5", "0|0|0|0"}, Seen.ToArray())
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ProductStatementShowsTheRunningBalanceAndItsReportTheSameRows(ByVal lang As Integer)
        Using C = PosTableTests.ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Dim Grid As New List(Of String)
            Rpt.OnForm(Of FrmIAA24, FrmIAE24)(lang, Sub(F)
                                                        ' The picker takes the product code P1. The next
                                                        ' queued step waits for the statement that its OK
                                                        ' opens.
                                                        Rpt.G(F, "BCode").Text = ReportSales.Burger
                                                        Rpt.G(F, "CmdOk").PerformClick()
                                                    End Sub)
            Rpt.OnForm(Of FrmINA24, FrmINE24)(lang, Sub(F)
                                                        Seen.Add(Rpt.Snap(F, "TQtyOut", "SumOut"))
                                                        ' Rased1 holds each row's running balance, collected
                                                        ' as text in grid order.
                                                        For Each R As DataGridViewRow In Rpt.G(F, "DG").Rows
                                                            Grid.Add(CStr(R.Cells("Rased1").Value))
                                                        Next
                                                        ' P12 opens the statement's report in FrmReport, and
                                                        ' the next step reads that report.
                                                        Rpt.G(F, "P12").PerformClick()
                                                    End Sub)
            Ui.OnForm(Of FrmReport)(Sub(F)
                                        ' Viewer_Table copies the viewer's first grid table, so
                                        ' its rows still hold once the form is closed.
                                        Seen.Add("report " & String.Join(",", Rpt.Viewer_Table(F).Rows.Cast(Of DataRow).Select(Function(R) CStr(R("Rased1")))))
                                        F.Close()
                                    End Sub)
            ' OK closes the picker (its DialogResult) once the statement is closed.
            Rpt.OnForm(Of FrmINA24, FrmINE24)(lang, Sub(F) F.Close())
            Ui.Run(Sub() Company.Main.MenuS24.PerformClick())
            ' The Burger sold 2, 1 on each service type: its balance runs down from 0, and the report
            ' holds the same rows.
            Assert.Equal("-2,-3,-5,-6,-8,-9", String.Join(",", Grid))
            ' There are 6 Burger lines (2 + 1 per service type), 9 Burgers in all, and 9 × 10 = 90
            ' in sales.
            Assert.Equal({"6|9|90", "report -2,-3,-5,-6,-8,-9"}, Seen.ToArray())
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub CategoryStatementShowsTheCategoryAndItsReportTheSameRows(ByVal lang As Integer)
        Using C = PosTableTests.ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Rpt.OnForm(Of FrmIAA25, FrmIAE25)(lang, Sub(F)
                                                        ' Drinks covers the Cola lines: the 1, 2 or 3 on
                                                        ' each cash invoice and the 3 on each held draft.
                                                        Rpt.G(F, "SGroup").Text = "Drinks"
                                                        Rpt.G(F, "CmdOk").PerformClick()
                                                    End Sub)
            Rpt.OnForm(Of FrmINA25, FrmINE25)(lang, Sub(F)
                                                        Seen.Add(Rpt.Snap(F, "TQtyOut", "SumOut"))
                                                        Rpt.G(F, "P12").PerformClick()
                                                    End Sub)
            Ui.OnForm(Of FrmReport)(Sub(F)
                                        Seen.Add("report " & Rpt.Viewer_Table(F).Rows.Count)
                                        F.Close()
                                    End Sub)
            Rpt.OnForm(Of FrmINA25, FrmINE25)(lang, Sub(F) F.Close())
            Ui.Run(Sub() Company.Main.MenuS25.PerformClick())
            ' There are 6 lines and 15 Colas, so the held drafts' 9 Colas count as well, and 15 ×
            ' 2 = 30. The report shows the same 6 rows.
            Assert.Equal({"6|15|30", "report 6"}, Seen.ToArray())
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub TotalProductsMovementSumsPerProduct(ByVal lang As Integer)
        Using C = PosTableTests.ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Rpt.OnForm(Of FrmIAA27, FrmIAE27)(lang, Sub(F)
                                                        ' Only SumOut is read here, so each snapshot is the
                                                        ' row count and the sales.
                                                        Seen.Add(Rpt.Snap(F, "SumOut"))
                                                        Rpt.Empty_Range(F)
                                                        Seen.Add(Rpt.Snap(F, "SumOut"))
                                                        F.Close()
                                                    End Sub)
            Ui.Run(Sub() Company.Main.MenuS27.PerformClick())
            ' There is one row per product, 90 for Burger and 30 for Cola, giving 120. The empty
            ' range has no rows.
            Assert.Equal({"2|120", "0|0"}, Seen.ToArray())
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub TotalCategoriesMovementSumsPerCategory(ByVal lang As Integer)
        Using C = PosTableTests.ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Rpt.OnForm(Of FrmIAA28, FrmIAE28)(lang, Sub(F)
                                                        Seen.Add(Rpt.Snap(F, "SumOut"))
                                                        Rpt.Empty_Range(F)
                                                        Seen.Add(Rpt.Snap(F, "SumOut"))
                                                        F.Close()
                                                    End Sub)
            Ui.Run(Sub() Company.Main.MenuS28.PerformClick())
            ' There is one row per category, 90 for Food and 30 for Drinks.
            Assert.Equal({"2|120", "0|0"}, Seen.ToArray())
        End Using
    End Sub
End Class
