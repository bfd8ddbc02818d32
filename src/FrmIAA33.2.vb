Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class FrmIAA33
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the WHERE clause for the picked day into SS. If DatabaseType is not 0, 1 or 2, SS
    ''' keeps the caller's value and only the CodeInv filter is appended.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If DatabaseType = 0 Then
            SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            ' Type 1 wraps the date in # delimiters instead of quotes.
            SS = " Where [Date] = #" & Format(SDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
        End If

        SS &= " And [CodeInv] >= 8"

        ' This runs after the CodeInv filter is added, so the whole clause is passed through
        ' Replace_MySql.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub

    Private Sub DG_Size()
        On Error Resume Next
        With DG
            .Columns(0).Width = 100
            .Columns(2).Width = 100
            .Columns(3).Width = 100
            .Columns(4).Width = 100
            ' Column 1 takes whatever width the four fixed columns leave.
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With

        ' Each label gets a third of the strip's width, rounded by CInt, so the sum can differ
        ' slightly from the whole. For example, a width of 500 gives 167 per label and 501 in
        ' total.
        SEatin.Width = CInt(SubTotal.Width / 3)
        STakeaway.Width = CInt(SubTotal.Width / 3)
        SDelivery.Width = CInt(SubTotal.Width / 3)
    End Sub
End Class
