Imports System.Text.RegularExpressions
Imports POS

''' <summary>Daily Reports: detailed and summary daily sales and their receipt prints.</summary>
Public Class DailySalesTests
    ''' <summary>
    ''' The texts of the count pages that print makes, oldest first, told by the open company's file
    ''' name in their header (ReportsCompany); the shared printer may still be busy with other tests'.
    ''' </summary>
    Public Shared Function Pages(ByVal count As Integer, ByVal print As Action) As List(Of String)
        Dim Start = DateTime.Now
        print()
        Return Pdfs.Since(Start, DataName, count, 180)
    End Function

    ''' <summary>
    ''' The parts that begin no line of page, "|"-joined: "" when it shows them all. The direction
    ''' marks and control characters of the extraction go first; a part must not run on into a
    ''' digit, point or slash (so "18" is neither "180" nor the date "18/..").
    ''' </summary>
    Public Shared Function Lacks(ByVal page As String, ByVal ParamArray parts() As String) As String
        page = New String(page.Where(Function(c) c = ControlChars.Lf OrElse Not Char.IsControl(c) AndAlso Char.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.Format).ToArray())
        Return String.Join("|", parts.Where(Function(x) Not Regex.IsMatch(page, "(?m)^" & Regex.Escape(x) & "(?![0-9./])")))
    End Function

    ''' <summary>Grid rows, the sum of its amount column (SumOut), cash, card, credit and grand total.</summary>
    Private Shared Function Sales_Snap(ByVal F As Object) As String
        Dim DG As DataGridView = Rpt.G(F, "DG")
        Dim Sum As Double = 0
        For Each R As DataGridViewRow In DG.Rows
            Sum += Val(CStr(R.Cells("SumOut").Value))
        Next
        Return DG.RowCount & "|" & Sum & "|" & Rpt.Amount(Rpt.G(F, "TCash")) & "|" & Rpt.Amount(Rpt.G(F, "TCredit")) & "|" & Rpt.Amount(Rpt.G(F, "TDebit")) & "|" & Rpt.Amount(Rpt.G(F, "TTotal"))
    End Function

    Private Shared Sub Check_Sales(ByVal lang As Integer, ByVal detailed As Boolean, ByVal expected As String, ByVal lines() As String)
        Using C = PosTableTests.ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Dim Act As Action(Of Object) = Sub(F)
                                               Seen.Add(Sales_Snap(F))
                                               Dim P = Pages(2, Sub()
                                                                    Rpt.G(F, "P10").PerformClick()
                                                                    Rpt.G(F, "P02").PerformClick()
                                                                End Sub)
                                               Seen.Add(P.Count & " pages")
                                               If P.Count = 2 Then
                                                   ' The slip: its lines, each type's total, cash, card, on account and the grand total.
                                                   Seen.Add(Lacks(P(0), lines.Concat(If(lang = 1, {"Eatin", "Total38.00", "Cash72.00", "CreditCard30.00", "Credit18.00", "GrandTotal120.00"}, {"38", "72", "30", "18", "120"})).ToArray()))
                                                   ' The summary slip: the grand total.
                                                   Seen.Add(Lacks(P(1), If(lang = 1, {"GrandTotal", "120.00", "******"}, {"120.00", "******"})))
                                               End If
                                               Rpt.G(F, "SDate").Value = Today.AddDays(-20)
                                               Rpt.Call_(F, "Flex_Ref")
                                               Seen.Add(CStr(CType(Rpt.G(F, "DG"), DataGridView).RowCount))
                                               F.Close()
                                           End Sub
            If detailed Then
                Rpt.OnForm(Of FrmIAA31, FrmIAE31)(lang, Act)
                Ui.Run(Sub() Company.Main.ToolS31.PerformClick())
            Else
                Rpt.OnForm(Of FrmIAA32, FrmIAE32)(lang, Act)
                Ui.Run(Sub() Company.Main.ToolS32.PerformClick())
            End If
            ' The day: cash 72, card 30, held and on account 18, grand total 120; both slips print
            ' them; a day without invoices shows nothing.
            Assert.Equal({expected, "2 pages", "", "", "0"}, Seen.ToArray())
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub DetailedDailySalesMatchTheInvoicesAndPrint(ByVal lang As Integer)
        ' One row per product and service type: 2 products x 3 types. The Arabic slip's words do
        ' not read back from the page (pdftotext), so it is checked by its figures and names:
        ' amount, quantity, product.
        Check_Sales(lang, True, "6|120|72|30|18|120", If(lang = 1, {"DailySalesReport-Detailed", "Cola48.00", "Burger330.00"}, {"84Cola", "303Burger"}))
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub SummaryDailySalesMatchTheInvoicesAndPrint(ByVal lang As Integer)
        ' One row per category and service type: 2 categories x 3 types.
        Check_Sales(lang, False, "6|120|72|30|18|120", If(lang = 1, {"DailySalesReport-Summary", "Drinks48.00", "Food330.00"}, {"84Drinks", "303Food"}))
    End Sub
End Class
