Imports POS

''' <summary>Daily Reports: the cancelled products table.</summary>
Public Class CancelledItemsTests
    ''' <summary>
    ''' Runs once with lang 0 and once with lang 1; each run picks the matching one of the two
    ''' report forms named in the OnForm call below.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub CancelledItemsTableShowsALineDeletedFromASavedInvoice(ByVal lang As Integer)
        Using C = PosTableTests.ReportsCompany(lang)
            ' A Cola taken off the day's first saved invoice.
            Dim First As Long = CLng(C.Scalar("SELECT Min(Number) FROM Stock_F"))
            ' Cancels one Cola from the lowest-numbered invoice; the 1 and 2 passed here reappear
            ' as the figures expected in the first snapshot.
            ReportSales.Cancel_Line(First, "Cola", 1, 2)
            Dim Seen As New List(Of String)
            ' The handler is registered before the menu click below, so it runs on the form that
            ' the click opens.
            Rpt.OnForm(Of FrmIAA4, FrmIAE4)(lang, Sub(F)
                                                      Dim DG As DataGridView = Rpt.G(F, "DG")
                                                      Seen.Add(Rpt.Snap(F, "TQty", "Qty", "Total") & "|" & CStr(DG.Rows(0).Cells("Name").Value))
                                                      ' Filtering by a product that had nothing cancelled
                                                      ' and refreshing must leave the grid with no rows.
                                                      Rpt.G(F, "SName").Text = "Burger"
                                                      Rpt.Call_(F, "Flex_Ref")
                                                      Seen.Add(CStr(DG.RowCount))
                                                      ' With the name cleared and the range emptied, every
                                                      ' total label must fall back to zero.
                                                      Rpt.G(F, "SName").Text = ""
                                                      Rpt.Empty_Range(F)
                                                      Seen.Add(Rpt.Snap(F, "TQty", "Qty", "Total"))
                                                      F.Close()
                                                  End Sub)
            Ui.Run(Sub() Company.Main.MenuS4.PerformClick())
            ' The first entry is the snapshot figures joined to the first row's name, the second
            ' is the filtered row count, and the third is the emptied totals.
            Assert.Equal({"1|1|1|2|Cola", "0", "0|0|0|0"}, Seen.ToArray())
        End Using
    End Sub
End Class
