Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Dim Pay As Integer
    Dim CPay As Integer
    Dim SolM As Double
    Dim Discount As Double
    Dim Payment As Double

    ''' <summary>
    ''' Commits typed text to a grid cell. Only the name column (3), with no code yet in column 2,
    ''' searches stock by name or exact code. Exactly one match fills the whole line; zero or
    ''' several matches open the picker with the text as a name filter. Any other cell just gets the
    ''' text.
    ''' </summary>
    Private Sub Check_Evdario(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlText(TextValue) & "%' Or [NameE] like '%" & SqlText(TextValue) & "%' Or [Code] = '" & SqlText(TextValue) & "') And Style = ''", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' DefType is read as text and converted to Boolean. True takes Type1 as the
                    ' line type and False takes Type2.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    ' Quantity defaults to 1 only when blank or zero, so a quantity typed before
                    ' the item keeps its value.
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' The price depends on the code and line type, so columns 2 and 9 must be
                    ' filled before this call.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    Activation_FrmBL1("", TextValue, .Item(1, Row).Value, Row)
                End If
                ' Clears the shared DataSet so the next Read_To_DataSet does not see these rows.
                DS.Clear()
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub

    ''' <summary>
    ''' Escapes text for a quoted SQL literal, and Nothing becomes an empty string. Single quotes
    ''' are doubled for every backend, so O'Neil becomes O''Neil. With DatabaseType 2 (MySQL)
    ''' backslashes are also doubled, because MySQL reads a backslash in a literal as an escape: a\b
    ''' becomes a\\b.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        If DatabaseType = 2 Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function

    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Text1.Visible = True Then
                ' Quantity (8) and the price columns (12, 13) store a number. Val keeps the
                ' leading numeric part, so "12x" gives 12 and "x" gives 0.
                If Col = 8 Or Col = 12 Or Col = 13 Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    Check_Evdario(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            Else
                If ACombo1.Visible = True Then
                    Check_Evdario(ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If
            End If
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' Opens an overlay editor on the current cell: A = 1 shows the combo and A = 2 the text box.
    ''' LastRow and LastCol record the cell the edited value goes back to.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex

        If A = 1 Then           'ACombo1 Visible
            With DG1.CurrentCell
                Dim Rec As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 15 Then ACombo1.MaxLength = 50
                ACombo1.Size = DG1.CurrentCell.Size
                ' GetCellDisplayRectangle is relative to the grid, so the grid's own position is
                ' added to place the editor in form coordinates.
                ACombo1.Left = Rec.Left + DG1.Left
                ACombo1.Top = Rec.Top + DG1.Top
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then        'Text1 Visible
            With DG1.CurrentCell
                Dim Rec As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Length limits per column: code (2) 20, name (3) and column 15 50, column 4 30,
                ' all others 12.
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
                Text1.Left = Rec.Left + DG1.Left
                Text1.Top = Rec.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Opens the FrmBLE1 item picker and writes the chosen items into the grid from the current row
    ''' down. The filter reaches the dialog through tCode, tName and tGroup, which must be set
    ''' before ShowDialog.
    ''' </summary>
    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Unless ELVIZA22 is set, lines whose column 5 is P or PP are never replaced. The check
        ' uses the current row, not the Row argument.
        If ELVIZA22 = False Then
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Then Return
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" Then Return
        End If

        If Users_CheckL(11) Then
            Dim FrmBLE1 As New FrmBLE1

            tCode = ttCode
            tName = ttName
            tGroup = ttGroup

            i = FrmBLE1.ShowDialog(Me)
            ' Result 6 (Yes) loads every stock item flagged SSelect = 'X', in code order. Result 1
            ' (OK) loads the rows selected in the dialog's grid, looked up by the Number in its
            ' column 0.
            If i = 6 Then
                Row = DG1.CurrentRow.Index

                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    If DG1.Item(0, Row).Value = "" Then
                        DG1.Item(0, Row).Value = Users_Stock
                    End If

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
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                    DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(n - 1).Item("Gather").ToString)
                    DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString
                    DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("GNum").ToString
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)

                    ' A new row is inserted below only when more items follow, so three items fill
                    ' the current row and insert two. Moving the current cell keeps Sum_Qty and
                    ' the next insert on the new row.
                    If n < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG1.Rows.Insert(Row)
                        DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    End If

                    ' Lets the grid repaint between items.
                    Application.DoEvents()
                Next
                DS.Clear()
            ElseIf i = 1 Then
                i = 0
                Row = DG1.CurrentRow.Index

                For Each R As DataGridViewRow In FrmBLE1.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmBLE1.DG(0, R.Index).Value, "Stock_A", DS)
                    ' i counts every selected row, including any whose Number is not found, and is
                    ' compared with the selection count to decide on inserting.
                    i = i + 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG1.Item(0, Row).Value = "" Then
                            DG1.Item(0, Row).Value = Users_Stock
                        End If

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

                        If i < FrmBLE1.DG.SelectedRows.Count Then
                            Row = Row + 1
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

    ''' <summary>
    ''' Opens an editor for a key pressed on a grid cell. Unless ELVIZA22 is set, P and PP lines
    ''' lock the name (3) and column 5, and their quantity (8) needs Users_Check(17). Prices (12,
    ''' 13) need Users_EmpChk(91).
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If ELVIZA22 = False Then
            If Col = 3 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If (Col = 12 Or Col = 13) And Users_EmpChk(91) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "P" And Users_Check(17) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "PP" And Users_Check(17) = False Then Exit Sub
        End If

        ' Enter (13) and Escape (27) never open an editor.
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' This key opens the editor holding the cell's current value. Any other key opens it
            ' empty and replays the key, so the first character typed is not lost.
            If Asc(KeyCode) = 113 Then                       'Code F2
                If Col = 15 Then
                    ' Column 15 uses the combo, filled from ACC_T notes only when Users_Check(36)
                    ' allows.
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG1.Item(Col, Row).Value
                End If
            Else                                            'NOT KeyCode F2
                If Col = 15 Then
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    ' Puts the caret after the replayed character.
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares the form for invoice NumRec. Every field first gets its new-invoice default, so
    ''' with On Error Resume Next a saved value that fails to convert leaves that default in place.
    ''' With no saved row, a new NumB and pay time are read instead.
    ''' </summary>
    Private Sub Fill_Card()
        On Error Resume Next
        CheckL16.Checked = Users_Check(16)
        dano = False
        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        TSale.Text = "Delivery Price"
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
        ' Sales up to 05:59 belong to the previous day: at 03:00 on the 10th the date becomes the
        ' 9th. A saved invoice replaces this date below.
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
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            Me.Text = "Point of Sale (Delivery) / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - Last Update : " & Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
        Else
            GroupBox3.Text = " VIP "
            TPay.Text = tTPay
            SP.Checked = False
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "Point of Sale (Delivery) / " & Users_UserName & " - New - " & NumB
        End If
        ' New_Edit(18) is set to True only for an invoice that has not been sent. A sent invoice
        ' leaves it as it was.
        If New_Edit(18) = False Then
            If Send = False Then
                New_Edit(18) = True
            End If
        End If
        DS.Clear()

        Garsarex()
        ' dano stays False while the fields are loaded and turns True before Ref and SumNumbers
        ' run.
        dano = True
        Ref()
        SumNumbers()
        Read_Customer_VIP()
        ' Split of the net total, rounded to Users_Digits. With SolNet 100, SolPay 70 and SolD 50,
        ' cash is 50, credit 20 and debit 30.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)

        ' This local i shadows the form-level field, so the loop leaves that field untouched.
        Dim i As Integer
        ' The loop bound is read once, so removing row 0 RowCount times empties OldDG.
        For i = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next
        CmdAddOrder.BackColor = Color.White
        BBarCode.Focus()
        Open_Pole()
    End Sub

    ''' <summary>
    ''' Sets Ok to True when no point-of-sale invoice uses NumInv, or when the first one found is
    ''' this invoice (NumRec). Sets it to False when that invoice is a different one.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & NumInv.Text.Replace("'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & NumInv.Text.Replace("'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'نقاط البيع' And NumInv = @NumInv"
            ' Clearing the shared command's parameters before and after the query keeps stale
            ' values out of this and later queries.
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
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
