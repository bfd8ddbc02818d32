Imports System.IO
Imports System.Drawing.Printing
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports POS.ClsConnection
Imports MySql.Data.MySqlClient
Imports POS.Exchange
Imports POS.Module1

Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the kitchen ticket on one page. The form-level i holds the running vertical position
    ''' in pixels. On Error Resume Next skips any failing draw or lookup and keeps going.
    ''' </summary>
    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim MyHeight As Integer = 0
        Dim fontN = New Drawing.Font("Tahoma", 8)
        Dim fontBold = New Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim fontH = New Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim fontH3 = New Drawing.Font("Tahoma", 10, FontStyle.Bold)
        Dim MyStringF As New StringFormat()
        MyStringF.Alignment = StringAlignment.Center
        MyStringF.LineAlignment = StringAlignment.Center
        MyStringF.Trimming = StringTrimming.EllipsisCharacter
        MyStringF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        ' The logo is drawn from y 5 to y 105, so text under it starts at 110. Without a logo,
        ' text starts at 10.
        If File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        MyStringF.Alignment = StringAlignment.Center
        ' The large title line is printed only when there is no logo. The i = 10 test stands for
        ' "no logo was drawn".
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fontH, Brushes.Black, New RectangleF(5, i, 265, 20), MyStringF) : i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15

        End If
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** طلب سفري ***", fontH, Brushes.Black, New RectangleF(5, i, 265, 30), MyStringF) : i += 30

        End If
        MyStringF.Alignment = StringAlignment.Far
        i += 10
        e.Graphics.DrawString("رقم : " & PayTime.Text, fontH, Brushes.Black, 40, i, MyStringF)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", fontN, Brushes.Black, 220, i, MyStringF)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", fontN, Brushes.Black, 180, i, MyStringF)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", fontN, Brushes.Black, 175, i, MyStringF)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        MyStringF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer.Text, fontBold, Brushes.Black, New RectangleF(5, i + 20, 260, 30), MyStringF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 55, 20))
        MyStringF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكود", fontBold, Brushes.Black, New RectangleF(5, i + 50, 55, 20), MyStringF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i + 50, 30, 20))
        MyStringF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", fontBold, Brushes.Black, New RectangleF(60, i + 50, 30, 20), MyStringF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i + 50, 180, 20))
        MyStringF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", fontBold, Brushes.Black, New RectangleF(90, i + 50, 180, 20), MyStringF)
        ' This moves past the customer line (i+20 to i+50) and the column-title row (i+50 to
        ' i+70).
        i += 70
        Dim n As Integer
        With Me.DG1
            For n = 0 To .RowCount - 1
                ' Rows with an empty code are skipped, including the blank padding rows added
                ' after each order move.
                If .Item(2, n).Value <> "" Then
                    ' Rows where column 10 is -1 and column 12 is 0 print nothing and do not
                    ' advance i.
                    If Val(.Item(10, n).Value) = -1 And Val(.Item(12, n).Value) = 0 Then

                    Else

                        ' With this option, each row gets a second line showing NameE from
                        ' Stock_A. The box is 40 high, or 60 with a note. Without it, the box is
                        ' 20 high, or 40 with a note.
                        If Users_Check(27) Then
                            If .Item(15, n).Value <> "" Then
                                MyHeight = 60
                            Else
                                MyHeight = 40
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, MyHeight))
                            MyStringF.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, n).Value, fontN, Brushes.Black, New RectangleF(5, i, 55, MyHeight), MyStringF)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, MyHeight))
                            MyStringF.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, n).Value, fontBold, Brushes.Black, New RectangleF(60, i, 30, MyHeight), MyStringF)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, MyHeight))
                            MyStringF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, n).Value, fontN, Brushes.Black, New RectangleF(90, i, 180, 20), MyStringF)
                            ' Single quotes in the code are doubled so the value stays inside the
                            ' SQL string literal.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, n).Value), "'", "''") & "'", "Stock_A", DS)
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                MyStringF.Alignment = StringAlignment.Far
                                e.Graphics.DrawString((DS.Tables("Stock_A").Rows(0).Item("NameE").ToString), fontN, Brushes.Black, New RectangleF(90, i + 20, 180, 20), MyStringF)
                            End If
                            ' Empties the table before the next row's lookup.
                            DS.Clear()
                            ' The advances add up to the box height. For example, 20 here, plus 20
                            ' for a note, plus 20 below gives 60.
                            i += 20
                            If .Item(15, n).Value <> "" Then
                                MyStringF.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, n).Value, fontN, Brushes.Black, New RectangleF(90, i + 20, 180, 20), MyStringF)
                                i += 20
                            End If
                        Else


                            If .Item(15, n).Value <> "" Then
                                MyHeight = 40
                            Else
                                MyHeight = 20
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, MyHeight))
                            MyStringF.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, n).Value, fontN, Brushes.Black, New RectangleF(5, i, 55, MyHeight), MyStringF)


                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, MyHeight))
                            MyStringF.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, n).Value, fontBold, Brushes.Black, New RectangleF(60, i, 30, MyHeight), MyStringF)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, MyHeight))
                            MyStringF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, n).Value, fontN, Brushes.Black, New RectangleF(90, i, 180, 20), MyStringF)
                            If .Item(15, n).Value <> "" Then
                                MyStringF.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, n).Value, fontN, Brushes.Black, New RectangleF(90, i + 20, 180, 20), MyStringF)
                                i += 20
                            End If
                        End If
                        i += 20
                    End If
                End If
            Next
        End With
        ' Each time this page is rendered for a saved order (NumRec not 0), the copy counter goes
        ' up by one and is written to Stock_F. For example, a stored CPay of 2 prints as 3. An
        ' unsaved order prints the current CPay unchanged.
        If NumRec <> 0 Then CPay += 1 : Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        MyStringF.Alignment = StringAlignment.Near
        ' The copy count is drawn from CPay after the increment above, so it includes this copy.
        e.Graphics.DrawString("طلب " & CPay & " نسخة", fontBold, Brushes.Black, New RectangleF(5, i, 265, 20), MyStringF)
        MyStringF.Alignment = StringAlignment.Center
        ' gStr is shared, so it is rebuilt here right before drawing.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, fontBold, Brushes.Black, New RectangleF(5, i + 20, 265, 20), MyStringF)
        i += 40

        ' A note made only of spaces is not printed.
        If Note.Text.Trim <> "" Then
            MyStringF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, fontN, Brushes.Black, New RectangleF(5, i, 265, 40), MyStringF) : i += 40
        End If

        MyStringF.Alignment = StringAlignment.Center
        For n = 0 To 4
            If Users_ACC_T_Users_Footer(n) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(n), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15
            End If
        Next
        ' Everything is drawn on one page. Rows below the bottom of the paper do not continue onto
        ' another page.
        e.HasMorePages = False
    End Sub
    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim fontN = New Drawing.Font("Tahoma", 8)
        Dim fontBold = New Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim fontH = New Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim MyStringF As New StringFormat()
        MyStringF.Alignment = StringAlignment.Center
        MyStringF.LineAlignment = StringAlignment.Center
        MyStringF.Trimming = StringTrimming.EllipsisCharacter
        MyStringF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        MyStringF.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fontH, Brushes.Black, New RectangleF(5, 60, 265, 20), MyStringF)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), fontN, Brushes.Black, New RectangleF(5, 80, 265, 15), MyStringF)
        MyStringF.Alignment = StringAlignment.Near
        ' When there is no invoice number, PayTime is printed as the slip number.
        If Me.NumInv.Text = "" Then
            e.Graphics.DrawString("فاتورة رقم : " & Me.PayTime.Text, fontH, Brushes.Black, 265, 100, MyStringF)
        Else
            e.Graphics.DrawString("فاتورة رقم : " & Me.NumInv.Text, fontH, Brushes.Black, 265, 100, MyStringF)
        End If

        e.Graphics.DrawString("الزبون : " & Me.Customer.Text, fontH, Brushes.Black, 265, 130, MyStringF)

        MyStringF.Alignment = StringAlignment.Far
        ' A 1-pixel-high rectangle draws the top rule of the cancellation band between y 160 and
        ' 190.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        MyStringF.Alignment = StringAlignment.Far
        ' Section is aligned to the far side and the cancel label to the near side, in the same
        ' band.
        e.Graphics.DrawString("*" & Section & "*", fontBold, Brushes.Black, New RectangleF(5, 160, 260, 30), MyStringF)
        MyStringF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إلغاء الطلب", fontBold, Brushes.Black, New RectangleF(5, 160, 260, 30), MyStringF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))
        MyStringF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, fontBold, Brushes.Black, New RectangleF(5, 190, 265, 20), MyStringF)
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Appends every row with a code to OldDG, then empties DG1 for the next order.
    ''' </summary>
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next
        ' These locals hide the form-level i and n, so the print position is not changed here.
        Dim i, n As Integer
        With OldDG
            For i = 0 To DG1.RowCount - 1
                If DG1.Item(2, i).Value <> "" Then
                    .RowCount += 1
                    ' The yellow button shows that the previous-order list now holds items.
                    CmdAddOrder.BackColor = Color.Yellow
                    .Item(0, .RowCount - 1).Value = DG1.Item(0, i).Value
                    .Item(1, .RowCount - 1).Value = DG1.Item(1, i).Value
                    .Item(2, .RowCount - 1).Value = DG1.Item(2, i).Value
                    .Item(3, .RowCount - 1).Value = DG1.Item(3, i).Value
                    .Item(4, .RowCount - 1).Value = DG1.Item(4, i).Value
                    .Item(5, .RowCount - 1).Value = DG1.Item(5, i).Value
                    .Item(6, .RowCount - 1).Value = DG1.Item(6, i).Value
                    .Item(7, .RowCount - 1).Value = DG1.Item(7, i).Value
                    .Item(8, .RowCount - 1).Value = DG1.Item(8, i).Value
                    .Item(9, .RowCount - 1).Value = DG1.Item(9, i).Value
                    .Item(10, .RowCount - 1).Value = DG1.Item(10, i).Value
                    .Item(11, .RowCount - 1).Value = DG1.Item(11, i).Value
                    .Item(12, .RowCount - 1).Value = DG1.Item(12, i).Value
                    .Item(13, .RowCount - 1).Value = DG1.Item(13, i).Value
                    .Item(14, .RowCount - 1).Value = DG1.Item(14, i).Value
                    .Item(15, .RowCount - 1).Value = DG1.Item(15, i).Value
                    ' Column 16 is not copied, so it stays empty in OldDG.
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, i).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, i).Value
                    .Item(19, .RowCount - 1).Value = DG1.Item(19, i).Value
                End If
            Next
            ' The row count is read once when the loop starts, so removing row 0 that many times
            ' clears every row.
            For n = 0 To DG1.RowCount - 1
                Me.DG1.Rows.RemoveAt(0)
            Next
            ' 50 blank rows are added to type the next order into. The print loop skips them
            ' because their code is empty.
            DG1.RowCount += 50
            ' Totals are recalculated for the now-empty grid.
            Call SumNumbers()
        End With
    End Sub
    ''' <summary>
    ''' Opens the draft list. Nothing is loaded unless the dialog returns OK.
    ''' </summary>
    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim f As New FrmSMA1
        f.CodeInv = 9
        f.tFoFo = 0
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False
            ' Setting NumRec to the chosen record makes later ticket prints update its copy
            ' counter.
            NumRec = T_NumRec
            Call Fill_Card()
        End If
    End Sub
    ''' <summary>
    ''' Opens the invoice list. It loads the same way as the draft list but sets New_Edit(18) from a
    ''' different source.
    ''' </summary>
    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim f As New FrmSMA2
        f.CodeInv = 9
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = ELVIZA22
            dano = False
            NumRec = T_NumRec
            Call Fill_Card()
        End If
    End Sub
End Class
