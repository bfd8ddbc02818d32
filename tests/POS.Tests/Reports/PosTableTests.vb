Imports POS

''' <summary>Daily Reports: the POS invoice table and what it opens (issue "Daily Reports", R1-R8).</summary>
Public Class PosTableTests
    ''' <summary>A company whose user has option C15 "POS Table" (the Daily Reports menu), with the day's sales.</summary>
    Public Shared Function ReportsCompany(ByVal lang As Integer, Optional ByVal sales As Boolean = True) As Company
        Dim C As New Company(lang)
        C.Query("UPDATE Constants SET Check15 = 1")
        ' Printer 1 (receipts) is the CUPS PDF printer.
        C.Query("UPDATE Others SET Text01 = 'PDF'")
        C.Open()
        Assert.True(Company.Main.ReportsMenu.Visible Or Users_Check(15))
        If sales Then ReportSales.DaySales(C, Today)
        Return C
    End Function

    ''' <summary>The number after the last ':' of a total label.</summary>
    Public Shared Function Amount(ByVal L As Object) As Double
        Return Val(L.Text.Substring(L.Text.LastIndexOf(":") + 1).Trim())
    End Function

    <Theory, InlineData(0), InlineData(1)>
    Public Sub PosTableListsTheInvoicesWithTheirTotalsAndItsFiltersNarrowThem(ByVal lang As Integer)
        Using C = ReportsCompany(lang)
            Dim Seen As New List(Of String)
            Dim Check = Sub(DG As DataGridView, CodeInv As ComboBox, Drafts As CheckBox, TQty As Object, STotal As Object, TCash As Object, TCredit As Object, TDebit As Object)
                            Seen.Add(DG.RowCount & "|" & Amount(TQty) & "|" & Amount(STotal) & "|" & Amount(TCash) & "|" & Amount(TCredit) & "|" & Amount(TDebit))
                            CodeInv.SelectedIndex = 2
                            Seen.Add(DG.RowCount & "|" & Amount(STotal))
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
            Ui.Run(Sub() Company.Main.MenuS14.PerformClick())
            ' All 9 invoices: cash 72, card 30, held and on account 18, total 120; takeaway only: 3
            ' invoices, 24 + 10 + 6; takeaway drafts: 1 invoice of 6.
            Assert.Equal({"9|9|120|72|30|18", "3|40", "1|6"}, Seen.ToArray())
        End Using
    End Sub
End Class
