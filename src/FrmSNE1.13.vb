Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    Private Sub FrmSNE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no invoice number yet, FrmSME3 must pick one first; any result other than OK closes
        ' the form.
        If T_NumRec = 0 Then
            Dim frmHelp As New FrmSME3
            frmHelp.xMain = True
            If frmHelp.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Me.Close()
                Exit Sub
            End If
            tFoFo = FoFo
            ' Drafts count only when they belong to FoFo, are marked 'Draft' and have CodeInv 8.
            ' The table is used only for its row count.
            If T_NumRec <> 0 Then
                Dim dt_CF As New DataTable
                If DatabaseType = 0 Then
                    GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", GSQLConnection)
                    GDR = GSQLCmd.ExecuteReader
                    dt_CF.Load(GDR)
                    GDR.Close()
                ElseIf DatabaseType = 1 Then
                    AccessCmd = New OleDb.OleDbCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", AccessConnection)
                    AccessDR = AccessCmd.ExecuteReader
                    dt_CF.Load(AccessDR)
                    AccessDR.Close()
                ElseIf DatabaseType = 2 Then
                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM Stock_F WHERE NCustomer = " & FoFo & " And SSendE = 'Draft' And CodeInv = 8", MySQLConnection)
                    MyDR = MySQLCmd.ExecuteReader
                    dt_CF.Load(MyDR)
                    MyDR.Close()
                End If
                ' FrmSME1 is offered only when more than one draft exists; with one or none,
                ' loading goes straight on. Cancel closes the form.
                If dt_CF.Rows.Count > 1 Then
                    Dim frmHelp1 As New FrmSME1
                    dt_CF.Clear()
                    frmHelp1.CodeInv = 8
                    frmHelp1.tFoFo = FoFo
                    If frmHelp1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                        Me.Close()
                        Exit Sub
                    End If
                Else
                    dt_CF.Clear()
                End If
            End If
        End If
        ' While dano is False, edits to SolH, MVAT and SolOther do not recalculate the totals.
        dano = False
        ' NumRec and tFoFo are copied after the dialogs above have run, so they see whatever those
        ' dialogs left in T_NumRec and FoFo.
        NumRec = T_NumRec
        tFoFo = FoFo
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        SFind = ""
        Auto_Size()
        Fill_Card()
    End Sub

    Private Sub FrmSNE1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
        ' The second screen is reset only when the pole flag is 1 and more than one monitor is
        ' attached.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(0)
        End If
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, MVAT.TextChanged, SolOther.TextChanged
        If dano Then SumNumbers()
    End Sub

    ''' <summary>
    ''' Adds row 0 of Stock_A to the grid. Columns used: 0 stock, 1 group, 2 code, 3 name, 4 source,
    ''' 5 P/PP marker, 6 measure, 7 color, 8 quantity, 9 unit, 10 NH, 11 VAT, 12 price, 13 label
    ''' price, 15 note, 17 Gather, 18 NameE, 19 GNum.
    ''' </summary>
    Private Sub Add_To_DG1()
        On Error Resume Next
        Dim i As Integer
        With DG1
            ' A row must exist before CurrentRow is read below; otherwise CurrentRow is Nothing.
            If .RowCount = 0 Then .Rows.Insert(0)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                .Focus()
                Me.i = .CurrentRow.Index
                Ok = False
                If Not Is_Scale Then
                    For i = 0 To .RowCount - 1
                        ' Me.i ends on the last row with a code, so a new item goes after the last
                        ' filled row.
                        If .Item(2, i).Value <> "" Then Me.i = i
                        ' A repeat scan adds to an existing row only for the same code, no P/PP
                        ' marker and an empty note. Scale labels skip this search, so each label
                        ' gets its own row.
                        If .Item(5, i).Value <> "P" And .Item(5, i).Value <> "PP" And .Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And .Item(15, i).Value = "" Then
                            j = i
                            Ok = True
                            Exit For
                        End If
                    Next
                End If
                If Ok Then
                    ' When CheckBox1 is checked, scans count down: a merged row loses 1 and a new
                    ' row starts at -1.
                    If CheckBox1.Checked Then
                        .Item(8, j).Value = Val(.Item(8, j).Value) - 1
                    Else
                        .Item(8, j).Value = Val(.Item(8, j).Value) + 1
                    End If
                    .CurrentCell = .Rows(j).Cells(8)
                    Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                    ' Sum_Qty runs on the merged row, then the cursor returns to the last filled
                    ' row.
                    .CurrentCell = .Rows(Me.i).Cells(8)
                    Me.i = j
                Else
                    ' An empty row is reused. A row that already has a code gets a new row
                    ' inserted after it.
                    If .Item(2, Me.i).Value <> "" Then
                        Me.i += 1
                        .Rows.Insert(Me.i)
                    End If
                    .CurrentCell = .Rows(Me.i).Cells(8)
                    ' Column 0 keeps any stock already in the row and defaults to Users_Stock only
                    ' when empty.
                    If .Item(0, Me.i).Value = "" Then .Item(0, Me.i).Value = Users_Stock
                    .Item(1, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' DefType is converted from text to Boolean to choose Type1 or Type2 as the
                    ' unit in column 9.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    .Item(10, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' This must follow column 9, because Get_UPrice reads the unit from it.
                    .Item(12, Me.i).Value = Get_UPrice(.Item(2, Me.i).Value, SCode, .Item(9, Me.i).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Me.i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Me.i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    If CheckBox1.Checked Then
                        .Item(8, Me.i).Value = -1
                    Else
                        .Item(8, Me.i).Value = 1
                    End If

                    ' Scale labels have three cases. With no label price, quantity becomes
                    ' ±weight. With a zero item price, the label price becomes the price and
                    ' quantity stays ±1. Otherwise quantity is label price / item price, rounded
                    ' to 3 places: 7.50 / 3.00 gives 2.5.
                    If Is_Scale Then
                        If Val(BarCode_Price) = 0 Then
                            .Item(8, Me.i).Value = Val(.Item(8, Me.i).Value) * Val(BarCode_Kg)
                        ElseIf Val(.Item(12, Me.i).Value) = 0 Then
                            .Item(12, Me.i).Value = Val(BarCode_Price)
                            .Item(13, Me.i).Value = Val(BarCode_Price)
                        Else
                            .Item(8, Me.i).Value = Val(.Item(8, Me.i).Value) * Math.Round(Val(BarCode_Price) / Val(.Item(12, Me.i).Value), 3)
                        End If
                    End If

                    Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            End If
            BBarCode.Focus()
        End With
    End Sub

    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            ' Read_Stock_A looks up the rewritten text, not the raw scan.
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            Read_Stock_A(BBarCode.Text)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else
                ' An unmatched scan only plays Beep.Wav from the startup folder; the grid is
                ' untouched.
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            ' Stock_A is emptied after every scan, so Add_To_DG1 never sees a previous item.
            DS.Clear()
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The value must equal Serial1, Serial2, Code, NameA or NameE exactly. Add_To_DG1 uses only
    ''' the first returned row, so when several items match, the first returned one wins.
    ''' </summary>
    Private Sub Read_Stock_A(ByVal sBarCode As String)
        If DS Is Nothing Then DS = New DataSet
        If Not DS.Tables.Contains("Stock_A") Then DS.Tables.Add("Stock_A")
        DS.Tables("Stock_A").Clear()
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM [Stock_A] Where [Serial1] = @BarCode Or [Serial2] = @BarCode Or [Code] = @BarCode Or [NameA] = @BarCode Or [NameE] = @BarCode", GSQLConnection)
            GSQLCmd.Parameters.AddWithValue("@BarCode", sBarCode)
            GDR = GSQLCmd.ExecuteReader
            DS.Tables("Stock_A").Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT * FROM [Stock_A] Where [Serial1] = ? Or [Serial2] = ? Or [Code] = ? Or [NameA] = ? Or [NameE] = ?", AccessConnection)
            ' OleDb parameters are positional, so the same value is added once for each of the
            ' five placeholders.
            For n As Integer = 1 To 5
                AccessCmd.Parameters.AddWithValue("?", sBarCode)
            Next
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
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, MVAT.KeyDown, SolOther.KeyDown, CCode.KeyDown
        ' Enter on these header fields moves focus like Tab.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' The edited value is committed before moving. The cursor then goes to the next
                ' visible column. Past the last column it goes to column 3 of the next row, and
                ' column 0 is copied down when that row's column 0 is empty.
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    ' Editing in the last column moves down only when a next row exists.
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                ' The value is committed first, then Up is replayed to the grid so the selection
                ' moves.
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
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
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
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub

    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.Insert Then
                ' Insert adds a blank row below the current one and moves the cursor into the same
                ' column there.
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
                SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
                ' With right 36, the note list for column 15 is reloaded from ACC_T, limited to
                ' Number 0 and NumK 8.
                If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter from moving down a row as well.
                e.SuppressKeyPress = True
                If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i += 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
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

    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 15 Then
            If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 8")
            Activation_Item(1)
            ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        ' Clicking another cell while an editor is open commits the pending value first.
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub

    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        ' These colors are reapplied on every formatting call: rows alternate between green and
        ' white.
        DG1.DefaultCellStyle.BackColor = Color.LightGreen
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

#Region "Cell Value Must Not Empty & Not '"
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress, CCode.KeyPress
        ' Only typed apostrophes are blocked. Pasted text does not raise KeyPress.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress, MVAT.KeyPress, SolOther.KeyPress
        ' Allows backspace, minus, dot and digits. Signs and dots may repeat, and Val later reads
        ' only the leading numeric part, so "1.2.3" counts as 1.2.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
#End Region

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim frmHelp As New FrmKey
        frmHelp.Text1.MaxLength = 50
        frmHelp.Text1.Text = SalesMan.Text
        If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SalesMan.Text = frmHelp.Text1.Text
        BBarCode.Focus()
    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim frmHelp As New FrmKey
        frmHelp.Text1.MaxLength = 255
        frmHelp.Text1.Text = Note.Text
        If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Note.Text = frmHelp.Text1.Text
        BBarCode.Focus()
    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click
        On Error Resume Next
        Dim frmHelp As New FrmCalc
        frmHelp.Label1.Text = ""
        ' Val turns a non-numeric card code into 0.
        frmHelp.Text1.Text = Val(CCode.Text)
        If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then CCode.Text = Val(frmHelp.Text1.Text)
        BBarCode.Focus()
    End Sub

    Private Sub Label20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        ' Discount, tax and extra-charge edits require employee right 90.
        If Users_EmpChk(90) Then
            Dim frmHelp As New FrmCalc
            ' The sign travels separately in Label2 ("-" or empty); the calculator returns the
            ' magnitude.
            If Val(SolH.Text) < 0 Then
                frmHelp.Label2.Text = "-"
            Else
                frmHelp.Label2.Text = ""
            End If
            frmHelp.Label1.Text = ""
            frmHelp.Text1.Text = SolH.Text
            If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' A new discount clears the stored percentage and Payment before either is set
                ' again.
                Discount = 0 : Payment = 0
                ' An empty Label1 means a plain amount. Otherwise the value is a percentage of
                ' Total: 10 on a Total of 200 gives 20.
                If frmHelp.Label1.Text = "" Then
                    If frmHelp.Label2.Text = "" Then
                        SolH.Text = Val(frmHelp.Text1.Text)
                    Else
                        SolH.Text = -Val(frmHelp.Text1.Text)
                    End If
                Else
                    If frmHelp.Label2.Text = "" Then
                        Discount = Val(frmHelp.Text1.Text)
                    Else
                        Discount = -Val(frmHelp.Text1.Text)
                    End If
                    ' A 0% entry leaves SolH as it was.
                    If Discount <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
                End If
            End If
            BBarCode.Focus()
        End If
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Users_EmpChk(90) Then
            Dim frmHelp As New FrmCalc
            If Val(MVAT.Text) < 0 Then
                frmHelp.Label2.Text = "-"
            Else
                frmHelp.Label2.Text = ""
            End If
            frmHelp.Label1.Text = ""
            frmHelp.Text1.Text = MVAT.Text
            If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Payment = 0
                If frmHelp.Label1.Text = "" Then
                    If frmHelp.Label2.Text = "" Then
                        MVAT.Text = Val(frmHelp.Text1.Text)
                    Else
                        MVAT.Text = -Val(frmHelp.Text1.Text)
                    End If
                Else
                    If frmHelp.Label2.Text = "" Then
                        ' Tax percent applies to Total after the discount: (200 - 20) at 15 gives
                        ' 27.
                        MVAT.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(frmHelp.Text1.Text) / 100, Users_Digits)
                    Else
                        MVAT.Text = -Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(frmHelp.Text1.Text) / 100, Users_Digits)
                    End If
                End If
            End If
            BBarCode.Focus()
        End If
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Users_EmpChk(90) Then
            Dim frmHelp As New FrmCalc
            If Val(SolOther.Text) < 0 Then
                frmHelp.Label2.Text = "-"
            Else
                frmHelp.Label2.Text = ""
            End If
            frmHelp.Label1.Text = ""
            frmHelp.Text1.Text = SolOther.Text
            If frmHelp.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Extra charges have no percentage mode; Label1 is not read here.
                If frmHelp.Label2.Text = "" Then
                    SolOther.Text = Val(frmHelp.Text1.Text)
                Else
                    SolOther.Text = -Val(frmHelp.Text1.Text)
                End If
            End If
            BBarCode.Focus()
        End If
    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        Dim frmHelp As New FrmALE5
        ' tCode and tName are cleared before FrmALE5 opens.
        tCode = "" : tName = ""
        i = frmHelp.ShowDialog(Me)
        ' Result 1 is OK and 6 is Yes. Any other result removes the card, clears the discount and
        ' resets the caption to " VIP ".
        If i = 1 Or i = 6 Then
            Pay = frmHelp.DG.Item(0, frmHelp.DG.CurrentRow.Index).Value
            Discount = frmHelp.DG.Item(9, frmHelp.DG.CurrentRow.Index).Value
            GroupBox3.Text = frmHelp.DG.Item(2, frmHelp.DG.CurrentRow.Index).Value
        Else
            Pay = 0
            Discount = 0
            SolH.Text = 0
            GroupBox3.Text = " VIP "
        End If
        SumNumbers()
        BBarCode.Focus()
    End Sub

End Class
