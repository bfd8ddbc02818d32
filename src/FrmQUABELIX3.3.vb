Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    Private Function SqlText(ByVal Value As String) As String
        ' MySQL treats a backslash inside a string literal as an escape by default, so for
        ' DatabaseType 2 backslashes are doubled as well as single quotes. The other database
        ' types only need single quotes doubled.
        If DatabaseType = 2 Then Return Replace(Replace(Value, "\", "\\"), "'", "''")
        Return Replace(Value, "'", "''")
    End Function

    Private Sub Check_Evdario(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Errors do not stop this method. A failing statement is skipped and the rest still run,
        ' so a row can end up partly filled.
        On Error Resume Next
        With DG1
            ' The stock lookup runs only when typing into column 3 of a row whose code cell
            ' (column 2) is still empty. Any other column, or a row that already has a code, just
            ' stores the typed text.
            If Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & _
                SqlText(TextValue) & "%' Or [NameE] like '%" & SqlText(TextValue) & "%' Or [Code] = '" & _
                SqlText(TextValue) & "') And Style = ''", "Stock_A", DS)
                ' Exactly one match fills the row directly. Zero or several matches open the
                ' picking dialog instead, with the typed text as the name filter and the row's
                ' group from column 1.
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString


                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' DefType is read as text and converted implicitly to Boolean, so it must hold
                    ' "True" or "False". It decides whether Type1 or Type2 goes into column 9.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    ' The quantity is set to 1 only when it is empty or zero, so replacing the
                    ' item on a row keeps a quantity already entered.
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' Column 9 must be set before this line, because the unit price lookup takes
                    ' the code and the type chosen above.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    Sum_Qty(Col, Row)
                Else
                    ' DS is cleared before the dialog opens because Activation_FrmBL1 reads into
                    ' the same DataSet and the same "Stock_A" table.
                    DS.Clear()
                    Activation_FrmBL1("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub

    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Text1.Visible Then
                ' Columns 8, 12 and 13 are stored as numbers through Val. For example, "12abc"
                ' gives 12, and "" or "abc" gives 0.
                If Col = 8 Or Col = 12 Or Col = 13 Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    Check_Evdario(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            Else
                If ACombo1.Visible Then
                    Check_Evdario(ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If
            End If
            ' This clears the flag that Activation_Item sets when an editor opens. It is cleared
            ' whether or not an editor was visible.
            bDoNotEdit = False
        End With
    End Sub

    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        ' The cell being edited is recorded here because focus moves to the overlay editor when it
        ' opens.
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim Cell As DataGridViewCell = DG1.CurrentCell
            Dim Rect As Rectangle = DG1.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)
            If LastCol = 15 Then ACombo1.MaxLength = 50
            ACombo1.Size = DG1.CurrentCell.Size
            ' The overlay is placed at the cell's x position mirrored across the grid width. For
            ' example, with grid Left 10, Width 800 and a cell at Left 100, Width 150: 800 - 150 -
            ' 100 + 10 = 560.
            ACombo1.Left = DG1.Width - Rect.Width - Rect.Left + DG1.Left
            ACombo1.Top = Rect.Top + DG1.Top
            ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            Dim Cell As DataGridViewCell = DG1.CurrentCell
            Dim Rect As Rectangle = DG1.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)
            ' Text length limits: code 20, names and column 15 are 50, column 4 is 30, and every
            ' other column is 12.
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
            Text1.Left = DG1.Width - Rect.Width - Rect.Left + DG1.Left
            Text1.Top = Rect.Top + DG1.Top
            Text1.BackColor = DG1.CurrentCell.Style.BackColor
            Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
        End If
    End Sub

    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Unless ELVIZA22 is set, a current row marked "P" or "PP" in column 5 cannot be
        ' refilled from the dialog. The check uses the current row, not the Row argument.
        If Not ELVIZA22 Then
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If
        If Users_CheckL(11) Then
            Dim Frm As New FrmBLA1
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            i = Frm.ShowDialog(Me)
            ' Yes loads every stock item flagged SSelect = 'X', in Code order. OK loads the rows
            ' selected in the dialog's grid, matched by Number.
            If i = DialogResult.Yes Then
                Row = DG1.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                    DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString
                    DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString
                    DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString
                    DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Source").ToString
                    If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString Then
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString
                    Else
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString
                    End If
                    DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                    DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                    ' Unlike Check_Evdario, this path never touches the quantity in column 8.
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                    DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(n - 1).Item("Gather").ToString)
                    DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString
                    DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("GNum").ToString
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                    ' A new row is inserted after each item except the last, and the current cell
                    ' follows it. For example, three items fill the current row plus two inserted
                    ' rows below it.
                    If n < DS.Tables("Stock_A").Rows.Count Then
                        Row += 1
                        DG1.Rows.Insert(Row)
                        DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    End If
                    ' This lets the grid repaint between items. Other queued events also run
                    ' mid-loop.
                    Application.DoEvents()
                Next
                DS.Clear()
            ElseIf i = DialogResult.OK Then
                i = 0
                Row = DG1.CurrentRow.Index
                For Each SelRow As DataGridViewRow In Frm.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & Frm.DG.Item(0, SelRow.Index).Value, "Stock_A", DS)
                    ' The counter advances even when a selected Number finds no stock row, so
                    ' unmatched selections still count toward the insert test.
                    i += 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                        DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                        DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                        DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                        Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        If i < Frm.DG.SelectedRows.Count Then
                            Row += 1
                            DG1.Rows.Insert(Row)
                            DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    DS.Clear()
                Next
            End If
        End If
    End Sub

    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Not ELVIZA22 Then
            If Col = 3 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            ' Price columns 12 and 13 need Users_EmpChk(91). Rows marked "P" or "PP" lock columns
            ' 3 and 5, and lock the quantity unless Users_Check(17) is set.
            If (Col = 12 Or Col = 13) And Not Users_EmpChk(91) Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "P" And Not Users_Check(17) Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "PP" And Not Users_Check(17) Then Exit Sub
        End If
        ' Enter (13) and Escape (27) never open an editor.
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' Code 113 opens the editor holding the cell's current value. Any other key opens it
            ' empty and replays the key through SendKeys, so typing starts with that character.
            If Asc(KeyCode) = 113 Then
                If Col = 15 Then
                    ' Column 15 edits through the combo box. Its list is refilled from ACC_T notes
                    ' only when Users_Check(36) is set.
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG1.Item(Col, Row).Value
                End If
            Else
                If Col = 15 Then
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    ' This moves the caret after the replayed character so typing continues after
                    ' it.
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    Private Sub Fill_Card()
        On Error Resume Next
        CheckL16.Checked = Users_Check(16)
        dano = False
        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        TSale.Text = "مبيع توصيل"
        Payment = 0
        Send = False
        NumB = 0
        NumInv.Text = ""
        Note.Text = ""
        Discount = 0
        SolH.Text = 0
        SalesMan.Text = Users_UserName
        CheckBox1.Checked = False
        SolOther.Text = Val(Users_ACC_T_NumDoc6)
        MVAT.Text = 0
        CPay = 0
        ' Before 06:00 a new invoice takes the previous day's date. At 05:59 the date is
        ' yesterday; at 06:00 it is today.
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
        ' The defaults above stay in place when NumRec matches no Stock_F row, which is how a new
        ' invoice starts.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            ' Fields are converted implicitly from text. A null column gives "", the conversion
            ' fails, and On Error Resume Next leaves the default set above.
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
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            Me.Text = "نقاط البيع (توصيل) / " & _
            DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & _
            DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - آخر " & _
            "تحديث : " & Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & _
            DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString()
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
        Else
            GroupBox3.Text = " VIP "
            TPay.Text = tTPay
            SP.Checked = False
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "نقاط البيع (توصيل) / " & Users_UserName & " - جديد - " & NumB
        End If
        If Not New_Edit(18) And Not Send Then New_Edit(18) = True
        DS.Clear()
        ' dano stays False for the whole load and becomes True only after Garsarex and before Ref
        ' and SumNumbers. Keep that order when moving these calls.
        Garsarex()
        dano = True
        Ref()
        SumNumbers()
        Read_Customer_VIP()
        ' SolNet is read after SumNumbers has run. Split, with net 100, SolPay 80 and SolD 50:
        ' cash 50, credit 80 - 50 = 30, debit 100 - 80 = 20, each rounded to Users_Digits.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)
        ' Row 0 is removed once for each row counted at the start, which empties OldDG.
        For n As Integer = 0 To OldDG.RowCount - 1 : OldDG.Rows.RemoveAt(0) : Next
        CmdAddOrder.BackColor = Color.White
        BBarCode.Focus()
        Open_Pole()
    End Sub

    ''' <summary>
    ''' Sets Ok to True when no point-of-sale invoice uses this NumInv, or when the first one found
    ''' is this record (NumRec). It sets Ok to False when that first record is another invoice. Only
    ''' the first returned row is compared.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            ' The reader comes from a shared command object and must be closed before that command
            ' runs again.
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'نقاط البيع' And NumInv = @NumInv"
            ' Parameters are cleared before and after the query so @NumInv is not carried into
            ' other uses of the shared MySQLCmd.
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            ElseIf MyDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf MyDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
    End Sub

End Class
