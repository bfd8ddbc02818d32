' Stands in for Crystal Reports' CrystalReportViewer (CrystalDecisions.Windows.Forms): shows the report's data set as grids, one tab per table.
Namespace Global.CrystalDecisions.Windows.Forms
    Public Enum ToolPanelViewType
        None
    End Enum

    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly Tabs As New System.Windows.Forms.TabControl
        Private Source As Object
        Private ZoomLevel As Integer = 100

        Public Property ActiveViewIndex As Integer
        Public Property ShowGroupTreeButton As Boolean = True
        Public Property ShowParameterPanelButton As Boolean = True
        Public Property ShowRefreshButton As Boolean = True
        Public Property ToolPanelView As ToolPanelViewType

        Public Sub New()
            Tabs.Dock = System.Windows.Forms.DockStyle.Fill
            Controls.Add(Tabs)
        End Sub

        ' A ReportDocument shows the data set given to its SetDataSource; a DataSet shows itself.
        Public Property ReportSource As Object
            Get
                Return Source
            End Get
            Set(ByVal value As Object)
                Source = value
                Show_Data()
            End Set
        End Property

        ' The level is a percentage of the grids' normal text size.
        Public Sub Zoom(ByVal zoomLevel As Integer)
            Me.ZoomLevel = zoomLevel
            For Each Page As System.Windows.Forms.TabPage In Tabs.TabPages
                Page.Controls(0).Font = Grid_Font()
            Next
        End Sub

        Private Function Grid_Font() As System.Drawing.Font
            Dim Size As Single = 9.0!
            ' Levels 1 and 2, which Crystal uses for page width and whole page, keep the 9-point
            ' text here; larger levels scale it, so 150 gives 9 × 150 / 100 = 13.5 points.
            If ZoomLevel > 2 Then Size = 9.0! * ZoomLevel / 100
            Return New System.Drawing.Font("Tahoma", Size)
        End Function

        Private Sub Show_Data()
            Dim DS As DataSet = Nothing
            ' Only a ReportDocument or a DataSet shows anything here, while Crystal also loads a
            ' report file given as a path.
            If TypeOf Source Is CrystalDecisions.CrystalReports.Engine.ReportDocument Then
                DS = CType(Source, CrystalDecisions.CrystalReports.Engine.ReportDocument).DataSource
            ElseIf TypeOf Source Is DataSet Then
                DS = CType(Source, DataSet)
            End If
            Tabs.TabPages.Clear()
            If DS Is Nothing Then Exit Sub
            For Each Table As DataTable In DS.Tables
                Dim Page As New System.Windows.Forms.TabPage(Table.TableName)
                Dim Grid As New System.Windows.Forms.DataGridView
                Grid.Dock = System.Windows.Forms.DockStyle.Fill
                Grid.ReadOnly = True
                Grid.AllowUserToAddRows = False
                Grid.AllowUserToDeleteRows = False
                Grid.Font = Grid_Font()
                Grid.DataSource = Table
                Page.Controls.Add(Grid)
                Tabs.TabPages.Add(Page)
            Next
        End Sub
    End Class
End Namespace
