Imports System.IO
Imports System.Globalization
''' <summary>
''' Writes the grid DG (set by the caller before ShowDialog) to a CSV file that a spreadsheet
''' opens: the visible columns in their shown order under their captions, one line per row. The
''' file is UTF-8 with a byte order mark, so Arabic text opens correctly; numbers and dates are
''' written in invariant form so the spreadsheet reads them as values.
''' </summary>
Public Class ExpExcelE
    Public DG As DataGridView

    Private Sub ExpExcelE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ProgressBar1.Value = 0
        FileName.Text = Path.Combine(Path.Combine(Application.StartupPath, "Export"), DG.FindForm.Name & Format(Now, "_yyyyMMdd_HHmmss") & ".csv")
    End Sub

    Private Sub CmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBrowse.Click
        SaveFileDialog1.FileName = Path.GetFileName(FileName.Text)
        If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then FileName.Text = SaveFileDialog1.FileName
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim Cols As New List(Of DataGridViewColumn)
        Dim Line As New List(Of String)
        Dim C As DataGridViewColumn
        For Each C In DG.Columns
            If C.Visible Then Cols.Add(C)
        Next
        Cols.Sort(Function(C1, C2) C1.DisplayIndex.CompareTo(C2.DisplayIndex))
        Try
            Me.Cursor = Cursors.WaitCursor
            Directory.CreateDirectory(Path.GetDirectoryName(FileName.Text))
            Using W As New StreamWriter(FileName.Text, False, New System.Text.UTF8Encoding(True))
                For Each C In Cols
                    Line.Add(Csv_Text(C.HeaderText))
                Next
                W.WriteLine(String.Join(",", Line))
                ProgressBar1.Maximum = DG.Rows.Count + 1
                For Each Row As DataGridViewRow In DG.Rows
                    If Not Row.IsNewRow Then
                        Line.Clear()
                        For Each C In Cols
                            Line.Add(Csv_Text(Row.Cells(C.Index).Value))
                        Next
                        W.WriteLine(String.Join(",", Line))
                    End If
                    ProgressBar1.Value = Row.Index + 1
                Next
            End Using
            Me.Cursor = Cursors.Default
            MsgBox("The data were exported to the file :" & vbCrLf & FileName.Text, MsgBoxStyle.Information, STitle)
            Me.Close()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, STitle)
        End Try
    End Sub

    ' One CSV field: dates as yyyy-MM-dd (with the time when there is one), numbers with a point,
    ' and text quoted when it holds a comma, a quote or a line break.
    Private Function Csv_Text(ByVal V As Object) As String
        Dim S As String
        If TypeOf V Is Date Then
            If CDate(V).TimeOfDay.Ticks = 0 Then S = Format(V, "yyyy-MM-dd") Else S = Format(V, "yyyy-MM-dd HH:mm:ss")
        ElseIf TypeOf V Is IFormattable AndAlso IsNumeric(V) Then
            S = CType(V, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
        Else
            S = Convert.ToString(V)
        End If
        If S.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then S = """" & S.Replace("""", """""") & """"
        Return S
    End Function
End Class
