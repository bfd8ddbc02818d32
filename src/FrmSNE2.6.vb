Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.sqlclient
Imports System.Windows.Forms.DataGridView
Imports System.Drawing.Printing
Imports System.Globalization.CultureInfo

Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    Private Sub SumNumbers()
        On Error Resume Next
        ' Writing tax cells further down can start another pass here. A nested call made while a
        ' pass runs sees dano False and returns at once.
        If dano = False Then Return

        Dim VAT As Double = 0

        dano = False
        Total.Text = CStr(0)
        SumNum.Text = CStr(0)
        SolNet.Text = CStr(0)
        MVAT.Text = CStr(0)
        SumLines.Text = CStr(0)

        If DG1.RowCount > 0 Then

            For i As Integer = 0 To DG1.RowCount - 1

                'قيمة الضريبة
                If Audit.Checked Then
                    ' With Audit checked, tax is added on top of the line total. Example: 100 at
                    ' 15 gives 15.
                    DG1(14, i).Value = Math.Round(Val(DG1(13, i).Value) * Val(DG1(11, i).Value) / 100, Users_Digits)
                Else
                    ' With Audit unchecked, the line total already includes tax, and this takes it
                    ' back out. Example: 115 at 15 gives 115 - 115 / 1.15 = 15.
                    DG1(14, i).Value = Math.Round(Val(DG1(13, i).Value) - Val(DG1(13, i).Value) / (1 + Val(DG1(11, i).Value) / 100), Users_Digits)
                End If

                'الضريبة
                MVAT.Text = Val(MVAT.Text) + Val(DG1(14, i).Value)

                'الاجمالي
                Total.Text = Val(Total.Text) + Val(DG1(13, i).Value)

                'عدد
                SumNum.Text = Val(SumNum.Text) + Val(DG1(8, i).Value)

                'خصومات على الاصناف
                If Not Discount = 0 And Not Val(DG1(19, i).Value) = -1 Then VAT += Val(DG1(13, i).Value) * Discount / 100

                'عدد البنود
                If DG1(2, i).Value <> "" Then
                    SumLines.Text = Val(SumLines.Text) + 1
                End If

                'ترقيم البنود
                DG1.Rows(i).HeaderCell.Value = (i + 1).ToString
            Next

            'Total
            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            'Number
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            ' SolH is not reset above, so with Discount at zero it keeps whatever value it already
            ' had.
            If Not Discount = 0 Then SolH.Text = Math.Round(VAT, Users_Digits)

            If Users_ACC_T_Note5 = "" Then
                'Audit
                If Users_Check(7) = True Then
                    ' A fixed rate from settings is applied to the discounted total, in place of
                    ' the summed line taxes.
                    MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount5) / 100, Users_Digits)
                Else
                    If Not Val(SolH.Text) = 0 And Not Val(Total.Text) = 0 Then
                        ' The line tax is scaled down by the discount's share of the total.
                        ' Example: tax 30, total 200, discount 20 gives 30 * 180 / 200 = 27. The
                        ' zero-total check avoids dividing by zero.
                        MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                    End If
                End If
            Else
                'Proceeds
                If Users_Check(26) = True Then
                    MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount1) / 100, Users_Digits)
                Else
                    If Not Val(SolH.Text) = 0 And Not Val(Total.Text) = 0 Then
                        MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                    End If
                End If
                'Untie
                If Users_ACC_T_Num1 = 0 Then
                    Dim IsA As Double = 0
                    Dim IsB As Double = 0
                    Dim IsC As Double = 0

                    ' Each extra charge is either a fixed amount or, if it contains "%", a
                    ' percentage of the discounted total. Example: "5%" on 180 gives 9, and "5"
                    ' gives 5. The charges are added into MVAT.
                    If Not Users_ACC_T_Note2 = "" And Not Users_ACC_T_NumDoc2 = "" Then
                        If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                            IsA = Val(Users_ACC_T_NumDoc2)
                        Else
                            IsA = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", _
                                                "")) / 100, Users_Digits)
                        End If
                    End If

                    If Not Users_ACC_T_Note3 = "" And Not Users_ACC_T_NumDoc3 = "" Then
                        If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                            IsB = Val(Users_ACC_T_NumDoc3)
                        Else
                            IsB = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", _
                                                "")) / 100, Users_Digits)
                        End If
                    End If

                    If Not Users_ACC_T_Note4 = "" And Not Users_ACC_T_NumDoc4 = "" Then
                        If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                            IsC = Val(Users_ACC_T_NumDoc4)
                        Else
                            IsC = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", _
                                                "")) / 100, Users_Digits)
                        End If
                    End If
                    MVAT.Text = Math.Round(Val(MVAT.Text) + IsA + IsB + IsC, Users_Digits)
                Else
                    MVAT.Text = CStr(0)
                End If
            End If
            ' This setting zeroes the tax no matter which branch ran above.
            If Users_ACC_T_Num5 = 1 Then MVAT.Text = CStr(0)

            ' When prices already include tax, MVAT is not added again to the net amount.
            If Audit.Checked = False Then
                'صافي المطلوب
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                'صافي المطلوب
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If

        End If
        ' This runs even after an error, because of On Error Resume Next. With no rows, every
        ' total stays at zero.
        dano = True

    End Sub

    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then _
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then _
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        ' Moves to the next visible column with a higher index, and stays put if there is none.
        ' This uses the form-level i.
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            While i < DG1.ColumnCount - 1
                i = i + 1
                If DG1.Columns(i).Visible = True Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : _
                    Exit Sub
            End While
        End If
    End Sub

    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        ' Moves to the nearest visible column with a lower index, and stays put if there is none.
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            While i > 0
                i = i - 1
                If DG1.Columns(i).Visible = True Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : _
                    Exit Sub
            End While
        End If
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        ' Deleting a "P" or "PP" line from a saved invoice needs a password when the user lacks
        ' right 20. PassGo starts False, so the line is removed only if it is True once the dialog
        ' closes.
        If Users_Check(20) = False And Not NumRec = 0 And (DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Or _
                DG1.Item(5, DG1.CurrentRow.Index).Value = "PP") Then
            PassGo = False
            LPass_Users_F = "Check20"
            LPass = True
            FrmPassE.ShowDialog(Me)
        Else
            PassGo = True
        End If

        If PassGo = True Then
            If Not NumRec = 0 Then
                ' Every logged deletion appends the date and time to Del_UserName, so the text
                ' grows with each deletion. The time is not zero-padded, so 9:05 reads "9:5".
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & _
                    ":" & Now.Minute
                ' The line is logged before it is removed because the values are read from the
                ' current row. Quotes are doubled so names fit in the SQL literal.
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", NumRec & _
                        ", 0, '" & Replace(CStr(DG1.Item(3, DG1.CurrentRow.Index).Value), "'", "''") & "', " & Val(DG1.Item(8, DG1.CurrentRow. _
                            Index).Value) & ", " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & _
                        Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & Replace(Del_UserName, "'", "''") & "'")
            End If
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)

            SumNumbers()
            DG1.Focus()
        End If
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub
        Dim RowIndexS As Integer
        Dim ColIndexS As Integer
        Dim Origin As Integer
        Dim F As New FrmKey
        F.Text1.Text = SFind
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = F.Text1.Text
            If Not SFind = "" Then
                ' The search starts in the cell after the current one and runs forward only. It
                ' does not wrap back to the top of the grid.
                Origin = DG1.CurrentCell.ColumnIndex + 1
                For RowIndexS = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For ColIndexS = Origin To DG1.ColumnCount - 1
                        If DG1.Columns(ColIndexS).Visible = False Then Continue For
                        Ok = (InStr(DG1.Rows(RowIndexS).Cells(ColIndexS).FormattedValue, SFind) <> 0)
                        If Ok = True Then
                            ' This selects the matching cell without making it the current cell.
                            DG1.Rows(RowIndexS).Cells(ColIndexS).Selected = True
                            DG1.Focus() : Exit Sub
                        End If
                    Next

                    ' Rows after the first are searched from column 0.
                    Origin = 0
                    Application.DoEvents()
                Next
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i As Integer = 0 To DG1.RowCount - 1
            ' This relies on blank names sorting to the top. It removes rows from the top until a
            ' named row is reached.
            If DG1.Item(3, 0).Value = "" Or DG1.Item(3, 0).Value Is Nothing Then DG1.Rows.RemoveAt(0) : Continue For
            Exit For
        Next

        ' Adds 50 empty rows for new entries.
        DG1.RowCount += 50

        SumNumbers()

    End Sub

    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next

        Dim PDoc As New Printing.PrintDocument
        tColor = CStr(0) 'جهة ايسر
        tMensure = CStr(0) 'سنتيمتر

        PDoc.PrinterSettings.PrinterName = Users_Text01

        AddHandler PDoc.PrintPage, AddressOf PrintPageHandler2
        PDoc.Print()
        ' The handler is removed after each print so handlers do not stack up on a document that
        ' is printed again.
        RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler2

        BBarCode.Focus()
    End Sub

    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next
        Dim PDoc As New Printing.PrintDocument

        Open_Net()
        'ترقيم الفاتوره
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        tColor = CStr(0) 'جهة ايسر
        tMensure = CStr(0) 'سنتيمتر
        Fill_Sections(Section, Sections, DG1, Users_Text02)
        For i As Integer = 0 To Sections.Items.Count - 1
            ' Section is set before each Print call, and the one PrintDocument is reused for every
            ' ticket.
            Section = Sections.Items(i)
            PDoc.PrinterSettings.PrinterName = Users_Text02
            AddHandler PDoc.PrintPage, AddressOf PrintPageHandler3
            PDoc.Print()
            RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler3
        Next

        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            PDoc.PrinterSettings.PrinterName = Users_Text02
            AddHandler PDoc.PrintPage, AddressOf PrintPageHandler4
            PDoc.Print()
            RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler4

        Next

        ' The connection opened above is closed here only when nothing was printed. Otherwise the
        ' invoice is saved.
        If Sections.Items.Count + Sources.Items.Count > 0 Then S_Save(True, False) Else Close_Net()

        BBarCode.Focus()
    End Sub

    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next
        Dim PDoc As New Printing.PrintDocument

        Open_Net()
        'ترقيم الفاتوره
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        tColor = CStr(0) 'جهة ايسر
        tMensure = CStr(0) 'سنتيمتر
        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            PDoc.PrinterSettings.PrinterName = Users_Text03
            AddHandler PDoc.PrintPage, AddressOf PrintPageHandler3
            PDoc.Print()
            RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler3
        Next

        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            PDoc.PrinterSettings.PrinterName = Users_Text03
            AddHandler PDoc.PrintPage, AddressOf PrintPageHandler4
            PDoc.Print()
            RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler4

        Next

        If Sections.Items.Count + Sources.Items.Count > 0 Then S_Save(True, False) Else Close_Net()

        BBarCode.Focus()
    End Sub

    Private Sub CmdPrint4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint4.Click
        On Error Resume Next

        Dim PDoc As New Printing.PrintDocument
        tColor = CStr(0) 'جهة ايسر
        tMensure = CStr(0) 'سنتيمتر

        PDoc.PrinterSettings.PrinterName = Users_Text01

        AddHandler PDoc.PrintPage, AddressOf PrintPageHandler5
        PDoc.Print()
        RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler5

        BBarCode.Focus()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        On Error Resume Next

        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbYesNo + vbCritical, STitle) = vbYes Then
            Dim PDoc As New Printing.PrintDocument

            Fill_Sections_For_Table(Section, Sections, DG1)
            For i As Integer = 0 To Sections.Items.Count - 1
                ' Each section's printer name is looked up in ACC_Z. Sections with no matching row
                ' get no cancel ticket.
                Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(i)), "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items(i)
                    PDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    AddHandler PDoc.PrintPage, AddressOf PrintPageHandler6
                    PDoc.Print()
                    RemoveHandler PDoc.PrintPage, AddressOf PrintPageHandler6
                End If
                ' Clearing the table on each pass makes Rows(0) always belong to the current
                ' section.
                DS.Tables("ACC_Z").Clear()
            Next

            ' The tickets are printed before the rows are deleted, because they are built from the
            ' lines still in the grid.
            Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            New_Edit(18) = True
            ' After this, a second cancel exits at the NumRec check.
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub

        Dim F As New FrmKey
        DG1.Focus()
        ' Notes are limited to 50 characters and are stored in column 15.
        F.Text1.MaxLength = 50
        F.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value

        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            DG1.Item(15, DG1.CurrentRow.Index).Value = F.Text1.Text
        End If
        BBarCode.Focus()

    End Sub


End Class
