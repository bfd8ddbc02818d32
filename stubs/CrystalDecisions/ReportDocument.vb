' Stands in for Crystal Reports' ReportDocument (CrystalDecisions.CrystalReports.Engine): holds the data set a report is drawn from.
Namespace Global.CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Friend DataSource As DataSet

        Public Sub SetDataSource(ByVal dataSet As DataSet)
            DataSource = dataSet
        End Sub
    End Class
End Namespace
