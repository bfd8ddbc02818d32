Imports System.IO.Ports
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        On Error Resume Next
        Dim DefaultFont As New Font("Tahoma", 8)
        Dim BoldFont As New Font("Tahoma", 8, FontStyle.Bold)
        Dim ExtraBoldFont As New Font("Tahoma", 14, FontStyle.Bold)
        Dim F1 As New StringFormat
        F1.Alignment = StringAlignment.Center
        F1.LineAlignment = StringAlignment.Center
        F1.Trimming = StringTrimming.EllipsisCharacter
        F1.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), ExtraBoldFont, Brushes.Black, New RectangleF(5, 60, 265, 20), F1)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), DefaultFont, Brushes.Black, New RectangleF(5, 80, 265, 15), F1)
        F1.Alignment = StringAlignment.Near
        ' When no invoice number exists yet, the PayTime value is printed in its place.
        If NumInv.Text = "" Then
            e.Graphics.DrawString("Invoice No : " & PayTime.Text, ExtraBoldFont, Brushes.Black, 20, 100, F1)
        Else
            e.Graphics.DrawString("Invoice No : " & NumInv.Text, ExtraBoldFont, Brushes.Black, 20, 100, F1)
        End If

        e.Graphics.DrawString("Customer : " & Customer.Text, ExtraBoldFont, Brushes.Black, 20, 130, F1)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        F1.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", BoldFont, Brushes.Black, New RectangleF(5, 160, 260, 30), F1)
        F1.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Cancel Order", BoldFont, Brushes.Black, New RectangleF(5, 160, 260, 30), F1)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))
        F1.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text

        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, BoldFont, Brushes.Black, New RectangleF(5, 190, 265, 20), F1)
        ' The slip always fits on one page.
        e.HasMorePages = False
    End Sub
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        ' Under On Error Resume Next, a failing copy or removal is passed over and the remaining
        ' steps still run.
        On Error Resume Next
        Dim I, II As Integer
        With OldDG
            For I = 0 To CInt(DG1.RowCount - 1)
                ' Rows with an empty or unset column 2 are skipped. Only filled lines move to
                ' OldDG.
                If DG1.Item(2, I).Value <> "" Then
                    .RowCount += 1
                    CmdAddOrder.BackColor = Color.Yellow
                    .Item(0, .RowCount - 1).Value = DG1.Item(0, I).Value
                    .Item(1, .RowCount - 1).Value = DG1.Item(1, I).Value
                    .Item(2, .RowCount - 1).Value = DG1.Item(2, I).Value
                    .Item(3, .RowCount - 1).Value = DG1.Item(3, I).Value
                    .Item(4, .RowCount - 1).Value = DG1.Item(4, I).Value
                    .Item(5, .RowCount - 1).Value = DG1.Item(5, I).Value

                    .Item(6, .RowCount - 1).Value = DG1.Item(6, I).Value
                    .Item(7, .RowCount - 1).Value = DG1.Item(7, I).Value
                    .Item(8, .RowCount - 1).Value = DG1.Item(8, I).Value

                    .Item(9, .RowCount - 1).Value = DG1.Item(9, I).Value
                    .Item(10, .RowCount - 1).Value = DG1.Item(10, I).Value
                    .Item(11, .RowCount - 1).Value = DG1.Item(11, I).Value
                    .Item(12, .RowCount - 1).Value = DG1.Item(12, I).Value
                    .Item(13, .RowCount - 1).Value = DG1.Item(13, I).Value
                    .Item(14, .RowCount - 1).Value = DG1.Item(14, I).Value
                    .Item(15, .RowCount - 1).Value = DG1.Item(15, I).Value
                    ' Columns 0 to 15 and 17 to 19 are copied. Column 16 of the new OldDG row
                    ' keeps the value the grid gives it.
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, I).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, I).Value
                    .Item(19, .RowCount - 1).Value = DG1.Item(19, I).Value

                End If
            Next
            ' Removes the top row once for each row counted at the start, then refills DG1 with 50
            ' blank entry rows. Totals are recomputed after the grid is emptied.
            For II = 0 To CInt(DG1.RowCount - 1)
                DG1.Rows.RemoveAt(0)
            Next
            DG1.RowCount += 50
            SumNumbers()
        End With
    End Sub
    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim TFrm As New FrmSME1
        TFrm.CodeInv = 10
        TFrm.tFoFo = 0
        If TFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Drafts and invoices set the item-entry flag from different sources. Drafts use
            ' Users_CheckL(102), and invoices use ELVIZA22.
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub
    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim TFrm As New FrmSME2
        TFrm.CodeInv = 10
        If TFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = ELVIZA22
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub
    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(CDbl(Val(Total.Text)) - CDbl(Val(SolH.Text)) + CDbl(Val(SolOther.Text)), Users_Digits)
        Else
            SolNet.Text = Math.Round(CDbl(Val(Total.Text)) + CDbl(Val(MVAT.Text)) + CDbl(Val(SolOther.Text)) - CDbl(Val(SolH.Text)), Users_Digits)
        End If
        ' Rounds the net to the nearest multiple of Users_ACC_T_Num7 and keeps the difference in
        ' Payment. For example, a net of 12.37 with a step of 0.25 gives 49.48 steps, rounded to
        ' 49, which is 12.25, so Payment is -0.12. Math.Round rounds halves to the even number, so
        ' 12.125 (48.5 steps) goes down to 12.00.
        Payment = Math.Round((Math.Round(CDbl(Val(SolNet.Text)) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - CDbl(Val(SolNet.Text)), Users_Digits)
        If Audit.Checked = False Then
            ' The net is rebuilt from the raw fields plus Payment rather than from SolNet, so the
            ' result depends only on the current box values.
            SolNet.Text = Math.Round(CDbl(Val(Total.Text)) - CDbl(Val(SolH.Text)) + Payment + CDbl(Val(SolOther.Text)), Users_Digits)
        Else
            SolNet.Text = Math.Round(CDbl(Val(Total.Text)) + CDbl(Val(MVAT.Text)) + Payment + CDbl(Val(SolOther.Text)) - CDbl(Val(SolH.Text)), Users_Digits)
        End If
        BBarCode.Focus()
    End Sub
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        ' The setting "Printer" sends the drawer kick through the printer. Any other non-empty
        ' value is used as a serial port name. Empty means no drawer.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Dim COMPort As New SerialPort
                COMPort.PortName = Users_ACC_T_NumDoc1
                COMPort.Open()
                Dim cmd As String = "o"
                COMPort.Write(cmd)
                COMPort.Close()
                COMPort.Dispose()
            Catch ex As Exception
            End Try
        End If
        BBarCode.Focus()
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Ok is set to True before S_Save, and the form closes only if Ok is still True
        ' afterwards. With Users_Check(12) and a loaded record, the form saves without asking.
        If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then
            Ok = True
            S_Save(0, 1)
            If Ok = True Then
                Me.Close()
            End If
        ElseIf Users_Check(12) And NumRec = 0 Then
            Me.Close()
        ElseIf CmdCash.Enabled And Users_Check(3) Then
            ' Cancel keeps the form open. No skips the save but still closes.
            Dim z = MsgBox(LMessage(17), vbYesNoCancel + vbQuestion, STitle)
            If z = vbCancel Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If z = vbYes Then
                    S_Save(0, 1)
                End If
                Me.Cursor = Cursors.Default
                If Ok = True Then
                    Me.Close()
                End If
            End If
        Else
            Me.Close()
        End If
    End Sub

    Public Sub ButtonHandler(ByVal sender As Button, ByVal e As EventArgs)
        If sender.Name = "btn_Main_Group" Then
            For Each Btn As Button In Panel2.Controls
                ' Each button's Tag must hold its normal Color. All buttons are restored to that
                ' colour before the pressed one is highlighted.
                Btn.BackColor = CType(Btn.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then
            For Each Btn As Button In Panel2.Controls
                Btn.BackColor = CType(Btn.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Read_Main_Groups()
            GroupBox4.Text = " Products "
        ElseIf sender.Name = "btn_Group" Then
            For Each Btn As Button In Panel2.Controls
                Btn.BackColor = CType(Btn.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) Then
            For Each Btn As Button In Panel1.Controls
                Btn.BackColor = CType(Btn.Tag, Color)
            Next
            sender.BackColor = Color.Yellow
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            Is_Scale = 0
            Add_To_DG1()
            ' DS is cleared after each item so the next lookup does not see the previous product.
            DS.Clear()
        End If
    End Sub
    Private Sub FrmSNE3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 And CmdCash.Enabled Then
            CmdCashs()
        ElseIf e.Alt And e.KeyCode = Keys.Z And CmdDraftSave.Enabled Then
            CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            ' F9 and F12 focus the button and send Enter, so that button's own Click handler does
            ' the work.
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.Alt And e.KeyCode = Keys.C And CmdPrint1.Enabled Then
            Dim P1 As New Printing.PrintDocument
            tColor = 0
            tMensure = 0
            P1.PrinterSettings.PrinterName = Users_Text01
            AddHandler P1.PrintPage, AddressOf PrintPageHandler2
            P1.Print()
            RemoveHandler P1.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.S And CmdRound.Enabled And CmdRound.Visible = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(CDbl(Val(Total.Text)) - CDbl(Val(SolH.Text)) + CDbl(Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round(CDbl(Val(Total.Text)) + CDbl(Val(MVAT.Text)) + CDbl(Val(SolOther.Text)) - CDbl(Val(SolH.Text)), Users_Digits)
            End If
            ' This is the same rounding as CmdRound_Click. Change both places together.
            Payment = Math.Round((Math.Round(CDbl(Val(SolNet.Text)) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - CDbl(Val(SolNet.Text)), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(CDbl(Val(Total.Text)) - CDbl(Val(SolH.Text)) + Payment + CDbl(Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round(CDbl(Val(Total.Text)) + CDbl(Val(MVAT.Text)) + Payment + CDbl(Val(SolOther.Text)) - CDbl(Val(SolH.Text)), Users_Digits)
            End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.X Then
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim COMPort As New SerialPort
                    COMPort.PortName = Users_ACC_T_NumDoc1
                    COMPort.Open()
                    Dim cmd As String = "o"
                    COMPort.Write(cmd)
                    COMPort.Close()
                    COMPort.Dispose()
                Catch ex As Exception
                End Try
            End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.D Then
            ' Alt+D repeats the CmdExit_Click logic, so keep the two in step.
            If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then
                Ok = True
                S_Save(0, 1)
                If Ok = True Then
                    Me.Close()
                End If
            ElseIf Users_Check(12) And NumRec = 0 Then
                Me.Close()
            ElseIf CmdCash.Enabled And Users_Check(3) Then
                Dim z = MsgBox(LMessage(17), vbYesNoCancel + vbQuestion, STitle)
                If z = vbCancel Then
                    Exit Sub
                Else
                    Ok = True
                    Me.Cursor = Cursors.WaitCursor
                    If z = vbYes Then
                        S_Save(0, 1)
                    End If
                    Me.Cursor = Cursors.Default
                    If Ok = True Then
                        Me.Close()
                    End If
                End If
            Else
                Me.Close()
            End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            Dim I, J As Integer
            ' The search starts one cell to the right of the current cell. Each later row starts
            ' from column 0. It stops at the last row and does not wrap to the top.
            J = DG1.CurrentCell.ColumnIndex + 1
            For I = DG1.CurrentRow.Index To DG1.RowCount - 1
                For J = J To DG1.ColumnCount - 1
                    If Not DG1.Columns(J).Visible Then Continue For
                    ' InStr returns the match position, so any match above 0 makes Ok True. This
                    ' reuses the same Ok flag that the exit logic reads.
                    Ok = InStr(CStr(DG1.Rows(I).Cells(J).FormattedValue), SFind)
                    If Ok Then
                        DG1.Rows(I).Cells(J).Selected = True
                        DG1.Focus()
                        Exit Sub
                    End If
                Next J
                J = 0
            Next I
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmSNE3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        NumRec = T_NumRec
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        SFind = ""
        Auto_Size()
        Fill_Card()
    End Sub
    Private Sub FrmSNE3_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
        ' The second screen is resized only when the pole setting is 1 and more than one screen is
        ' attached.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(0)
        End If
    End Sub
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, MVAT.TextChanged, SolOther.TextChanged
        ' Field edits recalculate totals only while dano is True. Load and both list reloads set
        ' it to False before Fill_Card, so filling the boxes triggers no recalculation.
        If dano Then SumNumbers()
    End Sub
End Class
