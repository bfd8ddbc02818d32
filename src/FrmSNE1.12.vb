Imports System.IO.Ports
Imports System.Drawing.Printing

Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form


    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        ' Any cell copy that fails is skipped, and the loop goes on.
        On Error Resume Next
        Dim i, ii As Integer

        With OldDG
            For i = 0 To DG1.RowCount - 1
                ' Only rows with a value in column 2 are moved, and the rest are dropped.
                If DG1(2, i).Value <> "" Then
                    .RowCount += 1
                    CmdAddOrder.BackColor = Color.Yellow

                    .Item(0, .RowCount - 1).Value = DG1(0, i).Value
                    .Item(1, .RowCount - 1).Value = DG1(1, i).Value
                    .Item(2, .RowCount - 1).Value = DG1(2, i).Value
                    .Item(3, .RowCount - 1).Value = DG1(3, i).Value
                    .Item(4, .RowCount - 1).Value = DG1(4, i).Value
                    .Item(5, .RowCount - 1).Value = DG1(5, i).Value
                    .Item(6, .RowCount - 1).Value = DG1(6, i).Value
                    .Item(7, .RowCount - 1).Value = DG1(7, i).Value
                    .Item(8, .RowCount - 1).Value = DG1(8, i).Value
                    .Item(9, .RowCount - 1).Value = DG1(9, i).Value

                    .Item(10, .RowCount - 1).Value = DG1(10, i).Value

                    .Item(11, .RowCount - 1).Value = DG1(11, i).Value


                    .Item(12, .RowCount - 1).Value = DG1(12, i).Value

                    .Item(13, .RowCount - 1).Value = DG1(13, i).Value

                    .Item(14, .RowCount - 1).Value = DG1(14, i).Value

                    .Item(15, .RowCount - 1).Value = DG1(15, i).Value

                    .Item(17, .RowCount - 1).Value = DG1(17, i).Value
                    .Item(18, .RowCount - 1).Value = DG1(18, i).Value
                    .Item(19, .RowCount - 1).Value = DG1(19, i).Value

                End If
            Next i

            ' The count is taken once at the start, so always removing row 0 clears every row.
            For ii = 0 To DG1.RowCount - 1
                DG1.Rows.RemoveAt(0)
            Next ii

            ' DG1 is refilled with 50 blank rows for new entry.
            DG1.RowCount += 50

            Call SumNumbers()

        End With

    End Sub

    Private Sub CmdDraftList_Click(sender As System.Object, e As System.EventArgs) Handles CmdDraftList.Click
        Dim AAA As New FrmSME1
        AAA.CodeInv = 8
        AAA.tFoFo = 0
        If AAA.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            ' New_Edit(18) decides whether item buttons in ButtonHandler add lines to DG1.
            New_Edit(18) = Users_CheckL(102)
            dano = 0

            ' NumRec is set from T_NumRec before Fill_Card runs.
            NumRec = T_NumRec
            Fill_Card()

        Else
        End If
    End Sub

    Private Sub CmdInvList_Click(sender As System.Object, e As System.EventArgs) Handles CmdInvList.Click
        Dim AAA As New FrmSME2
        AAA.CodeInv = 8
        If AAA.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            New_Edit(18) = ELVIZA22
            dano = 0

            NumRec = T_NumRec
            Fill_Card()

        Else
        End If
    End Sub

    Private Sub CmdTransfer_Click(sender As System.Object, e As System.EventArgs) Handles CmdTransfer.Click
        If NumRec <> 0 Then
            Dim TransferE As New FrmTransferE
            TransferE.PayE = PayE
            TransferE.SCode = SCode
            TransferE.CCode = CCode.Text
            TransferE.NumRec = NumRec
            TransferE.TPay = TPay.Text
            TransferE.NumCode = NumCode
            TransferE.SName = SName.Text
            TransferE.NCustomer = NCustomer
            TransferE.Customer = Customer.Text
            TransferE.SDate.Value = SDate.Value
            TransferE.SalesMan = SalesMan.Text

            ' The transferred record is reloaded before it is saved.
            If TransferE.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Call Fill_Card()
                Call S_Save(True, True)
            Else
            End If

        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles CmdCancel.Click

        Dim PrDoc As New Printing.PrintDocument
        Dim i As Integer

        ' Errors are skipped here, so a failing printer does not stop the loop or the deletes
        ' below.
        On Error Resume Next
        ' Nothing is cancelled when no record is open.
        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then

            Call Fill_Sections_For_Table(Section, Sections, DG1)

            For i = 0 To Sections.Items.Count - 1
                ' Quotes in the section name are doubled to keep the SQL literal intact.
                Call Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items.Item(i).ToString(), "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    ' Section holds the section being printed while Print runs.
                    Section = Sections.Items.Item(i)
                    PrDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString()
                    ' The handler is attached and removed around each Print, so the one PrDoc
                    ' never carries more than one PrintPageHandler6 at a time.
                    AddHandler PrDoc.PrintPage, AddressOf PrintPageHandler6
                    PrDoc.Print()
                    RemoveHandler PrDoc.PrintPage, AddressOf PrintPageHandler6
                End If
                ' The table is emptied on each pass, so a section with no printer row cannot reuse
                ' a row left from an earlier section.
                DS.Tables("ACC_Z").Clear()
            Next i

            ' The [NumInv] <> 0 condition keeps rows without an invoice number out of this delete.
            Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)

            Call Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Call Data_Delete("Stock_G", " Where [Number] = " & NumRec)

            Me.Close()

        Else

        End If
    End Sub

    Private Sub CmdRound_Click(sender As System.Object, e As System.EventArgs) Handles CmdRound.Click
        If Audit.Checked = False Then
            ' With Audit checked, MVAT is added into the net.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If

        ' Payment is the amount that moves SolNet to the nearest multiple of Users_ACC_T_Num7,
        ' which must not be zero. Example with SolNet 12.30 and a step of 0.25: 12.30 / 0.25 =
        ' 49.2, which rounds to 49, and 49 × 0.25 = 12.25, so Payment = -0.05. Math.Round sends
        ' halves to the even number, so 48.5 becomes 48.
        Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)

        If Audit.Checked = False Then
            ' The net is rebuilt from its parts with Payment added, so the shown figure is the
            ' rounded total.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCombine_Click(sender As System.Object, e As System.EventArgs) Handles CmdCombine.Click
        If NumRec <> 0 Then
            Dim A As New FrmSME1
            A.CodeInv = 8
            A.tFoFo = 0
            If A.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Picking the same invoice is ignored, since the deletes below would otherwise
                ' remove the invoice being kept.
                If NumRec <> T_NumRec Then
                    If MsgBox(LMessage(40), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
                        ' Lines are moved to NumRec before the deletes, so the Stock_G delete on
                        ' T_NumRec below finds only lines that were not moved. [Num] is raised by
                        ' 500 on the moved lines, which keeps them apart from the target's own
                        ' [Num] values while those stay below 500.
                        Call Data_UpDate("Stock_G", "[Num] = [Num] + 500, [Number] = " & NumRec, " Where [Number] = " & T_NumRec)

                        Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                        Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)

                        Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)

                        New_Edit(18) = Users_CheckL(102)
                        dano = 0
                        Fill_Card()
                    End If
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCashDrawer_Click(sender As System.Object, e As System.EventArgs) Handles CmdCashDrawer.Click
        ' "Printer" sends the drawer command through OpenCashdrawer, and any other non-empty value
        ' is used as a serial port name.
        If Users_ACC_T_NumDoc1 = "Printer" Then
            Call OpenCashdrawer()
        Else
            If Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim MyCasher As New SerialPort
                    MyCasher.PortName = Users_ACC_T_NumDoc1
                    MyCasher.Open()
                    ' The code writes "o" to the port. Any port error is ignored, and nothing is
                    ' reported.
                    MyCasher.Write("o")
                    MyCasher.Close()
                    MyCasher.Dispose()
                Catch ex As Exception

                End Try
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdExit_Click(sender As System.Object, e As System.EventArgs) Handles CmdExit.Click
        ' Ok is set True before S_Save and read after it. The form stays open only if Ok is False
        ' by then.
        If CmdCash.Enabled And Users_Check(12) And (NumRec <> 0) Then
            Ok = True
            Call S_Save(False, True)
            If Ok = True Then Me.Close()
        Else
            If Users_Check(12) And (NumRec = 0) Then
                Me.Close()
            Else
                If CmdCash.Enabled And Users_Check(3) Then
                    ' OkCancel plus AbortRetryIgnore adds up to YesNoCancel, so the box shows Yes,
                    ' No and Cancel. 2 is Cancel and keeps the form open, 6 is Yes and saves
                    ' first, and No closes without saving.
                    Dim I As Integer = MsgBox(LMessage(17), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, STitle)
                    If I = 2 Then
                        Exit Sub
                    End If
                    Ok = True
                    Cursor = Cursors.WaitCursor
                    If I = 6 Then
                        Call S_Save(False, True)
                    End If
                    Cursor = Cursors.Default
                    If Ok = True Then Me.Close()
                Else
                    Me.Close()
                End If
            End If
        End If
    End Sub


    Sub ButtonHandler(sender As System.Windows.Forms.Button, e As System.EventArgs)
        Dim xBTN As Button
        Dim yBTN As Button
        Dim xcolor As Color

        Dim zBTN As Button
        Dim sBTN As Button

        ' Each button's Tag holds its normal colour, which is restored before the clicked one is
        ' highlighted. Every control in the panel must be a Button with a Color tag.
        If sender.Name = "btn_Main_Group" Then
            For Each xBTN In Panel2.Controls
                xBTN.BackColor = CType(xBTN.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Call Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then

            For Each yBTN In Panel2.Controls
                yBTN.BackColor = CType(yBTN.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Call Read_Main_Groups()
            GroupBox4.Text = " Products "

        ElseIf sender.Name = "btn_Group" Then

            For Each zBTN In Panel2.Controls
                zBTN.BackColor = CType(zBTN.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Call Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "

        ElseIf sender.Name = "btn_Item" And New_Edit(18) = True Then

            For Each sBTN In Panel1.Controls
                sBTN.BackColor = CType(sBTN.Tag, Color)
            Next
            sender.BackColor = Color.Yellow
            ' The button's TabIndex carries the product [Number].
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            Is_Scale = False
            Call Add_To_DG1()
            DS.Clear()

        End If

    End Sub

    Private Sub FrmSNE1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim i, ii, j As Integer

        If e.KeyCode = Keys.F10 And CmdCash.Enabled = True Then
            Call CmdCashs()
            Exit Sub
        End If
        If e.Alt And e.KeyCode = Keys.Z And CmdDraftSave.Enabled = True Then
            Call CmdDraftSaves()
            Exit Sub
        End If

        ' F9 runs CmdNew by focusing it and sending Enter, and only does so while it is enabled.
        If e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
            Exit Sub
        End If

        If e.Alt And e.KeyCode = Keys.C And CmdPrint1.Enabled Then

            Dim PrDoc As New Printing.PrintDocument
            tColor = 0
            tMensure = 0

            PrDoc.PrinterSettings.PrinterName = Users_Text01
            AddHandler PrDoc.PrintPage, AddressOf PrintPageHandler2
            PrDoc.Print()
            RemoveHandler PrDoc.PrintPage, AddressOf PrintPageHandler2

            BBarCode.Focus()
            Exit Sub

        End If

        If e.Alt And e.KeyCode = Keys.S And CmdRound.Enabled And CmdRound.Visible = True Then

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If

            ' This is the same rounding as in CmdRound_Click, so the two must be changed together.
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If

            BBarCode.Focus()

            Exit Sub
        End If

        If e.Alt And e.KeyCode = Keys.X Then

            If Users_ACC_T_NumDoc1 = "Printer" Then
                Call OpenCashdrawer()
            Else
                If Users_ACC_T_NumDoc1 <> "" Then
                    Try
                        Dim MyCasher As New SerialPort
                        MyCasher.PortName = Users_ACC_T_NumDoc1
                        MyCasher.Open()
                        MyCasher.Write("o")
                        MyCasher.Close()
                        MyCasher.Dispose()
                    Catch ex As Exception

                    End Try
                End If
            End If
            BBarCode.Focus()
            Exit Sub
        End If

        If e.Alt And e.KeyCode = Keys.D Then
            If CmdCash.Enabled And Users_Check(12) And (NumRec <> 0) Then
                Ok = True
                Call S_Save(False, True)
                If Ok = True Then Me.Close()
            Else
                If Users_Check(12) And (NumRec = 0) Then
                    Me.Close()
                Else
                    If CmdCash.Enabled And Users_Check(3) Then
                        ' The same style sum as in CmdExit_Click gives Yes/No/Cancel: 2 cancels, 6
                        ' saves before closing, and 7 closes unsaved.
                        i = MsgBox(LMessage(17), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, STitle)
                        If i = 2 Then
                            Exit Sub
                        End If
                        Ok = True
                        Cursor = Cursors.WaitCursor
                        If i = 6 Then
                            Call S_Save(False, True)
                        End If
                        Cursor = Cursors.Default
                        If Ok = True Then Me.Close()
                    Else
                        Me.Close()
                    End If
                End If
            End If
            BBarCode.Focus()
            Exit Sub
        End If

        ' The search starts at the cell right of the current one and runs to the end of the grid,
        ' skipping hidden columns. It does not wrap back to the top. Ok is reused here and keeps
        ' the last match result.
        If e.KeyCode = Keys.F11 And SFind <> "" Then
            ii = DG1.CurrentCell.ColumnIndex + 1
            For j = DG1.CurrentRow.Index To DG1.RowCount - 1
                For ii = ii To DG1.ColumnCount - 1
                    If DG1.Columns(ii).Visible = False Then
                    Else
                        Ok = InStr(DG1.Rows(j).Cells(ii).FormattedValue, SFind) <> 0
                        If Ok = True Then
                            DG1.Rows(j).Cells(ii).Selected = True
                            DG1.Focus()
                            Exit Sub
                        End If
                    End If
                Next ii
                ' Each later row is searched from its first column.
                ii = 0
            Next j
            Exit Sub
        End If

        ' F12 goes through CmdExit, so it follows the same save and confirm rules.
        If e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If

    End Sub

End Class
