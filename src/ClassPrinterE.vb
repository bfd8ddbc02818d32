Imports System.Drawing.Printing
''' <summary>
''' Prints a list screen's grid on the user's first printer (Users_Text01): the visible columns in
''' their shown order, laid out left to right, with Header at the top and Footer at the bottom of
''' every page. The callers set Header and Footer just before the call. A module, so the
''' unqualified Print_DataGridView calls of the English screens reach it; ClassPrinterA is a class so
''' that the name is not ambiguous.
''' </summary>
Public Module ClassPrinterE
    Private PDG As DataGridView
    Private Row_Index As Integer
    Private Page_No As Integer

    Public Sub Print_DataGridView(ByVal DG As DataGridView)
        Dim PD As New PrintDocument
        PDG = DG : Row_Index = 0 : Page_No = 0
        If Users_Text01 <> "" Then PD.PrinterSettings.PrinterName = Users_Text01
        PD.DocumentName = Header
        AddHandler PD.PrintPage, AddressOf PrintPage
        Try
            PD.Print()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, STitle)
        End Try
    End Sub

    Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Everything is drawn in points, text only at a point: Mono's printing puts text drawn in a
        ' layout rectangle nowhere, and text in other units at a different scale from the lines.
        e.Graphics.PageUnit = GraphicsUnit.Point
        Dim F As New Font("Tahoma", 9)
        Dim FB As New Font("Tahoma", 11, FontStyle.Bold)
        Dim R As New RectangleF(e.MarginBounds.Left * 0.72!, e.MarginBounds.Top * 0.72!, e.MarginBounds.Width * 0.72!, e.MarginBounds.Height * 0.72!)
        Dim RowH As Single = F.GetHeight(e.Graphics) + 6
        Dim Cols As New List(Of DataGridViewColumn)
        Dim Total As Integer = 0
        Dim C As DataGridViewColumn
        For Each C In PDG.Columns
            If C.Visible Then Cols.Add(C) : Total += C.Width
        Next
        Cols.Sort(Function(C1, C2) C1.DisplayIndex.CompareTo(C2.DisplayIndex))
        If Total = 0 Then Total = 1
        Page_No += 1

        ' Header on every page, then the column captions.
        Dim Y As Single = R.Top
        Draw_Text(e.Graphics, Header & "", FB, R.Left, R.Width, Y, 1)
        Y += FB.GetHeight(e.Graphics) + 10
        Dim X As Single = R.Left
        For Each C In Cols
            Dim W As Single = R.Width * C.Width / Total
            e.Graphics.FillRectangle(Brushes.LightGray, X, Y, W, RowH)
            e.Graphics.DrawRectangle(Pens.Black, X, Y, W, RowH)
            Draw_Text(e.Graphics, C.HeaderText, F, X, W, Y + 3, 1)
            X += W
        Next
        Y += RowH

        ' Rows until the space above the footer is used up.
        Dim Bottom As Single = R.Bottom - RowH - 4
        Do While Row_Index < PDG.Rows.Count
            If PDG.Rows(Row_Index).IsNewRow Then Row_Index += 1 : Continue Do
            If Y + RowH > Bottom Then Exit Do
            X = R.Left
            For Each C In Cols
                Dim W As Single = R.Width * C.Width / Total
                e.Graphics.DrawRectangle(Pens.Black, X, Y, W, RowH)
                Draw_Text(e.Graphics, PDG.Rows(Row_Index).Cells(C.Index).FormattedValue & "", F, X, W, Y + 3, 0)
                X += W
            Next
            Y += RowH : Row_Index += 1
        Loop

        ' Footer and page number on every page.
        Draw_Text(e.Graphics, Footer & "    Page " & Page_No, F, R.Left, R.Width, R.Bottom - RowH, 0)
        If Row_Index < PDG.Rows.Count AndAlso PDG.Rows(Row_Index).IsNewRow Then Row_Index += 1
        e.HasMorePages = Row_Index < PDG.Rows.Count
    End Sub

    ' Draws S on one line inside the box from X to X + W: Align 0 at the left, 1 centred, 2 at the
    ' right. Text too long for the box loses characters from its end.
    Private Sub Draw_Text(ByVal G As Graphics, ByVal S As String, ByVal F As Font, ByVal X As Single, ByVal W As Single, ByVal Y As Single, ByVal Align As Integer)
        Dim SW As Single = G.MeasureString(S, F).Width
        Do While S.Length > 0 And SW > W - 4
            S = S.Substring(0, S.Length - 1)
            SW = G.MeasureString(S, F).Width
        Loop
        If Align = 0 Then
            G.DrawString(S, F, Brushes.Black, X + 2, Y)
        ElseIf Align = 1 Then
            G.DrawString(S, F, Brushes.Black, X + (W - SW) / 2, Y)
        Else
            G.DrawString(S, F, Brushes.Black, X + W - 2 - SW, Y)
        End If
    End Sub
End Module
