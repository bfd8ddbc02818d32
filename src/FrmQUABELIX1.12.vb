Imports System.Data.SqlClient

Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form


    Private Sub FrmQUABELIX1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When no invoice number is set, the cashier first picks a customer. Cancelling that
        ' dialog closes the form.
        If T_NumRec = 0 Then
            Dim A As New FrmSMA3
            A.xMain = True
            If A.ShowDialog(Me) = DialogResult.OK Then
                tFoFo = FoFo

                ' T_NumRec is checked again after the dialog. Drafts of type 8 for the chosen
                ' customer are looked up only when a number is now set.
                If T_NumRec <> 0 Then
                    Dim tmpDT As New DataTable
                    If DatabaseType = 0 Then
                        GSQLCmd = New SqlCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", GSQLConnection)
                        GDR = GSQLCmd.ExecuteReader
                        tmpDT.Load(GDR)
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd = New OleDb.OleDbCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", AccessConnection)
                        AccessDR = AccessCmd.ExecuteReader
                        tmpDT.Load(AccessDR)
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", MySQLConnection)
                        MyDR = MySQLCmd.ExecuteReader
                        tmpDT.Load(MyDR)
                        MyDR.Close()
                    End If

                    ' The draft picker opens only when more than one draft exists. With zero or
                    ' one, loading goes on directly, and cancelling the picker closes the form.
                    If tmpDT.Rows.Count > 1 Then
                        Dim SMA1 As New FrmSMA1
                        tmpDT.Clear()
                        SMA1.CodeInv = 8
                        SMA1.tFoFo = FoFo
                        If SMA1.ShowDialog(Me) = DialogResult.Cancel Then
                            Me.Close()
                            Exit Sub
                        End If
                    Else
                        tmpDT.Clear()
                    End If
                End If
            Else
                Me.Close()
                Exit Sub
            End If
        End If

        dano = False
        NumRec = T_NumRec
        tFoFo = FoFo
        Read_Text(SalesMan, "Stock_F", "SalesMan")

        SFind = ""

        Auto_Size()
        Fill_Card()
    End Sub

    Private Sub FrmQUABELIX1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
        ' The second screen is resized only when pole display is enabled and more than one monitor
        ' is attached.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(0)
        End If
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged, MVAT.TextChanged
        ' Edits to discount, other charges and VAT recalculate totals only while dano is True, so
        ' text set while it is False does not trigger SumNumbers.
        If dano Then
            SumNumbers()
        End If
    End Sub

    Private Sub Add_To_DG1()
        On Error Resume Next
        Dim k As Integer

        With DG1
            If .RowCount = 0 Then
                .Rows.Insert(0)
            End If

            If DS.Tables("Stock_A").Rows.Count > 0 Then
                .Focus()
                i = DG1.CurrentRow.Index
                Ok = False

                ' Scale items skip the merge search, so every weighed label gets its own line.
                If Not Is_Scale Then

                    For k = 0 To .RowCount - 1
                        ' Inside the loop, i follows the last filled row up to the match, so a new
                        ' row is inserted after it and the cursor returns there afterwards.
                        If DG1.Item(2, k).Value <> "" Then i = k
                        ' A scan is added to an existing line only if that line has the same code,
                        ' is not flagged "P" or "PP" in column 5, and has nothing in column 15.
                        ' Any other line with that code gets a new row.
                        If DG1.Item(5, k).Value <> "P" And DG1.Item(5, k).Value <> "PP" And DG1.Item(2, k).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And DG1.Item(15, k).Value = "" Then
                            j = k
                            Ok = True
                            Exit For
                        End If
                    Next

                End If

                If Ok Then
                    If CheckBox1.Checked Then
                        ' CheckBox1 turns each scan into a return, so the matched quantity goes
                        ' down by one instead of up.
                        DG1.Item(8, j).Value = Val(DG1.Item(8, j).Value) - 1
                    Else
                        DG1.Item(8, j).Value = Val(DG1.Item(8, j).Value) + 1
                    End If

                    ' Sum_Qty reads the current cell, so the cursor is moved to the merged row
                    ' first and then put back on row i.
                    DG1.CurrentCell = DG1.Rows(j).Cells(8)
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
                    DG1.CurrentCell = DG1.Rows(i).Cells(8)

                    i = j
                Else
                    If DG1.Item(2, i).Value <> "" Then
                        i += 1
                        DG1.Rows.Insert(i)
                    End If

                    DG1.CurrentCell = DG1.Rows(i).Cells(8)
                    ' Column 0 keeps any value already in the row and falls back to Users_Stock
                    ' only when it is blank.
                    If DG1.Item(0, i).Value = "" Then DG1.Item(0, i).Value = Users_Stock
                    DG1.Item(1, i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    DG1.Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    DG1.Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    DG1.Item(4, i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString

                    ' DefType's text is converted to Boolean. True selects Type1, otherwise Type2.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        DG1.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        DG1.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If

                    DG1.Item(6, i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    DG1.Item(7, i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    DG1.Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    DG1.Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString

                    DG1.Item(12, i).Value = Get_UPrice(DG1.Item(2, i).Value, SCode, DG1.Item(9, i).Value, TSale.Text, SolM, SMoney, True)

                    DG1.Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    DG1.Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    DG1.Item(19, i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString

                    If CheckBox1.Checked Then
                        DG1.Item(8, i).Value = -1
                    Else
                        DG1.Item(8, i).Value = 1
                    End If

                    If Is_Scale Then
                        ' A scale label with no price carries a weight, so the signed quantity of
                        ' 1 is scaled by BarCode_Kg.
                        If Val(BarCode_Price) = 0 Then
                            DG1.Item(8, i).Value = Val(DG1.Item(8, i).Value) * Val(BarCode_Kg)
                        Else
                            ' With no stored unit price, the label price becomes the price in
                            ' columns 12 and 13, and the quantity stays at 1 or -1.
                            If Val(DG1.Item(12, i).Value) = 0 Then
                                DG1.Item(12, i).Value = Val(BarCode_Price)
                                DG1.Item(13, i).Value = Val(BarCode_Price)
                            Else
                                ' The label price is turned into a quantity at the item's unit
                                ' price, rounded to 3 places. For example, a 7.50 label on a 2.50
                                ' item gives 3.000, or -3.000 when CheckBox1 marks a return.
                                DG1.Item(8, i).Value = Val(DG1.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(DG1.Item(12, i).Value), 3)
                            End If
                        End If
                    End If

                    Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
                End If

            End If

            BBarCode.Focus()

        End With
    End Sub

    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            ' The scale check may rewrite the scanned text, and the lookup uses the rewritten
            ' value.
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)

            Dim sBarCode As String = BBarCode.Text
            If DS Is Nothing Then DS = New DataSet
            If Not DS.Tables.Contains("Stock_A") Then DS.Tables.Add("Stock_A")
            If DatabaseType = 0 Then
                ' The code is matched against both serials, the item code and both names.
                ' Add_To_DG1 uses only the first row returned.
                GSQLCmd = New SqlCommand("SELECT * FROM [Stock_A] Where [Serial1] = @BarCode Or [Serial2] = @BarCode Or [Code] = @BarCode Or [NameA] = @BarCode Or [NameE] = @BarCode", GSQLConnection)
                GSQLCmd.Parameters.AddWithValue("@BarCode", sBarCode)
                GDR = GSQLCmd.ExecuteReader
                DS.Tables("Stock_A").Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                ' Access binds ? markers by position, not by name, so the five parameters must
                ' stay in this order, one for each column.
                AccessCmd = New OleDb.OleDbCommand("SELECT * FROM [Stock_A] Where [Serial1] = ? Or [Serial2] = ? Or [Code] = ? Or [NameA] = ? Or [NameE] = ?", AccessConnection)
                AccessCmd.Parameters.AddWithValue("@Serial1", sBarCode)
                AccessCmd.Parameters.AddWithValue("@Serial2", sBarCode)
                AccessCmd.Parameters.AddWithValue("@Code", sBarCode)
                AccessCmd.Parameters.AddWithValue("@NameA", sBarCode)
                AccessCmd.Parameters.AddWithValue("@NameE", sBarCode)
                AccessDR = AccessCmd.ExecuteReader
                DS.Tables("Stock_A").Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM `Stock_A` Where `Serial1` = @BarCode Or `Serial2` = @BarCode Or `Code` = @BarCode Or `NameA` = @BarCode Or `NameE` = @BarCode", MySQLConnection)
                MySQLCmd.Parameters.AddWithValue("@BarCode", sBarCode)
                MyDR = MySQLCmd.ExecuteReader
                DS.Tables("Stock_A").Load(MyDR)
                MyDR.Close()
            End If
            ' Add_To_DG1 reads Stock_A, so it must run before DS.Clear empties the table for the
            ' next scan.
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            DS.Clear()

            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, SolOther.KeyDown, MVAT.KeyDown, CCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next

        Select Case e.KeyCode
            Case 13 ' Enter Key 
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()

                ' After an edit is committed, Enter moves to the next visible column. On reaching
                ' the last column, visible or not, it jumps to column 3 of the next row and copies
                ' column 0 down if that cell is blank.
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    ' On the last column, Enter moves to the next row only when one exists.
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            ' Esc drops the editor without writing its text back to the cell.
            Case 27
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            ' Up and Down commit the edit first, then pass the arrow to the grid.
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next

        Select Case e.KeyCode
            Case 13 ' Enter Key 
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()

                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case 27
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub

    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 15 Then
            ' With permission 36, the list is refilled from ACC_T before the column 15 editor
            ' opens.
            If Users_Check(36) Then
                Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
            End If
            Activation_Item(1)
            ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        ' An open edit is written back before the click moves the cursor, so it is not lost.
        If bDoNotEdit Then
            PSetCellValue(LastCol, LastRow)
        End If
    End Sub

    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next

        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.Insert Then ' New Row
                ' The new blank row goes just below the current one and takes the cursor, in the
                ' same column.
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
                SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
                If Users_Check(36) Then
                    Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                End If
                Activation_Item(1)
                ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' This stops the grid's own Enter handling, which would move down a row, so that
                ' the column walk below decides the next cell.
                e.SuppressKeyPress = True

                If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex) 'send keyvalue and current column and row to pEditGrid Sub 
    End Sub

    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        ' These colours are set again on every cell format, so each row alternates light green and
        ' white.
        DG1.DefaultCellStyle.BackColor = Color.LightGreen
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress, CCode.KeyPress
        ' Single quotes are dropped as they are typed, so these fields never contain one.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress, SolOther.KeyPress, MVAT.KeyPress
        ' Only backspace, minus, dot and digits can be typed. Pasted text is not filtered, and Val
        ' later reads only the leading number.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next

        Dim A As New FrmKey
        A.Text1.MaxLength = 50
        A.Text1.Text = Me.SalesMan.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            SalesMan.Text = A.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next

        Dim A As New FrmKey
        A.Text1.MaxLength = 255
        A.Text1.Text = Me.Note.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            Note.Text = A.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label4.Click
        On Error Resume Next
        Dim A As New FrmCalc

        A.Label1.Text = ""
        ' Val keeps CCode numeric both going into and coming out of the calculator.
        A.Text1.Text = Val(CCode.Text)
        If A.ShowDialog(Me) = DialogResult.OK Then
            CCode.Text = Val(A.Text1.Text)
        End If
    End Sub

    Private Sub Label20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next

        ' Permission 90 is needed to change discount, VAT or other charges.
        If Not Users_EmpChk(90) Then Exit Sub
        Dim A As New FrmCalc

        If Val(SolH.Text) < 0 Then
            A.Label2.Text = "-"
        Else
            A.Label2.Text = ""
        End If
        A.Label1.Text = ""
        A.Text1.Text = SolH.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            Discount = 0
            Payment = 0

            ' An empty Label1 means the calculator value is an amount. Otherwise it is a percent
            ' of Total, for example 5% of 200 gives 10. A "-" in Label2 makes the result negative.
            If A.Label1.Text = "" Then
                If A.Label2.Text = "" Then
                    SolH.Text = Val(A.Text1.Text)
                Else
                    SolH.Text = -Val(A.Text1.Text)
                End If
            Else
                If A.Label2.Text = "" Then
                    Discount = Val(A.Text1.Text)
                Else
                    Discount = -Val(A.Text1.Text)
                End If

                ' A percent of zero leaves SolH as it was.
                If Discount <> 0 Then
                    SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next

        If Not Users_EmpChk(90) Then Exit Sub
        Dim A As New FrmCalc

        If Val(MVAT.Text) < 0 Then
            A.Label2.Text = "-"
        Else
            A.Label2.Text = ""
        End If
        A.Label1.Text = ""
        A.Text1.Text = MVAT.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            Payment = 0

            If A.Label1.Text = "" Then
                If A.Label2.Text = "" Then
                    MVAT.Text = Val(A.Text1.Text)
                Else
                    MVAT.Text = -Val(A.Text1.Text)
                End If
            Else
                If A.Label2.Text = "" Then
                    ' For example, 15% of a Total of 200 gives 30.
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(A.Text1.Text) / 100, Users_Digits)
                Else
                    MVAT.Text = -Math.Round(Val(Total.Text) * Val(A.Text1.Text) / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next

        If Not Users_EmpChk(90) Then Exit Sub
        Dim A As New FrmCalc

        If Val(SolOther.Text) < 0 Then
            A.Label2.Text = "-"
        Else
            A.Label2.Text = ""
        End If
        A.Label1.Text = ""
        A.Text1.Text = SolOther.Text
        If A.ShowDialog(Me) = DialogResult.OK Then
            ' Other charges are always taken as an amount, and Label1 is ignored here.
            If A.Label2.Text = "" Then
                SolOther.Text = Val(A.Text1.Text)
            Else
                SolOther.Text = -Val(A.Text1.Text)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        Dim A As New FrmALA5
        ' tCode and tName are cleared so the dialog opens without a previous search.
        tCode = ""
        tName = ""
        i = A.ShowDialog(Me)
        ' The loyalty dialog is accepted on result 1 or 6. The customer's Pay, Discount and
        ' caption are then taken from the selected row.
        If i = 1 Or i = 6 Then
            Pay = A.DG.Item(0, A.DG.CurrentRow.Index).Value
            Discount = A.DG.Item(9, A.DG.CurrentRow.Index).Value

            GroupBox3.Text = A.DG.Item(2, A.DG.CurrentRow.Index).Value
        Else
            ' With no customer chosen, pay type, discount and the SolH amount are cleared and the
            ' caption returns to " VIP ".
            Pay = 0
            Discount = 0
            SolH.Text = 0
            GroupBox3.Text = " VIP "
        End If
        SumNumbers()
        BBarCode.Focus()
    End Sub

End Class
