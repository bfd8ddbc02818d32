''' <summary>
''' Form holding a Crystal Reports viewer, which is set to 100 percent zoom when the form loads.
''' </summary>
Public Class FrmReport

    Private Sub FrmReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        CrystalReportViewer1.Zoom(100)
    End Sub


End Class
