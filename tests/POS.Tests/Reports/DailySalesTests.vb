Imports POS

''' <summary>Daily Reports: detailed and summary daily sales and their receipt prints (R15, R16).</summary>
Public Class DailySalesTests
    Public Const PdfFolder As String = "/root/PDF"

    ''' <summary>
    ''' Runs print and waits for CUPS-PDF to write a new file; returns how many came. Earlier tests'
    ''' pages still in the printer's queue are let through first.
    ''' </summary>
    Public Shared Function Printed(ByVal print As Action) As Integer
        Dim Queue = DateTime.Now.AddMinutes(3)
        Do While EatIn.Run("lpstat", "-o PDF").Trim <> "" And DateTime.Now < Queue
            Threading.Thread.Sleep(300)
        Loop
        Threading.Thread.Sleep(700)
        Dim Before = IO.Directory.GetFiles(PdfFolder).ToList()
        print()
        Dim Until = DateTime.Now.AddSeconds(30)
        Do
            Dim Added = IO.Directory.GetFiles(PdfFolder).Where(Function(X) Not Before.Contains(X) AndAlso New IO.FileInfo(X).Length > 0).Count()
            If Added > 0 Then Return Added
            Threading.Thread.Sleep(200)
        Loop While DateTime.Now < Until
        Return 0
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

    Private Shared Sub Check_Sales(ByVal lang As Integer, ByVal detailed As Boolean, ByVal expected As String)
        Using C = PosTableTests.ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Dim Act As Action(Of Object) = Sub(F)
                                               Seen.Add(Sales_Snap(F))
                                               Seen.Add("printed " & Printed(Sub() Rpt.G(F, "P10").PerformClick()))
                                               Seen.Add("printed " & Printed(Sub() Rpt.G(F, "P02").PerformClick()))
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
            ' The day: cash 72, card 30, held and on account 18, grand total 120; both receipts
            ' print; a day without invoices shows nothing.
            Assert.Equal({expected, "printed 1", "printed 1", "0"}, Seen.ToArray())
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub DetailedDailySalesMatchTheInvoicesAndPrint(ByVal lang As Integer)
        ' One row per product and service type: 2 products x 3 types.
        Check_Sales(lang, True, "6|120|72|30|18|120")
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub SummaryDailySalesMatchTheInvoicesAndPrint(ByVal lang As Integer)
        ' One row per category and service type: 2 categories x 3 types.
        Check_Sales(lang, False, "6|120|72|30|18|120")
    End Sub
End Class
