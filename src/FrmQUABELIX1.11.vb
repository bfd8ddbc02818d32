Imports System.IO.Ports
Imports System.Drawing.Printing
Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next
        Dim I, N As Integer
        With OldDG
            For I = 0 To DG1.RowCount - 1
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
                    ' Column 16 is not copied to OldDG.
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, I).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, I).Value
                    .Item(19, .RowCount - 1).Value = DG1.Item(19, I).Value
                End If
            Next
        End With
        ' The count is read once, so this removes exactly the rows present at the start. Each pass
        ' removes index 0.
        For N = 0 To DG1.RowCount - 1
            Me.DG1.Rows.RemoveAt(0)
        Next
        ' DG1 is refilled with 50 blank entry rows for the next items.
        DG1.RowCount += 50
        SumNumbers()
    End Sub

    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim Fm As New FrmSMA1
        Fm.CodeInv = 8
        Fm.tFoFo = 0
        If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' New_Edit(18) decides whether item buttons may add lines (see the btn_Item branch in
            ' ButtonHandler).
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub

    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim Fm As New FrmSMA2
        Fm.CodeInv = 8
        If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = ELVIZA22
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub

    Private Sub CmdTransfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTransfer.Click
        If NumRec <> 0 Then
            Dim FT As New FrmTransferA
            FT.PayE = PayE
            FT.SCode = SCode
            FT.CCode = CCode.Text
            FT.NumRec = NumRec
            FT.TPay = TPay.Text
            FT.NumCode = NumCode
            FT.SName = SName.Text
            FT.NCustomer = NCustomer
            FT.Customer = Customer.Text
            FT.SDate.Value = SDate.Value
            FT.SalesMan = SalesMan.Text
            If FT.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The card is reloaded before saving so the save works on the transferred data.
                Fill_Card()
                S_Save(True, True)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ' With Resume Next, a failing printer does not stop the deletes or the close.
        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Dim I As Integer
            Dim PrintTK As New PrintDocument
            ' Tickets are printed before the deletes below, while DG1 still holds the order the
            ' sections are taken from.
            Call Fill_Sections_For_Table(Section, Sections, DG1)
            For I = 0 To Sections.Items.Count - 1
                Call Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Sections.Items.Item(I) & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items.Item(I)
                    PrintTK.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    ' The handler is attached and removed around each Print so it fires once per
                    ' section. The shared Section field tells it which section is printing.
                    AddHandler PrintTK.PrintPage, AddressOf PrintPageHandler6
                    PrintTK.Print()
                    RemoveHandler PrintTK.PrintPage, AddressOf PrintPageHandler6
                End If
                ' Clearing the table each pass keeps Rows(0) pointing at the current section's
                ' printer. Sections with no ACC_Z row get no ticket.
                DS.Tables("ACC_Z").Clear()
            Next
            Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            Call Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Call Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Me.Close()
        End If
    End Sub

    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        ' Payment is the signed step that brings the net to the nearest multiple of
        ' Users_ACC_T_Num7. For example, a net of 47.30 with a step of 5 gives 47.30/5 = 9.46,
        ' rounded to 9, so 45 - 47.30 = -2.30. Math.Round rounds halves to even, so 8.5 steps
        ' become 8 and 9.5 become 10.
        Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
        If Audit.Checked = False Then
            ' The net is rebuilt from the fields with Payment added, so pressing round twice gives
            ' the same result. The Alt+S shortcut repeats this formula and must be kept in step
            ' with it.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        BBarCode.Focus()

    End Sub

    Private Sub CmdCombine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCombine.Click
        If NumRec <> 0 Then
            Dim Fm As New FrmSMA1
            Fm.CodeInv = 8
            Fm.tFoFo = 0
            ' Picking the current order again is ignored by the check below.
            If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If NumRec <> T_NumRec Then
                    If MsgBox(LMessage(40), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
                        ' Moved lines get [Num] raised by 500 and are reassigned to NumRec. This
                        ' update must run before the deletes below, which target T_NumRec and
                        ' would otherwise drop those lines; after it, the Stock_G delete finds
                        ' nothing left under T_NumRec.
                        Call Data_UpDate("Stock_G", "[Num] = [Num] + 500, [Number] = " & NumRec, " Where [Number] = " & T_NumRec)
                        Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                        Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
                        Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                        New_Edit(18) = Users_CheckL(102)
                        dano = False
                        Fill_Card()
                    End If
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        ' "Printer" sends the drawer pulse through the printer. Any other non-empty value is used
        ' as a serial port name with SerialPort's default baud rate and framing. An empty value
        ' does nothing.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            Call OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Dim Port_Open As New SerialPort
                Port_Open.PortName = Users_ACC_T_NumDoc1
                Port_Open.Open()
                Port_Open.Write("o")
                Port_Open.Close()
                Port_Open.Dispose()
            Catch ex As Exception

            End Try
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdCash.Enabled = True And Users_Check(12) = True And NumRec <> 0 Then
            ' Ok is set before S_Save. The form closes only if Ok is still True afterwards.
            Ok = True
            S_Save(False, True)
            If Ok = True Then
                Me.Close()
            End If
        ElseIf Users_Check(12) = True And NumRec = 0 Then
            Me.Close()
        ElseIf CmdCash.Enabled = True And Users_Check(3) = True Then
            Dim I As Integer
            ' Answering No closes without saving, and Cancel keeps the form open.
            I = MsgBox(LMessage(17), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, STitle)
            Select Case I
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case Else
                    Ok = True
                    Me.Cursor = Cursors.WaitCursor
                    If I = MsgBoxResult.Yes Then S_Save(False, True)
                    Me.Cursor = Cursors.Default
                    If Ok = True Then
                        Me.Close()
                    End If
            End Select
        Else
            Me.Close()
        End If
    End Sub

    Public Sub ButtonHandler(ByVal sender As Button, ByVal e As System.EventArgs)
        If sender.Name = "btn_Main_Group" Then
            Dim Vars As Button
            Dim MyColor As Color
            For Each Ctrl In Panel2.Controls
                Vars = TryCast(Ctrl, Button)
                If Vars IsNot Nothing Then
                    ' MyColor is never assigned, so it is Color.Empty, which returns each button
                    ' to its default background.
                    Vars.BackColor = MyColor
                End If
            Next
            sender.BackColor = Color.Cyan
            Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "

        ElseIf sender.Name = "btn_Return" Then
            Dim Vars As Button
            Dim MyColor As Color
            For Each Ctrl In Panel2.Controls
                Vars = TryCast(Ctrl, Button)
                If Vars IsNot Nothing Then
                    Vars.BackColor = MyColor
                End If
            Next
            sender.BackColor = Color.Cyan
            Read_Main_Groups()
            GroupBox4.Text = " الأصناف "
        ElseIf sender.Name = "btn_Group" Then
            Dim Vars As Button
            Dim MyColor As Color
            For Each Ctrl In Panel2.Controls
                Vars = TryCast(Ctrl, Button)
                If Vars IsNot Nothing Then
                    Vars.BackColor = MyColor
                End If
            Next
            sender.BackColor = Color.Cyan
            Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) = True Then
            Dim Vars As Button
            Dim MyColor As Color
            For Each Ctrl In Panel1.Controls
                Vars = TryCast(Ctrl, Button)
                If Vars IsNot Nothing Then
                    Vars.BackColor = MyColor
                End If
            Next
            sender.BackColor = Color.Yellow
            ' The item number is carried in the button's TabIndex.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' Item buttons always add a non-scale line.
            Is_Scale = False
            Call Add_To_DG1()
            DS.Clear()
        End If
    End Sub

    Private Sub FrmQUABELIX1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 And (CmdCash.Enabled = True) Then
            Call CmdCashs()
        ElseIf e.Alt = True And e.KeyCode = Keys.Z And CmdDraftSave.Enabled = True Then
            Call CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And (CmdNew.Enabled = True) Then
            CmdNew.Focus()
            ' F9 presses CmdNew by focusing it and sending Enter, so it follows whatever CmdNew's
            ' click does.
            SendKeys.Send("{Enter}")

        ElseIf e.Alt = True And e.KeyCode = Keys.C And (CmdPrint1.Enabled = True) Then
            Dim PrintTK As New PrintDocument
            ' Both print settings are reset to 0 before each customer copy.
            tColor = 0
            tMensure = 0
            PrintTK.PrinterSettings.PrinterName = Users_Text01
            AddHandler PrintTK.PrintPage, AddressOf PrintPageHandler2
            PrintTK.Print()
            RemoveHandler PrintTK.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()

        ElseIf e.Alt = True And e.KeyCode = Keys.S And CmdRound.Enabled = True And CmdRound.Visible = True Then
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

        ElseIf e.Alt = True And e.KeyCode = Keys.X Then

            If Users_ACC_T_NumDoc1 = "Printer" Then
                Call OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim Port_Open As New SerialPort
                    Port_Open.PortName = Users_ACC_T_NumDoc1
                    Port_Open.Open()
                    Port_Open.Write("o")
                    Port_Open.Close()
                    Port_Open.Dispose()
                Catch ex As Exception

                End Try
            End If
            BBarCode.Focus()
        ElseIf e.Alt = True And e.KeyCode = Keys.D Then
            Dim I As Integer
            ' This mirrors CmdExit_Click, and both must be kept in step.
            If CmdCash.Enabled = True And Users_Check(12) = True And NumRec <> 0 Then
                Ok = True
                S_Save(False, True)
                If Ok = True Then
                    Me.Close()
                End If
            ElseIf Users_Check(12) = True And NumRec = 0 Then
                Me.Close()
            ElseIf CmdCash.Enabled = True And Users_Check(3) = True Then
                I = MsgBox(LMessage(17), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, STitle)
                Select Case I
                    Case MsgBoxResult.Cancel
                        Exit Sub
                    Case Else
                        Ok = True
                        Me.Cursor = Cursors.WaitCursor
                        If I = MsgBoxResult.Yes Then S_Save(False, True)
                        Me.Cursor = Cursors.Default
                        If Ok = True Then
                            Me.Close()
                        End If
                End Select
            Else
                Me.Close()
            End If
            BBarCode.Focus()

        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            Dim I, K As Integer
            ' The search starts at the cell after the current one. Later rows start from column 0,
            ' and it stops at the last row without wrapping to the top.
            Dim myColumn = DG1.CurrentCell.ColumnIndex + 1
            For I = DG1.CurrentRow.Index To DG1.RowCount - 1
                For K = myColumn To DG1.ColumnCount - 1
                    ' Hidden columns are skipped so the selection never lands on an invisible
                    ' cell.
                    If DG1.Columns(K).Visible = False Then Continue For
                    ' Ok is reused here as the match flag.
                    Ok = InStr(DG1.Rows(I).Cells(K).FormattedValue, SFind) <> 0
                    If Ok = True Then
                        DG1.Rows(I).Cells(K).Selected = True
                        DG1.Focus()
                        Exit Sub
                    End If
                Next K
                myColumn = 0
            Next I
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            ' F12 goes through CmdExit so the same save rules apply.
            SendKeys.Send("{Enter}")
        End If
    End Sub
End Class
