Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Dim SFind As String

    Private Sub SumNumbers()
        On Error Resume Next
        ' Re-entry guard. dano is cleared while the totals are rebuilt and set again at the end,
        ' so any call made during a recalculation returns at once. It must be True before the
        ' first call, or nothing is computed.
        If dano = False Then Exit Sub
        Dim L3 As Double
        Dim iR1 As Integer
        L3 = 0
        dano = False : Total.Text = 0 : SumNum.Text = 0 : SolNet.Text = 0
        MVAT.Text = 0 : SumLines.Text = 0
        If DG1.RowCount > 0 Then
            For iR1 = 0 To DG1.RowCount - 1
                ' With Audit checked, line totals exclude VAT, so 100 at 15% gives 15. Otherwise
                ' totals include VAT and the tax is taken out: 115 - 115 / 1.15 = 15. Column 13 is
                ' the line total, column 11 the rate, and column 14 receives the tax.
                If Audit.Checked = True Then
                    DG1.Item(14, iR1).Value = Math.Round(Val(DG1.Item(13, iR1).Value) * Val(DG1.Item(11, iR1).Value) / 100, Users_Digits)
                Else
                    DG1.Item(14, iR1).Value = Math.Round(Val(DG1.Item(13, iR1).Value) - Val(DG1.Item(13, iR1).Value) / (1 + Val(DG1.Item(11, iR1).Value) / 100), Users_Digits)
                End If
                MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, iR1).Value)
                Total.Text = Val(Total.Text) + Val(DG1.Item(13, iR1).Value)
                SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, iR1).Value)

                ' A row whose column 19 holds -1 gets no invoice discount. With Discount 10, a
                ' line of 50 adds 5.
                If Discount <> 0 And Val(DG1.Item(19, iR1).Value) <> -1 Then
                    L3 = L3 + Val(DG1.Item(13, iR1).Value) * Discount / 100
                End If
                ' Only rows with a value in column 2 count as lines, so blank padding rows are
                ' skipped.
                If DG1.Item(2, iR1).Value <> "" Then
                    SumLines.Text = Val(SumLines.Text) + 1
                End If
                ' Row headers are renumbered on every pass so they stay 1 to n after deletions or
                ' sorting.
                DG1.Rows(iR1).HeaderCell.Value = (iR1 + 1).ToString
            Next
            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            ' When Discount is zero, SolH keeps its entered value and still reduces the VAT and
            ' net below.
            If Discount <> 0 Then
                SolH.Text = Math.Round(L3, Users_Digits)
            End If

            If Users_ACC_T_Note6 = "" Then
                ' Flat rate on the discounted total: (200 - 20) * 15 / 100 = 27.
                If Users_Check(5) = True Then
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount6)) / 100, Users_Digits)
                Else
                    ' Scales the summed line VAT by the share left after discount: 30 * (200 - 20)
                    ' / 200 = 27. The Total check avoids dividing by zero.
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                    End If
                End If

            Else
                If Users_Check(26) = True Then
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount1)) / 100, Users_Digits)
                Else
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                    End If
                End If

                ' Extra charges are folded into MVAT only when Users_ACC_T_Num1 is 0, and each one
                ' only if its Note is set. A value without % is a fixed amount. "10%" on a total
                ' of 200 less a 20 discount adds 18.
                If Users_ACC_T_Num1 = 0 Then
                    Dim ii1 As Double = 0 : Dim ii2 As Double = 0 : Dim ii3 As Double = 0
                    If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                        If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                            ii1 = Val(Users_ACC_T_NumDoc2)
                        Else
                            ii1 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
                        End If
                    End If
                    If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                        If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                            ii2 = Val(Users_ACC_T_NumDoc3)
                        Else
                            ii2 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
                        End If
                    End If
                    If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                        If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                            ii3 = Val(Users_ACC_T_NumDoc4)
                        Else
                            ii3 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
                        End If
                    End If
                    MVAT.Text = Math.Round(Val(MVAT.Text) + ii1 + ii2 + ii3, Users_Digits)
                Else
                    MVAT.Text = 0
                End If

            End If
            ' Overrides every branch above.
            If Users_ACC_T_Num6 = 1 Then MVAT.Text = 0
            ' Unchecked Audit means prices already include VAT, so MVAT is not added again.
            ' Payment and SolOther are added either way.
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        dano = True
    End Sub
    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        ' Stays put on the last row and keeps the current column.
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub
    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        ' Moves to the next visible column with a higher index, skipping hidden ones. Nothing
        ' moves if none remains.
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            Do While i < DG1.ColumnCount - 1
                i = i + 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        ' Moves to the nearest visible column with a lower index, skipping hidden ones. Nothing
        ' moves if none remains.
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            Do While i > 0
                i = i - 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        ' A password is asked for only when the invoice is saved (NumRec <> 0), Users_Check(20) is
        ' off, and column 5 holds P or PP. The row is removed only if PassGo is True afterwards.
        If (Users_Check(20) = False And NumRec <> 0) And (DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Or DG1.Item(5, DG1.CurrentRow.Index).Value = "PP") Then
            PassGo = False : LPass_Users_F = "Check20" : LPass = True
            FrmPassE.ShowDialog(Me)
        Else
            PassGo = True
        End If
        If PassGo = True Then
            ' For a saved invoice the line is logged to Stock_M before removal, while its cells
            ' can still be read. Quotes are doubled for the SQL literals.
            If NumRec <> 0 Then
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", NumRec & ", 0, '" & Replace(CStr(DG1.Item(3, DG1.CurrentRow.Index).Value), "'", "''") & "', " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & Replace(Del_UserName, "'", "''") & "'")
            End If
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            SumNumbers()
            DG1.Focus()
        End If
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub
        Dim FrmKeyBoard As New FrmKey
        FrmKeyBoard.Text1.Text = SFind
        If FrmKeyBoard.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = FrmKeyBoard.Text1.Text
            If SFind <> "" Then
                Dim jj As Integer
                Dim ii As Integer
                ' The search starts in the cell right of the current one and runs forward to the
                ' last row without wrapping to the top.
                jj = DG1.CurrentCell.ColumnIndex + 1
                For ii = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For jj = jj To DG1.ColumnCount - 1
                        If DG1.Columns(jj).Visible = False Then
                        Else
                            ' InStr returns a position, and any nonzero value converts to True.
                            Ok = InStr(DG1.Rows(ii).Cells(jj).FormattedValue, SFind)
                            If Ok = True Then
                                ' Selects the match without moving CurrentCell.
                                DG1.Rows(ii).Cells(jj).Selected = True
                                DG1.Focus()
                                Exit Sub
                            End If
                        End If
                    Next
                    ' Later rows are scanned from column 0.
                    jj = 0
                    Application.DoEvents()
                Next
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        Dim iR As Integer
        ' Sorting by name brings blank rows to the top. The loop stops at the first named row, so
        ' only that leading block is removed.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For iR = 0 To DG1.RowCount - 1
            If DG1.Item(3, 0).Value = "" Or DG1.Item(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        ' Appends 50 empty rows for entry. Setting RowCount needs an unbound grid.
        DG1.RowCount = DG1.RowCount + 50
        SumNumbers()
    End Sub

    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next
        Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
        tColor = 0 : tMensure = 0
        prtpage.PrinterSettings.PrinterName = Users_Text01
        AddHandler prtpage.PrintPage, AddressOf PrintPageHandler2
        prtpage.Print()
        RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler2
        ' Returns focus to the barcode box for the next scan.
        Me.BBarCode.Focus()
    End Sub

    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next
        Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Dim j As Integer
        Dim iT As Integer
        Open_Net()
        ' A blank invoice number sets Ok; otherwise Is_Older decides. When Ok is False, the stored
        ' NumB and pay time are read back for the tickets.
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        tColor = 0 : tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text02)
        For j = 0 To Sections.Items.Count - 1
            Section = Sections.Items(j)
            prtpage.PrinterSettings.PrinterName = Users_Text02
            ' The same PrintDocument is reused for every section, so the handler is attached and
            ' detached around each Print. If it stayed attached, it would run once more for every
            ' later ticket.
            AddHandler prtpage.PrintPage, AddressOf PrintPageHandler3
            prtpage.Print()
            RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler3
        Next
        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For iT = 0 To Sources.Items.Count - 1
            Source = Sources.Items(iT)
            prtpage.PrinterSettings.PrinterName = Users_Text02
            AddHandler prtpage.PrintPage, AddressOf PrintPageHandler4
            prtpage.Print()
            RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler4
        Next
        ' The invoice is saved only if at least one ticket printed. Otherwise Close_Net pairs with
        ' the Open_Net call above.
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        Me.BBarCode.Focus()
    End Sub

    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next
        Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Dim j As Integer
        Dim iT As Integer
        Open_Net()
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        tColor = 0 : tMensure = 0
        ' Same as CmdPrint2, but on printer Users_Text03.
        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For j = 0 To Sections.Items.Count - 1
            Section = Sections.Items(j)
            prtpage.PrinterSettings.PrinterName = Users_Text03
            AddHandler prtpage.PrintPage, AddressOf PrintPageHandler3
            prtpage.Print()
            RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler3
        Next
        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For iT = 0 To Sources.Items.Count - 1
            Source = Sources.Items(iT)
            prtpage.PrinterSettings.PrinterName = Users_Text03
            AddHandler prtpage.PrintPage, AddressOf PrintPageHandler4
            prtpage.Print()
            RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler4
        Next
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        Me.BBarCode.Focus()
    End Sub

    Private Sub CmdPrint4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint4.Click
        On Error Resume Next
        Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
        tColor = 0 : tMensure = 0
        prtpage.PrinterSettings.PrinterName = Users_Text01
        AddHandler prtpage.PrintPage, AddressOf PrintPageHandler5
        prtpage.Print()
        RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler5
        Me.BBarCode.Focus()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        On Error Resume Next
        ' Only a saved invoice can be cancelled.
        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
            Dim j As Integer
            ' Cancellation tickets print before the delete, while the grid still lists the items.
            ' A section prints only if ACC_Z has a row for it, and then on the printer named in
            ' that row's UserName.
            Fill_Sections_For_Table(Section, Sections, DG1)
            For j = 0 To Sections.Items.Count - 1
                Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(j)), "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items(j)
                    prtpage.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    AddHandler prtpage.PrintPage, AddressOf PrintPageHandler6
                    prtpage.Print()
                    RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler6
                End If
                ' Cleared each pass so that row 0 belongs to the next section's query.
                DS.Tables("ACC_Z").Clear()
            Next
            Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            New_Edit(18) = True
            ' NumRec 0 marks the form as unsaved before Fill_Card runs.
            NumRec = 0 : Fill_Card()
            Me.GroupBox1.Focus()
        End If
    End Sub

    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        Dim FrmKeyBoard As New FrmKey
        DG1.Focus()
        ' Notes in column 15 are capped at 50 characters.
        FrmKeyBoard.Text1.MaxLength = 50
        FrmKeyBoard.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If FrmKeyBoard.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            DG1.Item(15, DG1.CurrentRow.Index).Value = FrmKeyBoard.Text1.Text
        End If
        Me.BBarCode.Focus()
    End Sub


End Class
