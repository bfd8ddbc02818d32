Imports MySql.Data.MySqlClient
Imports Microsoft.VisualBasic.Compatibility
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports Analog
Imports System.Data.OleDb

Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

#Region "DataGrid Cell Clicked"

    'Evdario
    Private Sub Check_Evdario(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' On Error Resume Next skips any failing line and carries on, so a failed lookup leaves
        ' the row partly filled rather than raising.
        On Error Resume Next

        With DG1

            ' A stock lookup runs only for text typed into column 3 while column 2 is still empty.
            ' Any other cell, or a row that already has a code, just stores the text.
            If Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then

                ' Single quotes are doubled for the SQL literal. On MySQL (DatabaseType 2)
                ' backslashes are doubled too, because MySQL string literals treat backslash as an
                ' escape.
                Dim SafeValue As String = Replace(TextValue, "'", "''")
                If DatabaseType = 2 Then
                    SafeValue = Replace(Replace(TextValue, "\", "\\"), "'", "''")
                End If
                ' The text matches either name by substring or the code exactly, and only stock
                ' rows whose Style is empty are taken.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SafeValue & "%' Or [NameE] like '%" & SafeValue & "%' Or [Code] = '" & SafeValue & "') And Style = ''", "Stock_A", DS)
                ' Exactly one match fills the row directly. No match or several matches open the
                ' browse dialog with the text as the name filter.
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' Column 0 is filled only when empty, so a value the cashier already set is
                    ' kept.
                    If .Item(0, Row).Value = "" Then
                        .Item(0, Row).Value = Users_Stock
                    End If

                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString()
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString()
                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString()

                    ' Column 9 must be set before column 12, because Get_UPrice prices by the type
                    ' chosen here.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString() = True Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString()
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString()
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString() ' Unit
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString()
                    ' A blank or zero quantity becomes 1. An existing quantity is kept.
                    If Val(.Item(8, Row).Value) = 0 Then
                        .Item(8, Row).Value = 1
                    End If
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString()
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString()
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString())
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString()
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString()
                    Sum_Qty(Col, Row)
                Else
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

            If Text1.Visible = True Then

                ' Columns 8, 12 and 13 are numeric and pass through Val, so "3x" gives 3 and "abc"
                ' gives 0. All other columns go through the stock lookup.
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

            ' Clearing this ends the edit session that Activation_Item started.
            bDoNotEdit = False
        End With
    End Sub

#End Region

    'Edit Mode
#Region "Edit Mode"

    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next

        ' LastRow and LastCol record the cell being edited so the value can be written back once
        ' the editor closes.
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex

        If A = 1 Then 'ComboBox
            With DG1.CurrentCell
                Dim Re As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 15 Then
                    ' ACombo1 gets a length only for column 15. For other columns it keeps
                    ' whatever length it had before.
                    ACombo1.MaxLength = 50
                End If
                ACombo1.Size = DG1.CurrentCell.Size
                ' The editor's x position is mirrored from the grid's right edge, which matches a
                ' grid laid out right to left. Example: DG1.Left 10, DG1.Width 500, cell Left 100,
                ' cell Width 80 gives 10 + 500 - 80 - 100 = 330.
                ACombo1.Left = DG1.Width - Re.Width - Re.Left + DG1.Left
                ACombo1.Top = Re.Top + DG1.Top
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then 'TextBox
            With DG1.CurrentCell
                Dim Re As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Length limits: code 20, names and column 15 50, source 30, anything else 12.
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
                Text1.Left = DG1.Width - Re.Width - Re.Left + DG1.Left
                Text1.Top = Re.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        End If
    End Sub

    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next

        ' Rows marked "P" or "PP" in column 5 cannot be re-picked from the browse dialog unless
        ' ELVIZA22 is set.
        If ELVIZA22 = False Then
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If

        If Users_CheckL(11) = True Then

            Dim F As FrmBLA1 = New FrmBLA1
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' ShowDialog returns a DialogResult. 6 is Yes (take every item flagged SSelect = 'X')
            ' and 1 is OK (take the rows selected in the dialog grid).
            i = F.ShowDialog(Me)
            If i = 6 Then

                ' Filling starts at the current row, not at the Row argument.
                Row = DG1.CurrentRow.Index

                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)

                Dim k As Integer
                ' The first item fills the current row. Each further item gets a new row inserted
                ' directly below, and no row is inserted after the last item, so no empty row is
                ' left behind.
                For k = 1 To DS.Tables("Stock_A").Rows.Count

                    With DG1
                        If .Item(0, Row).Value = "" Then
                            .Item(0, Row).Value = Users_Stock
                        End If
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("SGroup").ToString()
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Code").ToString()
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("NameA").ToString()
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Source").ToString()
                        If DS.Tables("Stock_A").Rows(k - 1).Item("DefType").ToString() = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Type1").ToString()
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Type2").ToString()
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Mensure").ToString() ' Unit
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Color").ToString()
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("NH").ToString()
                        .Item(11, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("VAT").ToString()
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                        .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(k - 1).Item("Gather").ToString())
                        .Item(18, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("NameE").ToString()
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("GNum").ToString()
                        Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        If k < DS.Tables("Stock_A").Rows.Count Then
                            Row += 1
                            .Rows.Insert(Row)
                            ' The current cell moves down with each inserted row, so Sum_Qty and
                            ' the next insert work from the new row.
                            .CurrentCell = .Rows(Row).Cells(.CurrentCell.ColumnIndex)
                        End If

                        ' DoEvents lets the grid repaint between items when many are added at
                        ' once.
                        System.Windows.Forms.Application.DoEvents()
                    End With

                Next k

                DS.Clear()
            ElseIf i = 1 Then
                ' i is reused as a count of processed selections. It is compared with the
                ' selection count to decide whether another row is needed.
                i = 0
                Row = DG1.CurrentRow.Index
                For Each DgvRow As DataGridViewRow In F.DG.SelectedRows

                    ' Each selected dialog row is looked up by the Number held in its column 0.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & F.DG.Item(0, DgvRow.Index).Value, "Stock_A", DS)

                    i = i + 1

                    With DG1
                        ' A selection whose Number is not found fills nothing, and the current row
                        ' is not advanced for it.
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            If .Item(0, Row).Value = "" Then
                                .Item(0, Row).Value = Users_Stock
                            End If
                            .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
                            .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString()
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString()
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString()

                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString() = True Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString()
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString()
                            End If

                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString() ' Unit
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString()
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString()
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString()
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                            .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString())
                            .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString()
                            .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString()
                            Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                            If i < F.DG.SelectedRows.Count Then
                                Row += 1
                                .Rows.Insert(Row)
                                .CurrentCell = .Rows(Row).Cells(.CurrentCell.ColumnIndex)
                            End If

                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End With
                    DS.Clear()
                Next DgvRow
            End If
        End If
    End Sub

    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        ' When ELVIZA22 is not set: "P"/"PP" rows lock columns 3 and 5, and lock column 8 unless
        ' Users_Check(17) allows it. Columns 12 and 13 need Users_EmpChk(91). Setting ELVIZA22
        ' bypasses all of these locks.
        If ELVIZA22 = False Then
            If Col = 3 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "PP" Then Exit Sub

            If (Col = 12 Or Col = 13) And Users_EmpChk(91) = False Then Exit Sub

            If Col = 8 And DG1.Item(5, Row).Value = "P" And Users_Check(17) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "PP" And Users_Check(17) = False Then Exit Sub
        End If


        With DG1
            ' Enter (13) and Escape (27) never open an editor.
            If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
                ' This branch opens the editor with the cell's current value for changing.
                If Asc(KeyCode) = 113 Then
                    'F2
                    If Col = 15 Then
                        If Users_Check(36) = True Then
                            ' The combo list is reloaded from ACC_T notes only when
                            ' Users_Check(36) allows it. Otherwise it keeps its previous items.
                            Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                        End If
                        Activation_Item(1)
                        ACombo1.Text = .Item(Col, Row).Value
                    Else
                        Activation_Item(2)
                        Text1.Text = .Item(Col, Row).Value
                    End If
                Else
                    If Col = 15 Then
                        If Users_Check(36) = True Then
                            Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                        End If
                        Activation_Item(1)
                        ACombo1.Text = ""
                        ' The editor opens empty, and the key that triggered it is replayed so the
                        ' first keystroke is not lost.
                        SendKeys.Send(KeyCode)
                    Else
                        Activation_Item(2)
                        Text1.Text = ""
                        SendKeys.Send(KeyCode)
                        ' {End} puts the caret after the replayed character so typing continues in
                        ' order.
                        SendKeys.Send("{End}")
                    End If
                End If
            End If
        End With

    End Sub

#End Region

    Private Sub Fill_Card()

        On Error Resume Next

        ' Every field is first reset to new-invoice defaults. A saved invoice found for NumRec
        ' then overwrites them.
        CheckL16.Checked = Users_Check(16)
        dano = False
        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        TSale.Text = "مبيع سفري"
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

        ' Sales up to 05:59 are dated the previous day. A loaded invoice replaces this date with
        ' its saved one.
        If Now.Hour <= 5 Then
            SDate.Value = DateAdd("D", -1, Now.Date)
        End If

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
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            Me.Text = "نقاط البيع (سفري) / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & _
                " - آخر تحديث : " & Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
        Else
            ' A new invoice takes TPay from tTPay, gets a fresh NumB, and gets a PayTime read for
            ' the sale date and pay type.
            Me.GroupBox3.Text = " VIP "
            TPay.Text = tTPay
            SP.Checked = False
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "نقاط البيع (سفري) / " & Users_UserName & " - جديد - " & NumB
        End If

        ' New_Edit(18) is switched on only for an invoice not yet sent.
        If New_Edit(18) = False And Send = False Then
            New_Edit(18) = True
        End If

        DS.Clear()
        Garsarex()
        ' dano stays False from the start of loading until after Garsarex has run.
        dano = True

        Ref()

        SumNumbers()

        Read_Customer_VIP()

        ' These splits need SolNet, so they must come after SumNumbers. Example: SolD 20, SolPay
        ' 50, SolNet 80 gives cash 20, credit 30, debit 30, each rounded to Users_Digits.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)

        'Delete OLDDG Rows
        Dim i As Integer
        ' The count is fixed when the loop starts, and the loop always removes row 0, so shifting
        ' indexes cannot skip rows.
        For i = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next i

        CmdAddOrder.BackColor = Color.White

        BBarCode.Focus()
        Open_Pole()

    End Sub

#Region "Is_ Older ...."

    Private Sub Is_Older()
        On Error Resume Next

        ' Ok is True when no point-of-sale invoice uses this NumInv, or when the first match is
        ' this record itself. Only the first matching row is checked.
        If DatabaseType = 0 Then
            ' Quotes in NumInv are doubled here. The MySQL branch passes the value as a parameter
            ' instead.
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            ElseIf GDR("Number") = NumRec Then
                Ok = True
            ElseIf GDR("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            ElseIf AccessDR("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'نقاط البيع' And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            ElseIf MyDR("Number") = NumRec Then
                Ok = True
            ElseIf MyDR("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
            ' The MySQL command is shared, so its parameters are cleared after use so they do not
            ' carry into the next query.
            MySQLCmd.Parameters.Clear()
        End If

    End Sub

#End Region


End Class
