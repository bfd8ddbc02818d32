' Builds and shows a report of products sold, grouped by invoice type, with payment, discount, VAT
' and extra totals under the grid. It can print the report as a detailed slip or as a slip showing
' only the grand total. Every refresh goes through Flex_Ref: Reading_Record turns the pickers,
' check boxes and combo texts into a WHERE clause kept in SWhere, the grouped query fills DT and
' the grid, and a second query over Stock_F fills the Cash to Total fields. The print handlers and
' the grid printer read those fields, the grid rows and SWhere, so they show the state of the last
' refresh. Each query is written once per DatabaseType value, using the shared SqlClient, OleDb or
' MySql command and reader objects, and Is_SP gates the change handlers so Load ends in a single
' refresh.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO
Public Class FrmIAE31

    ''' <summary>
    ''' WHERE clause from the last Reading_Record call; for DatabaseType 0 to 2 it starts with "
    ''' Where". Flex_Ref and PrintPageHandler1 append more conditions to it, so it must be rebuilt
    ''' before either one uses it.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' Backing table for the grid, created once with the form and cleared, not replaced, on each
    ''' refresh and on closing.
    ''' </summary>
    Private DT As New DataTable
    Private STable As String
    Private SGroupBy As String
    ''' <summary>
    ''' Report totals set by Flex_Ref and read later by the label texts, the P06 footer and both
    ''' print handlers. Cash is Sum(SolD), Credit is Sum(SolPay - SolD) and shown as "Credit Card",
    ''' Debit is Sum(SolNet - SolPay) and shown as "Credit", and Total is Sum(SolNet), so before any
    ''' adjustment Cash + Credit + Debit equals Total.
    ''' </summary>
    Private Cash As Double
    Private Credit As Double
    Private Debit As Double
    Private Discount As Double
    Private VAT As Double
    Private Other As Double
    Private Total As Double

    ''' <summary>
    ''' Writes into SS (ByRef) the filter shared by the grid query, the totals query and the
    ''' per-section sums of the detailed slip. After the date condition, conditions are only ever
    ''' appended with " And", so the date condition must come first. Under On Error Resume Next a
    ''' failing step is skipped and the clause built so far is kept.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If ELVIZA22 = True Then
            If DatabaseType = 0 Then
                ' Between includes both the FDate and TDate days. Access needs # around date
                ' literals, and the other two databases take quoted strings. ELVIZA22 chooses
                ' between the range pickers and the single SDate picker.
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
        ' Invoice types 8, 9 and 10 are labelled Eat in, Takeaway and Delivery in Flex_Ref. An
        ' unchecked box drops its type, and with all three unchecked the ">= 8" condition below
        ' leaves only CodeInv values above 10.
        If CheckBox1.Checked = False Then SS = SS & " And [CodeInv] <> 8"
        If CheckBox2.Checked = False Then SS = SS & " And [CodeInv] <> 9"
        If CheckBox3.Checked = False Then SS = SS & " And [CodeInv] <> 10"

        ' CheckBox6, 7 and 8 stand for the cash part SolD, the card part SolPay - SolD and the
        ' credit part SolNet - SolPay, and a row is kept when any checked part is nonzero. With 6
        ' off and 7 and 8 on, an invoice with SolD 40, SolPay 40 and SolNet 40 is dropped because
        ' both checked parts are 0. With all three checked, or all three unchecked, no branch
        ' matches and no payment condition is added.
        If CheckBox6.Checked = False And CheckBox7.Checked = True And CheckBox8.Checked = True Then
            SS = SS & " And ([SolPay] - [SolD] <> 0 Or [SolNet] - [SolPay] <> 0)"
        ElseIf CheckBox6.Checked = True And CheckBox7.Checked = False And CheckBox8.Checked = True Then
            SS = SS & " And ([SolD] <> 0 Or [SolNet] - [SolPay] <> 0)"
        ElseIf CheckBox6.Checked = True And CheckBox7.Checked = True And CheckBox8.Checked = False Then
            SS = SS & " And ([SolD] <> 0 Or [SolPay] - [SolD] <> 0)"
        ElseIf CheckBox6.Checked = False And CheckBox7.Checked = False And CheckBox8.Checked = True Then
            SS = SS & " And [SolNet] - [SolPay] <> 0"
        ElseIf CheckBox6.Checked = False And CheckBox7.Checked = True And CheckBox8.Checked = False Then
            SS = SS & " And [SolPay] - [SolD] <> 0"
        ElseIf CheckBox6.Checked = True And CheckBox7.Checked = False And CheckBox8.Checked = False Then
            SS = SS & " And [SolD] <> 0"
        End If

        ' For DatabaseType 0 the Send flag is compared with a quoted string, and for the other two
        ' with a bare True or False. Checking CheckBox4 and CheckBox5 together adds both
        ' conditions, which no row can meet.
        If CheckBox4.Checked = True And DatabaseType = 0 Then
            SS = SS & " And [Send] = 'True'"
        ElseIf CheckBox4.Checked = True And DatabaseType <> 0 Then
            SS = SS & " And [Send] = True"
        End If

        If CheckBox5.Checked = True And DatabaseType = 0 Then
            SS = SS & " And [Send] = 'False'"
        ElseIf CheckBox5.Checked = True And DatabaseType <> 0 Then
            SS = SS & " And [Send] = False"
        End If

        ' An empty TPayE text gives Like '%%', which matches every non-null TPayE. Doubling single
        ' quotes keeps a typed quote inside the string literal.
        SS = SS & " And [TPayE] Like '%" & TPayE.Text.Replace("'", "''") & "%'" & " And [CodeInv] >= 8"
        ' An empty UserName keeps the rows of all users.
        If UserName.Text <> "" Then SS = SS & " And [UserName] = '" & UserName.Text.Replace("'", "''") & "'"
        ' When the shared Is_SP flag is False, only rows with Number 0 are kept. Load sets the
        ' flag True before its own refresh.
        If Is_SP = False Then SS = SS & " And [Number] = 0"
        ' The MySQL clause uses the same bracketed names as the others and is passed through
        ' Replace_MySql, as the select list and GROUP BY are in Flex_Ref.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub

    ''' <summary>
    ''' Enables the grid print, export and both slip buttons only when the grid has rows and
    ''' Users_CheckL(162) allows it. Flex_Ref calls it right after binding, so RowCount reflects the
    ''' new data.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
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

        ' ELVIZA22 switches between the From/To pickers and the single-day picker, the same choice
        ' Reading_Record and the print headers make from that flag.
        FDate.Visible = ELVIZA22
        TDate.Visible = ELVIZA22
        Label3.Visible = ELVIZA22
        Label4.Visible = ELVIZA22
        SDate.Visible = Not ELVIZA22
        Label0.Visible = Not ELVIZA22
    End Sub

    ''' <summary>
    ''' Rebuilds the report in order: filter, grid query, column layout, totals query, then label
    ''' texts and widths. The totals query reuses the command object and SWhere left by the grid
    ''' query step, so that step must come first. Under On Error Resume Next a failing step is
    ''' skipped, the rest still runs, and the cursor is reset at the end.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' SWhere is passed ByRef and filled here; every later query in this method and in
        ' PrintPageHandler1 depends on it.
        Reading_Record(SWhere)
        ' The grid is detached from DT before the table is cleared and reloaded, then reattached
        ' once loading is done, and its columns are set again below.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Select list of nine columns in a fixed order. The grid code below and both print
        ' handlers address them by index 0 to 8, so adding or moving a column here shifts every
        ' DG.Columns and DG.Item index.
        STable = "[G_NumCode], [SGroup], [G_Code], [G_Name], [Type]"
        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' SQtyOut sums QtyOut only over rows whose NoInv differs from the quoted marker value
            ' and whose QtyIn is 0; other rows add 0. CASE and IIf express the same test for the
            ' different databases, and the result is rounded to Users_Digits places.
            STable = STable & ", Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN [QtyOut] ELSE 0 END), " & Users_Digits & ") AS SQtyOut"
        ElseIf DatabaseType = 1 Then
            STable = STable & ", Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, [QtyOut], 0)), " & Users_Digits & ") AS SQtyOut"
        End If

        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' Users_Check(33) decides whether each row's GG_Total is multiplied or divided by SolM
            ' before summing, under the same row test as SQtyOut. For GG_Total 10 and SolM 4, a
            ' row adds 40 when the check is True and 2.5 when it is False.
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
            ' CodeInv 8 gives "Eat in", 9 gives "Takeaway" and any other code gives "Delivery".
            ' This label is column 7 and is the section key of the detailed slip.
            STable = STable & ", CASE WHEN [CodeInv] = 8 THEN 'Eat in' WHEN [CodeInv] = 9 THEN 'Takeaway' ELSE 'Delivery' END AS SCodeInv"
        ElseIf DatabaseType = 1 Then
            STable = STable & ", IIf([CodeInv] = 8, 'Eat in', IIf ([CodeInv] = 9, 'Takeaway', 'Delivery')) AS SCodeInv"
        End If
        ' The raw CodeInv is kept as column 8 so that PrintPageHandler1 can query each section's
        ' sums by code.
        STable = STable & ", [CodeInv]"
        If DatabaseType = 2 Then STable = Replace_MySql(STable)

        ' Every non-aggregated select expression must appear in GROUP BY, so the label expression
        ' is repeated here word for word. The query returns one row per distinct combination of
        ' these columns.
        If DatabaseType = 0 Or DatabaseType = 2 Then
            SGroupBy = " Group By [G_NumCode], [SGroup], [G_Code], [G_Name], [Type], CASE WHEN [CodeInv] = 8 THEN 'Eat in' WHEN [CodeInv] = 9 THEN 'Takeaway' ELSE 'Delivery' END, [CodeInv]"
        ElseIf DatabaseType = 1 Then
            SGroupBy = " Group By [G_NumCode], [SGroup], [G_Code], [G_Name], [Type], IIf([CodeInv] = 8, 'Eat in', IIf([CodeInv] = 9, 'Takeaway', 'Delivery')), [CodeInv]"
        End If
        If DatabaseType = 2 Then SGroupBy = Replace_MySql(SGroupBy)
        ' Clears any earlier error so that the Err.Number check after ExecuteReader reports only a
        ' failure in building or running the grid query.
        Err.Clear()
        If DatabaseType = 0 Then
            ' The TypeE = '' condition is added only to this grouped query; the totals query and
            ' the slip's section sums read Stock_F with SWhere alone. Ordering by CodeInv first
            ' keeps all rows of one invoice type together, which the detailed slip needs in order
            ' to print one section per type.
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [SGroup], [G_Name], [Type]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            ' After a reported error the load and binding still run under On Error Resume Next,
            ' and S_Enabled then sets the buttons from whatever rows the grid holds.
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [SGroup], [G_Name], [Type]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            ' For MySQL the ORDER BY is written without brackets here, not passed through
            ' Replace_MySql.
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " And TypeE = ''" & SGroupBy & " Order By CodeInv, SGroup, G_Name, Type", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' Headers and widths are set by index and depend on the select-list order; column 8 holds
        ' CodeInv and is hidden along with columns 0 and 2.
        DG.Columns(1).HeaderText = "Category"
        DG.Columns(2).HeaderText = "Product Code"
        DG.Columns(3).HeaderText = "Product Name"
        DG.Columns(4).HeaderText = "Type"
        DG.Columns(5).HeaderText = "Qty"
        DG.Columns(6).HeaderText = "Total Amount"
        DG.Columns(7).HeaderText = "Invoice Type"
        DG.Columns(8).HeaderText = "CodeInv"

        DG.Columns(1).Width = 150
        DG.Columns(4).Width = 60
        DG.Columns(5).Width = 70
        DG.Columns(6).Width = 120
        DG.Columns(7).Width = 70

        DG.Columns(8).Visible = False
        DG.Columns(0).Visible = False
        DG.Columns(2).Visible = False

        ' Sorting is turned off on every column so the rows stay in the SQL order.
        ' PrintPageHandler1 walks the grid rows in display order and starts a new section whenever
        ' column 7 changes, so a user sort would split and repeat sections.
        DG.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(7).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(8).SortMode = DataGridViewColumnSortMode.NotSortable

        DG.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' Totals are zeroed before the row check, so an empty result hides every total label
        ' below; the label texts are left from the previous refresh.
        Cash = 0
        Credit = 0
        Debit = 0
        Discount = 0
        VAT = 0
        Other = 0
        Total = 0
        If DG.RowCount > 0 Then

            ' The totals come from Stock_F rather than the grouped Stock_F_G rows, with the same
            ' SWhere, and are read only when the grid has rows. CommandText is swapped on the
            ' command object created for the grid query, which is why that query must run first.
            Dim S As String = "Select Sum(SolNet) AS STotal, Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther, Sum(SolD) AS SCash, Sum(SolPay - SolD) As SCredit, Sum(SolNet - SolPay) As SDebit From Stock_F" & SWhere
            If DatabaseType = 0 Then
                GSQLCmd.CommandText = S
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
                AccessCmd.CommandText = S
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
                MySQLCmd.CommandText = S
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

            ' A payment kind whose box is unchecked is taken out of Total and zeroed, because rows
            ' kept by the payment filter can still carry that part. For an invoice with SolD 40,
            ' SolPay 70 and SolNet 100, with only CheckBox6 off, Cash 40, Credit 30, Debit 30 and
            ' Total 100 become Cash 0 and Total 60. With all three boxes unchecked no branch
            ' matches and the totals stay as read.
            If CheckBox6.Checked = False And CheckBox7.Checked = True And CheckBox8.Checked = True Then
                Total = Math.Round(Total - Cash, Users_Digits)
                Cash = 0
            ElseIf CheckBox6.Checked = True And CheckBox7.Checked = False And CheckBox8.Checked = True Then
                Total = Math.Round(Total - Credit, Users_Digits)
                Credit = 0
            ElseIf CheckBox6.Checked = True And CheckBox7.Checked = True And CheckBox8.Checked = False Then
                Total = Math.Round(Total - Debit, Users_Digits)
                Debit = 0
            ElseIf CheckBox6.Checked = False And CheckBox7.Checked = False And CheckBox8.Checked = True Then
                Total = Math.Round(Total - Cash - Credit, Users_Digits)
                Cash = 0
                Credit = 0
            ElseIf CheckBox6.Checked = False And CheckBox7.Checked = True And CheckBox8.Checked = False Then
                Total = Math.Round(Total - Cash - Debit, Users_Digits)
                Cash = 0
                Debit = 0
            ElseIf CheckBox6.Checked = True And CheckBox7.Checked = False And CheckBox8.Checked = False Then
                Total = Math.Round(Total - Credit - Debit, Users_Digits)
                Credit = 0
                Debit = 0
            End If

            ' Debit is labelled "Credit" and Credit is labelled "Credit Card"; the detailed slip
            ' uses the same wording.
            TCash.Text = "Cash : " & Cash
            TCredit.Text = "Credit Card : " & Credit
            TDebit.Text = "Credit : " & Debit
            TDiscount.Text = "Discount : " & Discount
            TVAT.Text = "VAT : " & VAT
            TOther.Text = "Extra : " & Other
            TTotal.Text = "Grand Total : " & Total
        End If

        ' G1 counts how many of the seven amounts are nonzero. A zero amount hides its label, so
        ' only the visible labels share the strip.
        Dim G1 As Byte = 0
        If Cash = 0 Then
            TCash.Visible = False
        Else
            TCash.Visible = True
            G1 += 1
        End If
        If Credit = 0 Then
            TCredit.Visible = False
        Else
            TCredit.Visible = True
            G1 += 1
        End If
        If Debit = 0 Then
            TDebit.Visible = False
        Else
            TDebit.Visible = True
            G1 += 1
        End If
        If Discount = 0 Then
            TDiscount.Visible = False
        Else
            TDiscount.Visible = True
            G1 += 1
        End If
        If VAT = 0 Then
            TVAT.Visible = False
        Else
            TVAT.Visible = True
            G1 += 1
        End If
        If Other = 0 Then
            TOther.Visible = False
        Else
            TOther.Visible = True
            G1 += 1
        End If
        If Total = 0 Then
            TTotal.Visible = False
        Else
            TTotal.Visible = True
            G1 += 1
        End If
        ' Each label, hidden or not, gets an equal share of SubTotal's width, converted to an
        ' integer. With SubTotal 700 wide and three nonzero amounts, each label is about 233 wide.
        ' When all amounts are 0 the widths are left as they were.
        If G1 <> 0 Then
            TCash.Width = SubTotal.Width / G1
            TCredit.Width = SubTotal.Width / G1
            TDebit.Width = SubTotal.Width / G1
            TVAT.Width = SubTotal.Width / G1
            TDiscount.Width = SubTotal.Width / G1
            TOther.Width = SubTotal.Width / G1
            TTotal.Width = SubTotal.Width / G1
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs for every cell as it is formatted and sets the grid-wide colours each time, giving cyan
    ''' rows alternating with white ones.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 refreshes with the current filters.
    ''' </summary>
    Private Sub FrmIAE31_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Sets the filter controls while Is_SP is False, so the check-box and combo change handlers do
    ''' not each refresh the grid. It then sets Is_SP True and refreshes once.
    ''' </summary>
    Private Sub FrmIAE31_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        ' Get_Dates is given the pickers and the Stock_F table name. Both range ends are then set
        ' to SDate's value, so the first report covers a single day in either picker mode.
        Get_Dates(FDate.Value, SDate.Value, "Stock_F")
        FDate.Value = SDate.Value
        TDate.Value = SDate.Value
        ' All invoice types and all payment kinds start checked, so the payment filter adds no
        ' condition and no total is adjusted. CheckBox4 and CheckBox5 keep their designer state.
        CheckBox1.Checked = True
        CheckBox2.Checked = True
        CheckBox3.Checked = True
        CheckBox6.Checked = True
        CheckBox7.Checked = True
        CheckBox8.Checked = True
        ' Read_Text fills the UserName list from the Users table while refreshes are still
        ' suppressed.
        Read_Text(UserName, "Users", "UserName")
        Is_SP = True
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Empties the report table as the form closes.
    ''' </summary>
    Private Sub FrmIAE31_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The header names the single day or the range, depending on ELVIZA22. The footer joins the
    ''' seven total label texts, hidden ones included, with four spaces between them. Header and
    ''' Footer are set before ClassPrinterE.Print_DataGridView is called.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        If ELVIZA22 Then
            Header = "Daily Sales Report (Detailed) - From " & FDate.Value & " To " & TDate.Value
        Else
            Header = "Daily Sales Report (Detailed) - " & SDate.Value
        End If
        Footer = TCash.Text & "    " & TCredit.Text & "    " & TDebit.Text & "    " & TDiscount.Text & "    " & TVAT.Text & "    " & TOther.Text & "    " & TTotal.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Hands the grid to ExpExcelE and shows that form as a modal dialog owned by this form.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Prints the detailed slip on the printer named by Users_Text01. The PrintPage handler is
    ''' attached only for this PrintDocument and detached after Print returns.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim PrntDoc1 As New System.Drawing.Printing.PrintDocument
        PrntDoc1.PrinterSettings.PrinterName = Users_Text01
        AddHandler PrntDoc1.PrintPage, AddressOf PrintPageHandler1
        PrntDoc1.Print()
        RemoveHandler PrntDoc1.PrintPage, AddressOf PrintPageHandler1
    End Sub

    ''' <summary>
    ''' Works like P10 but prints the grand-total slip through PrintPageHandler2.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P02.Click
        Dim PrntDoc2 As New System.Drawing.Printing.PrintDocument
        PrntDoc2.PrinterSettings.PrinterName = Users_Text01
        AddHandler PrntDoc2.PrintPage, AddressOf PrintPageHandler2
        PrntDoc2.Print()
        RemoveHandler PrntDoc2.PrintPage, AddressOf PrintPageHandler2
    End Sub

    ''' <summary>
    ''' Selecting a payment type or a user refreshes the grid, unless Load is still setting controls
    ''' with Is_SP False.
    ''' </summary>
    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPayE.SelectedIndexChanged, UserName.SelectedIndexChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' All eight filter check boxes share this handler and refresh the grid on each change, gated
    ''' by Is_SP like the combo handler.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' The date pickers have no change handler; a new date takes effect only on Enter here, on F5,
    ''' or on P07.
    ''' </summary>
    Private Sub TPay_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TPayE.KeyDown, TDate.KeyDown, FDate.KeyDown, UserName.KeyDown, SDate.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Draws the detailed slip in a column 265 points wide at x 5. The slip holds the shop header,
    ''' a date line and a title box, then one section per invoice type from the grid rows. Each
    ''' section lists its products and its own Discount, VAT, Extra and Total sums, and the slip
    ''' ends with the payment totals and grand total from the last Flex_Ref. The vertical position
    ''' advances through i, in points.
    ''' </summary>
    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' From here on, a failing draw or query is skipped and drawing continues with the next
        ' line.
        On Error Resume Next
        Dim PrintFont As New Font("Tahoma", 8)
        Dim PrintFont1 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim prFont As New Font("Tahoma", 14, FontStyle.Bold)
        Dim i As Integer
        Dim O As Integer
        Dim M As Boolean
        Dim SS As String
        Dim S As String
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter
        ' A Logo.Png next to the executable takes the top 100 points and moves the text start to
        ' 110; without it, text starts at 10. The image is disposed right after drawing, which
        ' releases the file.
        If File.Exists(Application.StartupPath & "\Logo.Png") Then
            Dim Logo As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
            e.Graphics.DrawImage(Logo, 70, 5, 135, 100)
            Logo.Dispose()
            i = 110
        Else
            i = 10
        End If

        strFormat.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), prFont, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), PrintFont, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), PrintFont, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), PrintFont, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), PrintFont, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i += 15
        End If
        strFormat.Alignment = StringAlignment.Center

        ' The title box sits 20 points below the date line, and the TPayE text is drawn in the
        ' right-hand 50 points of the line after it.
        i += 10
        If ELVIZA22 = True Then
            e.Graphics.DrawString("From " & FDate.Value & " To " & TDate.Value, PrintFont1, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
        Else
            e.Graphics.DrawString(SDate.Value, PrintFont1, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 20))
        e.Graphics.DrawString("Daily Sales Report - Detailed", PrintFont1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), strFormat)

        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString(TPayE.Text, PrintFont1, Brushes.Black, New RectangleF(215, i + 40, 50, 20), strFormat)

        ' Rows start 60 points below the date line, after the date, title and payment-type lines.
        i += 60
        SS = ""
        O = 0
        M = False
        With DG
            For I1 As Integer = 0 To .RowCount - 1
                ' SS holds the current section label, and starting from "" makes the first row
                ' open a section. For rows labelled Eat in, Eat in, Takeaway, a heading is drawn
                ' before rows 0 and 2 and a sums block after rows 1 and 2.
                If SS <> .Item(7, I1).Value Then
                    SS = .Item(7, I1).Value
                    ' O keeps the section's CodeInv from hidden column 8 and is used to filter the
                    ' section sums below.
                    O = Val(.Item(8, I1).Value)
                    strFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Item(7, I1).Value, PrintFont1, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
                    i += 20
                End If
                strFormat.Alignment = StringAlignment.Near
                ' The product name from column 3 goes in the left 155 points. The quantity from
                ' column 5 is right-aligned in the next 40, and the amount from column 6 is
                ' right-aligned in the last 70 with two decimals.
                e.Graphics.DrawString(.Item(3, I1).Value, PrintFont, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                strFormat.Alignment = StringAlignment.Far
                e.Graphics.DrawString(.Item(5, I1).Value, PrintFont1, Brushes.Black, New RectangleF(160, i, 40, 20), strFormat)
                e.Graphics.DrawString(Format(Val(.Item(6, I1).Value), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)

                ' M marks the last row of a section: either the grid's last row, or a row whose
                ' next row has another label.
                If I1 + 1 = .RowCount Then
                    M = True
                ElseIf SS <> .Item(7, I1 + 1).Value Then
                    M = True
                Else
                    M = False
                End If

                If M Then
                    ' Section sums come from Stock_F with the same SWhere plus this section's
                    ' CodeInv, so they cover the same invoices as the section's grid rows.
                    S = "Select Sum(SolNet) AS STotal, Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther From Stock_F" & SWhere & " And CodeInv = " & O
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = S
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()
                        ' Each sum line is drawn only when its value, rounded to Users_Digits, is
                        ' nonzero. Discount is printed with a trailing minus sign, and i moves
                        ' down 20 before each line so it follows the last product row.
                        If Math.Round(GDR("SSolH"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Discount", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(GDR("SSolH"), "0.00") & "-", PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        If Math.Round(GDR("SMVAT"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("VAT", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(GDR("SMVAT"), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        If Math.Round(GDR("SSolOther"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Extra", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(GDR("SSolOther"), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        If Math.Round(GDR("STotal"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Total", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(GDR("STotal"), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = S
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If Math.Round(AccessDR("SSolH"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Discount", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(AccessDR("SSolH"), "0.00") & "-", PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        If Math.Round(AccessDR("SMVAT"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("VAT", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(AccessDR("SMVAT"), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        If Math.Round(AccessDR("SSolOther"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Extra", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(AccessDR("SSolOther"), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        If Math.Round(AccessDR("STotal"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Total", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(AccessDR("STotal"), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = S
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If Math.Round(MyDR("SSolH"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Discount", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(MyDR("SSolH"), "0.00") & "-", PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        If Math.Round(MyDR("SMVAT"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("VAT", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(MyDR("SMVAT"), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        If Math.Round(MyDR("SSolOther"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Extra", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(MyDR("SSolOther"), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        If Math.Round(MyDR("STotal"), Users_Digits) <> 0 Then
                            i += 20
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString("Total", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(MyDR("STotal"), "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
                        End If
                        MyDR.Close()
                    End If
                End If
                ' Moves below the line just drawn, whether that was the product row or the
                ' section's last sum line.
                i += 20
            Next
        End With

        ' Payment totals use Cash, Credit and Debit as Flex_Ref left them, so unchecked payment
        ' kinds are already zeroed and each line is drawn only when it is nonzero.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        If Cash <> 0 Then
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Cash, "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
            i += 20
        End If
        If Credit <> 0 Then
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Credit, "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
            i += 20
        End If
        If Debit <> 0 Then
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Debit, "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
            i += 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        ' Grand Total is Total after Flex_Ref's adjustment and is drawn between two rules.
        If Total <> 0 Then
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Grand Total", PrintFont1, Brushes.Black, New RectangleF(5, i, 155, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Total, "0.00"), PrintFont1, Brushes.Black, New RectangleF(200, i, 70, 20), strFormat)
            i += 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        PrintFont.Dispose()
        PrintFont1.Dispose()
        prFont.Dispose()
        strFormat.Dispose()
        ' All content goes on this single page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' The summary slip shows the grand total, the last invoice of the last reported day and a print stamp.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' Any failing draw or query below is skipped and drawing goes on.
        On Error Resume Next
        Dim PrintFont As New Font("Tahoma", 8)
        Dim PrintFont1 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim prFont As New Font("Tahoma", 18, FontStyle.Bold)
        Dim i As Integer
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter

        strFormat.Alignment = StringAlignment.Center
        i = 10

        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), prFont, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), PrintFont, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), PrintFont, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), PrintFont, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), PrintFont, Brushes.Black, New RectangleF(5, i, 265, 15), strFormat)
            i += 15
        End If
        strFormat.Alignment = StringAlignment.Center

        i += 10
        If ELVIZA22 = True Then
            e.Graphics.DrawString("From " & FDate.Value & " To " & TDate.Value, PrintFont1, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
        Else
            e.Graphics.DrawString(SDate.Value, PrintFont1, Brushes.Black, New RectangleF(5, i, 265, 20), strFormat)
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 20))
        e.Graphics.DrawString("Grand Total", PrintFont1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), strFormat)
        strFormat.Alignment = StringAlignment.Near
        ' The left label shows the chosen user, or the payment type text when no user is chosen.
        If UserName.Text = "" Then
            e.Graphics.DrawString(TPayE.Text, PrintFont1, Brushes.Black, New RectangleF(5, i + 40, 50, 20), strFormat)
        Else
            e.Graphics.DrawString(UserName.Text, PrintFont1, Brushes.Black, New RectangleF(5, i + 40, 50, 20), strFormat)
        End If
        strFormat.Alignment = StringAlignment.Center
        ' Total comes from the last Flex_Ref, so it already excludes unchecked payment kinds.
        ' FormatNumber uses Users_Digits decimals and group separators, so 12345.5 with 2 digits
        ' prints as 12,345.50 under a culture that uses commas for groups.
        e.Graphics.DrawString(FormatNumber(Total, Users_Digits, TriState.UseDefault, TriState.UseDefault, TriState.True), prFont, Brushes.Black, New RectangleF(5, i + 60, 265, 30), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 110, 265, 1))
        ' LDate is the last day of the range, or the single chosen day.
        Dim LDate As Date = If(ELVIZA22, TDate.Value, SDate.Value)

        ' The readers are shared objects; each branch replaces its reader, reads the first row and
        ' closes the reader before the method goes on.
        If DatabaseType = 0 Then
            GDR = Nothing
            GSQLCmd.CommandType = CommandType.Text
            ' The last invoice is looked up by the last reported day alone, highest NumOrder first, without the
            ' report's other filters. When there is no row, HasRows is False and the line is left
            ' out.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F] Where [Date] = '" & Format(LDate, R_Date) & "' Order By [NumOrder] Desc"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = True Then
                e.Graphics.DrawString("Last Invoice : " & GDR("PayTime") & " - Total " & GDR("SolNet"), PrintFont1, Brushes.Black, New RectangleF(5, i + 110, 265, 20), strFormat)
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessDR = Nothing
            AccessCmd.CommandType = CommandType.Text
            AccessCmd.CommandText = "SELECT * FROM [Stock_F] Where [Date] = #" & Format(LDate, R_Date) & "# Order By [NumOrder] Desc"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = True Then
                e.Graphics.DrawString("Last Invoice : " & AccessDR("PayTime") & " - Total " & AccessDR("SolNet"), PrintFont1, Brushes.Black, New RectangleF(5, i + 110, 265, 20), strFormat)
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MyDR = Nothing
            MySQLCmd.CommandType = CommandType.Text
            MySQLCmd.CommandText = "SELECT * FROM Stock_F Where Date = '" & Format(LDate, R_Date) & "' Order By NumOrder Desc"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = True Then
                e.Graphics.DrawString("Last Invoice : " & MyDR("PayTime") & " - Total " & MyDR("SolNet"), PrintFont1, Brushes.Black, New RectangleF(5, i + 110, 265, 20), strFormat)
            End If
            MyDR.Close()
        End If

        ' The rules and text below sit at fixed offsets from i, whether or not the last-invoice
        ' line was drawn.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 130, 265, 1))

        ' gStr is a shared string declared outside this form and is overwritten here with the
        ' print stamp: the current short date and time and Users_UserName.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, PrintFont1, Brushes.Black, New RectangleF(5, i + 130, 265, 20), strFormat)
        ' A closing marker line ends the slip, which always fits on one page.
        e.Graphics.DrawString("******", PrintFont1, Brushes.Black, New RectangleF(5, i + 150, 265, 20), strFormat)
        PrintFont.Dispose()
        PrintFont1.Dispose()
        prFont.Dispose()
        strFormat.Dispose()
        e.HasMorePages = False
    End Sub

End Class
