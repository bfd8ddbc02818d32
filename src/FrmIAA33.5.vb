Partial Public Class FrmIAA33
    Inherits System.Windows.Forms.Form

    Private Sub CmdSave_Click(sender As System.Object, e As System.EventArgs) Handles CmdSave.Click
        ' Errors are ignored and the remaining steps still run.
        On Error Resume Next
        If MsgBox(LMessage(31), vbYesNo + vbQuestion, STitle) = vbYes Then
            Me.Cursor = Cursors.WaitCursor

            Call Open_Net()

            'Delete Stock_D, Stock_F & Stock_G If Exist
            If Users_EmpChk(99) Then
                If DatabaseType = 0 Then
                    ' Only documents with CodeInv 8 or higher on the chosen date are removed.
                    ' Database type 1 wraps dates in # marks; types 0 and 2 use quotes.
                    Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = '" & Format(SDate.Value, R_Date) & "' And [CodeInv] >= 8", "Stock_F", DS)
                ElseIf DatabaseType = 1 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = #" & Format(SDate.Value, R_Date) & "# And [CodeInv] >= 8", "Stock_F", DS)
                ElseIf DatabaseType = 2 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = '" & Format(SDate.Value, R_Date) & "' And [CodeInv] >= 8", "Stock_F", DS)
                End If
                Dim j As Integer
                Dim o As Integer
                For j = 0 To DS.Tables("Stock_F").Rows.Count - 1
                    T_NumRec = DS.Tables("Stock_F").Rows(j).Item("Number").ToString
                    Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                    For o = 0 To DS.Tables("Stock_G").Rows.Count - 1
                        ' Lines with an empty TypeE go through the balance removal; all others go
                        ' through the gather removal.
                        If DS.Tables("Stock_G").Rows(o).Item("TypeE").ToString = "" Then
                            ' Items are reversed while the Stock_F and Stock_G rows are still held
                            ' in DS, because the deletes below remove them from the database.
                            Call Remove_Items_Balance(DS.Tables("Stock_F").Rows(j).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(j).Item("Money").ToString, DS.Tables("Stock_F").Rows(j).Item("SolM").ToString, DS.Tables("Stock_F").Rows(j).Item("Total").ToString, DS.Tables("Stock_F").Rows(j).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(j).Item("SolH").ToString, DS.Tables("Stock_F").Rows(j).Item("Send").ToString, DS.Tables("Stock_G").Rows(o).Item("Code").ToString, DS.Tables("Stock_G").Rows(o).Item("Stock").ToString, DS.Tables("Stock_G").Rows(o).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(o).Item("Color").ToString, DS.Tables("Stock_G").Rows(o).Item("Type").ToString, DS.Tables("Stock_G").Rows(o).Item("Qty").ToString, DS.Tables("Stock_G").Rows(o).Item("Total").ToString, DS.Tables("Stock_G").Rows(o).Item("SolRet").ToString, DS.Tables("Stock_F").Rows(j).Item("Number").ToString)
                        Else
                            Call Remove_Items_Gather(DS.Tables("Stock_F").Rows(j).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(j).Item("Money").ToString, DS.Tables("Stock_F").Rows(j).Item("SolM").ToString, DS.Tables("Stock_F").Rows(j).Item("Send").ToString, DS.Tables("Stock_G").Rows(o).Item("Code").ToString, DS.Tables("Stock_G").Rows(o).Item("Stock").ToString, DS.Tables("Stock_G").Rows(o).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(o).Item("Color").ToString, DS.Tables("Stock_G").Rows(o).Item("Type").ToString, DS.Tables("Stock_G").Rows(o).Item("Qty").ToString, DS.Tables("Stock_G").Rows(o).Item("Total").ToString, DS.Tables("Stock_G").Rows(o).Item("Gather").ToString, DS.Tables("Stock_F").Rows(j).Item("Number").ToString)
                        End If
                    Next o
                    ' Cleared on each pass so one document's lines are not walked again under the
                    ' next one.
                    DS.Tables("Stock_G").Clear()
                    ' The [NumInv] <> 0 test keeps Stock_D rows with NumInv 0 from being deleted
                    ' when a document number is 0.
                    Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                    Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                    Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
                Next j
                DS.Tables("Stock_F").Clear()
            End If

            If NumInv.Text <> "" Then
                ' An existing summary with this number keeps its NumB and Number, and its old
                ' Stock_J lines are deleted so saving again replaces them rather than adding to
                ' them.
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'", "ACC_S", DS)
                If DS.Tables("ACC_S").Rows.Count > 0 Then
                    i = DS.Tables("ACC_S").Rows(0).Item("NumB").ToString
                    T_NumRec = DS.Tables("ACC_S").Rows(0).Item("Number").ToString
                    Call Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)
                Else
                    T_NumRec = 0
                    i = 0
                End If
                DS.Clear()
            Else
                T_NumRec = 0
                i = 0
            End If

            ' T_NumRec = 0 means no stored summary matched, so a new ACC_S record is created.
            If T_NumRec = 0 Then
                Call Read_NumB_ACC_S(i)
                'Add New Invoice
                T_NumRec = Add_Rec_Empty(5, "ACC_S")
                ' Is_SP is cleared so setting the new number does not fire Ref and reload the grid
                ' before it is saved. For example, i = 12 gives "Z12".
                Is_SP = False
                NumInv.Items.Add("Z" & i)
                NumInv.Text = "Z" & i
                Is_SP = True
            End If

            Dim k As Integer
            For k = 0 To DG.RowCount - 1
                ' NumDoc is the 1-based grid row. Val turns blank cells into 0.
                Call Data_Insert("Stock_J", "[NumInv], [NumDoc], [NumCode], [Code], [CCode], [Date], [Payment], [Note]", "" & T_NumRec & ", " & (k + 1) & ", " & Val(DG.Item(6, k).Value) & ", '" & Val(DG.Item(3, k).Value) & "', '" & Replace(DG.Item(5, k).Value & "", "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(DG.Item(2, k).Value) & ", '" & Replace(DG.Item(1, k).Value & "", "'", "''") & "'")
            Next k

            ' The four order-type totals are kept in Code1, Name1, Code2 and Name2.
            Call Data_UpDate("ACC_S", "[NumB] = " & i & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "', [NoInv] = '" & Val(NoInv.Text) & "', [Total] = " & Val(Total.Text) & ", [Money] = '" & Val(Money.Text) & "', [RMoney] = '" & Val(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [Code1] = '" & Eatin & "', [Name1] = '" & Takeaway & "', [Code2] = '" & Delivery & "', [Name2] = '" & NoVAT & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & T_NumRec)

            Me.Cursor = Cursors.Default
            Call Close_Net()
            Call S_Enabled()
        End If
    End Sub

    Private Sub P01_Click(sender As System.Object, e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(sender As System.Object, e As System.EventArgs) Handles P02.Click
        On Error Resume Next
        Dim j As Integer
        With DG
            For j = .RowCount - 1 To 0 Step -1
                ' Runs from the bottom up and stops at the first row whose column 5 is not "10",
                ' so only a trailing block of such rows is merged. Each one adds its payment to
                ' the nearest earlier row, not of type "08", that matches on columns 6, 4, 3 and
                ' 1, and is then zeroed, so further matches receive 0.
                If (.Item(5, j).Value = "10" And j > 0) Then
                    Dim o As Integer
                    For o = j - 1 To 0 Step -1
                        If (.Item(5, o).Value <> "08" And .Item(6, j).Value = .Item(6, o).Value And .Item(4, j).Value = .Item(4, o).Value And .Item(3, j).Value = .Item(3, o).Value And .Item(1, j).Value = .Item(1, o).Value) Then
                            .Item(2, o).Value = Math.Round(Val(.Item(2, o).Value) + Val(.Item(2, j).Value), Users_Digits)
                            .Item(2, j).Value = 0
                        End If
                    Next o
                Else
                    Exit For
                End If
            Next j

            .CurrentCell = .Rows.Item(0).Cells(0)
            For j = 0 To .RowCount - 1
                ' Drops rows whose payment is zero, including those just merged.
                If .Item(2, .CurrentRow.Index).Value = 0 Then
                    .Rows.RemoveAt(.CurrentRow.Index)
                End If
                .CurrentCell = .Rows.Item(.CurrentRow.Index + 1).Cells(0)
            Next j
            DG.CurrentCell = DG.Rows.Item(0).Cells(0)

            ' Totals are recomputed because merging moved amounts between rows.
            Call SumNumbers()
        End With
    End Sub

    Private Sub P06_Click(sender As System.Object, e As System.EventArgs) Handles P06.Click
        Header = "تقرير المبيعات اليومي - " & SDate.Value & " : " & NumInv.Text
        Footer = SEatin.Text & "    " & STakeaway.Text & "    " & SDelivery.Text & "    نقداً : " & Val(Money.Text) & "    بطاقة إئتمان : " & Val(SolM.Text) & "    على الحساب : " & Val(RMoney.Text) & "    الإجمالي : " & Val(Total.Text) & "    مجموع الضريبة : " & Val(NoInv.Text)

        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(sender As System.Object, e As System.EventArgs) Handles P07.Click
        Call Ref()
    End Sub

    Private Sub P09_Click(sender As System.Object, e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    Private Sub P10_Click(sender As System.Object, e As System.EventArgs) Handles P10.Click
        Dim PS As New Drawing.Printing.PrintDocument
        PS.PrinterSettings.PrinterName = Users_Text01
        AddHandler PS.PrintPage, AddressOf PrintPageHandler
        PS.Print()
        RemoveHandler PS.PrintPage, AddressOf PrintPageHandler
    End Sub

    Private Sub NumInv_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles NumInv.SelectedIndexChanged
        ' Skipped while the number is being set from code.
        If Is_SP Then
            Call Ref()
        End If
    End Sub

    Private Sub SDate_ValueChanged(sender As System.Object, e As System.EventArgs) Handles SDate.ValueChanged
        If Is_SP Then
            ' Is_SP is off while the number is set, so Ref runs only once below. Takes the first
            ' summary of the date, or blank if there is none, which makes a later save create a
            ' new one.
            Is_SP = False
            If DatabaseType = 1 Then
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [Date] = #" & Format(SDate.Value, R_Date) & "#", "ACC_S", DS)
            Else
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [Date] = '" & Format(SDate.Value, R_Date) & "'", "ACC_S", DS)
            End If
            If DS.Tables("ACC_S").Rows.Count > 0 Then
                NumInv.Text = DS.Tables("ACC_S").Rows(0).Item("NumInv").ToString
            Else
                NumInv.Text = ""
            End If
            DS.Clear()
            Is_SP = True
            Call Ref()
        End If
    End Sub

End Class
