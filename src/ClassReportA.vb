Imports CrystalDecisions.CrystalReports.Engine
''' <summary>
''' Shows report NReport (Arabic numbers: 1, 2, 51, 53, 66, 67) over the data set DS in FrmReport.
''' The window is modal because the callers clear DS as soon as this returns.
''' </summary>
Public Class ClassReportA
    Public Shared Sub Print_Crystal(ByVal DS As DataSet, ByVal NReport As Integer, ByVal SFlag As Boolean)
        Dim Rpt As New ReportDocument
        Rpt.SetDataSource(DS)
        Select Case NReport
            Case 1 : FrmReport.Text = "قائمة بطاقات الحسابات"
            Case 2 : FrmReport.Text = "قائمة بطاقات الزبائن"
            Case 51 : FrmReport.Text = "قائمة أسعار المواد"
            Case 53 : FrmReport.Text = "جدول نقاط البيع"
            Case 66 : FrmReport.Text = "كشف حركة مادة"
            Case 67 : FrmReport.Text = "كشف حركة مجموعة"
        End Select
        FrmReport.RightToLeft = RightToLeft.Yes
        FrmReport.CrystalReportViewer1.ReportSource = Rpt
        FrmReport.ShowDialog()
    End Sub
End Class
