Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    Private Sub SumNumbers()

        ' Nothing in this routine stops an error, so execution always reaches the end and sets
        ' dano back to True.
        On Error Resume Next
        ' dano guards against re-entry. It is False while a pass runs, so a nested call returns at
        ' once. It must be True for any totalling to happen.
        If dano = False Then Exit Sub
        Dim Desc As Double
        Desc = 0
        dano = False

        ' With an empty grid these fields stay at 0, but SolH keeps whatever value it had.
        Total.Text = 0
        SumNum.Text = 0
        SolNet.Text = 0
        MVAT.Text = 0
        SumLines.Text = 0
        If DG1.RowCount > 0 Then
            For i As Integer = 0 To DG1.RowCount - 1
                If Audit.Checked = True Then
                    ' If Audit is checked, tax is added on top of column 13. For example, 100 at
                    ' 15% gives 15. Otherwise tax is taken out of a tax-inclusive amount: 115 -
                    ' 115 / 1.15 = 15.
                    DG1(14, i).Value = Math.Round(Val(DG1(13, i).Value) * Val(DG1(11, i).Value) / 100, Users_Digits)
                Else
                    DG1(14, i).Value = Math.Round(Val(DG1(13, i).Value) - (Val(DG1(13, i).Value) / (1 + (Val(DG1(11, i).Value) / 100))), Users_Digits)
                End If
                MVAT.Text = Val(MVAT.Text) + Val(DG1(14, i).Value)
                Total.Text = Val(Total.Text) + Val(DG1(13, i).Value)
                SumNum.Text = Val(SumNum.Text) + Val(DG1(8, i).Value())
                ' The discount applies to every line except rows whose column 19 is -1. For
                ' example, a 10% discount on a 200 line adds 20.
                If Discount <> 0 And Val(DG1(19, i).Value) <> -1 Then Desc = Desc + Val(DG1(13, i).Value) * Discount / 100
                ' Only rows with a value in column 2 are counted, so the blank rows added by
                ' CmdRef do not count.
                If DG1(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                DG1.Rows(i).HeaderCell.Value = (i + 1).ToString
            Next

            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            ' SolH is overwritten only when a percentage discount is set. Otherwise the amount
            ' typed there stays and is subtracted below.
            If Discount <> 0 Then SolH.Text = Math.Round(Desc, Users_Digits)
            '---------------------------------------- الضريبة -------------------------------
            If Users_ACC_T_Note6 = "" Then
                If Users_Check(5) = True Then
                    ' This is a flat rate on the amount after discount. For example, (200 - 20) *
                    ' 15 / 100 = 27.
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount6)) / 100, Users_Digits)
                Else
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        ' The summed line tax is scaled by the share left after discount. For
                        ' example, 30 * (200 - 20) / 200 = 27. The Total check avoids division by
                        ' zero.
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
                ' Extra taxes are added only when Users_ACC_T_Num1 is 0. A setting with "%" is a
                ' percentage of the discounted total; anything else is a fixed amount. For
                ' example, "5%" of 180 gives 9, and "5" gives 5.
                If Users_ACC_T_Num1 = 0 Then
                    Dim ResP1 As Double = 0     '-     ضريبة المبيعات
                    Dim ResP2 As Double = 0     '-     ضريبة الاستهلاكية
                    Dim ResP3 As Double = 0     '-     ضريبة أخرى
                    If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                        If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                            ResP1 = Val(Users_ACC_T_NumDoc2)
                        Else
                            ResP1 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100, Users_Digits)
                        End If
                    End If
                    If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                        If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                            ResP2 = Val(Users_ACC_T_NumDoc3)
                        Else
                            ResP2 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100, Users_Digits)
                        End If
                    End If
                    If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                        If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                            ResP3 = Val(Users_ACC_T_NumDoc4)
                        Else
                            ResP3 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100, Users_Digits)
                        End If
                    End If
                    MVAT.Text = Math.Round(Val(MVAT.Text) + ResP1 + ResP2 + ResP3, Users_Digits)
                Else
                    MVAT.Text = 0
                End If
            End If
            ' This setting zeroes the tax whatever was worked out above.
            If Users_ACC_T_Num6 = 1 Then MVAT.Text = 0
            '---------------------------------------------------------------------------------
            If Audit.Checked <> True Then
                ' Tax is not added here, because in this mode it is already inside the line
                ' totals.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' This must be the last step. If it is skipped, every later call returns without
        ' totalling.
        dano = True

    End Sub

    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        ' Moves to the next visible column with a higher index. If there is none, the current cell
        ' is unchanged.
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            While i < DG1.ColumnCount - 1
                i = i + 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            End While
        End If
    End Sub

    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        ' Moves to the previous visible column with a lower index. Hidden columns are skipped.
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            While i > 0
                i = i - 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            End While
        End If
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click

        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub

        ' A password is asked for only when the user lacks right 20, the invoice is already saved,
        ' and the line's column 5 is "P" or "PP". FrmPassA sets PassGo.
        If Users_Check(20) <> True And NumRec <> 0 And (DG1(5, DG1.CurrentRow.Index).Value = "P" Or DG1(5, DG1.CurrentRow.Index).Value = "PP") Then
            PassGo = False
            LPass_Users_F = "Check20"
            LPass = True
            FrmPassA.ShowDialog(Me)
        Else
            PassGo = True
        End If

        If PassGo = True Then
            If NumRec <> 0 Then
                ' The date and time are appended to Del_UserName on every deletion. Hour and
                ' minute are not zero-padded, so 9:05 appears as 9:5.
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                ' The deletion is logged with Num 0 before the row is removed, because the values
                ' are read from the current row. Quotes are doubled for SQL.
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", NumRec & ", 0, '" & Replace(DG1(3, DG1.CurrentRow.Index).Value & "", "'", "''") & "', " & Val(DG1(8, DG1.CurrentRow.Index).Value) & ", " & Val(DG1(12, DG1.CurrentRow.Index).Value) & ", " & Val(DG1(13, DG1.CurrentRow.Index).Value) & ", '" & Replace(Del_UserName, "'", "''") & "'")
            End If
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            ' Totals must be redone after every removal.
            SumNumbers()
            DG1.Focus()
        End If

    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub

        Dim Key1 As New FrmKey
        Dim RowIndex, ColumnIndex, maxRow, maxColumn As Integer
        Key1.Text1.Text = SFind
        If Key1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = Key1.Text1.Text
            If SFind <> "" Then
                ' The search starts at the column after the current cell. Later rows are searched
                ' from column 0. It does not wrap back to the top, and it stops at the first
                ' match.
                ColumnIndex = DG1.CurrentCell.ColumnIndex + 1
                RowIndex = DG1.CurrentRow.Index
                maxRow = DG1.RowCount - 1
                Do While RowIndex <= maxRow
                    maxColumn = DG1.ColumnCount - 1
                    Do While ColumnIndex <= maxColumn
                        If DG1.Columns(ColumnIndex).Visible = False Then GoTo peachEnd
                        ' InStr returns the match position. Any non-zero position converts to
                        ' True.
                        Ok = InStr(DG1.Rows(RowIndex).Cells(ColumnIndex).FormattedValue, SFind)
                        If Ok = True Then
                            DG1.Rows(RowIndex).Cells(ColumnIndex).Selected = True
                            DG1.Focus()
                            Exit Sub
                        End If
peachEnd:
                        ColumnIndex = ColumnIndex + 1
                    Loop
                    ColumnIndex = 0
                    ' This keeps the form responsive while long grids are scanned.
                    Application.DoEvents()
                    RowIndex = RowIndex + 1
                Loop
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click

        On Error Resume Next
        ' Ascending sort puts rows with an empty column 3 first, so the loop below removes them
        ' from the top. It stops at the first filled row.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i As Integer = 0 To DG1.RowCount - 1
            If DG1(3, 0).Value = "" Or DG1(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        ' 50 blank rows are added back for new entries after empty ones are removed.
        DG1.RowCount = DG1.RowCount + 50
        SumNumbers()
    End Sub

    '                             طباعة أمر البيع
    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next
        Dim prtPrice1 As New System.Drawing.Printing.PrintDocument()
        ' The print counters are reset before each job.
        tColor = 0
        tMensure = 0
        prtPrice1.PrinterSettings.PrinterName = Users_Text01
        AddHandler prtPrice1.PrintPage, AddressOf PrintPageHandler2
        prtPrice1.Print()
        ' The handler is removed after each Print. Adding it again without removing it would run
        ' the page handler twice per page.
        RemoveHandler prtPrice1.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub

    '                       طباعة فاتورة المبيعات بإسم ألمنطقة في الطابعة غير المحاسبية 
    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next
        Dim prtPrice2 As New System.Drawing.Printing.PrintDocument()

        'السيرفر
        '-------------------------------------------------
        Open_Net()

        '-------------------------------------------------
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()

        '----------------------------------------------------------------------------------------------------------
        '-------------------------------------------- السيرفر --------
        If Ok = False Then
            ' These reads are done only when Is_Older clears Ok. A blank invoice number sets Ok to
            ' True, so they are skipped.
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        '-----------------------------------------
        tColor = 0
        tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text02)
        For i As Integer = 0 To Sections.Items.Count - 1
            ' Section is a form field. It is set before each Print so each job gets its own
            ' section.
            Section = Sections.Items(i)
            prtPrice2.PrinterSettings.PrinterName = Users_Text02
            AddHandler prtPrice2.PrintPage, AddressOf PrintPageHandler3
            prtPrice2.Print()
            RemoveHandler prtPrice2.PrintPage, AddressOf PrintPageHandler3
        Next
        '---------
        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For i As Integer = 0 To Sources.Items.Count - 1
            ' Source is set the same way for each source job.
            Source = Sources.Items(i)
            prtPrice2.PrinterSettings.PrinterName = Users_Text02
            AddHandler prtPrice2.PrintPage, AddressOf PrintPageHandler4
            prtPrice2.Print()
            RemoveHandler prtPrice2.PrintPage, AddressOf PrintPageHandler4
        Next
        '-------------------------------------------------
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            ' The connection opened above is closed directly only when nothing was printed.
            ' Otherwise S_Save is called.
            S_Save(True, False)
        Else
            Close_Net()
        End If
        '-------------------------------------------------
        BBarCode.Focus()
    End Sub

    '                             طباعة فاتورة المبيعات بإسم ألمنطقة في الطابعة المحاسبية
    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next
        Dim prtPrice3 As New System.Drawing.Printing.PrintDocument()

        'السيرفر
        '-------------------------------------------------
        Open_Net()
        '-------------------------------------------------
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()

        '----------------------------------------------------------------------------------------------------------
        '-------------------------------------------- السيرفر --------
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        '-----------------------------------------
        tColor = 0
        tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            prtPrice3.PrinterSettings.PrinterName = Users_Text03
            AddHandler prtPrice3.PrintPage, AddressOf PrintPageHandler3
            prtPrice3.Print()
            RemoveHandler prtPrice3.PrintPage, AddressOf PrintPageHandler3
        Next
        '---------
        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            prtPrice3.PrinterSettings.PrinterName = Users_Text03
            AddHandler prtPrice3.PrintPage, AddressOf PrintPageHandler4
            prtPrice3.Print()
            RemoveHandler prtPrice3.PrintPage, AddressOf PrintPageHandler4
        Next
        '-------------------------------------------------
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        '-------------------------------------------------
        BBarCode.Focus()
    End Sub

    '                       طباعة فاتورة المبيعات بالأسعار 
    Private Sub CmdPrint4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint4.Click
        On Error Resume Next
        Dim prtPrice4 As New System.Drawing.Printing.PrintDocument()
        tColor = 0
        tMensure = 0
        prtPrice4.PrinterSettings.PrinterName = Users_Text01
        AddHandler prtPrice4.PrintPage, AddressOf PrintPageHandler5
        prtPrice4.Print()
        RemoveHandler prtPrice4.PrintPage, AddressOf PrintPageHandler5
        BBarCode.Focus()
    End Sub

    '-----------------

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        On Error Resume Next
        ' An unsaved invoice has nothing to cancel.
        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            Dim prtPrice9 As New System.Drawing.Printing.PrintDocument()
            ' Cancel slips are printed first, while the grid still holds the lines.
            Fill_Sections_For_Table(Section, Sections, DG1)
            For i As Integer = 0 To Sections.Items.Count - 1
                ' The printer for each section comes from ACC_Z. A section with no row there
                ' prints nothing.
                Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items(i) & "", "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items(i)
                    prtPrice9.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    AddHandler prtPrice9.PrintPage, AddressOf PrintPageHandler6
                    prtPrice9.Print()
                    RemoveHandler prtPrice9.PrintPage, AddressOf PrintPageHandler6
                End If
                ' The table is cleared on each pass, so Rows(0) always belongs to the current
                ' section.
                DS.Tables("ACC_Z").Clear()
            Next
            Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            New_Edit(18) = True
            ' NumRec is reset before Fill_Card, so the form no longer points at the deleted
            ' invoice.
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    Private Sub CmdAddNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        Dim Key1 As New FrmKey
        DG1.Focus()
        ' The line note in column 15 is limited to 50 characters.
        Key1.Text1.MaxLength = 50
        Key1.Text1.Text = DG1(15, DG1.CurrentRow.Index).Value
        If Key1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then DG1(15, DG1.CurrentRow.Index).Value = Key1.Text1.Text
        BBarCode.Focus()
    End Sub
End Class
