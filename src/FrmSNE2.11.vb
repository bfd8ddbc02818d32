Imports System.Data
Imports System.Data.SqlClient
Imports System
Imports System.IO
Imports System.IO.Ports
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports CnnMySql = MySql.Data.MySqlClient.MySqlConnection
Imports CmdMySql = MySql.Data.MySqlClient.MySqlCommand
Imports DMySql = MySql.Data.MySqlClient
Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Any failing draw or stock lookup is skipped and the ticket keeps printing, so one bad
        ' row never stops the rest.
        On Error Resume Next
        Dim Y As Integer, R As Integer
        Dim a8, a7, a9 As Font
        Y = 0
        a8 = New Font("Tahoma", 8)
        a7 = New Font("Tahoma", 8, FontStyle.Bold)
        a9 = New Font("Tahoma", 14, FontStyle.Bold)
        Dim fmt As New StringFormat
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        fmt.Trimming = StringTrimming.EllipsisCharacter
        ' The logo fills 5 to 105, so the text starts at 110 under it, or at 10 without it.
        If File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        fmt.Alignment = StringAlignment.Center
        ' The large title line prints only when no logo was drawn (i is still 10); the logo takes
        ' its place.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), a9, Brushes.Black, New RectangleF(5, i, 265, 20), fmt)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
            i += 15
        End If
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** TAKE AWAY ***", a9, Brushes.Black, New RectangleF(5, i, 265, 30), fmt)
            i += 30
        End If

        fmt.Alignment = StringAlignment.Near
        i += 10
        e.Graphics.DrawString("No : " & PayTime.Text, a9, Brushes.Black, 20, i, fmt)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", a8, Brushes.Black, 220, i, fmt)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", a8, Brushes.Black, 180, i, fmt)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", a8, Brushes.Black, 200, i, fmt)
        End If
        ' Customer line at i+20, column headings at i+50 (20 high), then i += 70 puts the first
        ' item right under the headings.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, a7, Brushes.Black, New RectangleF(5, i + 20, 260, 30), fmt)
        ' Columns are Description 5-185, Qty 185-215, Code 215-270, together the 265 width used
        ' above.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 180, 20))
        fmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", a7, Brushes.Black, New RectangleF(5, i + 50, 180, 20), fmt)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i + 50, 30, 20))
        fmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", a7, Brushes.Black, New RectangleF(185, i + 50, 30, 20), fmt)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i + 50, 55, 20))
        fmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Code", a7, Brushes.Black, New RectangleF(215, i + 50, 55, 20), fmt)
        i += 70
        With DG1
            For R = 0 To .RowCount - 1
                ' Rows without a code in column 2 are blank entry rows and are not printed.
                If .Item(2, R).Value <> "" Then
                    ' Rows with column 10 = -1 and column 12 = 0 are left off the ticket.
                    If Val(.Item(10, R).Value) = -1 And Val(.Item(12, R).Value) = 0 Then
                    Else
                        ' With Users_Check(27) each item gets a second line with NameE from
                        ' Stock_A. The box height Y must match the i steps below. Example: 20 here
                        ' + 20 at the end = 40, or 60 with a note in column 15.
                        If Users_Check(27) = True Then
                            If .Item(15, R).Value <> "" Then
                                Y = 60
                            Else
                                Y = 40
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, Y))
                            fmt.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, R).Value, a8, Brushes.Black, New RectangleF(5, i, 180, 20), fmt)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, Y))
                            fmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, R).Value, a7, Brushes.Black, New RectangleF(185, i, 30, Y), fmt)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, Y))
                            fmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, R).Value, a7, Brushes.Black, New RectangleF(215, i, 55, Y), fmt)
                            ' Quotes in the code are doubled so a code containing an apostrophe
                            ' stays inside the SQL literal.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, R).Value), "'", "''") & "'", "Stock_A", DS)
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                fmt.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, a8, Brushes.Black, New RectangleF(5, i + 20, 180, 20), fmt)
                            End If
                            ' Emptied before the next row's lookup, so Rows(0) there never holds
                            ' this row's stock item.
                            DS.Clear()
                            i += 20
                            If .Item(15, R).Value <> "" Then
                                fmt.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, R).Value, a8, Brushes.Black, New RectangleF(5, i + 20, 180, 20), fmt)
                                i += 20
                            End If
                        Else
                            ' One line per item, 20 high, or 40 when a note in column 15 adds a
                            ' second line.
                            If .Item(15, R).Value <> "" Then
                                Y = 40
                            Else
                                Y = 20
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, Y))
                            fmt.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, R).Value, a8, Brushes.Black, New RectangleF(5, i, 180, 20), fmt)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, Y))
                            fmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, R).Value, a7, Brushes.Black, New RectangleF(185, i, 30, Y), fmt)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, Y))
                            fmt.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, R).Value, a7, Brushes.Black, New RectangleF(215, i, 55, Y), fmt)
                            If .Item(15, R).Value <> "" Then
                                fmt.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, R).Value, a8, Brushes.Black, New RectangleF(5, i + 20, 180, 20), fmt)
                                i += 20
                            End If
                        End If
                        i += 20
                    End If
                End If
            Next
        End With
        ' Only a loaded record (NumRec <> 0) has its copy count raised and saved to Stock_F. Every
        ' run of this handler adds one, so the number printed below counts every print of that
        ' record. An unsaved order prints the current CPay unchanged.
        If NumRec <> 0 Then
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        fmt.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Order " & CPay & " Copy", a7, Brushes.Black, New RectangleF(5, i, 265, 20), fmt)
        fmt.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, a7, Brushes.Black, New RectangleF(5, i + 20, 265, 20), fmt)
        i += 40
        ' The note prints only when it holds more than blanks, in a 40-high box.
        If Note.Text.Trim <> "" Then
            fmt.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, a8, Brushes.Black, New RectangleF(5, i, 265, 40), fmt)
            i += 40
        End If
        fmt.Alignment = StringAlignment.Center
        ' Y is reused here as the footer index; its box height is no longer needed.
        For Y = 0 To 4
            If Users_ACC_T_Users_Footer(Y) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(Y), a8, Brushes.Black, New RectangleF(5, i, 265, 15), fmt)
                i += 15
            End If
        Next
        ' The ticket is always one page; anything drawn below the page edge is not printed.
        e.HasMorePages = False

    End Sub
    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        On Error Resume Next
        Dim a8, a7, a9 As Font
        a8 = New Font("Tahoma", 8)
        a7 = New Font("Tahoma", 8, FontStyle.Bold)
        a9 = New Font("Tahoma", 14, FontStyle.Bold)
        Dim fmt As New StringFormat
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        fmt.Trimming = StringTrimming.EllipsisCharacter
        fmt.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), a9, Brushes.Black, New RectangleF(5, 60, 265, 20), fmt)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), a8, Brushes.Black, New RectangleF(5, 80, 265, 15), fmt)
        fmt.Alignment = StringAlignment.Near
        ' Without an invoice number the slip shows the PayTime number, as the order ticket does.
        If NumInv.Text = "" Then
            e.Graphics.DrawString("Invoice No : " & PayTime.Text, a9, Brushes.Black, 20, 100, fmt)
        Else
            e.Graphics.DrawString("Invoice No : " & NumInv.Text, a9, Brushes.Black, 20, 100, fmt)
        End If
        e.Graphics.DrawString("Customer : " & Customer.Text, a9, Brushes.Black, 20, 130, fmt)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        fmt.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", a7, Brushes.Black, New RectangleF(5, 160, 260, 30), fmt)
        fmt.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Cancel Order", a7, Brushes.Black, New RectangleF(5, 160, 260, 30), fmt)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))
        fmt.Alignment = StringAlignment.Center
        ' Adds the salesman's name after the time only when one is chosen.
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, a7, Brushes.Black, New RectangleF(5, 190, 265, 20), fmt)
        e.HasMorePages = False

    End Sub
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click

        On Error Resume Next
        Dim R As Integer, J As Integer
        With OldDG
            ' Each row with a code is added to the end of OldDG. Columns 0-15 and 17-19 are
            ' copied; column 16 stays empty.
            For R = 0 To DG1.RowCount - 1
                If DG1.Item(2, R).Value <> "" Then
                    .RowCount += 1
                    ' Yellow shows that at least one item has been moved.
                    CmdAddOrder.BackColor = Color.Yellow
                    .Item(0, .RowCount - 1).Value = DG1.Item(0, R).Value
                    .Item(1, .RowCount - 1).Value = DG1.Item(1, R).Value
                    .Item(2, .RowCount - 1).Value = DG1.Item(2, R).Value
                    .Item(3, .RowCount - 1).Value = DG1.Item(3, R).Value
                    .Item(4, .RowCount - 1).Value = DG1.Item(4, R).Value
                    .Item(5, .RowCount - 1).Value = DG1.Item(5, R).Value
                    .Item(6, .RowCount - 1).Value = DG1.Item(6, R).Value
                    .Item(7, .RowCount - 1).Value = DG1.Item(7, R).Value
                    .Item(8, .RowCount - 1).Value = DG1.Item(8, R).Value
                    .Item(9, .RowCount - 1).Value = DG1.Item(9, R).Value
                    .Item(10, .RowCount - 1).Value = DG1.Item(10, R).Value
                    .Item(11, .RowCount - 1).Value = DG1.Item(11, R).Value
                    .Item(12, .RowCount - 1).Value = DG1.Item(12, R).Value
                    .Item(13, .RowCount - 1).Value = DG1.Item(13, R).Value
                    .Item(14, .RowCount - 1).Value = DG1.Item(14, R).Value
                    .Item(15, .RowCount - 1).Value = DG1.Item(15, R).Value
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, R).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, R).Value
                    .Item(19, .RowCount - 1).Value = DG1.Item(19, R).Value
                End If
            Next
            ' The bound is read once at the start, so RemoveAt(0) runs once per original row and
            ' empties DG1.
            For J = 0 To DG1.RowCount - 1
                DG1.Rows.RemoveAt(0)
            Next
            ' DG1 gets 50 blank rows back so entry can go on right away.
            DG1.RowCount += 50
            ' Runs after both grids have changed, so it sees the moved rows.
            SumNumbers()
        End With

    End Sub

    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click

        Dim F18 As New FrmSME1
        F18.CodeInv = 9
        F18.tFoFo = 0
        If F18.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False
            ' Later prints raise and save the copy count of this loaded record.
            NumRec = T_NumRec
            Fill_Card()
        End If

    End Sub

    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click

        Dim F18 As New FrmSME2
        F18.CodeInv = 9
        If F18.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            New_Edit(18) = ELVIZA22
            dano = False
            ' Later prints raise and save the copy count of this loaded record.
            NumRec = T_NumRec
            Fill_Card()
        End If

    End Sub
End Class
