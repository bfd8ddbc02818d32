Imports System.IO.Ports
Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Any failing draw call is skipped and the rest of the slip still prints.
        On Error Resume Next
        Dim Front As New Font("Tahoma", 8)
        Dim FrontTitleM As New Font("Tahoma", 8, FontStyle.Bold)
        Dim FrontTitleM1 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        SF.Trimming = StringTrimming.EllipsisCharacter
        ' With right-to-left layout, Near puts text at the right edge and Far at the left.
        SF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        SF.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FrontTitleM1, Brushes.Black, New RectangleF(5, 60, 265, 20), SF)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Front, Brushes.Black, New RectangleF(5, 80, 265, 15), SF)

        SF.Alignment = StringAlignment.Near
        ' Without an invoice number, the slip shows PayTime in its place.
        If NumInv.Text = "" Then
            e.Graphics.DrawString("فاتورة رقم : " & PayTime.Text, FrontTitleM1, Brushes.Black, 265, 100, SF)
        Else
            e.Graphics.DrawString("فاتورة رقم : " & NumInv.Text, FrontTitleM1, Brushes.Black, 265, 100, SF)
        End If
        e.Graphics.DrawString("الزبون : " & Customer.Text, FrontTitleM1, Brushes.Black, 265, 130, SF)

        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        SF.Alignment = StringAlignment.Far
        ' Both the section and the title share one strip, placed at opposite ends by Far and Near.
        e.Graphics.DrawString("*" & Section & "*", FrontTitleM, Brushes.Black, New RectangleF(5, 160, 260, 30), SF)
        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إلغاء الطلب", FrontTitleM, Brushes.Black, New RectangleF(5, 160, 260, 30), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))

        SF.Alignment = StringAlignment.Center
        gStr = Now().ToShortDateString & " " & Now().ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FrontTitleM, Brushes.Black, New RectangleF(5, 190, 265, 20), SF)

        e.HasMorePages = False
    End Sub

    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next
        Dim i As Integer, M As Integer
        With OldDG
            For i = 0 To DG1.RowCount - 1
                ' Only rows with something in column 2 are copied, so the blank placeholder rows
                ' are never sent.
                If DG1.Item(2, i).Value <> "" Then
                    .RowCount += 1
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
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, i).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, i).Value
                    .Item(19, .RowCount - 1).Value = DG1.Item(19, i).Value
                End If
            Next
            ' The loop bound is read once, so removing row 0 that many times empties DG1. It is
            ' then refilled with 50 blank rows.
            For M = 0 To DG1.RowCount - 1
                DG1.Rows.RemoveAt(0)
            Next
            DG1.RowCount += 50
            SumNumbers()
        End With
    End Sub

    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim x As New FrmSMA1
        x.CodeInv = 10 : x.tFoFo = 0
        If x.ShowDialog(Me) = DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub

    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim x As New FrmSMA2
        x.CodeInv = 10
        If x.ShowDialog(Me) = DialogResult.OK Then
            New_Edit(18) = ELVIZA22
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub

    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        If Audit.Checked = False Then
            ' The net is first rebuilt without any earlier adjustment, so pressing round again
            ' does not pile Payment on Payment.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If

        ' Payment is the step from the net to the nearest multiple of Users_ACC_T_Num7, which must
        ' not be zero. For example, net 12.37 with step 0.25 gives 12.37 / 0.25 = 49.48, which
        ' rounds to 49, so 49 * 0.25 = 12.25 and Payment is -0.12. Math.Round rounds halves to
        ' even, so 2.5 steps rounds to 2.
        Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)

        If Audit.Checked = False Then
            ' Same formula as above plus Payment. The audit branch also adds MVAT, and both
            ' branches must stay in step with the Alt+S shortcut.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        ' "Printer" means the drawer is kicked through the printer, and an empty setting means no
        ' drawer at all. Any other value is taken as a serial port name.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                ' The port opens with SerialPort defaults and sends a single "o". Any failure is
                ' swallowed, so a missing drawer never blocks the sale.
                Dim SP As New SerialPort
                SP.PortName = Users_ACC_T_NumDoc1
                SP.Open()
                SP.Write("o")
                SP.Close()
                SP.Dispose()
            Catch ex As Exception
            End Try
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Ok is set True before saving, and the form closes only if S_Save leaves Ok True. If
        ' Users_Check(12) is set and NumRec is not zero, the form saves without asking.
        If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then
            Ok = True
            S_Save(False, True)
            If Ok = True Then Close()
        ElseIf Users_Check(12) And NumRec = 0 Then
            Close()
        ElseIf CmdCash.Enabled And Users_Check(3) Then
            ' Style 35 is Yes/No/Cancel with a question icon. A result of 2 (Cancel) keeps the
            ' form open, 6 (Yes) saves first, and No closes without saving.
            Dim Ask As Integer = MsgBox(LMessage(17), 35, STitle)
            If Ask = 2 Then Exit Sub
            Ok = True : Cursor = Cursors.WaitCursor
            If Ask = 6 Then S_Save(False, True)
            Cursor = Cursors.Default
            If Ok = True Then Close()
        Else
            Close()
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub ButtonHandler(ByVal sender As Button, ByVal e As System.EventArgs)
        ' Buttons are told apart by Name. Each button's Tag must hold its normal colour, because
        ' every Tag is copied back to BackColor before the clicked one is highlighted.
        If sender.Name = "btn_Main_Group" Then
            For Each Ctl As Button In Panel2.Controls
                Ctl.BackColor = Ctl.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then
            For Each Ctl As Button In Panel2.Controls
                Ctl.BackColor = Ctl.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Main_Groups()
            GroupBox4.Text = " الأصناف "
        ElseIf sender.Name = "btn_Group" Then
            For Each Ctl As Button In Panel2.Controls
                Ctl.BackColor = Ctl.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) = True Then
            For Each Ctl As Button In Panel1.Controls
                Ctl.BackColor = Ctl.Tag
            Next
            sender.BackColor = Color.Yellow
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            Is_Scale = False
            Add_To_DG1()
            ' DS is cleared so the next item read does not find the previous item's row.
            DS.Clear()
        End If
    End Sub
    Private Sub FrmQUABELIX3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 And CmdCash.Enabled Then
            CmdCashs()
        ElseIf e.KeyCode = Keys.Z And e.Alt And CmdDraftSave.Enabled Then
            CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            ' Shortcuts press the button by focusing it and sending Enter, so the button's own
            ' Click handler runs.
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.C And e.Alt And CmdPrint1.Enabled Then
            Dim Print As New Printing.PrintDocument
            tColor = 0 : tMensure = 0
            Print.PrinterSettings.PrinterName = Users_Text01
            AddHandler Print.PrintPage, AddressOf PrintPageHandler2
            ' The handler is removed after printing so it is not attached twice on the next Alt+C.
            Print.Print() : RemoveHandler Print.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.S And e.Alt And CmdRound.Visible And CmdRound.Enabled Then
            ' This is a copy of CmdRound_Click, so any change to the rounding must be made in both
            ' places.
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If

            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.X And e.Alt Then
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim SP As New SerialPort
                    SP.PortName = Users_ACC_T_NumDoc1
                    SP.Open()
                    SP.Write("o")
                    SP.Close()
                    SP.Dispose()
                Catch ex As Exception
                End Try
            End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.D And e.Alt Then
            ' This is the same exit logic as CmdExit_Click and must be kept identical.
            If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then
                Ok = True
                S_Save(False, True)
                If Ok = True Then Close()
            ElseIf Users_Check(12) And NumRec = 0 Then
                Close()
            ElseIf CmdCash.Enabled And Users_Check(3) Then
                Dim Ask As Integer = MsgBox(LMessage(17), 35, STitle)
                If Ask = 2 Then Return
                Ok = True : Cursor = Cursors.WaitCursor
                If Ask = 6 Then S_Save(False, True)
                Cursor = Cursors.Default
                If Ok = True Then Close()
            Else
                Close()
            End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            Dim iCol As Integer = DG1.CurrentCell.ColumnIndex + 1
            For Row As Integer = DG1.CurrentRow.Index To DG1.RowCount - 1
                For Col As Integer = iCol To DG1.ColumnCount - 1
                    If DG1.Columns(Col).Visible = False Then Continue For
                    ' Ok doubles as the found flag here, overwriting the save result used by the
                    ' exit logic. The search starts one cell right of the current cell, skips
                    ' hidden columns, and restarts at column 0 on later rows. It never wraps back
                    ' to the top.
                    Ok = InStr(DG1.Rows(Row).Cells(Col).FormattedValue, SFind) <> 0
                    If Ok Then
                        DG1.Rows(Row).Cells(Col).Selected = True
                        DG1.Focus() : Exit Sub
                    End If
                Next : iCol = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmQUABELIX3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        NumRec = T_NumRec
        Read_Text(SalesMan, "Stock_F", "SalesMan") : SFind = ""
        Auto_Size() : Fill_Card()
    End Sub

    Private Sub FrmQUABELIX3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The second screen is reset only when the pole setting is 1 and more than one monitor is
        ' present.
        Close_Pole() : If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Size(0)
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, MVAT.TextChanged, SolOther.TextChanged
        ' Load and the list picks set dano to False before Fill_Card, so text changes made while
        ' it is False do not recompute the totals.
        If dano Then SumNumbers()
    End Sub
End Class
