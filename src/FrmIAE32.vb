' Builds a sales summary by category and invoice type (CodeInv 8, 9, and 10 or above) for one date
' or a date range, on whichever of three database kinds DatabaseType selects: 0 uses SqlClient, 1
' uses OleDb and 2 uses MySql. Reading_Record builds the shared WHERE clause into SWhere. Flex_Ref
' then loads grouped rows from Stock_F_G into DT and runs a second query on Stock_F for the
' settlement totals it keeps in the form fields. The two print-page handlers and the grid print
' read those fields, SWhere and the grid rows, so a printout reflects the last refresh. Filter
' changes refresh only while Is_SP is True, and Load keeps it False while it sets defaults.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing

Public Class FrmIAE32
    ''' <summary>
    ''' WHERE clause text written by Reading_Record through its ByRef parameter. Flex_Ref's totals
    ''' query and PrintPageHandler1's per-type subtotal queries reuse it, so they filter exactly as
    ''' the grid query did at the last refresh.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' One DataTable instance kept for the form's lifetime. Flex_Ref clears it and reloads it on
    ''' each refresh and binds the grid to it again; FormClosing clears it too.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Select list built in Flex_Ref. Its five columns, in order, are category, quantity, amount,
    ''' type label and raw CodeInv. Flex_Ref's DG.Columns(0)–(4) and PrintPageHandler1's .Item(n, X)
    ''' address them only by that position.
    ''' </summary>
    Private STable As String
    ''' <summary>
    ''' GROUP BY text that repeats the SCodeInv label expression exactly as it appears in STable,
    ''' because each non-aggregated select item must also appear in the grouping.
    ''' </summary>
    Private SGroupBy As String
    ''' <summary>
    ''' Settlement totals from the last refresh, each rounded to Users_Digits. Flex_Ref sets them to
    ''' zero before it queries, so when the grid is empty they stay zero and every total label is
    ''' hidden.
    ''' </summary>
    Private Cash As Double
    Private Credit As Double
    Private Debit As Double
    Private Discount As Double
    Private VAT As Double
    Private Other As Double
    ''' <summary>
    ''' After Flex_Ref it holds the SolNet sum minus the settlement parts that CheckBox6–8 leave
    ''' out. Both print handlers print this adjusted figure.
    ''' </summary>
    Private Total As Double

    ''' <summary>
    ''' Builds the date condition first and then appends conditions, each of which starts with "
    ''' And". The date branch must therefore assign SS before anything is appended. A DatabaseType
    ''' other than 0, 1 or 2 assigns no date condition.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        ' ELVIZA22 switches between the FDate to TDate range and the single SDate, and S_Enabled
        ' shows the matching pickers. Dates are written as literals in the R_Date format, quoted
        ' for types 0 and 2 and between # for type 1.
        If ELVIZA22 Then
            If DatabaseType = 0 Then
                SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
            ElseIf DatabaseType = 1 Then
                SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
            ElseIf DatabaseType = 2 Then
                SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
            End If
        Else
            If DatabaseType = 0 Then
                SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
            ElseIf DatabaseType = 1 Then
                SS = " Where [Date] = #" & Format(SDate.Value, R_Date) & "#"
            ElseIf DatabaseType = 2 Then
                SS = " Where [Date] = '" & Format(SDate.Value, R_Date) & "'"
            End If
        End If

        ' Each unchecked box among CheckBox1–3 excludes exactly one code (8, 9 or 10). CheckBox3
        ' tests only CodeInv 10, so codes above 10 pass these three tests and are bounded only by
        ' the CodeInv >= 8 condition further down.
        If Not CheckBox1.Checked Then
            SS = SS & " And [CodeInv] <> 8"
        End If
        If Not CheckBox2.Checked Then
            SS = SS & " And [CodeInv] <> 9"
        End If
        If Not CheckBox3.Checked Then
            SS = SS & " And [CodeInv] <> 10"
        End If

        ' CheckBox6, 7 and 8 stand for the settlement parts SolD, SolPay − SolD and SolNet −
        ' SolPay, the same expressions Flex_Ref sums as Cash, Credit and Debit. A row is kept if
        ' any checked part is nonzero. When all three or none are checked, no branch matches and
        ' no settlement filter is added. Example: with 6 unchecked and 7 and 8 checked, a row with
        ' SolD 50, SolPay 50 and SolNet 80 stays, because SolNet − SolPay is 30.
        If Not CheckBox6.Checked And CheckBox7.Checked And CheckBox8.Checked Then
            SS = SS & " And ([SolPay] - [SolD] <> 0 Or [SolNet] - [SolPay] <> 0)"
        ElseIf CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
            SS = SS & " And ([SolD] <> 0 Or [SolNet] - [SolPay] <> 0)"
        ElseIf CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
            SS = SS & " And ([SolD] <> 0 Or [SolPay] - [SolD] <> 0)"
        ElseIf Not CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
            SS = SS & " And [SolNet] - [SolPay] <> 0"
        ElseIf Not CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
            SS = SS & " And [SolPay] - [SolD] <> 0"
        ElseIf CheckBox6.Checked And Not CheckBox7.Checked And Not CheckBox8.Checked Then
            SS = SS & " And [SolD] <> 0"
        End If

        ' Type 0 compares Send to the text 'True' or 'False', and the other types use boolean
        ' literals. CheckBox4 and CheckBox5 are independent. Checking both appends both
        ' conditions, so no row can match and the result is empty. Checking neither adds no Send
        ' filter.
        If CheckBox4.Checked And DatabaseType = 0 Then
            SS = SS & " And [Send] = 'True'"
        End If
        If CheckBox4.Checked And DatabaseType <> 0 Then
            SS = SS & " And [Send] = True"
        End If
        If CheckBox5.Checked And DatabaseType = 0 Then
            SS = SS & " And [Send] = 'False'"
        End If
        If CheckBox5.Checked And DatabaseType <> 0 Then
            SS = SS & " And [Send] = False"
        End If

        ' Single quotes in the TPayE text are doubled so that a quote inside the text does not end
        ' the LIKE literal. An empty box gives the pattern '%%'. The CodeInv >= 8 condition is the
        ' lower bound for the invoice types this report groups.
        SS = SS & " And [TPayE] Like '%" & Replace(TPayE.Text, "'", "''") & "%' And [CodeInv] >= 8"

        ' An empty UserName adds no user condition. Otherwise the match is exact, with quotes
        ' doubled the same way.
        If UserName.Text <> "" Then
            SS = SS & " And [UserName] = '" & Replace(UserName.Text, "'", "''") & "'"
        End If

        ' The Number = 0 condition is added only while Is_SP is False. Load sets Is_SP to True
        ' before its own Flex_Ref call, so that call does not add it.
        If Not Is_SP Then
            SS = SS & " And [Number] = 0"
        End If

        ' Replace_MySql runs once on the finished clause for type 2. Any condition appended after
        ' this line would not pass through it.
        If DatabaseType = 2 Then
            SS = Replace_MySql(SS)
        End If
    End Sub

    ''' <summary>
    ''' Sets the enabled state of the four output buttons and the visibility of the date pickers.
    ''' Flex_Ref calls it just after binding the new rows, so button state follows the current row
    ''' count.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        ' P02 and P10 print the slips, P06 prints the grid and P09 opens the export dialog. They
        ' are enabled only when the grid has rows and Users_CheckL(162) returns True. With no
        ' rows, all four are disabled whatever the permission says.
        If DG.RowCount > 0 Then
            P02.Enabled = Users_CheckL(162)
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P10.Enabled = Users_CheckL(162)
        Else
            P02.Enabled = False
            P06.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If

        ' Range pickers and the single-date picker are shown or hidden from the same ELVIZA22 test
        ' that Reading_Record uses, so the visible pickers are always the ones being filtered on.
        FDate.Visible = ELVIZA22
        TDate.Visible = ELVIZA22
        Label3.Visible = ELVIZA22
        Label4.Visible = ELVIZA22

        SDate.Visible = Not ELVIZA22
        Label0.Visible = Not ELVIZA22
    End Sub

    ''' <summary>
    ''' Refreshes the whole form in this order: rebuild SWhere, reload the grouped rows into DT, lay
    ''' out the columns, query the settlement totals, then show and size the total labels. Load, F5,
    ''' P07, the Enter key and the filter handlers all call it. Under On Error Resume Next, a
    ''' statement that fails is skipped and the remaining steps still run.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        ' Must run before both queries below, which append to SWhere. The print handlers later
        ' reuse the same value.
        Reading_Record(SWhere)

        ' The grid is detached from DT before DT is cleared, and it is bound to the same instance
        ' again after the reload below.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' SQtyOut sums QtyOut only for rows whose QtyIn is 0 and whose NoInv differs from the
            ' fixed literal, rounded to Users_Digits. Type 1 expresses the same test with IIf.
            ' Example: in one group, a row with QtyIn 0 and QtyOut 3 and a row with QtyIn 2 and
            ' QtyOut 5 give SQtyOut 3.
            STable = "[SGroup], Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN [QtyOut] ELSE 0 END), " & Users_Digits & ") AS SQtyOut"
        ElseIf DatabaseType = 1 Then
            STable = "[SGroup], Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, [QtyOut], 0)), " & Users_Digits & ") AS SQtyOut"
        End If
        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' SumOut applies the same row test to GG_Total. It multiplies by SolM when
            ' Users_Check(33) is True and divides by SolM otherwise. Example: GG_Total 20 with
            ' SolM 4 adds 80 in the first case and 5 in the second.
            If Users_Check(33) = True Then
                STable = STable & ", Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total * [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
            Else
                STable = STable & ", Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total / [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
            End If
        ElseIf DatabaseType = 1 Then
            If Users_Check(33) = True Then
                STable = STable & ", Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total * [SolM], 0)), " & Users_Digits & ") AS SumOut"
            Else
                STable = STable & ", Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total / [SolM], 0)), " & Users_Digits & ") AS SumOut"
            End If
        End If
        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' Codes 8 and 9 get their own labels, and every other code is labelled 'Delivery'.
            ' Because Reading_Record admits only codes from 8 up, every code of 10 or above shows
            ' as Delivery. The raw code is kept as a fifth, hidden column.
            STable = STable & ", CASE WHEN [CodeInv] = 8 THEN 'Eat in' WHEN [CodeInv] = 9 THEN 'Takeaway' ELSE 'Delivery' END AS SCodeInv"
        ElseIf DatabaseType = 1 Then
            STable = STable & ", IIf([CodeInv] = 8, 'Eat in', IIf ([CodeInv] = 9, 'Takeaway', 'Delivery')) AS SCodeInv"
        End If
        ' The raw CodeInv column is what PrintPageHandler1 reads, as column 4, to choose which
        ' codes a section's subtotal query covers.
        STable = STable & ", [CodeInv]"

        If DatabaseType = 2 Then
            STable = Replace_MySql(STable)
        End If

        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' Grouping by the label and by CodeInv gives one row per category per code, so codes
            ' 10 and 11 produce separate rows that are both labelled Delivery. Ordering by CodeInv
            ' and then SGroup keeps rows of one label together, which the print handler's section
            ' breaks depend on.
            SGroupBy = " Group By [SGroup], CASE WHEN [CodeInv] = 8 THEN 'Eat in' WHEN [CodeInv] = 9 THEN 'Takeaway' ELSE 'Delivery' END, [CodeInv]"
        ElseIf DatabaseType = 1 Then
            SGroupBy = " Group By [SGroup], IIf([CodeInv] = 8, 'Eat in', IIf([CodeInv] = 9, 'Takeaway', 'Delivery')), [CodeInv]"
        End If

        If DatabaseType = 2 Then
            SGroupBy = Replace_MySql(SGroupBy)
        End If

        If DatabaseType = 0 Then
            ' Only this grid query adds the TypeE condition and reads Stock_F_G. The totals query
            ' below reads Stock_F with SWhere alone.
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [SGroup]", GSQLConnection)
            ' The reader is closed right after DT.Load, because the same command object runs the
            ' totals query further down.
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [SGroup]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            ' The MySQL ORDER BY is written without brackets, because this part of the text does
            ' not pass through Replace_MySql.
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By CodeInv, SGroup", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' The header and width settings address columns by the STable position order. If the grid
        ' query failed and no columns exist, these statements fail and are skipped.
        DG.Columns(0).HeaderText = "Category"
        DG.Columns(1).HeaderText = "Qty"
        DG.Columns(2).HeaderText = "Total Amount"
        DG.Columns(3).HeaderText = "Invoice Type"
        DG.Columns(4).HeaderText = "CodeInv"

        DG.Columns(4).Visible = False

        DG.Columns(1).Width = 70
        DG.Columns(2).Width = 120

        ' Sorting is disabled on every column, so a header click cannot reorder rows. The order
        ' from the query, which keeps each invoice type's rows adjacent, is what PrintPageHandler1
        ' relies on for its sections.
        DG.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

        DG.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' Zeroed before each refresh. With an empty grid the block below is skipped, so all seven
        ' values stay zero and all seven labels are hidden.
        Cash = CDbl(0)
        Credit = CDbl(0)
        Debit = CDbl(0)
        Discount = CDbl(0)
        VAT = CDbl(0)
        Other = 0
        Total = CDbl(0)

        If DG.RowCount > 0 Then
            ' SCash is Sum(SolD), SCredit is Sum(SolPay − SolD) and SDebit is Sum(SolNet −
            ' SolPay), so the three add up to STotal before rounding. Example: a row with SolD 30,
            ' SolPay 50 and SolNet 80 gives Cash 30, Credit 20 and Debit 30, for a total of 80.
            Dim SW As String = "Select Sum(SolNet) AS STotal, Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther, Sum(SolD) AS SCash, Sum(SolPay - SolD) As SCredit, Sum(SolNet - SolPay) As SDebit From Stock_F" & SWhere
            If DatabaseType = 0 Then
                GSQLCmd.CommandText = SW
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                Cash = Math.Round(GDR("SCash"), Users_Digits)
                Credit = Math.Round(GDR("SCredit"), Users_Digits)
                Debit = Math.Round(GDR("SDebit"), Users_Digits)
                Discount = Math.Round(GDR("SSolH"), Users_Digits)
                VAT = Math.Round(GDR("SMVAT"), Users_Digits)
                Other = Math.Round(GDR("SSolOther"), Users_Digits)
                Total = Math.Round(GDR("STotal"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd.CommandText = SW
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                Cash = Math.Round(AccessDR("SCash"), Users_Digits)
                Credit = Math.Round(AccessDR("SCredit"), Users_Digits)
                Debit = Math.Round(AccessDR("SDebit"), Users_Digits)
                Discount = Math.Round(AccessDR("SSolH"), Users_Digits)
                VAT = Math.Round(AccessDR("SMVAT"), Users_Digits)
                Other = Math.Round(AccessDR("SSolOther"), Users_Digits)
                Total = Math.Round(AccessDR("STotal"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = SW
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Cash = Math.Round(MyDR("SCash"), Users_Digits)
                Credit = Math.Round(MyDR("SCredit"), Users_Digits)
                Debit = Math.Round(MyDR("SDebit"), Users_Digits)
                Discount = Math.Round(MyDR("SSolH"), Users_Digits)
                VAT = Math.Round(MyDR("SMVAT"), Users_Digits)
                Other = Math.Round(MyDR("SSolOther"), Users_Digits)
                Total = Math.Round(MyDR("STotal"), Users_Digits)
                MyDR.Close()
            End If
            ' Uses the same six checkbox combinations as Reading_Record. The settlement parts
            ' whose box is unchecked are subtracted from Total and set to zero. Example: with only
            ' CheckBox8 checked, Total 80, Cash 30 and Credit 20 become Total 30, Cash 0 and
            ' Credit 0, leaving just the Debit share.
            If Not CheckBox6.Checked And CheckBox7.Checked And CheckBox8.Checked Then
                Total = Math.Round(Total - Cash, Users_Digits)
                Cash = 0
            ElseIf CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
                Total = Math.Round(Total - Credit, Users_Digits)
                Credit = 0
            ElseIf CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
                Total = Math.Round(Total - Debit, Users_Digits)
                Debit = 0
            ElseIf Not CheckBox6.Checked And Not CheckBox7.Checked And CheckBox8.Checked Then
                Total = Math.Round(Total - Cash - Credit, Users_Digits)
                Cash = 0
                Credit = 0
            ElseIf Not CheckBox6.Checked And CheckBox7.Checked And Not CheckBox8.Checked Then
                Total = Math.Round(Total - Cash - Debit, Users_Digits)
                Cash = 0
                Debit = 0
            ElseIf CheckBox6.Checked And Not CheckBox7.Checked And Not CheckBox8.Checked Then
                Total = Math.Round(Total - Credit - Debit, Users_Digits)
                Credit = 0
                Debit = 0
            End If

            ' Credit is labelled "Credit Card" and Debit is labelled "Credit", the same wording
            ' PrintPageHandler1 uses. P06 joins these label texts into its printed footer.
            TCash.Text = "Cash : " & Cash
            TCredit.Text = "Credit Card : " & Credit
            TDebit.Text = "Credit : " & Debit
            TDiscount.Text = "Discount : " & Discount
            TVAT.Text = "VAT : " & VAT
            TOther.Text = "Extra : " & Other
            TTotal.Text = "Grand Total : " & Total
        End If
        ' tn counts the nonzero values, at most seven, which fits in a Byte. Zero values hide
        ' their label, and a negative value still shows.
        Dim tn As Byte = 0
        If Cash = CDbl(0) Then
            TCash.Visible = False
        Else
            TCash.Visible = True
            tn = tn + 1
        End If
        If Credit = CDbl(0) Then
            TCredit.Visible = False
        Else
            TCredit.Visible = True
            tn = tn + 1
        End If
        If Debit = CDbl(0) Then
            TDebit.Visible = False
        Else
            TDebit.Visible = True
            tn = tn + 1
        End If
        If Discount = CDbl(0) Then
            TDiscount.Visible = False
        Else
            TDiscount.Visible = True
            tn = tn + 1
        End If
        If VAT = CDbl(0) Then
            TVAT.Visible = False
        Else
            TVAT.Visible = True
            tn = tn + 1
        End If
        If Other = CDbl(0) Then
            TOther.Visible = False
        Else
            TOther.Visible = True
            tn = tn + 1
        End If
        If Total = CDbl(0) Then
            TTotal.Visible = False
        Else
            TTotal.Visible = True
            tn = tn + 1
        End If
        ' All seven labels, hidden or not, get SubTotal.Width divided by the visible count.
        ' Example: a width of 700 with three visible labels gives 233.33, stored as 233. When tn
        ' is 0 the widths are left unchanged.
        If tn <> 0 Then
            TCash.Width = SubTotal.Width / tn
            TCredit.Width = SubTotal.Width / tn
            TDebit.Width = SubTotal.Width / tn
            TVAT.Width = SubTotal.Width / tn
            TDiscount.Width = SubTotal.Width / tn
            TOther.Width = SubTotal.Width / tn
            TTotal.Width = SubTotal.Width / tn
        End If

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reapplies the grid-wide colours on every cell-format event: alternating rows are white and
    ''' the others cyan.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 runs the same refresh as P07.
    ''' </summary>
    Private Sub FrmIAE32_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP is held False while the defaults are set. That way the CheckedChanged and
    ''' SelectedIndexChanged handlers skip their refresh for each change, and one Flex_Ref runs at
    ''' the end.
    ''' </summary>
    Private Sub FrmIAE32_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        Get_Dates(FDate.Value, SDate.Value, "Stock_F")
        ' After Get_Dates, FDate and TDate both take SDate's value, so the starting range covers a
        ' single day in either date mode.
        FDate.Value = SDate.Value
        TDate.Value = SDate.Value
        CheckBox1.Checked = True
        CheckBox2.Checked = True
        CheckBox3.Checked = True
        CheckBox6.Checked = True
        CheckBox7.Checked = True
        CheckBox8.Checked = True
        Read_Text(UserName, "Users", "UserName")
        ' Set back to True before the single refresh, so later filter changes refresh the grid and
        ' Reading_Record leaves out its Number condition.
        Is_SP = True
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Empties the shared table on close.
    ''' </summary>
    Private Sub FrmIAE32_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The printed header carries the range or the single date, following the same ELVIZA22 test
    ''' used for filtering.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        If ELVIZA22 Then
            Header = "Daily Sales Report (Summary) - From " & FDate.Value & " To " & TDate.Value
        Else
            Header = "Daily Sales Report (Summary) - " & SDate.Value
        End If
        ' The footer joins all seven label texts, whether or not each label is visible. Hidden
        ' labels keep the text they were last given.
        Footer = TCash.Text & "    " & TCredit.Text & "    " & TDebit.Text & "    " & TDiscount.Text & "    " & TVAT.Text & "    " & TOther.Text & "    " & TTotal.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Hands the grid itself to the export dialog and shows it modally.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Prints the summary slip through PrintPageHandler1 on the printer named by Users_Text01. The
    ''' handler ends the job after one page by setting HasMorePages to False.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim pd As New PrintDocument()
        ' Printer name we using--------------------------------
        pd.PrinterSettings.PrinterName = Users_Text01
        AddHandler pd.PrintPage, AddressOf PrintPageHandler1
        ' Print raises PrintPage synchronously, so the handler is detached only after the page has
        ' been drawn.
        pd.Print()
        RemoveHandler pd.PrintPage, AddressOf PrintPageHandler1
    End Sub

    ''' <summary>
    ''' Same printing sequence as P10, but it draws the grand-total slip through PrintPageHandler2.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        Dim pd As New PrintDocument()
        ' Printer name we using--------------------------------
        pd.PrinterSettings.PrinterName = Users_Text01
        AddHandler pd.PrintPage, AddressOf PrintPageHandler2
        pd.Print()
        RemoveHandler pd.PrintPage, AddressOf PrintPageHandler2
    End Sub

    ''' <summary>
    ''' Selection changes in TPayE or UserName refresh only while Is_SP is True, so changes made
    ''' while Load runs do not refresh.
    ''' </summary>
    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPayE.SelectedIndexChanged, UserName.SelectedIndexChanged
        If Is_SP Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all eight filter checkboxes, each checkbox's change triggering at most
    ''' one refresh.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged
        If Is_SP Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter in any date picker, TPayE or UserName refreshes at once, without the Is_SP test.
    ''' </summary>
    Private Sub TPay_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TPayE.KeyDown, FDate.KeyDown, SDate.KeyDown, TDate.KeyDown, UserName.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Draws the summary slip in a 265-point column starting at x 5. It draws the logo or header
    ''' lines, the date line and title box, then the grid rows grouped by invoice type with queried
    ''' subtotals, and finally the settlement block from the form fields. It reads the grid rows,
    ''' SWhere and Cash, Credit, Debit and Total as the last Flex_Ref left them.
    ''' </summary>
    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim Font1 As New Font("Tahoma", 8)
        Dim Font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Font3 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim YY As Integer
        YY = 10
        Dim TextStr As String
        Dim myStringFormat As New StringFormat()
        myStringFormat.Alignment = StringAlignment.Center
        myStringFormat.LineAlignment = StringAlignment.Center
        myStringFormat.Trimming = StringTrimming.EllipsisCharacter
        ' When Logo.Png sits beside the executable, the logo is drawn at 135 by 100 and YY becomes
        ' 110. The large first header line requires YY to equal 10, so a logo suppresses it.
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            Dim Logo As Image = Image.FromFile(System.Windows.Forms.Application.StartupPath & "\Logo.Png")
            e.Graphics.DrawImage(Logo, 70, 5, 135, 100)
            Logo.Dispose()
            YY = 110
        Else

            YY = 10
        End If
        myStringFormat.Alignment = StringAlignment.Center
        ' ------- Header Users_ACC_T_Users_Header
        If Users_ACC_T_Users_Header(0) <> "" And YY = 10 Then e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Font3, Brushes.Black, New RectangleF(5, YY, 265, 20), myStringFormat) : YY = YY + 20
        ' Each nonempty header line from 1 to 4 adds 15 to YY. Example: with the logo and two of
        ' these lines filled, YY reaches 140, then 150 after the gap below.
        If Users_ACC_T_Users_Header(1) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font1, Brushes.Black, New RectangleF(5, YY, 265, 15), myStringFormat) : YY = YY + 15
        If Users_ACC_T_Users_Header(2) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font1, Brushes.Black, New RectangleF(5, YY, 265, 15), myStringFormat) : YY = YY + 15
        If Users_ACC_T_Users_Header(3) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font1, Brushes.Black, New RectangleF(5, YY, 265, 15), myStringFormat) : YY = YY + 15
        If Users_ACC_T_Users_Header(4) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font1, Brushes.Black, New RectangleF(5, YY, 265, 15), myStringFormat) : YY = YY + 15
        ' -------------------------------
        myStringFormat.Alignment = StringAlignment.Center
        ' After a 10-point gap, the date text is at YY, the boxed title at YY + 20 and the TPayE
        ' text at the right at YY + 40. The table begins at YY + 60.
        YY = YY + 10
        If ELVIZA22 Then
            e.Graphics.DrawString("From " & FDate.Value & " To " & TDate.Value, Font2, Brushes.Black, New RectangleF(5, YY, 265, 20), myStringFormat)
        Else
            e.Graphics.DrawString(SDate.Value, Font2, Brushes.Black, New RectangleF(5, YY, 265, 20), myStringFormat)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, YY + 20, 265, 20))
        e.Graphics.DrawString("Daily Sales Report - Summary", Font2, Brushes.Black, New RectangleF(5, YY + 20, 265, 20), myStringFormat)
        myStringFormat.Alignment = StringAlignment.Near
        ' The TPayE text gets a 50-wide box and is trimmed with an ellipsis when longer.
        e.Graphics.DrawString(TPayE.Text, Font2, Brushes.Black, New RectangleF(215, YY + 40, 50, 20), myStringFormat)
        YY = YY + 60
        ' ----- Table DG
        TextStr = ""
        Dim ID As Integer = 0
        Dim PP As Boolean = False
        With DG
            ' Each grid row prints the category on the left in a 155-wide box, the quantity
            ' right-aligned from 160 to 200 and the amount right-aligned from 200 to 270,
            ' formatted as 0.00.
            For X As Integer = 0 To .RowCount - 1
                ' A section heading is drawn whenever the invoice type text differs from the
                ' previous row's. ID keeps that section's first CodeInv for its subtotal query.
                If TextStr <> .Item(3, X).Value Then
                    TextStr = .Item(3, X).Value
                    ' Val reads the hidden CodeInv of the section's first row. Rows are ordered by
                    ' CodeInv, so for Delivery this is the lowest code of 10 or above.
                    ID = Val(.Item(4, X).Value)
                    myStringFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Item(3, X).Value, Font2, Brushes.Black, New RectangleF(5, YY, 265, 20), myStringFormat)
                    YY = YY + 20
                End If
                myStringFormat.Alignment = StringAlignment.Near
                e.Graphics.DrawString(.Item(0, X).Value, Font1, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                myStringFormat.Alignment = StringAlignment.Far
                e.Graphics.DrawString(.Item(1, X).Value, Font2, Brushes.Black, New RectangleF(160, YY, 40, 20), myStringFormat)
                e.Graphics.DrawString(Format(Val(.Item(2, X).Value), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)

                ' PP marks the last row of a section: either the final grid row, or a row whose
                ' next row has a different type text. The subtotal lines are drawn only after such
                ' a row.
                If X + 1 = .RowCount Then
                    PP = True
                ElseIf TextStr <> .Item(3, X + 1).Value Then
                    PP = True
                Else
                    PP = False
                End If

                ' The subtotal block runs once per section, so each type shows one set of
                ' discount, VAT, extra and total lines.
                If PP Then
                    ' Per-type subtotals reuse SWhere plus the section's CodeInv (every code from 10
                    ' up for Delivery), so they follow
                    ' the same filters as the grid. The settlement adjustment made to Total in
                    ' Flex_Ref does not apply to these figures.
                    Dim SW As String = "Select Sum(SolNet) AS STotal, Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther From Stock_F" & SWhere & " And CodeInv " & If(ID >= 10, ">= 10", "= " & ID)
                    ' Example: a Takeaway section with ID 9 gets "CodeInv = 9", and a Delivery
                    ' section with ID 10 gets "CodeInv >= 10". The reader is closed after each
                    ' section, because the same command runs again for the next section.
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = SW
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()
                        ' Each subtotal line is printed only when its value, rounded to
                        ' Users_Digits, is nonzero, and YY moves down 20 before it. The discount
                        ' is printed with a trailing minus sign.
                        If Math.Round(GDR("SSolH"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Discount", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(GDR("SSolH"), "0.00") & "-", Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        If Math.Round(GDR("SMVAT"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("VAT", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(GDR("SMVAT"), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        If Math.Round(GDR("SSolOther"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Extra", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(GDR("SSolOther"), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        If Math.Round(GDR("STotal"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Total", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(GDR("STotal"), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = SW
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If Math.Round(AccessDR("SSolH"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Discount", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(AccessDR("SSolH"), "0.00") & "-", Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        If Math.Round(AccessDR("SMVAT"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("VAT", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(AccessDR("SMVAT"), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        If Math.Round(AccessDR("SSolOther"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Extra", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(AccessDR("SSolOther"), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        If Math.Round(AccessDR("STotal"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Total", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(AccessDR("STotal"), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = SW
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If Math.Round(MyDR("SSolH"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Discount", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(MyDR("SSolH"), "0.00") & "-", Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        If Math.Round(MyDR("SMVAT"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("VAT", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(MyDR("SMVAT"), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        If Math.Round(MyDR("SSolOther"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Extra", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(MyDR("SSolOther"), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        If Math.Round(MyDR("STotal"), Users_Digits) <> 0 Then
                            YY = YY + 20
                            myStringFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Total", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
                            myStringFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(MyDR("STotal"), "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
                        End If
                        MyDR.Close()
                    End If
                End If
                ' Moves past the row just drawn, or past the last subtotal line when a section
                ' ended on this row.
                YY = YY + 20
            Next
        End With

        ' A rule line, then the Cash, Credit Card and Credit lines, each printed only when
        ' nonzero, the same rule the on-screen labels follow. Example: with only CheckBox8
        ' checked, Flex_Ref zeroed Cash and Credit, so only the Credit line prints.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, YY, 265, 1))
        If Cash <> CDbl(0) Then
            myStringFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
            myStringFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Cash, "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
            YY = YY + 20
        End If
        If Credit <> CDbl(0) Then
            myStringFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
            myStringFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Credit, "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
            YY = YY + 20
        End If
        If Debit <> CDbl(0) Then
            myStringFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
            myStringFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Debit, "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
            YY = YY + 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, YY, 265, 1))
        ' Grand Total is the adjusted Total from Flex_Ref, printed between two rule lines and
        ' omitted when zero.
        If Total <> CDbl(0) Then
            myStringFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Grand Total", Font2, Brushes.Black, New RectangleF(5, YY, 155, 20), myStringFormat)
            myStringFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Total, "0.00"), Font2, Brushes.Black, New RectangleF(200, YY, 70, 20), myStringFormat)
            YY = YY + 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, YY, 265, 1))
        ' Ends the job after this single page and then releases the fonts and the format object.
        e.HasMorePages = False
        Font1.Dispose()
        Font2.Dispose()
        Font3.Dispose()
        myStringFormat.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the grand-total slip: header lines, the date line, a boxed title, TPayE or UserName,
    ''' the adjusted Total in 18-point bold, the last invoice of the day from a direct query, then
    ''' the print time and user. Unlike PrintPageHandler1, it never draws a logo.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim Font1 As New Font("Tahoma", 8)
        Dim Font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Font3 As New Font("Tahoma", 18, FontStyle.Bold)
        Dim YY As Integer
        Dim myStringFormat As New StringFormat()
        myStringFormat.Alignment = StringAlignment.Center
        myStringFormat.LineAlignment = StringAlignment.Center
        myStringFormat.Trimming = StringTrimming.EllipsisCharacter

        myStringFormat.Alignment = StringAlignment.Center
        ' ------- Header Users_ACC_T_Users_Header
        YY = 10
        ' YY was set to 10 just above, so the large first header line is drawn whenever it is
        ' nonempty.
        If Users_ACC_T_Users_Header(0) <> "" And YY = 10 Then e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Font3, Brushes.Black, New RectangleF(5, YY, 265, 20), myStringFormat) : YY = YY + 20
        If Users_ACC_T_Users_Header(1) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font1, Brushes.Black, New RectangleF(5, YY, 265, 15), myStringFormat) : YY = YY + 15
        If Users_ACC_T_Users_Header(2) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font1, Brushes.Black, New RectangleF(5, YY, 265, 15), myStringFormat) : YY = YY + 15
        If Users_ACC_T_Users_Header(3) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font1, Brushes.Black, New RectangleF(5, YY, 265, 15), myStringFormat) : YY = YY + 15
        If Users_ACC_T_Users_Header(4) <> "" Then e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font1, Brushes.Black, New RectangleF(5, YY, 265, 15), myStringFormat) : YY = YY + 15
        ' -------------------------------
        myStringFormat.Alignment = StringAlignment.Center
        YY = YY + 10
        If ELVIZA22 Then
            e.Graphics.DrawString("From " & FDate.Value & " To " & TDate.Value, Font2, Brushes.Black, New RectangleF(5, YY, 265, 20), myStringFormat)
        Else
            e.Graphics.DrawString(SDate.Value, Font2, Brushes.Black, New RectangleF(5, YY, 265, 20), myStringFormat)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, YY + 20, 265, 20))
        ' The title is centred inside the box drawn at the same position.
        e.Graphics.DrawString("Grand Total", Font2, Brushes.Black, New RectangleF(5, YY + 20, 265, 20), myStringFormat)

        myStringFormat.Alignment = StringAlignment.Near
        ' An empty UserName prints the TPayE text instead. Either text sits in a 50-wide box at
        ' the left, trimmed with an ellipsis.
        If UserName.Text = "" Then
            e.Graphics.DrawString(TPayE.Text, Font2, Brushes.Black, New RectangleF(5, YY + 40, 50, 20), myStringFormat)
        Else
            e.Graphics.DrawString(UserName.Text, Font2, Brushes.Black, New RectangleF(5, YY + 40, 50, 20), myStringFormat)
        End If
        myStringFormat.Alignment = StringAlignment.Center
        ' Prints Total with Users_Digits decimals and digit grouping. Example: 1234.5 with two
        ' digits prints as 1,234.50 in a culture that groups with commas.
        e.Graphics.DrawString(FormatNumber(Total, Users_Digits, TriState.UseDefault, TriState.UseDefault, TriState.True), Font3, Brushes.Black, New RectangleF(5, YY + 60, 265, 30), myStringFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, YY + 110, 265, 1))
        ' The command objects left by Flex_Ref are reused with CommandType set to Text. Read moves
        ' to the first row, and the HasRows test means nothing is drawn when the day has no
        ' invoices.
        If DatabaseType = 0 Then
            GDR = Nothing
            GSQLCmd.CommandType = CommandType.Text
            ' This looks only at the last reported day (TDate, or SDate in single-date mode), and applies none of the report
            ' filters. The first row read is the highest NumOrder on that day.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F] Where [Date] = '" & Format(If(ELVIZA22, TDate.Value, SDate.Value), R_Date) & "' Order By [NumOrder] Desc"
            GDR = GSQLCmd.ExecuteReader()
            GDR.Read()
            ' With rows present, the fields read here belong to the row with the highest NumOrder,
            ' because of the descending order.
            If GDR.HasRows Then
                e.Graphics.DrawString("Last Invoice : " & GDR("PayTime") & " - Total " & GDR("SolNet"), Font2, Brushes.Black, New RectangleF(5, YY + 110, 265, 20), myStringFormat)
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessDR = Nothing
            AccessCmd.CommandType = CommandType.Text
            AccessCmd.CommandText = "SELECT * FROM [Stock_F] Where [Date] = #" & Format(If(ELVIZA22, TDate.Value, SDate.Value), R_Date) & "# Order By [NumOrder] Desc"
            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            If AccessDR.HasRows Then
                e.Graphics.DrawString("Last Invoice : " & AccessDR("PayTime") & " - Total " & AccessDR("SolNet"), Font2, Brushes.Black, New RectangleF(5, YY + 110, 265, 20), myStringFormat)
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MyDR = Nothing
            MySQLCmd.CommandType = CommandType.Text
            MySQLCmd.CommandText = "SELECT * FROM Stock_F Where Date = '" & Format(If(ELVIZA22, TDate.Value, SDate.Value), R_Date) & "' Order By NumOrder Desc"
            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            If MyDR.HasRows Then
                e.Graphics.DrawString("Last Invoice : " & MyDR("PayTime") & " - Total " & MyDR("SolNet"), Font2, Brushes.Black, New RectangleF(5, YY + 110, 265, 20), myStringFormat)
            End If
            MyDR.Close()
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, YY + 130, 265, 1))

        ' gStr takes the current date, time and Users_UserName, and is drawn at once as the slip's
        ' closing line above the row of asterisks.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, YY + 130, 265, 20), myStringFormat)
        e.Graphics.DrawString("******", Font2, Brushes.Black, New RectangleF(5, YY + 150, 265, 20), myStringFormat)

        Font1.Dispose()
        Font2.Dispose()
        Font3.Dispose()
        myStringFormat.Dispose()
        ' A single page only, so the print job ends here.
        e.HasMorePages = False
    End Sub
End Class
