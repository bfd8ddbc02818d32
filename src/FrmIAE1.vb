Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmIAE1
    ''' <summary>
    ''' Xi first holds GroupBox1's width before a resize, then the change in width that the resize
    ''' handler adds to the other controls.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' DS is refilled by Read_To_DataSet in several handlers and cleared right after each use; DT
    ''' is the table Flex_Ref loads and binds to DG, so clearing it empties what DG shows.
    ''' </summary>
    Dim DS As New DataSet, DT As New DataTable
    ''' <summary>
    ''' The four lists are kept index-aligned: entry n of each gives the field, width and two
    ''' captions for the same column, and Get_Fields seeds entry 0 for [Number].
    ''' </summary>
    Dim Width_List As New ListBox, Field_List As New ListBox, Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' SWhere is rebuilt by Reading_Record on each refresh; TSFilter holds the condition returned
    ''' by the filter dialog and is appended right after SWhere; STable is the column list placed
    ''' after [Number] in the SELECT.
    ''' </summary>
    Dim TSFilter As String, SWhere As String, STable As String

    ''' <summary>
    ''' Makes user text fit inside a single-quoted SQL literal by doubling quotes, e.g. O'Neil
    ''' becomes O''Neil; for MySQL (type 2) backslashes are doubled first because MySQL reads a
    ''' backslash inside a string literal as an escape.
    ''' </summary>
    Private Function Esc_Text(ByVal S As String) As String
        If DatabaseType = 2 Then S = S.Replace("\", "\\")
        Return S.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Builds the WHERE clause from the filter controls into S1, which the caller passes as SWhere;
    ''' with On Error Resume Next a failing step is skipped and S1 keeps what was built so far.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        ' The date range is inclusive at both ends; SqlClient (type 0) and MySQL (type 2) take
        ' R_Date-formatted dates as quoted strings, while the OleDb branch (type 1) needs #
        ' delimiters.
        If DatabaseType = 0 Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each text box adds a Like '%text%' test, so an empty box matches any non-null value and
        ' typed text narrows by substring, e.g. 'sale' in Note matches 'Bulk sale 2'.
        S1 = S1 & " And [Name] Like '%" & Esc_Text(SName.Text) & "%' And [Note] Like '%" & Esc_Text(Note.Text) & "%' And [Customer] Like '%" & Esc_Text(Customer.Text) & "%' And [NumInv] Like '%" & Esc_Text(NumInv.Text) & "%' And [TPayE] Like '%" & Esc_Text(TPay.Text) & "%'"
        ' Index 0 adds no CodeInv test; indexes 1, 2 and 3 select CodeInv 8, 9 and 10, the same
        ' offset of 7 that P10_Click uses.
        If CodeInv.SelectedIndex = 1 Then
            S1 = S1 & " And [CodeInv] = 8"
        End If
        If CodeInv.SelectedIndex = 2 Then
            S1 = S1 & " And [CodeInv] = 9"
        End If
        If CodeInv.SelectedIndex = 3 Then
            S1 = S1 & " And [CodeInv] = 10"
        End If
        ' Val turns empty or non-numeric text into 0, so PayTime filters only when it parses to a
        ' non-zero number, e.g. '3' adds [PayTime] = 3.
        If Val(PayTime.Text) <> 0 Then
            S1 = S1 & " And [PayTime] = " & Val(PayTime.Text)
        End If
        ' The SQL Server branch compares [Send] with the strings 'True' and 'False', which SQL
        ' Server converts for a bit column; OleDb and MySQL take the bare boolean literals.
        If (CheckBox1.Checked) And (DatabaseType = 0) Then
            S1 = S1 & " And [Send] = 'True'"
        End If
        If CheckBox1.Checked And (DatabaseType <> 0) Then
            S1 = S1 & " And [Send] = True"
        End If
        If (CheckBox2.Checked) And (DatabaseType = 0) Then
            S1 = S1 & " And [Send] = 'False'"
        End If
        If CheckBox2.Checked And (DatabaseType <> 0) Then
            S1 = S1 & " And [Send] = False"
        End If
        ' The FPay test is equality for CheckBox3 and inequality for CheckBox4, both against the
        ' FPay picker, with # delimiters only for OleDb.
        If (CheckBox3.Checked) And (DatabaseType = 1) Then
            S1 = S1 & " And [FPay] = #" & Format(FPay.Value, R_Date) & "#"
        End If
        If CheckBox3.Checked And (DatabaseType <> 1) Then
            S1 = S1 & " And [FPay] = '" & Format(FPay.Value, R_Date) & "'"
        End If
        If (CheckBox4.Checked) And (DatabaseType = 1) Then
            S1 = S1 & " And [FPay] <> #" & Format(FPay.Value, R_Date) & "#"
        End If
        If CheckBox4.Checked And (DatabaseType <> 1) Then
            S1 = S1 & " And [FPay] <> '" & Format(FPay.Value, R_Date) & "'"
        End If
        ' CheckBox6, 7 and 8 stand for the three parts Flex_Ref totals as SolD, SolPay - SolD and
        ' SolNet - SolPay; with one or two checked, a row needs a non-zero amount in at least one
        ' checked part, and with all three or none checked no condition is added.
        If (CheckBox6.Checked = False) And (CheckBox7.Checked) And (CheckBox8.Checked) Then
            S1 = S1 & " And ([SolPay] - [SolD] <> 0 Or [SolNet] - [SolPay] <> 0)"
        ElseIf (CheckBox6.Checked) And (CheckBox7.Checked = False) And (CheckBox8.Checked) Then
            S1 = S1 & " And ([SolD] <> 0 Or [SolNet] - [SolPay] <> 0)"
        ElseIf (CheckBox6.Checked) And (CheckBox7.Checked) And (CheckBox8.Checked = False) Then
            S1 = S1 & " And ([SolD] <> 0 Or [SolPay] - [SolD] <> 0)"
        ElseIf (CheckBox6.Checked = False) And (CheckBox7.Checked = False) And (CheckBox8.Checked) Then
            S1 = S1 & " And [SolNet] - [SolPay] <> 0"
        ElseIf (CheckBox6.Checked = False) And (CheckBox7.Checked) And (CheckBox8.Checked = False) Then
            S1 = S1 & " And [SolPay] - [SolD] <> 0"
        ElseIf (CheckBox6.Checked) And (CheckBox7.Checked = False) And (CheckBox8.Checked = False) Then
            S1 = S1 & " And [SolD] <> 0"
        End If
        If Is_SP = False Then
            S1 = S1 & " And [Number] = 0"
        End If
        ' Replace_MySql runs after every piece has been appended, so it receives the whole
        ' finished clause.
        If DatabaseType = 2 Then
            S1 = Replace_MySql(S1)
        End If
    End Sub
    ''' <summary>
    ''' Resets the four parallel column lists, seeds entry 0 for the [Number] column that Flex_Ref
    ''' selects ahead of STable, then lets Read_Records append the rest, passing 124, the same code
    ''' P02 and P08 put in T_NumRec.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 124)
    End Sub
    ''' <summary>
    ''' Loads the column lists, then places the form 20 pixels in from FrmMain's edges; the Width
    ''' and Height assignments raise SizeChanged, which lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Call Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Works in deltas: Xi stores GroupBox1's old width, then the change once GroupBox1 is fitted
    ''' to the form, and that change moves the labels, combo boxes and check boxes and widens the
    ''' text fields. E.g. GroupBox1 going from 960 to 1160 gives Xi = 200, so DG widens by 200 and
    ''' CheckBox1 moves 200 right.
    ''' </summary>
    Private Sub FrmIAE1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label1.Left = Label1.Left + Xi
        CodeInv.Left = CodeInv.Left + Xi
        Label9.Left = Label9.Left + Xi
        Label6.Left = Label6.Left + Xi
        TPay.Left = TPay.Left + Xi
        CheckBox1.Left = CheckBox1.Left + Xi
        CheckBox2.Left = CheckBox2.Left + Xi
        CheckBox3.Left = CheckBox3.Left + Xi
        CheckBox4.Left = CheckBox4.Left + Xi
        CheckBox6.Left = CheckBox6.Left + Xi
        CheckBox7.Left = CheckBox7.Left + Xi
        CheckBox8.Left = CheckBox8.Left + Xi
        SName.Width = SName.Width + Xi
        Customer.Width = Customer.Width + Xi
        Note.Width = Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes the height left after the tool strip, the filter group and the totals strip;
        ' the five total labels then share SubTotal's width equally, e.g. 1000 gives 200 each.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 5
        TCash.Width = SubTotal.Width / 5
        TCredit.Width = SubTotal.Width / 5
        TDebit.Width = SubTotal.Width / 5
        STotal.Width = SubTotal.Width / 5
    End Sub
    ''' <summary>
    ''' When DG has rows, the action buttons are enabled by Users_CheckL permission checks; with no
    ''' rows they are disabled. SAMER22 then decides whether P03, P04, P10, P11 and four separators
    ''' are shown at all.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P03.Enabled = Users_CheckL(104)
            P04.Enabled = Users_CheckL(102)
            P06.Enabled = Users_CheckL(105)
            P09.Enabled = Users_CheckL(105)
            P05.Enabled = Users_CheckL(105)
            P10.Enabled = Users_CheckL(0)
            P11.Enabled = Users_CheckL(0)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
            P05.Enabled = False
        End If
        ' P08 is set after the If, so its state depends on Users_CheckL(0) alone, whether or not
        ' DG has rows.
        P08.Enabled = Users_CheckL(0)
        ToolStripSeparator2.Visible = SAMER22
        ToolStripSeparator3.Visible = SAMER22
        ToolStripSeparator9.Visible = SAMER22
        ToolStripSeparator13.Visible = SAMER22
        P04.Visible = SAMER22
        P03.Visible = SAMER22
        P10.Visible = SAMER22
        P11.Visible = SAMER22
        ' P10 ends disabled when CodeInv shows no text, whatever the permission check gave it.
        If CodeInv.Text = "" Then
            P10.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Reloads DG and the totals strip: it rebuilds SWhere, unbinds and empties DT, runs the SELECT
    ''' for the current DatabaseType, rebinds, updates the buttons, applies captions and widths,
    ''' then sums the amounts with the same WHERE and filter. It returns at once while Is_SP is
    ''' False.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)
        ' DG is detached from DT before DT.Clear, so clearing and reloading DT happen while
        ' nothing is bound to it; DG is bound again after DT.Load.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = 0 Then
            ' Rows come back ordered by [Date] then [NumB]; [Number] is selected first so column 0
            ' of DG holds the record key that P03, P04 and the key and mouse handlers read.
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            ' The reader is closed here so the totals query below can open a new reader on the
            ' same command.
            GDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            Call S_Enabled()
        End If
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' Totals are reset to zero first, so with no rows they stay at zero and the sum query is
        ' not run.
        TQty.Text = "Invoices Total : 0"
        STotal.Text = "Total Amount : 0"
        TCash.Text = "Cash : 0"
        TCredit.Text = "Credit Card : 0"
        TDebit.Text = "Credit : 0"
        If DG.RowCount > 0 Then
            TQty.Text = "Invoices Total : " & DG.Rows.Count
            ' Cash is SolD, card is SolPay - SolD, credit is SolNet - SolPay and the total is
            ' SolNet, all summed over the same WHERE and filter as DG's rows.
            Dim S1 As String = "Select Sum(SolNet) AS STotal, Sum(SolD) AS SCash, Sum(SolPay - SolD) As SCredit, Sum(SolNet - SolPay) As SDebit From Stock_F" & SWhere & TSFilter
            Dim A1 As Double = 0, A2 As Double = 0, A3 As Double = 0, A4 As Double = 0
            If DatabaseType = 0 Then
                ' The command object from the row query is reused with new CommandText.
                GSQLCmd.CommandText = S1
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Each sum is rounded to Users_Digits places.
                A1 = Math.Round(GDR("SCash"), Users_Digits)
                A2 = Math.Round(GDR("SCredit"), Users_Digits)
                A3 = Math.Round(GDR("SDebit"), Users_Digits)
                A4 = Math.Round(GDR("STotal"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd.CommandText = S1
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                A1 = Math.Round(AccessDR("SCash"), Users_Digits)
                A2 = Math.Round(AccessDR("SCredit"), Users_Digits)
                A3 = Math.Round(AccessDR("SDebit"), Users_Digits)
                A4 = Math.Round(AccessDR("STotal"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = S1
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                A1 = Math.Round(MyDR("SCash"), Users_Digits)
                A2 = Math.Round(MyDR("SCredit"), Users_Digits)
                A3 = Math.Round(MyDR("SDebit"), Users_Digits)
                A4 = Math.Round(MyDR("STotal"), Users_Digits)
                MyDR.Close()
            End If
            ' Parts whose check box is clear are zeroed and taken out of the total, so the strip
            ' follows the row filter. E.g. total 100, cash 40, card 35 and credit 25 with only
            ' CheckBox6 checked gives a total of 100 - 35 - 25 = 40 and card and credit 0; with
            ' all three or none checked, the sums stay as read.
            If (CheckBox6.Checked = False) And (CheckBox7.Checked) And (CheckBox8.Checked) Then
                A4 = Math.Round(A4 - A1, Users_Digits)
                A1 = 0
            ElseIf (CheckBox6.Checked) And (CheckBox7.Checked = False) And (CheckBox8.Checked) Then
                A4 = Math.Round(A4 - A2, Users_Digits)
                A2 = 0
            ElseIf (CheckBox6.Checked) And (CheckBox7.Checked) And (CheckBox8.Checked = False) Then
                A4 = Math.Round(A4 - A3, Users_Digits)
                A3 = 0
            ElseIf (CheckBox6.Checked = False) And (CheckBox7.Checked = False) And (CheckBox8.Checked) Then
                A4 = Math.Round(A4 - A1 - A2, Users_Digits)
                A1 = 0
                A2 = 0
            ElseIf (CheckBox6.Checked = False) And (CheckBox7.Checked) And (CheckBox8.Checked = False) Then
                A4 = Math.Round(A4 - A1 - A3, Users_Digits)
                A1 = 0
                A3 = 0
            ElseIf (CheckBox6.Checked) And (CheckBox7.Checked = False) And (CheckBox8.Checked = False) Then
                A4 = Math.Round(A4 - A2 - A3, Users_Digits)
                A2 = 0
                A3 = 0
            End If
            TDebit.Text = "Credit : " & A3
            TCash.Text = "Cash : " & A1
            TCredit.Text = "Credit Card : " & A2
            STotal.Text = "Total Amount : " & A4
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets the row and alternating row colours on each formatting call.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.PowderBlue
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 reruns the query with the current filters.
    ''' </summary>
    Private Sub FrmIAE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Is_SP is held False while the defaults are set, so the CheckedChanged and
    ''' SelectedIndexChanged handlers that call Flex_Ref do nothing; it is then set True and one
    ''' refresh runs.
    ''' </summary>
    Private Sub FrmIAE1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        TSFilter = ""
        Call Auto_Size()
        ' Get_Dates is given the two date pickers and the Stock_F table before the first query.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        CheckBox6.Checked = True
        CheckBox7.Checked = True
        CheckBox8.Checked = True
        CodeInv.SelectedIndex = FoFo
        Is_SP = True
        Call Flex_Ref()
    End Sub
    Private Sub FrmIAE1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' DT's rows are released when the form closes.
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Filter dialog: when PassGo is set, its SFilter replaces TSFilter, which stays in every later
    ''' query until replaced.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 124
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Deletes each selected record from Stock_D (by NumInv), Stock_F and Stock_G using its key in
    ''' column 0, and asks first only when Users_Check(1) is true; T_NumRec holds the MsgBox answer,
    ''' where 6 is MsgBoxResult.Yes, before it is reused for the keys.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            For Each S As DataGridViewRow In DG.SelectedRows
                T_NumRec = DG(0, S.Index).Value
                Call Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                Call Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
                ' DoEvents keeps the form responsive between records.
                Application.DoEvents()
                ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
                CType(S.DataBoundItem, DataRowView).Delete()
            Next
            Me.Cursor = Cursors.Default
            Call S_Enabled()
            ' Totals are recomputed with the SWhere and TSFilter from the last refresh rather than
            ' rebuilt from the filter controls, counting the rows left in DG.
            TQty.Text = "Invoices Total : 0"
            STotal.Text = "Total Amount : 0"
            TCash.Text = "Cash : 0"
            TCredit.Text = "Credit Card : 0"
            TDebit.Text = "Credit : 0"
            If DG.RowCount > 0 Then
                TQty.Text = "Invoices Total : " & DG.Rows.Count
                Dim S1 As String = "Select Sum(SolNet) AS STotal, Sum(SolD) AS SCash, Sum(SolPay - SolD) As SCredit, Sum(SolNet - SolPay) As SDebit From Stock_F" & SWhere & TSFilter
                Dim A1 As Double = 0, A2 As Double = 0, A3 As Double = 0, A4 As Double = 0
                If DatabaseType = 0 Then
                    GSQLCmd.CommandText = S1
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    A1 = Math.Round(GDR("SCash"), Users_Digits)
                    A2 = Math.Round(GDR("SCredit"), Users_Digits)
                    A3 = Math.Round(GDR("SDebit"), Users_Digits)
                    A4 = Math.Round(GDR("STotal"), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = 1 Then
                    AccessCmd.CommandText = S1
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    A1 = Math.Round(AccessDR("SCash"), Users_Digits)
                    A2 = Math.Round(AccessDR("SCredit"), Users_Digits)
                    A3 = Math.Round(AccessDR("SDebit"), Users_Digits)
                    A4 = Math.Round(AccessDR("STotal"), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = 2 Then
                    MySQLCmd.CommandText = S1
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    A1 = Math.Round(MyDR("SCash"), Users_Digits)
                    A2 = Math.Round(MyDR("SCredit"), Users_Digits)
                    A3 = Math.Round(MyDR("SDebit"), Users_Digits)
                    A4 = Math.Round(MyDR("STotal"), Users_Digits)
                    MyDR.Close()
                End If
                If (CheckBox6.Checked = False) And (CheckBox7.Checked) And (CheckBox8.Checked) Then
                    A4 = Math.Round(A4 - A1, Users_Digits)
                    A1 = 0
                ElseIf (CheckBox6.Checked) And (CheckBox7.Checked = False) And (CheckBox8.Checked) Then
                    A4 = Math.Round(A4 - A2, Users_Digits)
                    A2 = 0
                ElseIf (CheckBox6.Checked) And (CheckBox7.Checked) And (CheckBox8.Checked = False) Then
                    A4 = Math.Round(A4 - A3, Users_Digits)
                    A3 = 0
                ElseIf (CheckBox6.Checked = False) And (CheckBox7.Checked = False) And (CheckBox8.Checked) Then
                    A4 = Math.Round(A4 - A1 - A2, Users_Digits)
                    A1 = 0
                    A2 = 0
                ElseIf (CheckBox6.Checked = False) And (CheckBox7.Checked) And (CheckBox8.Checked = False) Then
                    A4 = Math.Round(A4 - A1 - A3, Users_Digits)
                    A1 = 0
                    A3 = 0
                ElseIf (CheckBox6.Checked) And (CheckBox7.Checked = False) And (CheckBox8.Checked = False) Then
                    A4 = Math.Round(A4 - A2 - A3, Users_Digits)
                    A2 = 0
                    A3 = 0
                End If
                TDebit.Text = "Credit : " & A3
                TCash.Text = "Cash : " & A1
                TCredit.Text = "Credit Card : " & A2
                STotal.Text = "Total Amount : " & A4
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the record under the current row in the editor picked by its CodeInv: 8, 9 and 10 open
    ''' FrmSNE1, FrmSNE2 and FrmSNE3, and any other value opens nothing. Is_Save(18), New_Edit(18),
    ''' tNoInv, tTPay and T_NumRec are set before the editor is created.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Is_Save(18) = False
        tNoInv = "POS Cash"
        DG.Focus()
        New_Edit(18) = P04.Enabled
        tTPay = TPay.Text
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
        If DS.Tables("Stock_F").Rows(0)("CodeInv").ToString = 8 Then
            Dim NForm As New FrmSNE1
            ' Users_Check(10) selects a modeless editor; Show returns at once, so Is_Save(18)
            ' below is read before that editor closes, while ShowDialog waits for it.
            If Users_Check(10) Then
                NForm.Show(Me)
            Else
                NForm.ShowDialog(Me)
            End If
        ElseIf DS.Tables("Stock_F").Rows(0)("CodeInv").ToString = 9 Then
            Dim NForm As New FrmSNE2
            If Users_Check(10) Then
                NForm.Show(Me)
            Else
                NForm.ShowDialog(Me)
            End If
        ElseIf DS.Tables("Stock_F").Rows(0)("CodeInv").ToString = 10 Then
            Dim NForm As New FrmSNE3
            If Users_Check(10) Then
                NForm.Show(Me)
            Else
                NForm.ShowDialog(Me)
            End If
        End If
        DS.Clear()
        ' DG is reloaded only when Is_Save(18) is True by the time control returns here.
        If Is_Save(18) = True Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Loads the full Stock_F rows for the same WHERE, filter and order as DG into DS for
    ''' ClassReportE, then clears DS.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        Call Read_To_DataSet("SELECT * FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", "Stock_F", DS)
        Call ClassReportE.Print_Crystal(DS, 153, True)
        DS.Clear()
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before printing; the footer repeats the five totals shown
        ' under DG.
        Header = "* Point of Sale Table *"
        Footer = TQty.Text & "    " & TCash.Text & "    " & TCredit.Text & "    " & TDebit.Text & "    " & STotal.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range through Get_Dates and reloads.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' When the column dialog returns PassGo, the column lists are rebuilt before the refresh so
    ''' captions and widths follow the new column set.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 124
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        ' The dialog gets the date range and CodeInv index + 7, e.g. index 1 gives 8, the CodeInv
        ' value Reading_Record uses for that index; DG reloads when it reports PassGo.
        Dim VForm As New FrmCollE
        F_Date = FDate.Value
        T_Date = TDate.Value
        FoFo = CodeInv.SelectedIndex + 7
        VForm.ShowDialog(Me)
        If PassGo Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' After confirmation, renumbers the Stock_F rows whose NoInv is the fixed text below, in
    ''' [Date], [NumB] order: NumB becomes 1, 2, 3 and so on, and when Users_Check(4) is true NumInv
    ''' is rebuilt from the counter; otherwise the existing NumInv is written back.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        Dim NewNumInv As String = ""
        If MsgBox(LMessage(19), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Call Open_Net()
            Dim I As Integer = 1
            Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [NoInv] = 'نقاط البيع' Order By [Date], [NumB]", "Stock_F", DS)
            For B As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
                If Users_Check(4) = True Then
                    ' The year is left out when Users_ACC_T_Year is 0, and tUsers_ACC_T_InvDigit,
                    ' when set, is a numeric format string for the counter; e.g. year 0, part 'A',
                    ' format '0000' and I = 7 give 'A0007'.
                    If (Users_ACC_T_Year <> 0) And (tUsers_ACC_T_InvDigit <> "") Then
                        NewNumInv = Users_ACC_T_Year & Users_ACC_T_Part & I.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf (Users_ACC_T_Year = 0) And (tUsers_ACC_T_InvDigit <> "") Then
                        NewNumInv = Users_ACC_T_Part & I.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf (Users_ACC_T_Year <> 0) And (tUsers_ACC_T_InvDigit = "") Then
                        NewNumInv = Users_ACC_T_Year & Users_ACC_T_Part & I
                    Else
                        NewNumInv = Users_ACC_T_Part & I
                    End If
                Else
                    NewNumInv = DS.Tables("Stock_F").Rows(B)("NumInv").ToString
                End If
                ' NumRec and Number are read from the same row, so NumRec is written back
                ' unchanged and Number selects the row to update.
                tNumInv = DS.Tables("Stock_F").Rows(B)("NumRec").ToString
                T_NumRec = DS.Tables("Stock_F").Rows(B)("Number").ToString
                Call Data_UpDate("Stock_F", "[NumB] = " & I & ", [NumInv] = '" & NewNumInv.Replace("'", "''") & "', [NumRec] = " & tNumInv, " Where [Number] = " & T_NumRec)
                Application.DoEvents()
                I = I + 1
            Next
            ' DG is refreshed before Close_Net is called.
            DS.Clear()
            Call Flex_Ref()
            Call Close_Net()
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Enter in any text or date filter field reruns the query.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, FDate.KeyDown, TDate.KeyDown, Customer.KeyDown, NumInv.KeyDown, Note.KeyDown, PayTime.KeyDown, TPay.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Toggling any check box reruns the query; during FrmIAE1_Load, Is_SP keeps these calls from
    ''' querying.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged, CheckBox7.CheckedChanged, CheckBox6.CheckedChanged, CheckBox4.CheckedChanged, CheckBox3.CheckedChanged, CheckBox2.CheckedChanged, CheckBox1.CheckedChanged
        Call Flex_Ref()
    End Sub
    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged, CodeInv.SelectedIndexChanged
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Shows the Note of the Stock_I row with the same Number in an InputBox, where it can be read
    ''' and copied, and discards the returned text; nothing happens without rows or while P04 is
    ''' hidden.
    ''' </summary>
    Private Sub DG_MouseDoubleClick_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        On Error Resume Next
        If (DG.RowCount = 0) Or P04.Visible = False Then Exit Sub
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        Call Read_To_DataSet("SELECT * FROM [Stock_I] Where [Number] = " & T_NumRec, "Stock_I", DS)
        If DS.Tables("Stock_I").Rows.Count > 0 Then
            InputBox("GUID ...", STitle, DS.Tables("Stock_I").Rows(0)("Note").ToString)
        End If
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Enter on a row opens the same editor as P04_Click; SuppressKeyPress stops the DataGridView
    ''' from also moving to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            If DG.RowCount > 0 Then
                If P04.Visible = True Then
                    e.SuppressKeyPress = True
                    Is_Save(18) = False
                    tNoInv = "POS Cash"
                    New_Edit(18) = P04.Enabled
                    tTPay = TPay.Text
                    T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
                    Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
                    If DS.Tables("Stock_F").Rows(0)("CodeInv").ToString = 8 Then
                        Dim NForm As New FrmSNE1
                        If Users_Check(10) Then
                            NForm.Show(Me)
                        Else
                            NForm.ShowDialog(Me)
                        End If
                    ElseIf DS.Tables("Stock_F").Rows(0)("CodeInv").ToString = 9 Then
                        Dim NForm As New FrmSNE2
                        If Users_Check(10) Then
                            NForm.Show(Me)
                        Else
                            NForm.ShowDialog(Me)
                        End If
                    ElseIf DS.Tables("Stock_F").Rows(0)("CodeInv").ToString = 10 Then
                        Dim NForm As New FrmSNE3
                        If Users_Check(10) Then
                            NForm.Show(Me)
                        Else
                            NForm.ShowDialog(Me)
                        End If
                    End If
                    DS.Clear()
                    If Is_Save(18) = True Then
                        Call Flex_Ref()
                    End If
                End If
            End If
        End If
    End Sub
End Class
