Imports CrystalDecisions.CrystalReports.Engine
''' <summary>
''' Shows report NReport (English numbers: 101, 102, 151, 153, 166, 167) over the data set DS in
''' FrmReport. A module, so the unqualified Print_Crystal call (FrmINE25) reaches it; ClassReportA
''' is a class so that the name is not ambiguous. The window is modal because the callers clear DS
''' as soon as this returns.
''' </summary>
Public Module ClassReportE
    Public Sub Print_Crystal(ByVal DS As DataSet, ByVal NReport As Integer, ByVal SFlag As Boolean)
        Dim Rpt As New ReportDocument
        Rpt.SetDataSource(DS)
        Select Case NReport
            Case 101 : FrmReport.Text = "Accounts Table"
            Case 102 : FrmReport.Text = "Customers Table"
            Case 151 : FrmReport.Text = "Products Price List"
            Case 153 : FrmReport.Text = "Point of Sale Table"
            Case 166 : FrmReport.Text = "Product Statement"
            Case 167 : FrmReport.Text = "Category Statement"
        End Select
        FrmReport.RightToLeft = RightToLeft.No
        FrmReport.CrystalReportViewer1.ReportSource = Rpt
        FrmReport.ShowDialog()
    End Sub
End Module
