Partial Public Class FrmIAE33
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the Where clause into SS for the day picked in SDate. Only types 0, 1 and 2 replace
    ''' SS; for any other type the caller's text is kept and just the And part is added.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        ' On Error Resume Next
        If DatabaseType = 0 Then
            SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            ' Type 1 wraps the date in # instead of quotes, as a date literal rather than a
            ' string.
            SS = " Where [Date] = #" & Format(SDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
        End If
        SS &= " And [CodeInv] >= 8"
        ' Runs last so the MySQL rewrite sees the whole clause, including the CodeInv filter.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub
    Private Sub DG_Size()
        ' On Error Resume Next
        With DG 'تحديد أحجام الأعمدة في الجدول الفرعي
            ' Columns 0, 2, 3 and 4 stay at 100 and column 1 takes the remaining width, so the
            ' grid needs at least five columns.
            .Columns(0).Width = 100
            .Columns(2).Width = 100
            .Columns(3).Width = 100
            .Columns(4).Width = 100
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
        ' Width / 3 is a Double rounded into Integer: a 400 wide strip gives 133 per label.
        SEatin.Width = SubTotal.Width / 3
        STakeaway.Width = SubTotal.Width / 3
        SDelivery.Width = SubTotal.Width / 3
    End Sub
End Class
