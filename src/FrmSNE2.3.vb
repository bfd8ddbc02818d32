Partial Public Class FrmSNE2
    Inherits System.Windows.Forms.Form

    '************************************************************************************************************
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            ' A lookup runs only when a non-empty value is typed into the name column (3) while
            ' the code column (2) is still empty. Any other edit is stored as typed.
            If Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' This matches either name by substring or the code exactly, and only stock rows
                ' with an empty Style.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%' Or [Code] = '" & Replace(TextValue, "'", "''") & "') And Style = ''", "Stock_A", DS)
                ' Exactly one match fills the row directly. No match or several matches open the
                ' picker instead.
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' DefType selects whether Type1 or Type2 becomes the row's type in column 9.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    ' The quantity defaults to 1 only when it is empty or zero, so a quantity
                    ' already entered is kept.
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' The price depends on the type in column 9, so it must be fetched after
                    ' column 9 is set.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    Sum_Qty(Col, Row)
                Else
                    ' The picker reads into the same Stock_A table, so the lookup rows are cleared
                    ' first.
                    DS.Clear()
                    Activation_FrmBL1("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub
    '************************************************************************************************************
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Text1.Visible Then
                ' Quantity (8) and columns 12 and 13 are stored as numbers through Val, so "3x"
                ' becomes 3 and "abc" becomes 0. Totals are then recomputed. Other columns go
                ' through the stock lookup.
                If Col = 8 Or Col = 12 Or Col = 13 Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            Else
                If ACombo1.Visible Then
                    Check_Wafa(ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If
            End If
            ' This clears the flag that Activation_Item set when the editor opened.
            bDoNotEdit = False
        End With
    End Sub
    '************************************************************************************************************
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        ' The cell being edited is recorded before focus moves to the overlay editor.
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG1.CurrentCell
                ' The display rectangle is relative to the grid, so the grid's own offset is added
                ' to place the editor over the cell on the form.
                Dim RSource As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 15 Then
                    ACombo1.MaxLength = 50
                End If
                ACombo1.Size = DG1.CurrentCell.Size
                ACombo1.Left = RSource.Left + DG1.Left
                ACombo1.Top = RSource.Top + DG1.Top
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then

            With DG1.CurrentCell
                Dim RSource As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)

                ' Text1's maximum length depends on the column: 20 for code, 50 for name and
                ' column 15, 30 for column 4, and 12 for the rest.
                If LastCol = 2 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 4 Then
                    Text1.MaxLength = 30
                Else
                    Text1.MaxLength = 12
                End If
                Text1.Size = DG1.CurrentCell.Size
                Text1.Left = RSource.Left + DG1.Left
                Text1.Top = RSource.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        End If
    End Sub
    '************************************************************************************************************
    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Rows marked P or PP in column 5 never open the picker unless ELVIZA22 is set.
        If ELVIZA22 = False Then
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If
        If Users_CheckL(11) = True Then
            Dim FrmBL1 As New FrmBLE1
            ' These shared fields are assigned before ShowDialog so they hold this lookup's values
            ' while the picker is open.
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            i = FrmBL1.ShowDialog(Me)
            With DG1
                ' A result of 6 (DialogResult.Yes) adds every stock item flagged SSelect = 'X', in
                ' Code order. A result of 1 (DialogResult.OK) adds the rows selected in the
                ' picker. Filling starts at the grid's current row, not at the Row argument.
                If i = 6 Then
                    Row = .CurrentRow.Index
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                    For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Source").ToString
                        If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                        .Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                        ' The price depends on the type in column 9, so it must be fetched after
                        ' column 9 is set.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                        .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(n - 1).Item("Gather").ToString)
                        .Item(18, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("GNum").ToString
                        Sum_Qty(.CurrentCell.ColumnIndex, Row)
                        ' Each item after the first gets a new row inserted below, and the current
                        ' cell moves there. No extra row is inserted after the last item.
                        If n < DS.Tables("Stock_A").Rows.Count Then
                            Row = Row + 1
                            DG1.Rows.Insert(Row)
                            DG1.CurrentCell = DG1.Rows(Row).Cells(.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    Next
                    DS.Clear()
                ElseIf i = 1 Then
                    i = 0
                    Row = .CurrentRow.Index
                    For Each TheRow As DataGridViewRow In FrmBL1.DG.SelectedRows
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmBL1.DG.Item(0, TheRow.Index).Value, "Stock_A", DS)
                        ' i counts processed selections, including numbers not found in Stock_A,
                        ' so the insert test compares it with the total selection count.
                        i = i + 1
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                            .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            ' The price depends on the type in column 9, so it must be fetched
                            ' after column 9 is set.
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                            .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                            .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                            .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                            Sum_Qty(.CurrentCell.ColumnIndex, Row)
                            If i < FrmBL1.DG.SelectedRows.Count Then
                                Row = Row + 1
                                DG1.Rows.Insert(Row)
                                DG1.CurrentCell = DG1.Rows(Row).Cells(.CurrentCell.ColumnIndex)
                            End If
                            Application.DoEvents()
                        End If
                        DS.Clear()
                    Next
                End If
            End With
        End If
    End Sub
    '************************************************************************************************************
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If ELVIZA22 = False Then
            ' Unless ELVIZA22 is set, P and PP rows lock columns 3 and 5, columns 12 and 13 need
            ' Users_EmpChk(91), and quantity on P and PP rows needs Users_Check(17).
            If Col = 3 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If (Col = 12 Or Col = 13) And Users_EmpChk(91) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "P" And Users_Check(17) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "PP" And Users_Check(17) = False Then Exit Sub
        End If
        ' Codes 13 and 27 never open an editor.
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' Code 113 opens the editor holding the cell's current value. Any other key opens it
            ' empty and replays that key into it.
            If Asc(KeyCode) = 113 Then
                If Col = 15 Then
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                    Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG1.Item(Col, Row).Value
                End If
            Else
                If Col = 15 Then
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    ' The typed key is resent so it lands in the editor that has just received
                    ' focus.
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub
    '************************************************************************************************************
    Private Sub Fill_Card()
        On Error Resume Next
        CheckL16.Checked = Users_Check(16)
        dano = False
        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        TSale.Text = "Takeaway Price"
        Payment = 0
        Send = False
        NumB = 0
        NumInv.Text = ""
        Note.Text = ""
        Discount = 0
        SolH.Text = 0
        SolOther.Text = 0
        MVAT.Text = 0
        CPay = 0
        SalesMan.Text = Users_UserName
        CheckBox1.Checked = False
        ' Sales made up to 05:59 are dated to the previous day, so 02:30 on the 10th books to the
        ' 9th. A loaded record then overrides this with its stored Date.
        If Now.Hour <= 5 Then SDate.Value = DateAdd("D", -1, Now.Date)
        SolM = Users_SolM1
        PayE = "Cash"
        NumCode = Users_NumCode3
        NCustomer = 0
        CCode = ""
        Customer.Text = ""
        SMoney = Users_Money1
        RMoney = Users_RmzMoney1
        SCode = Users_Code3
        SName.Text = Users_Name3
        Pay = 0
        SolD = 0
        SolPay = 0
        PCash = 0
        PCredit = 0
        PDebit = 0
        ' A sale exists for NumRec only when Stock_F has that Number. Otherwise the screen starts
        ' a new sale with a fresh NumB and PayTime.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            Pay = Val(DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            CCode = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
            SMoney = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
            RMoney = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            MVAT.Text = DS.Tables("Stock_F").Rows(0).Item("MVAT").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
            Payment = DS.Tables("Stock_F").Rows(0).Item("Payment").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            Send = CBool(DS.Tables("Stock_F").Rows(0).Item("Send").ToString)
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            ' The title shows the last update date in dd/MM/yyyy form.
            Me.Text = "Point of Sale (Takeaway) / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - Last Update : " & Format$(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            SP.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("SP").ToString)
            Audit.Checked = CBool(DS.Tables("Stock_F").Rows(0).Item("Audit").ToString)
        Else
            GroupBox3.Text = " VIP "
            TPay.Text = tTPay
            SP.Checked = False
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "Point of Sale (Takeaway) / " & Users_UserName & " - New - " & NumB
        End If
        If New_Edit(18) = False And Send = False Then New_Edit(18) = True
        DS.Clear()
        Garsarex()
        ' dano is False while the fields above are loaded and becomes True just before Ref and
        ' SumNumbers run.
        dano = True
        Ref()
        SumNumbers()
        Read_Customer_VIP()
        ' PCash is the amount already paid, and PCredit and PDebit split the rest. For example,
        ' SolNet 100, SolPay 80 and SolD 50 give PCash 50, PCredit 30 and PDebit 20, each rounded
        ' to Users_Digits. SolNet.Text is read as it stands after Ref and SumNumbers.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)
        ' The upper bound is evaluated once, so the loop removes row 0 as many times as there were
        ' rows at the start, which empties OldDG.
        For n As Integer = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next
        CmdAddOrder.BackColor = Color.White
        BBarCode.Focus()
        Open_Pole()
    End Sub
    '************************************************************************************************************
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DatabaseType1.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            ElseIf GDR("Number") = NumRec Then
                Ok = True
            ElseIf GDR("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = DatabaseType1.Access Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            ElseIf AccessDR("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DatabaseType1.MySQL Then
            ' Only the MySQL branch passes the invoice number as a parameter; the other two
            ' branches double single quotes inside the literal. All three query the same NoInv
            ' value that Fill_Card passes to Read_NumB_Stock_F.
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'نقاط البيع' And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MySQLCmd.Parameters.Clear()
            ' Only the first matching row decides. Ok is True when no sale has this invoice number
            ' or when the match is the record being edited (NumRec), and False when another sale
            ' already holds it.
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            ElseIf MyDR("Number") = NumRec Then
                Ok = True
            ElseIf MyDR("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
        End If
    End Sub
    '************************************************************************************************************
End Class
