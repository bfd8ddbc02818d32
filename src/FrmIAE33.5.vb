Partial Public Class FrmIAE33
    Inherits System.Windows.Forms.Form

    Dim COLDSTARTER$, Eatin#, Takeaway#, Delivery#, NoVAT#
    Dim DS As DataSet, i%

    Private Sub CmdSave_Click(sender As Object, e As System.EventArgs) Handles CmdSave.Click
        ' Any failing statement is skipped and the next one runs, so a Stock_F invoice is still
        ' deleted even if removing its stock failed.
        On Error Resume Next
        If MsgBox(LMessage(31), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = vbNo Then Exit Sub
        Cursor = Cursors.WaitCursor : Call Open_Net()
        ' ================================================== Logical \ Stock_F
        Dim N%, K%, M%
        ' Pending invoices are cleared only when Users_EmpChk(99) is True, but the Z record below
        ' is saved either way.
        If Users_EmpChk(99) = True Then
            ' DatabaseType 1 takes # date delimiters and 0 and 2 take quotes. Only invoices of the
            ' chosen day with CodeInv 8 or above are read.
            If DatabaseType = 0 Then
                Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = '" & Format(SDate.Value, R_Date) & "' And [CodeInv] >= 8", "Stock_F", DS)
            ElseIf DatabaseType = 1 Then
                Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = #" & Format(SDate.Value, R_Date) & "# And [CodeInv] >= 8", "Stock_F", DS)
            ElseIf DatabaseType = 2 Then
                Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Date] = '" & Format(SDate.Value, R_Date) & "' And [CodeInv] >= 8", "Stock_F", DS)
            End If
            For N = 0 To DS.Tables("Stock_F").Rows.Count - 1
                T_NumRec = DS.Tables("Stock_F").Rows(N).Item("Number").ToString
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                For K = 0 To DS.Tables("Stock_G").Rows.Count - 1
                    ' An empty TypeE sends the line to Remove_Items_Balance, and any other value
                    ' to Remove_Items_Gather with its Gather field.
                    If DS.Tables("Stock_G").Rows(K).Item("TypeE").ToString = "" Then
                        Call Remove_Items_Balance(DS.Tables("Stock_F").Rows(N).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(N).Item("Money").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("SolM").ToString, DS.Tables("Stock_F").Rows(N).Item("Total").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(N).Item("SolH").ToString, _
                                                    DS.Tables("Stock_F").Rows(N).Item("Send").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Code").ToString, DS.Tables("Stock_G").Rows(K).Item("Stock").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(K).Item("Color").ToString, DS.Tables("Stock_G").Rows(K).Item("Type").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Qty").ToString, DS.Tables("Stock_G").Rows(K).Item("Total").ToString, DS.Tables("Stock_G").Rows(K).Item("SolRet").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("Number").ToString)
                    Else
                        Call Remove_Items_Gather(DS.Tables("Stock_F").Rows(N).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(N).Item("Money").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("SolM").ToString, DS.Tables("Stock_F").Rows(N).Item("Send").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Code").ToString, DS.Tables("Stock_G").Rows(K).Item("Stock").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(K).Item("Color").ToString, DS.Tables("Stock_G").Rows(K).Item("Type").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Qty").ToString, DS.Tables("Stock_G").Rows(K).Item("Total").ToString, _
                                                   DS.Tables("Stock_G").Rows(K).Item("Gather").ToString, _
                                                   DS.Tables("Stock_F").Rows(N).Item("Number").ToString)
                    End If
                Next
                ' This is emptied before the next invoice's lines are read into the same table.
                DS.Tables("Stock_G").Clear()
                ' The stock is removed before these three deletes, because the lines are read from
                ' the rows being deleted.
                Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
            Next
            DS.Tables("Stock_F").Clear()
        End If
        ' ================================================== Logical \ ACC_S
        If NumInv.Text <> "" Then ' Write
            ' Picking an existing Z number re-saves that record, keeping its NumB and Number.
            Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'", "ACC_S", DS)
            If DS.Tables("ACC_S").Rows.Count > 0 Then ' Write
                i = DS.Tables("ACC_S").Rows(0).Item("NumB").ToString
                T_NumRec = DS.Tables("ACC_S").Rows(0).Item("Number").ToString
                ' Its old Stock_J lines are dropped so the grid rows below replace them rather
                ' than being added twice.
                Call Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)
            Else ' New Writing To DataBase
                T_NumRec = 0 : i = 0
            End If
            DS.Clear()
        Else ' New Writing To DataBase
            T_NumRec = 0 : i = 0
        End If

        ' A number of 0 means no Z record exists yet. An empty one is created and named "Z" plus
        ' the NumB read here.
        If T_NumRec = 0 Then ' New Writing To DataBase
            Call Read_NumB_ACC_S(i)
            ' Is_SP is False while NumInv changes, so NumInv_SelectedIndexChanged does not call
            ' Ref in the middle of the save.
            T_NumRec = Add_Rec_Empty(5, "ACC_S") : Is_SP = False : NumInv.Items.Add("Z" & i) : NumInv.Text = "Z" & i : Is_SP = True
        End If

        ' ================================================== Logical \ Stock_J
        With DG
            ' Each grid row becomes one Stock_J line, and NumDoc counts from 1.
            For M = 0 To .RowCount - 1
                Call Data_Insert("Stock_J", "[NumInv], [NumDoc], [NumCode], [Code], [CCode], [Date], [Payment], [Note]", _
                                  T_NumRec & ", " & M + 1 & ", " & Val(.Item(6, M).Value) & ", '" & Val(.Item(3, M).Value) & "', '" & Replace(.Item(5, M).Value & "", "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(2, M).Value) & ", '" & Replace(.Item(1, M).Value & "", "'", "''") & "'")
            Next
        End With

        ' ================================================== Logical \ ACC_S
        Call Data_UpDate("ACC_S", "[NumB] = " & i & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "', [NoInv] = '" & Val(NoInv.Text) & "', [NoInvE] = '" & Val(COLDSTARTER) & _
                         "', [Total] = " & Val(Total.Text) & ", [Money] = '" & Val(Money.Text) & "', [RMoney] = '" & Val(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & _
                         ", [Code1] = '" & Eatin & "', [Name1] = '" & Takeaway & "', [Code2] = '" & Delivery & "', [Name2] = '" & NoVAT & "'" & _
                         ", [SP] = " & Change_To_String(False) & _
                         ", [UserName] = '" & Replace(Users_UserName, "'", "''") & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & T_NumRec)

        ' ================================================== Logical \ Empty
        Cursor = Cursors.Default : Call Close_Net()
        Call S_Enabled()
    End Sub
    Private Sub P01_Click(sender As Object, e As System.EventArgs) Handles P01.Click
        Close()
    End Sub
    Private Sub P02_Click(sender As Object, e As System.EventArgs) Handles P02.Click
        On Error Resume Next
        Dim N%, K%, M%
        With DG
            ' This walks up from the last row and stops at the first row whose column 5 is not
            ' "10", so only a trailing block of "10" rows is merged.
            For N = .RowCount - 1 To 0 Step -1
                If .Item(5, N).Value = "10" And N > 0 Then
                    For K = N - 1 To 0 Step -1
                        ' A match needs equal columns 6, 4, 3 and 1 on an earlier row whose column
                        ' 5 is not "08".
                        If .Item(5, K).Value <> "08" And .Item(6, N).Value = .Item(6, K).Value And .Item(4, N).Value = .Item(4, K).Value And .Item(3, N).Value = .Item(3, K).Value And .Item(1, N).Value = .Item(1, K).Value Then
                            ' The amount is added to the matched row and rounded to Users_Digits
                            ' places. For example, with 2 digits, 7.126 and 2.5 give 9.63.
                            .Item(2, K).Value = Math.Round(Val(.Item(2, K).Value) + Val(.Item(2, N).Value), CInt(Users_Digits))
                            .Item(2, N).Value = 0
                        End If
                    Next
                Else
                    Exit For
                End If
            Next
            .CurrentCell = .Rows(0).Cells(0)
            ' Every row whose amount is now 0 is removed, including rows that were already 0
            ' before the merge.
            For M = 0 To .RowCount - 1
                If .Item(2, .CurrentRow.Index).Value = 0 Then
                    .Rows.RemoveAt(.CurrentRow.Index)
                End If
                .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(0)
            Next
            DG.CurrentCell = DG.Rows(0).Cells(0)
            Call SumNumbers()
        End With
    End Sub

    Private Sub P06_Click(sender As Object, e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before printing. The footer labels show that Money is cash,
        ' SolM credit card, RMoney credit, Total the grand total and NoInv the VAT total.
        Header = "Z. Report - " & SDate.Value & " : " & NumInv.Text
        Footer = SEatin.Text & "    " & STakeaway.Text & "    " & SDelivery.Text & _
            "    Cash : " & Val(Money.Text) & "    Credit Card : " & Val(SolM.Text) & "    Credit : " & Val(RMoney.Text) & "    Grand Total : " & Val(Total.Text) & "    VAT Total : " & Val(NoInv.Text)
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(sender As Object, e As System.EventArgs) Handles P07.Click
        Call Ref()
    End Sub

    Private Sub P09_Click(sender As Object, e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub P10_Click(sender As Object, e As System.EventArgs) Handles P10.Click
        Dim PD As New Printing.PrintDocument
        With PD
            ' The slip goes to the printer named in Users_Text01.
            .PrinterSettings.PrinterName = Users_Text01
            AddHandler .PrintPage, AddressOf PrintPageHandler
            .Print()
            RemoveHandler .PrintPage, AddressOf PrintPageHandler
        End With
    End Sub

    Private Sub NumInv_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles NumInv.SelectedIndexChanged
        If Is_SP = True Then Call Ref()
    End Sub
    Private Sub SDate_ValueChanged(sender As Object, e As System.EventArgs) Handles SDate.ValueChanged
        If Is_SP = True Then
            ' Ref is held off while NumInv.Text is set, then called once below.
            Is_SP = False
            If DatabaseType = 1 Then
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [Date] = #" & Format(SDate.Value, R_Date) & "#", "ACC_S", DS)
            Else
                Call Read_To_DataSet("SELECT * FROM [ACC_S] Where [Date] = '" & Format(SDate.Value, R_Date) & "'", "ACC_S", DS)
            End If
            ' The first Z record of the day is loaded. With none, NumInv is blanked, so the next
            ' save creates a new record.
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
