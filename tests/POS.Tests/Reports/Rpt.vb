Imports System.Reflection
Imports POS

''' <summary>Small readers for the report screens' grids and total labels.</summary>
Public Class Rpt
    ''' <summary>Queues act for the Arabic form TA (lang 0) or the English form TE.</summary>
    Public Shared Sub OnForm(Of TA As Form, TE As Form)(ByVal lang As Integer, ByVal act As Action(Of Object))
        If lang = 0 Then Ui.OnForm(Of TA)(Sub(F) act(F)) Else Ui.OnForm(Of TE)(Sub(F) act(F))
    End Sub

    ''' <summary>The number after the last ':' of a label's text.</summary>
    Public Shared Function Amount(ByVal L As Object) As Double
        Dim S As String = L.Text.Replace("%", "")
        Return Val(S.Substring(S.LastIndexOf(":") + 1).Trim())
    End Function

    ''' <summary>"rows|amount of each named label" of form F's grid DG.</summary>
    Public Shared Function Snap(ByVal F As Object, ParamArray Labels() As String) As String
        Dim S As String = CType(G(F, "DG"), DataGridView).RowCount
        For Each N In Labels
            S &= "|" & Amount(G(F, N))
        Next
        Return S
    End Function

    ''' <summary>A control (or other Friend member) of a screen, by name.</summary>
    Public Shared Function G(ByVal F As Object, ByVal Name As String) As Object
        Return F.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(F)
    End Function

    ''' <summary>Runs a private routine of a screen (the one its keys or buttons call).</summary>
    Public Shared Sub Call_(ByVal F As Object, ByVal Name As String)
        F.GetType().GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(F, Nothing)
    End Sub

    ''' <summary>The rows FrmReport's viewer shows (its first grid).</summary>
    Public Shared Function Viewer_Table(ByVal F As FrmReport) As DataTable
        Dim G = Find_Grid(F.CrystalReportViewer1)
        Return CType(G.DataSource, DataTable).Copy()
    End Function

    Private Shared Function Find_Grid(ByVal C As Control) As DataGridView
        For Each X As Control In C.Controls
            If TypeOf X Is DataGridView Then Return X
            Dim G = Find_Grid(X)
            If G IsNot Nothing Then Return G
        Next
        Return Nothing
    End Function

    ''' <summary>Runs act once cond holds, polling on the UI thread (for a step that must wait for a dialog to finish).</summary>
    Public Shared Sub When_(ByVal cond As Func(Of Boolean), ByVal act As Action)
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               If Not cond() Then Return
                               T.Stop()
                               T.Dispose()
                               act()
                           End Sub
        T.Start()
    End Sub

    ''' <summary>Sets a past date range with no invoices on a report screen and refreshes it.</summary>
    Public Shared Sub Empty_Range(ByVal F As Object)
        G(F, "FDate").Value = Today.AddDays(-30)
        G(F, "TDate").Value = Today.AddDays(-20)
        Call_(F, "Flex_Ref")
    End Sub
End Class
