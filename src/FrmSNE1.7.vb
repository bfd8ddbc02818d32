Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    Private Sub SumNumbers()
        On Error Resume Next
        ' dano is cleared while totals and grid cells are rewritten and set back at the end, so a
        ' call made during recalculation returns at once. Under On Error Resume Next the final
        ' reset still runs after an error.
        If dano = False Then Exit Sub
        Dim SN As Double = 0
        dano = False
        Total.Text = 0 : SumNum.Text = 0 : SolNet.Text = 0 : MVAT.Text = 0 : SumLines.Text = 0
        If DG1.RowCount > 0 Then

            For i As Integer = 0 To DG1.RowCount - 1
                'الضريبة
                If Audit.Checked = True Then
                    ' VAT is added on top of the line total: 200 at 15% gives 30.
                    DG1.Item(14, i).Value = Math.Round(Val(DG1.Item(13, i).Value) * Val(DG1.Item(11, i).Value) / 100, Users_Digits) 'مجموع الضريبة للبند
                Else
                    ' Prices here already include VAT, so the VAT part is backed out: 115 at 15%
                    ' gives 115 - 115 / 1.15 = 15.
                    DG1.Item(14, i).Value = Math.Round(Val(DG1.Item(13, i).Value) - Val(DG1.Item(13, i).Value) / (1 + (Val(DG1.Item(11, i).Value) / 100)), Users_Digits) 'مجموع الضريبة للبند
                End If
                MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, i).Value)
                Total.Text = Val(Total.Text) + Val(DG1.Item(13, i).Value)
                'الكميات
                SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, i).Value)
                'خصم
                If Discount <> 0 And Val(DG1.Item(19, i).Value) <> -1 Then SN += Val(DG1.Item(13, i).Value) * Discount / 100

                ' Only rows with a value in column 2 count as lines, but SumNum and Total include
                ' every row.
                If DG1.Item(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                ' Row headers are renumbered from 1 on every recalculation, so they stay in order
                ' after deletes and sorts.
                DG1.Rows(i).HeaderCell.Value = (i + 1).ToString
            Next

            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)

            ' With no Discount, SolH keeps whatever value it already holds.
            If Discount <> 0 Then SolH.Text = Math.Round(SN, Users_Digits)

            If Users_Check(26) = True Then
                ' One rate, Users_ACC_T_Amount1, is applied to the discounted total and replaces
                ' the per-line VAT sum.
                MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount1) / 100, Users_Digits)
            Else
                If Val(SolH.Text) = 0 Or Val(Total.Text) = 0 Then
                    MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                Else
                    ' Per-line VAT is scaled by the share left after discount: VAT 30, total 200,
                    ' discount 20 gives 30 * 180 / 200 = 27. The check above keeps this from
                    ' dividing by a zero total.
                    MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text) / Val(Total.Text), Users_Digits)
                End If
            End If
            ' Extra taxes are added only when Users_ACC_T_Num1 is 0. Any other value sets MVAT to
            ' 0 altogether.
            If Users_ACC_T_Num1 = 0 Then
                Dim Tax1, Tax2, Tax3 As Double : Tax1 = 0 : Tax2 = 0 : Tax3 = 0
                If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                    ' A value without "%" is a fixed amount, so "5" adds 5. With "%" it is a share
                    ' of the total after discount, so "5%" on 180 adds 9. Each tax needs both its
                    ' note and its value set.
                    If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                        Tax1 = Val(Users_ACC_T_NumDoc2)
                    Else
                        Tax1 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
                    End If
                End If
                If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                    If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                        Tax2 = Val(Users_ACC_T_NumDoc3)
                    Else
                        Tax2 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
                    End If
                End If
                If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                    If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                        Tax3 = Val(Users_ACC_T_NumDoc4)
                    Else
                        Tax3 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
                    End If
                End If
                MVAT.Text = Math.Round(Val(MVAT.Text) + Tax1 + Tax2 + Tax3, Users_Digits)
            Else
                MVAT.Text = 0
            End If

            If Audit.Checked = False Then
                ' Prices already hold VAT in this mode, so MVAT is not added to the net.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                ' VAT was computed on top of prices, so it is added to the net.
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        dano = True
    End Sub


    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            ' This moves to the next visible column with a higher index, or leaves the current
            ' cell if there is none. It uses the form field i.
            i = DG1.CurrentCell.ColumnIndex
            Do While i < DG1.ColumnCount - 1
                i += 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        If DG1.CurrentCell.ColumnIndex > 0 Then
            ' This is the same search toward lower column indexes.
            i = DG1.CurrentCell.ColumnIndex
            Do While i > 0
                i -= 1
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
        ' Deleting a line marked "P" or "PP" from a saved invoice asks for a password unless
        ' Users_Check(20) is set. FrmPassE decides PassGo.
        If Users_Check(20) = False And NumRec <> 0 And (DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Or DG1.Item(5, DG1.CurrentRow.Index).Value = "PP") Then

            PassGo = False : LPass_Users_F = "Check20" : LPass = True : FrmPassE.ShowDialog(Me)
        Else
            PassGo = True
        End If

        If PassGo = True Then
            If NumRec <> 0 Then
                ' The line is logged to Stock_M with Num 0 before RemoveAt, because its values are
                ' read from the row being removed. Single quotes are doubled for the SQL text.
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                Data_Insert("Stock_M", "[Number], [Num], " & _
                        "[Name], [Qty], [UPrice], [Total], [Note]", NumRec & ", 0, '" & _
                    Replace(CStr(DG1.Item(3, DG1.CurrentRow.Index).Value), "'", "''") & "', " & _
                    Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & ", " & _
                    Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & _
                    Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & _
                    Replace(Del_UserName, "'", "''") & "'")
            End If
            DG1.Rows.RemoveAt((DG1.CurrentRow.Index))
            SumNumbers() : DG1.Focus()
        End If
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim X, Y As Integer

        If DG1.RowCount = 0 Then Exit Sub
        Dim Fm As New FrmKey

        Fm.Text1.Text = SFind
        If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = Fm.Text1.Text
            If SFind = "" Then Exit Sub

            ' The search starts one cell right of the current one, then continues from column 0 on
            ' each later row. It never wraps to earlier rows and skips hidden columns.
            Y = DG1.CurrentCell.ColumnIndex + 1
            For X = DG1.CurrentRow.Index To DG1.RowCount - 1
                For Y = Y To DG1.ColumnCount - 1
                    If DG1.Columns(Y).Visible = False Then
                    Else
                        Ok = (InStr(CStr(DG1.Rows(X).Cells(Y).FormattedValue), SFind) <> 0)
                        If Ok = True Then DG1.Rows(X).Cells(Y).Selected = True : DG1.Focus() : Exit Sub
                    End If
                Next Y
                Y = 0
                Application.DoEvents()
            Next X
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i As Integer = 0 To DG1.RowCount - 1
            ' This relies on the ascending sort putting rows with no name at the top. It removes
            ' row 0 until the first named row.
            If DG1.Item(3, 0).Value = "" Or DG1.Item(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        ' 50 blank rows are appended after the cleanup for new entries.
        DG1.RowCount += 50 : SumNumbers()
    End Sub

    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next
        Dim PD As New System.Drawing.Printing.PrintDocument
        tColor = 0 : tMensure = 0

        PD.PrinterSettings.PrinterName = Users_Text01
        AddHandler PD.PrintPage, AddressOf PrintPageHandler2
        PD.Print()
        RemoveHandler PD.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub

    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next
        Dim PD As New System.Drawing.Printing.PrintDocument
        Open_Net()
        ' A blank NumInv sets Ok, so the stored NumB and pay time are not reread.
        If Trim(NumInv.Text) = "" Then Ok = True : Else Is_Older()
        If Ok = False Then Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text) : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

        tColor = 0 : tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text02)

        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            PD.PrinterSettings.PrinterName = Users_Text02
            ' The handler is removed after each Print so the reused PrintDocument never runs it
            ' twice.
            AddHandler PD.PrintPage, AddressOf PrintPageHandler3
            PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler3
        Next
        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            PD.PrinterSettings.PrinterName = Users_Text02
            AddHandler PD.PrintPage, AddressOf PrintPageHandler5
            PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler5
        Next
        ' The invoice is saved only when at least one ticket went out. Otherwise the connection
        ' opened above is closed.
        If Sections.Items.Count + Sources.Items.Count > 0 Then S_Save(True, False) : Else Close_Net()

        BBarCode.Focus()
    End Sub

    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next
        Dim PD As New System.Drawing.Printing.PrintDocument
        Open_Net()
        If Trim(NumInv.Text) = "" Then Ok = True : Else Is_Older()
        If Ok = False Then Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text) : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

        tColor = 0 : tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text03)

        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            PD.PrinterSettings.PrinterName = Users_Text03
            AddHandler PD.PrintPage, AddressOf PrintPageHandler3
            PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler3
        Next
        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            PD.PrinterSettings.PrinterName = Users_Text03
            AddHandler PD.PrintPage, AddressOf PrintPageHandler5
            PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler5
        Next
        If Sections.Items.Count + Sources.Items.Count > 0 Then S_Save(True, False) : Else Close_Net()

        BBarCode.Focus()
    End Sub

    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        Dim Fm As New FrmKey
        DG1.Focus()
        ' Notes are stored in column 15, capped at 50 characters.
        Fm.Text1.MaxLength = 50
        Fm.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If Fm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then DG1.Item(15, DG1.CurrentRow.Index).Value = Fm.Text1.Text
        BBarCode.Focus()
    End Sub

    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        On Error Resume Next
        Dim AccX As String
        Dim fm2 As New FrmSME3
        AccX = Customer.Text

        fm2.xMain = False
        If fm2.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            tFoFo = FoFo
            Read_To_DataSet("SELECT * FROM [ACC_X] Where [Number] = " & tFoFo, "ACC_X", DS)

            If DS.Tables("ACC_X").Rows.Count > 0 Then
                NCustomer = CInt(DS.Tables("ACC_X").Rows(0)("Number").ToString)
                Customer.Text = DS.Tables("ACC_X").Rows(0)("UserName").ToString
            End If
            ' The table is cleared so this lookup's rows are not left in DS for later reads of
            ' ACC_X.
            DS.Tables("ACC_X").Clear()
            ' For a saved invoice whose customer changed, each section with a printer row in ACC_Z
            ' gets a ticket. gStr1 carries the previous customer name to the handler.
            If NumRec <> 0 And AccX <> Customer.Text Then
                Dim PD As New System.Drawing.Printing.PrintDocument
                Dim n As Integer
                Fill_Sections_For_Table(Section, Sections, DG1)
                For n = 0 To Sections.Items.Count - 1
                    Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(n)), "'", "''") & "'", "ACC_Z", DS)
                    If DS.Tables("ACC_Z").Rows.Count > 0 Then
                        Section = Sections.Items(n)
                        gStr1 = AccX
                        PD.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0)("UserName").ToString
                        AddHandler PD.PrintPage, AddressOf PrintPageHandler4
                        PD.Print()
                        RemoveHandler PD.PrintPage, AddressOf PrintPageHandler4
                    End If
                    DS.Tables("ACC_Z").Clear()
                Next
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdDraftSaves()
        On Error Resume Next
        tColor = 0 : tMensure = 0
        ' With Users_Check(25) set, section tickets are printed before the draft is saved.
        If Users_Check(25) = True Then
            Open_Net()
            If Trim(NumInv.Text) = "" Then Ok = True : Else Is_Older()
            If Ok = False Then Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text) : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Print_Sections() : Send = False : S_Save(True, False)
        Else
            Send = False : S_Save(True, True)
        End If
    End Sub

    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub

End Class
