Imports System.Drawing.Printing

Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    '=================
    '=================
    '------
    '=================
    Private Sub SumNumbers()
        On Error Resume Next
        ' dano guards against re-entry. Writing grid cells below can raise grid events that call
        ' back in. Since dano starts False, nothing is totalled until it is first set True. Under
        ' Resume Next, a failing step is skipped, so dano is still restored at the end.
        If dano = False Then Exit Sub
        '----------
        Dim Dor As Double = 0
        '----------
        dano = False
        ' The loop adds onto these boxes through Val of their text, so they must be reset first.
        ' With no rows they stay at 0.
        Total.Text = 0
        SumNum.Text = 0
        SolNet.Text = 0
        MVAT.Text = 0
        SumLines.Text = 0

        '-الاجمالي----------------------------------------------------------------------
        If DG1.RowCount > 0 Then
            Dim i As Integer
            ' Rows with -1 in column 19 are left out of the invoice discount.
            For i = 0 To DG1.RowCount - 1
                If Audit.Checked = True Then
                    ' With Audit checked, line prices exclude VAT, so VAT is added on top: a 200
                    ' line at 15% gives 30.
                    DG1.Item(14, i).Value = Math.Round(Val(DG1.Item(13, i).Value) * Val(DG1.Item(11, i).Value) / 100, Users_Digits)
                Else
                    ' With Audit unchecked, line prices already include VAT, so it is taken out: a
                    ' 115 line at 15% gives 115 - 115/1.15 = 15.
                    DG1.Item(14, i).Value = Math.Round(Val(DG1.Item(13, i).Value) - (Val(DG1.Item(13, i).Value) / (1 + (Val(DG1.Item(11, i).Value) / 100))), Users_Digits)
                End If
                '-------------
                MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, i).Value)
                Total.Text = Val(Total.Text) + Val(DG1.Item(13, i).Value)
                SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, i).Value)
                '-----------------------------------------------
                If Discount <> 0 And Val(DG1.Item(19, i).Value) <> -1 Then Dor += Val(DG1.Item(13, i).Value) * Discount / 100
                '------------------------
                If DG1.Item(2, i).Value <> "" Then
                    ' Only rows with a value in column 2 are counted, so blank padding rows are
                    ' skipped.
                    SumLines.Text = Val(SumLines.Text) + 1
                End If
                '-------------
                DG1.Rows.Item(i).HeaderCell.Value = (i + 1).ToString
            Next i
            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            '===================
            If Discount <> 0 Then SolH.Text = Math.Round(Dor, Users_Digits)
            '-----
            Dim DUE1 As Double
            Dim DUE2 As Double
            Dim DUE3 As Double
            '-ض.م------------------------------------------------------
            If Users_ACC_T_Note5 = "" Then
                If Users_Check(7) = True Then
                    ' Users_Check(7) replaces the summed line VAT with one fixed rate on the
                    ' discounted total: total 1000, discount 100, rate 15 gives 135.
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount5)) / 100, Users_Digits)
                Else
                    ' Scales the summed line VAT to the share left after the discount: VAT 150,
                    ' total 1000, discount 100 gives 150 * 900 / 1000 = 135. The Total check
                    ' avoids dividing by zero.
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        '-عرض الفاتورة من غير الضريبة----------------------------------------
                        MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                        '--------------------------------------------------------------------
                    End If
                End If
            Else
                '=============================================
                If Users_Check(26) = True Then
                    ' Same as the Users_Check(7) branch, but the rate comes from
                    ' Users_ACC_T_Amount1.
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount1)) / 100, Users_Digits)
                Else
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        '-عرض الفاتورة من غير الضريبة----------------------------------------
                        MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                        '--------------------------------------------------------------------
                    End If
                End If
                '=============================================
                If Users_ACC_T_Num1 = 0 Then
                    DUE1 = 0
                    DUE2 = 0
                    DUE3 = 0
                    '------------------1
                    If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                        ' A charge written with "%" is a percentage of total minus discount;
                        ' without it, the charge is a fixed amount. "10%" on 1000 - 100 gives 90;
                        ' "25" gives 25. All three charges are folded into MVAT.
                        If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                            DUE1 = Val(Users_ACC_T_NumDoc2)
                        Else
                            DUE1 = Math.Round((((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100), Users_Digits)
                        End If
                    End If
                    '------------------2
                    If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                        If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                            DUE2 = Val(Users_ACC_T_NumDoc3)
                        Else
                            DUE2 = Math.Round((((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100), Users_Digits)
                        End If
                    End If
                    '------------------3
                    If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                        If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                            DUE3 = Val(Users_ACC_T_NumDoc4)
                        Else
                            DUE3 = Math.Round((((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100), Users_Digits)
                        End If
                    End If
                    '------------------
                    MVAT.Text = Math.Round(Val(MVAT.Text) + DUE1 + DUE2 + DUE3, Users_Digits)
                Else
                    ' When Users_ACC_T_Num1 is not 0, the extra charges are dropped and the VAT is
                    ' cleared as well.
                    MVAT.Text = 0
                End If
                '=============================================
            End If
            ' This runs after every branch above, so it also wipes the extra charges added to
            ' MVAT.
            If Users_ACC_T_Num5 = 1 Then MVAT.Text = 0
            '---------------------------------------------------------
            If Audit.Checked = False Then
                ' VAT is not added here because the line prices already contain it.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                ' Total 1000, VAT 135, discount 100, no payment or other charge gives 1035.
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        dano = True
    End Sub

    Private Sub CmdDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        ' Stays put on the last row rather than moving past it.
        If DG1.CurrentRow.Index >= DG1.Rows.Count - 1 Then Exit Sub
        DG1.CurrentCell = DG1.Rows.Item(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index <= 0 Then Exit Sub

        DG1.CurrentCell = DG1.Rows.Item(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        If DG1.CurrentCell.ColumnIndex >= DG1.ColumnCount - 1 Then Exit Sub
        '------------------------
        i = DG1.CurrentCell.ColumnIndex
        '------------
        While i < DG1.ColumnCount - 1
            ' Hidden columns are skipped. If no visible column lies beyond, the current cell does
            ' not move.
            i = i + 1
            '-----
            If DG1.Columns.Item(i).Visible = True Then
                DG1.CurrentCell = DG1.Rows.Item(DG1.CurrentRow.Index).Cells(i)
                '---------------------------------------
                Exit Sub
            End If
        End While
    End Sub

    Private Sub CmdRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        If DG1.CurrentCell.ColumnIndex <= 0 Then Exit Sub
        '------------------------
        i = DG1.CurrentCell.ColumnIndex
        '------------
        While i > 0
            i = i - 1
            '-----
            If DG1.Columns.Item(i).Visible = True Then
                DG1.CurrentCell = DG1.Rows.Item(DG1.CurrentRow.Index).Cells(i)
                '---------------------------------------
                Exit Sub
            End If
        End While
    End Sub

    '=============================================
    Private Sub CmdDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        '------------------
        Dim x As String
        'User Check
        If Not (Not Users_Check(20) And NumRec <> 0 And (DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Or DG1.Item(5, DG1.CurrentRow.Index).Value = "PP")) Then
            ' Authorization is asked for only when Users_Check(20) is off, the invoice is saved
            ' (NumRec not 0) and the current line is marked "P" or "PP". Every other delete goes
            ' ahead directly.
            PassGo = True
        Else
            '-------------------
            PassGo = False
            ' PassGo is cleared before the dialog, so the delete is refused unless FrmPassA sets
            ' it back.
            LPass_Users_F = "Check20"
            LPass = True
            '-------------------
            FrmPassA.ShowDialog(Me)
        End If
        If PassGo = True Then
            ' Only saved invoices are logged. The entry records the line's name, quantity, price
            ' and total with Num 0, and a note of user, date and time.
            If NumRec <> 0 Then
                x = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                Del_UserName = x
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", _
                           NumRec & ", 0, '" & Replace(DG1.Item(3, DG1.CurrentRow.Index).Value & "", "'", "''") & "', " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & _
                           Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & Replace(Del_UserName & "", "'", "''") & "'")
            End If
            ' The row is removed only after the log entry has read its cells.
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            SumNumbers()
            DG1.Focus()
        End If
    End Sub
    '=============================================
    Private Sub CmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub
        '-------------------------
        Dim FINDK As New FrmKey : Dim x As Integer : Dim y As Integer : Dim x1 As Integer
        '-----------------------
        FINDK.Text1.Text = SFind
        If FINDK.ShowDialog(Me) = DialogResult.OK Then
            SFind = FINDK.Text1.Text
            '-----------------------
            If SFind <> "" Then
                ' The search starts at the column after the current cell, then runs from column 0
                ' on each later row. Rows above the current one are never searched.
                x1 = DG1.CurrentCell.ColumnIndex + 1
                For x = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For y = x1 To DG1.ColumnCount - 1
                        If DG1.Columns.Item(y).Visible = False Then Continue For
                        ' InStr returns a position. Assigning it to a Boolean makes any match
                        ' True.
                        Ok = InStr(DG1.Rows.Item(x).Cells(y).FormattedValue, SFind)
                        If Ok <> 0 Then
                            DG1.Rows.Item(x).Cells(y).Selected = True
                            DG1.Focus()
                            '-------------------
                            Exit Sub
                        End If
                    Next
                    x1 = 0 : Application.DoEvents()
                Next
            End If
        End If
    End Sub
    '=============================================
    Private Sub CmdRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        ' The loop below relies on rows with a blank name sorting to the top. It stops at the
        ' first named row.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(3, 0).Value = "" Or DG1.Item(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        ' Adds 50 empty rows for further entry after the blanks are trimmed.
        DG1.RowCount += 50
        SumNumbers()
    End Sub
    '=============================================
    Private Sub CmdPrint1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next
        Dim PrtDoc As New PrintDocument
        '------------------------
        tColor = 0 : tMensure = 0
        PrtDoc.PrinterSettings.PrinterName = Users_Text01
        AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler2
        PrtDoc.Print()
        RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub

    Private Sub CmdPrint2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next
        Dim PrtDoc As New PrintDocument
        '------------
        Open_Net()
        '-----------
        If Trim(NumInv.Text) = "" Then
            ' A new invoice with no number skips reading the stored branch number and pay time.
            ' Otherwise Ok is whatever Is_Older leaves.
            Ok = True
        Else
            Is_Older()
        End If
        '---------------
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        '---------------------------------------
        Dim x As Integer
        '----------
        tColor = 0 : tMensure = 0
        ' One slip is printed per section on printer Users_Text02. Section is set before each
        ' Print so the page handler can read it.
        Fill_Sections(Section, Sections, DG1, Users_Text02)
        For x = 0 To Sections.Items.Count - 1
            Section = Sections.Items(x)
            PrtDoc.PrinterSettings.PrinterName = Users_Text02
            ' The handler is attached and detached around each Print. Leaving it attached would
            ' make later jobs fire it once per earlier attach.
            AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
            PrtDoc.Print()
            RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
        Next
        '------------------------
        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For x = 0 To Sources.Items.Count - 1
            Source = Sources.Items(x)
            PrtDoc.PrinterSettings.PrinterName = Users_Text02
            AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
            PrtDoc.Print()
            RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
        Next
        ' The invoice is saved only when at least one slip was printed. Otherwise the connection
        ' opened by Open_Net is closed here.
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        BBarCode.Focus()
    End Sub
    '-----------------
    Private Sub CmdPrint3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next
        Dim PrtDoc As New PrintDocument
        '-----------
        Open_Net()
        '-----------
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If
        '---------------
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        '---------------------------------------
        Dim x As Integer
        '----------
        tColor = 0 : tMensure = 0
        ' Same flow as CmdPrint2, on printer Users_Text03.
        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For x = 0 To Sections.Items.Count - 1
            Section = Sections.Items(x)
            PrtDoc.PrinterSettings.PrinterName = Users_Text03
            AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
            PrtDoc.Print()
            RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
        Next
        '------------------------
        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For x = 0 To Sources.Items.Count - 1
            Source = Sources.Items(x)
            PrtDoc.PrinterSettings.PrinterName = Users_Text03
            AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
            PrtDoc.Print()
            RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
        Next
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        BBarCode.Focus()
    End Sub
    '=============================================
    Private Sub CmdPrint4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint4.Click
        On Error Resume Next
        Dim PrtDoc As New PrintDocument
        '------------------------
        tColor = 0 : tMensure = 0
        PrtDoc.PrinterSettings.PrinterName = Users_Text01
        AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler5
        PrtDoc.Print()
        RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler5
        BBarCode.Focus()
    End Sub
    '=============================================
    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        On Error Resume Next
        ' Only a saved invoice can be cancelled.
        If NumRec = 0 Then Exit Sub
        '---------------------
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Dim PrtDoc As New PrintDocument : Dim X As Integer
            '----------------------
            Fill_Sections_For_Table(Section, Sections, DG1)
            For X = 0 To Sections.Items.Count - 1
                Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items(X) & "", "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items(X)
                    ' The cancel slip goes to the printer named in the section's ACC_Z row.
                    ' Sections with no such row get no slip.
                    PrtDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler6
                    PrtDoc.Print()
                    RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler6
                End If
                ' The table is cleared each pass because every query fills the same table and only
                ' row 0 is read.
                DS.Tables("ACC_Z").Clear()
            Next
            '----------------------
            Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            ' The deletes run after the slips, which read the grid, not the stored rows.
            Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            New_Edit(18) = True
            ' NumRec is cleared before Fill_Card so the form no longer points at the deleted
            ' invoice.
            NumRec = 0 : Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    Private Sub CmdAddNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        '-------------------------
        Dim NOTEK As New FrmKey
        DG1.Focus()
        ' Notes are stored in column 15 and limited to 50 characters.
        NOTEK.Text1.MaxLength = 50
        NOTEK.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If NOTEK.ShowDialog(Me) = DialogResult.OK Then
            DG1.Item(15, DG1.CurrentRow.Index).Value = NOTEK.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

End Class
