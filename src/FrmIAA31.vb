' Builds a sales report filtered by date, invoice kind, payment kind, send flag, TPay text and
' user, shows per-item quantity and value rows grouped by invoice kind, and prints it as a
' detailed or a summary receipt. Reading_Record turns the form's controls into a WHERE clause.
' Flex_Ref stores that clause in SWhere, fills DT and DG from Stock_F_G, then runs a second
' aggregate query on Stock_F to fill the Cash to Total fields and their labels. Both PrintPage
' handlers reuse SWhere, those fields and the command objects Flex_Ref last used, so Flex_Ref must
' have run before any print. DatabaseType picks the SQL dialect and the provider: 0 for SqlClient,
' 1 for OleDb and 2 for MySqlClient.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmIAA31

    ''' <summary>
    ''' The WHERE clause from the last Flex_Ref. It is read again by the per-kind total queries in
    ''' PrintPageHandler1, so it stays unchanged until the next refresh, even if the filter controls
    ''' change in between.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' One table is kept for the form's lifetime. Flex_Ref clears and reloads it instead of
    ''' creating a new one, and DG is unbound from it before each reload.
    ''' </summary>
    Private DT As New DataTable
    Private STable As String
    ''' <summary>
    ''' The GROUP BY must list every non-aggregate column of STable, including the whole CodeInv
    ''' label expression, because the query cannot group by the SCodeInv alias.
    ''' </summary>
    Private SGroupBy As String
    ''' <summary>
    ''' These fields are filled by Flex_Ref after its payment-filter adjustment. The labels, the
    ''' printed footer and both receipts read them, so they hold the last refresh's figures.
    ''' </summary>
    Private Cash, Credit, Debit, Discount, VAT, Other, Total As Double

    ''' <summary>
    ''' Escapes a value for use inside a quoted SQL literal. For example, a'b becomes a''b, so the
    ''' quote cannot end the literal early.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        SqlText = Replace(Value, "'", "''")
        ' Only MySQL gets backslash doubling, because MySQL treats a backslash inside a string
        ' literal as an escape character and the other two dialects do not.
        If DatabaseType = 2 Then SqlText = Replace(SqlText, "\", "\\")
    End Function

    ''' <summary>
    ''' Writes the complete WHERE clause, starting with " Where", into SS. Every later part is
    ''' appended with " And", so the date condition must come first. A DatabaseType outside 0 to 2
    ''' leaves SS without its Where head. Dates are formatted with R_Date for every dialect.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If ELVIZA22 Then
            ' BETWEEN includes both ends, so a range with FDate equal to TDate gives the same rows
            ' as the single-date case.
            If DatabaseType = 0 Then
                SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
            ElseIf DatabaseType = 1 Then
                ' Access needs date literals wrapped in # signs. SQL Server and MySQL take them as
                ' quoted strings.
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

        ' Each of the first three boxes keeps one invoice code when checked. Unchecking all three
        ' leaves only the CodeInv >= 8 test appended below, so any other code of 11 or more still
        ' matches.
        If CheckBox1.Checked = False Then SS = SS & " And [CodeInv] <> 8"
        If CheckBox2.Checked = False Then SS = SS & " And [CodeInv] <> 9"
        If CheckBox3.Checked = False Then SS = SS & " And [CodeInv] <> 10"

        ' Cash is SolD, credit card is SolPay - SolD and on-account is SolNet - SolPay, as the
        ' aggregate aliases in Flex_Ref show. Each mixed case keeps a row if any checked kind is
        ' non-zero. For example, with 6 off and 7 and 8 on, a row with 50 cash and 20 credit stays
        ' in and a row with only cash is dropped. With all three on or all three off, no clause is
        ' added.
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

        ' SQL Server gets the flag as a quoted 'True'/'False' string, while OleDb and MySQL get a
        ' bare boolean literal. Checking both 4 and 5 asks for Send to be true and false at once,
        ' so no rows match.
        If CheckBox4.Checked And DatabaseType = 0 Then SS = SS & " And [Send] = 'True'"
        If CheckBox4.Checked And DatabaseType <> 0 Then SS = SS & " And [Send] = True"
        If CheckBox5.Checked And DatabaseType = 0 Then SS = SS & " And [Send] = 'False'"
        If CheckBox5.Checked And DatabaseType <> 0 Then SS = SS & " And [Send] = False"

        ' With an empty TPay this becomes Like '%%', which matches every non-null TPay. CodeInv >=
        ' 8 is always appended, so codes below 8 never appear in this report.
        SS = SS & " And [TPay] Like '%" & SqlText(TPay.Text) & "%' And [CodeInv] >= 8"

        ' The empty item that Load adds to UserName lets the user clear this filter.
        If UserName.Text <> "" Then SS = SS & " And [UserName] = '" & SqlText(UserName.Text) & "'"

        ' Is_SP is false only while Load is setting the controls, so the [Number] = 0 test is
        ' appended only for a call made in that window.
        If Not Is_SP Then SS = SS & " And [Number] = 0"

        ' This runs on the finished clause, so every fragment above passes through Replace_MySql
        ' once. Anything appended after this line would not pass through it.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub

    ''' <summary>
    ''' Called after each grid load. P02, P06, P09 and P10 are enabled only when DG has rows and
    ''' Users_CheckL(162) returns true. It also shows either the range pickers or the single-date
    ''' picker according to ELVIZA22.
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

        ' ELVIZA22 switches between the FDate to TDate range and the single SDate.
        ' Reading_Record and both receipts read the same flag.
        FDate.Visible = ELVIZA22
        TDate.Visible = ELVIZA22
        Label3.Visible = ELVIZA22
        Label4.Visible = ELVIZA22

        SDate.Visible = Not ELVIZA22
        Label0.Visible = Not ELVIZA22
    End Sub

    ''' <summary>
    ''' Full refresh, run on load, by P07, by F5, by Enter in the filter boxes, and by filter
    ''' changes while Is_SP is set. It builds SWhere, loads the grouped item rows into DT and DG,
    ''' recomputes the seven totals, and then lays out their labels. Under On Error Resume Next a
    ''' failing step does not stop the later ones.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Cursor = Cursors.WaitCursor

        '************************************************
        Call Reading_Record(SWhere)
        '************************************************

        DG.DataBindings.Clear()
        ' DG is unbound and DT is emptied before the reload, so DT.Load adds to an empty table and
        ' DG does not react to DT while it is being cleared.
        DG.DataMember = ""

        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        ' The column order here fixes DG's column indexes: 0 G_NumCode, 1 SGroup, 2 G_Code, 3
        ' G_Name, 4 Type, 5 SQtyOut, 6 SumOut, 7 SCodeInv, 8 CodeInv. The header setup below and
        ' PrintPageHandler1 address columns by these numbers, so reordering or inserting a column
        ' shifts them all.
        STable = "[G_NumCode], [SGroup], [G_Code], [G_Name], [Type]"
        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' Counts outgoing quantity only for rows whose QtyIn is zero and whose NoInv differs
            ' from the fixed label, rounded to Users_Digits. SQL Server and MySQL use CASE, and
            ' Access uses IIf.
            STable = STable & ", Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN [QtyOut] ELSE 0 END), " & Users_Digits & ") AS SQtyOut"
        ElseIf DatabaseType = 1 Then
            STable = STable & ", Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, [QtyOut], 0)), " & Users_Digits & ") AS SQtyOut"
        End If
        If DatabaseType = 0 Or DatabaseType = 2 Then
            If Users_Check(33) Then
                ' Users_Check(33) chooses whether GG_Total is multiplied or divided by SolM before
                ' it is summed. For example, GG_Total 10 with SolM 2 adds 20 in one mode and 5 in
                ' the other.
                STable = STable & ", Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total * [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
            Else
                STable = STable & ", Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total / [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
            End If
        ElseIf DatabaseType = 1 Then
            If Users_Check(33) Then
                STable = STable & ", Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total * [SolM], 0)), " & Users_Digits & ") AS SumOut"
            Else
                STable = STable & ", Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total / [SolM], 0)), " & Users_Digits & ") AS SumOut"
            End If
        End If
        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' Code 8 and code 9 get their own labels, and every other code gets the third label.
            STable = STable & ", CASE WHEN [CodeInv] = 8 THEN 'طاولات' WHEN [CodeInv] = 9 THEN 'سفري' ELSE 'توصيل' END AS SCodeInv"
        ElseIf DatabaseType = 1 Then
            STable = STable & ", IIf([CodeInv] = 8, 'طاولات', IIf ([CodeInv] = 9, 'سفري', 'توصيل')) AS SCodeInv"
        End If
        STable = STable & ", [CodeInv]"
        If DatabaseType = 2 Then STable = Replace_MySql(STable)

        ' This expression must match the SCodeInv expression in STable exactly, or the SELECT
        ' would contain a non-grouped column.
        If DatabaseType = 0 Or DatabaseType = 2 Then
            SGroupBy = " Group By [G_NumCode], [SGroup], [G_Code], [G_Name], [Type]" & _
                ", CASE WHEN [CodeInv] = 8 THEN 'طاولات' WHEN [CodeInv] = 9 THEN 'سفري' ELSE 'توصيل' END, [CodeInv]"
        ElseIf DatabaseType = 1 Then
            SGroupBy = " Group By [G_NumCode], [SGroup], [G_Code], [G_Name], [Type]" & _
                ", IIf([CodeInv] = 8, 'طاولات', IIf([CodeInv] = 9, 'سفري', 'توصيل')), [CodeInv]"
        End If
        If DatabaseType = 2 Then SGroupBy = Replace_MySql(SGroupBy)

        ' Err is cleared right before the query so that the check after ExecuteReader reports only
        ' this query's failure.
        Err.Clear()
        If DatabaseType = 0 Then
            ' The item query adds TypeE = '' to SWhere. It is ordered by CodeInv first, which
            ' keeps each invoice kind in a contiguous block that PrintPageHandler1 relies on when
            ' it prints group headings and group totals.
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & _
                " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [SGroup], [G_Name], [Type]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            ' On failure the message is shown and execution continues, because of On Error Resume
            ' Next.
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()

            ' S_Enabled runs only after DG is bound, so the enabled state follows the new row
            ' count.
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & _
                " And TypeE = ''" & SGroupBy & " Order By [CodeInv], [SGroup], [G_Name], [Type]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()

            S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & _
                " And TypeE = ''" & SGroupBy & " Order By CodeInv, SGroup, G_Name, Type", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()

            S_Enabled()
        End If

        ' Headers are set by index and depend on the column order that STable fixes.
        DG.Columns(1).HeaderText = "المجموعة"
        DG.Columns(2).HeaderText = "رمز المادة"
        DG.Columns(3).HeaderText = "إسم المادة"
        DG.Columns(4).HeaderText = "الوحدة"
        DG.Columns(5).HeaderText = "الكمية"
        DG.Columns(6).HeaderText = "القيمة الإجمالية"
        DG.Columns(7).HeaderText = "نوع الفاتورة"
        DG.Columns(8).HeaderText = "CodeInv"

        DG.Columns(1).Width = 150
        DG.Columns(4).Width = 60
        DG.Columns(5).Width = 70
        DG.Columns(6).Width = 120
        DG.Columns(7).Width = 70

        ' CodeInv, G_NumCode and G_Code stay in DT for printing and grouping but are hidden in DG.
        DG.Columns(8).Visible = False
        DG.Columns(0).Visible = False
        DG.Columns(2).Visible = False

        ' Sorting is turned off on every column because a user sort would break the CodeInv
        ' grouping that PrintPageHandler1 reads row by row.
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

        '*****************************************************************
        Cash = 0
        Credit = 0
        Debit = 0

        Discount = 0
        VAT = 0
        Other = 0

        Total = 0

        ' The seven figures were reset to zero just above. With no rows they stay zero and the
        ' label texts are not rewritten, so the visibility pass below hides every label.
        If DG.RowCount > 0 Then
            Dim SSQL As String
            ' The totals come from Stock_F with the same SWhere, without the TypeE test used for
            ' the item rows. Each payment kind is worked out from its stored columns, as described
            ' in Reading_Record.
            SSQL = "Select Sum(SolNet) AS STotal, Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT" & _
                ", Sum(SolOther) AS SSolOther" & _
                ", Sum(SolD) AS SCash" & _
                ", Sum(SolPay - SolD) As SCredit" & _
                ", Sum(SolNet - SolPay) As SDebit" & _
                " From Stock_F" & SWhere

            ' The command object created for the item query is reused with new text, so the item
            ' query's reader must already be closed, as it is before S_Enabled.
            If DatabaseType = 0 Then
                GSQLCmd.CommandText = SSQL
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
                AccessCmd.CommandText = SSQL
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
                MySQLCmd.CommandText = SSQL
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

            ' The WHERE clause keeps any row that has a checked kind, so mixed rows still carry
            ' amounts of unchecked kinds. Those kinds are subtracted from Total here and zeroed.
            ' For example, with Total 100, Cash 60, Credit 30 and Debit 10, unchecking only box 6
            ' gives Total 40 and Cash 0.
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

            ' The text is rebuilt only when DG has rows. P06 reads these texts for its footer and
            ' is enabled only in that case.
            TCash.Text = "نقداً : " & Cash
            TCredit.Text = "بطاقة إئتمان : " & Credit
            TDebit.Text = "على الحساب : " & Debit

            TDiscount.Text = "الحسميات : " & Discount
            TVAT.Text = "الضرائب : " & VAT
            TOther.Text = "الإضافي : " & Other

            TTotal.Text = "الإجمالي : " & Total
        End If

        ' Count holds how many of the seven figures are non-zero. Negative values count too,
        ' because the test is only against zero.
        Dim Count As Byte = 0

        If Cash = 0 Then
            TCash.Visible = False
        Else
            TCash.Visible = True
            Count = Count + 1
        End If

        If Credit = 0 Then
            TCredit.Visible = False
        Else
            TCredit.Visible = True
            Count = Count + 1
        End If

        If Debit = 0 Then
            TDebit.Visible = False
        Else
            TDebit.Visible = True
            Count = Count + 1
        End If

        If Discount = 0 Then
            TDiscount.Visible = False
        Else
            TDiscount.Visible = True
            Count = Count + 1
        End If

        If VAT = 0 Then
            TVAT.Visible = False
        Else
            TVAT.Visible = True
            Count = Count + 1
        End If
        If Other = 0 Then
            TOther.Visible = False
        Else
            TOther.Visible = True
            Count = Count + 1
        End If
        If Total = 0 Then
            TTotal.Visible = False
        Else
            TTotal.Visible = True
            Count = Count + 1
        End If

        ' The visible labels share SubTotal's width equally. For example, three non-zero figures
        ' on a 600-wide SubTotal give 200 each. When Count is zero the widths are left as they
        ' were, which avoids a division by zero.
        If Count <> 0 Then
            TCash.Width = SubTotal.Width / Count
            TCredit.Width = SubTotal.Width / Count
            TDebit.Width = SubTotal.Width / Count

            TVAT.Width = SubTotal.Width / Count
            TDiscount.Width = SubTotal.Width / Count
            TOther.Width = SubTotal.Width / Count
            TTotal.Width = SubTotal.Width / Count
        End If
        '*****************************************************************

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on every cell format and sets the same two colours each time, so rows alternate cyan
    ''' and white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reruns the query with the current filters.
    ''' </summary>
    Private Sub FrmIAA31_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
            '------------------------------
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP is held false while the controls are filled so that each CheckedChanged does not run
    ''' its own query. It is set true just before the one Flex_Ref that loads the form.
    ''' </summary>
    Private Sub FrmIAA31_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        ' Get_Dates receives FDate.Value and SDate.Value with the Stock_F table name. Afterwards
        ' both range ends are set from SDate, so range mode starts on a single day.
        Call Get_Dates(FDate.Value, SDate.Value, "Stock_F")

        FDate.Value = SDate.Value
        TDate.Value = SDate.Value

        ' All invoice-kind and payment-kind boxes start checked, which adds no payment clause and
        ' keeps codes 8, 9 and 10.
        CheckBox1.Checked = True
        CheckBox2.Checked = True
        CheckBox3.Checked = True

        CheckBox6.Checked = True
        CheckBox7.Checked = True
        CheckBox8.Checked = True

        ' The list is filled from the Users table, and then an empty item is added. Choosing it
        ' removes the user filter.
        Call Read_Text(UserName, "Users", "UserName")
        UserName.Items.Add("")

        Is_SP = True
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Empties the shared table when the form closes.
    ''' </summary>
    Private Sub FrmIAA31_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Header and Footer are assigned before Print_DataGridView is called. The header shows the
    ''' range or the single date according to ELVIZA22, and the footer joins all seven total label
    ''' texts, including hidden ones.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        If ELVIZA22 Then
            Header = "تقرير المبيعات اليومي (تفصيلي) - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Else
            Header = "تقرير المبيعات اليومي (تفصيلي) - " & SDate.Value
        End If
        Footer = TCash.Text & "    " & TCredit.Text & "    " & TDebit.Text & _
            "    " & TDiscount.Text & "    " & TVAT.Text & "    " & TOther.Text & "    " & TTotal.Text

        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' ExpExcelA gets DG before it opens as a modal dialog owned by this form.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' PrintDocument.Print raises PrintPage synchronously, so the handler can be removed right
    ''' after Print. Each click prints once through PrintPageHandler1 to the printer named in
    ''' Users_Text01.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim PD As New Printing.PrintDocument
        PD.PrinterSettings.PrinterName = Users_Text01

        AddHandler PD.PrintPage, AddressOf PrintPageHandler1
        PD.Print()
        RemoveHandler PD.PrintPage, AddressOf PrintPageHandler1
    End Sub

    ''' <summary>
    ''' Same sequence as P10, but uses PrintPageHandler2, which prints only the grand total and the
    ''' latest invoice line.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        Dim PD As New Printing.PrintDocument
        PD.PrinterSettings.PrinterName = Users_Text01

        AddHandler PD.PrintPage, AddressOf PrintPageHandler2
        PD.Print()
        RemoveHandler PD.PrintPage, AddressOf PrintPageHandler2
    End Sub

    ''' <summary>
    ''' Handles both TPay and UserName. A selection change refreshes only when Is_SP is set, so Load
    ''' can fill UserName without starting queries.
    ''' </summary>
    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged, UserName.SelectedIndexChanged
        If Is_SP Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' One handler for all eight filter boxes. Each change runs a full refresh once Is_SP is set.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, _
        CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged
        If Is_SP Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Typing into TPay or a date does not refresh by itself. Enter runs Flex_Ref for these five
    ''' controls whatever the state of Is_SP.
    ''' </summary>
    Private Sub TPay_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TPay.KeyDown, FDate.KeyDown, SDate.KeyDown, TDate.KeyDown, UserName.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Draws the detailed receipt on one page, 265 points wide from x = 5. It prints the headers,
    ''' then the date or range, then each DG row grouped by invoice kind with that kind's discount,
    ''' VAT, extra and total lines, and finally the payment split and grand total. Its content comes
    ''' from the last Flex_Ref, while the TPay and date texts are read live.
    ''' </summary>
    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        '-----------------------------------------------
        On Error Resume Next
        Dim Font7Bt As New Font("Tahoma", 8)
        Dim Font7B As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Font14B As New Font("Tahoma", 14, FontStyle.Bold)
        '-----------------------------------------------
        Dim iY As Integer
        '-----------------------------------------------
        Dim StringFormat1 As New StringFormat()
        StringFormat1.Alignment = StringAlignment.Center
        StringFormat1.LineAlignment = StringAlignment.Center
        StringFormat1.Trimming = StringTrimming.EllipsisCharacter
        StringFormat1.FormatFlags = StringFormatFlags.DirectionRightToLeft
        '-----------------------------------------------
        If IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            ' The logo is drawn at the top and released right away, so the file is not kept open.
            ' The text then starts at 110 instead of 10.
            Dim Logo As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
            e.Graphics.DrawImage(Logo, 70, 5, 135, 100)
            Logo.Dispose()
            iY = 110
        Else
            iY = 10
        End If
        '-----------------------------------------------
        StringFormat1.Alignment = StringAlignment.Center
        ' The large first header line is printed only when no logo was drawn, which the iY = 10
        ' test detects.
        If Users_ACC_T_Users_Header(0) <> "" And iY = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Font14B, Brushes.Black, New RectangleF(5, iY, 265, 20), StringFormat1)
            iY = iY + 20
        End If
        ' Each non-empty header line from 1 to 4 takes 15 points, and empty lines take no space.
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font7Bt, Brushes.Black, New RectangleF(5, iY, 265, 15), StringFormat1)
            iY = iY + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font7Bt, Brushes.Black, New RectangleF(5, iY, 265, 15), StringFormat1)
            iY = iY + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font7Bt, Brushes.Black, New RectangleF(5, iY, 265, 15), StringFormat1)
            iY = iY + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font7Bt, Brushes.Black, New RectangleF(5, iY, 265, 15), StringFormat1)
            iY = iY + 15
        End If
        '-----------------------------------------------
        StringFormat1.Alignment = StringAlignment.Center

        iY = iY + 10
        ' The date line follows the same ELVIZA22 choice that Reading_Record used.
        If ELVIZA22 Then
            e.Graphics.DrawString("من " & FDate.Value & " لغاية " & TDate.Value, Font7B, Brushes.Black, New RectangleF(5, iY, 265, 20), StringFormat1)
        Else
            e.Graphics.DrawString(SDate.Value, Font7B, Brushes.Black, New RectangleF(5, iY, 265, 20), StringFormat1)
        End If

        ' The title box sits right below the date line, and TPay's text goes in a 50-point box
        ' under it. Rows start 60 points below the date line.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iY + 20, 265, 20))
        e.Graphics.DrawString("تقرير المبيعات اليومي - تفصيلي", Font7B, Brushes.Black, New RectangleF(5, iY + 20, 265, 20), StringFormat1)

        StringFormat1.Alignment = StringAlignment.Far
        e.Graphics.DrawString(TPay.Text, Font7B, Brushes.Black, New RectangleF(5, iY + 40, 50, 20), StringFormat1)
        '-----------------------------------------------
        iY = iY + 60

        ' SCodeInv starts empty, so the first row always prints a heading. ICodeInv holds the code
        ' of the current group for its total query.
        Dim SCodeInv As String = ""
        Dim ICodeInv As Integer = 0
        Dim Is_Total As Boolean = False

        ' The loop walks DG in display order. Because sorting is disabled and the query orders by
        ' CodeInv, each kind appears as one block.
        For i As Integer = 0 To DG.RowCount - 1
            ' A heading is drawn each time the label in column 7 differs from the previous row's
            ' label.
            If SCodeInv <> DG.Item(7, i).Value Then
                SCodeInv = DG.Item(7, i).Value
                ICodeInv = Val(DG.Item(8, i).Value)

                StringFormat1.Alignment = StringAlignment.Near
                e.Graphics.DrawString(DG.Item(7, i).Value, Font7B, Brushes.Black, New RectangleF(5, iY, 265, 20), StringFormat1)
                iY = iY + 20
            End If

            ' Each item line uses three boxes: the name from column 3 at x 115, the quantity from
            ' column 5 at x 75, and the value from column 6 at x 5.
            StringFormat1.Alignment = StringAlignment.Near
            e.Graphics.DrawString(DG.Item(3, i).Value, Font7Bt, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)

            e.Graphics.DrawString(DG.Item(5, i).Value, Font7B, Brushes.Black, New RectangleF(75, iY, 40, 20), StringFormat1)
            e.Graphics.DrawString(DG.Item(6, i).Value, Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)

            ' A row closes its group when it is the last row or when the next row's label differs.
            ' For rows labelled A, A, B: the second A row prints A's totals, and the B row prints
            ' B's totals.
            If i + 1 = DG.RowCount Then
                Is_Total = True
            Else
                If SCodeInv <> DG.Item(7, i + 1).Value Then
                    Is_Total = True
                Else
                    Is_Total = False
                End If
            End If

            If Is_Total Then
                ' The group totals query Stock_F with the saved SWhere narrowed to the group's
                ' CodeInv. These are plain sums of the matching rows, without the payment-kind
                ' subtraction that Flex_Ref applies to Total.
                Dim AnalogSQL As String = "Select Sum(SolNet) AS STotal" & _
                    ", Sum(SolH) AS SSolH" & _
                    ", Sum(MVAT) AS SMVAT" & _
                    ", Sum(SolOther) AS SSolOther" & _
                    " From Stock_F" & SWhere & _
                    " And CodeInv = " & ICodeInv

                If DatabaseType = 0 Then
                    GSQLCmd.CommandText = AnalogSQL
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()

                    ' Each line is drawn only when its rounded sum is non-zero, and iY moves down
                    ' 20 before drawing. The discount is printed with a trailing minus sign.
                    If Math.Round(GDR("SSolH"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("حسم", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(GDR("SSolH"), Users_Digits) & "-", Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    If Math.Round(GDR("SMVAT"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("ضريبة", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(GDR("SMVAT"), Users_Digits), Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    If Math.Round(GDR("SSolOther"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("إضافي", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(GDR("SSolOther"), Users_Digits), Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    If Math.Round(GDR("STotal"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("المجموع", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(GDR("STotal"), Users_Digits), Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    GDR.Close()
                ElseIf DatabaseType = 1 Then
                    AccessCmd.CommandText = AnalogSQL
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()

                    If Math.Round(AccessDR("SSolH"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("حسم", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(AccessDR("SSolH"), Users_Digits) & "-", Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    If Math.Round(AccessDR("SMVAT"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("ضريبة", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(AccessDR("SMVAT"), Users_Digits), Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    If Math.Round(AccessDR("SSolOther"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("إضافي", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(AccessDR("SSolOther"), Users_Digits), Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    If Math.Round(AccessDR("STotal"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("المجموع", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(AccessDR("STotal"), Users_Digits), Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    AccessDR.Close()
                ElseIf DatabaseType = 2 Then
                    MySQLCmd.CommandText = AnalogSQL
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()

                    If Math.Round(MyDR("SSolH"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("حسم", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(MyDR("SSolH"), Users_Digits) & "-", Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    If Math.Round(MyDR("SMVAT"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("ضريبة", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(MyDR("SMVAT"), Users_Digits), Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    If Math.Round(MyDR("SSolOther"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("إضافي", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(MyDR("SSolOther"), Users_Digits), Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    If Math.Round(MyDR("STotal"), Users_Digits) <> 0 Then
                        iY = iY + 20
                        e.Graphics.DrawString("المجموع", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
                        e.Graphics.DrawString(Math.Round(MyDR("STotal"), Users_Digits), Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
                    End If
                    MyDR.Close()
                End If
            End If
            ' Every DG row advances iY by 20 points after its item line and any total lines.
            iY = iY + 20
        Next

        ' The thin separator and the cash, card and account lines use the adjusted fields from
        ' Flex_Ref. A kind whose box was unchecked is zero there and is not printed.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iY, 265, 1))

        If Cash <> 0 Then
            e.Graphics.DrawString("نقداً", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
            e.Graphics.DrawString(Cash, Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
            iY = iY + 20
        End If

        If Credit <> 0 Then
            e.Graphics.DrawString("بطاقة إئتمان", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
            e.Graphics.DrawString(Credit, Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
            iY = iY + 20
        End If

        If Debit <> 0 Then
            e.Graphics.DrawString("على الحساب", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
            e.Graphics.DrawString(Debit, Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
            iY = iY + 20
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iY, 265, 1))

        ' The grand total is the Total field after the payment-kind subtraction.
        If Total <> 0 Then
            e.Graphics.DrawString("المجموع العام", Font7B, Brushes.Black, New RectangleF(115, iY, 155, 20), StringFormat1)
            e.Graphics.DrawString(Total, Font7B, Brushes.Black, New RectangleF(5, iY, 70, 20), StringFormat1)
            iY = iY + 20
        End If

        ' The page is finished by a bottom rule, and the fonts and format are released. Everything
        ' fits one page only if the rows do, since HasMorePages is always False.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iY, 265, 1))
        Font7Bt.Dispose()
        Font7B.Dispose()
        Font14B.Dispose()
        StringFormat1.Dispose()
        '***********************************************************
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws the summary receipt: the header lines without a logo, the date or range, a title box,
    ''' TPay or the chosen user, Total in large digits, the latest invoice's time and net value for
    ''' the report's last day, and a line with the print time and current user.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        '-----------------------------------------------
        On Error Resume Next
        Dim Font7Bt As New Font("Tahoma", 8)
        Dim Font7B As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Font18B As New Font("Tahoma", 18, FontStyle.Bold)
        '-----------------------------------------------
        Dim iY As Integer
        '-----------------------------------------------
        Dim StringFormat1 As New StringFormat()
        StringFormat1.Alignment = StringAlignment.Center
        StringFormat1.LineAlignment = StringAlignment.Center
        StringFormat1.Trimming = StringTrimming.EllipsisCharacter
        StringFormat1.FormatFlags = StringFormatFlags.DirectionRightToLeft
        '-----------------------------------------------
        StringFormat1.Alignment = StringAlignment.Center
        ' With no logo, iY is always 10 here, so the large first header line is printed whenever
        ' it is non-empty.
        iY = 10

        If Users_ACC_T_Users_Header(0) <> "" And iY = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Font18B, Brushes.Black, New RectangleF(5, iY, 265, 20), StringFormat1)
            iY = iY + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font7Bt, Brushes.Black, New RectangleF(5, iY, 265, 15), StringFormat1)
            iY = iY + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font7Bt, Brushes.Black, New RectangleF(5, iY, 265, 15), StringFormat1)
            iY = iY + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font7Bt, Brushes.Black, New RectangleF(5, iY, 265, 15), StringFormat1)
            iY = iY + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font7Bt, Brushes.Black, New RectangleF(5, iY, 265, 15), StringFormat1)
            iY = iY + 15
        End If
        '-----------------------------------------------
        StringFormat1.Alignment = StringAlignment.Center

        iY = iY + 10
        If ELVIZA22 Then
            e.Graphics.DrawString("من " & FDate.Value & " لغاية " & TDate.Value, Font7B, Brushes.Black, New RectangleF(5, iY, 265, 20), StringFormat1)
        Else
            e.Graphics.DrawString(SDate.Value, Font7B, Brushes.Black, New RectangleF(5, iY, 265, 20), StringFormat1)
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iY + 20, 265, 20))
        e.Graphics.DrawString("المجموع العام", Font7B, Brushes.Black, New RectangleF(5, iY + 20, 265, 20), StringFormat1)

        StringFormat1.Alignment = StringAlignment.Far

        ' The chosen user takes the place of TPay's text when a user filter is active.
        If UserName.Text = "" Then
            e.Graphics.DrawString(TPay.Text, Font7B, Brushes.Black, New RectangleF(5, iY + 40, 50, 20), StringFormat1)
        Else
            e.Graphics.DrawString(UserName.Text, Font7B, Brushes.Black, New RectangleF(5, iY + 40, 50, 20), StringFormat1)
        End If

        StringFormat1.Alignment = StringAlignment.Center
        ' Total is formatted with Users_Digits decimals and grouped digits.
        e.Graphics.DrawString(FormatNumber(Total, Users_Digits, TriState.UseDefault, TriState.UseDefault, TriState.True), Font18B, Brushes.Black, New RectangleF(5, iY + 60, 265, 30), StringFormat1)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iY + 110, 265, 1))
        '-----------------------------------------------
        If DatabaseType = 0 Then
            GDR = Nothing
            GSQLCmd.CommandType = CommandType.Text
            ' The last-invoice line uses TDate's day in range mode and SDate's day otherwise, and
            ' ignores the other filters. NumOrder descending puts the latest order first for Read.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F] Where [Date] = '" & Format(IIf(ELVIZA22, TDate.Value, SDate.Value), R_Date) & "' Order By [NumOrder] Desc"
            GDR = GSQLCmd.ExecuteReader
            ' Read moves to the first row, which is the highest NumOrder. HasRows guards the
            ' drawing on days without invoices.
            GDR.Read()
            If GDR.HasRows Then
                e.Graphics.DrawString("آخر فاتورة : " & GDR("PayTime") & " - القيمة " & GDR("SolNet"), Font7B, Brushes.Black, New RectangleF(5, iY + 110, 265, 20), StringFormat1)
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessDR = Nothing
            AccessCmd.CommandType = CommandType.Text
            AccessCmd.CommandText = "SELECT * FROM [Stock_F] Where [Date] = #" & Format(IIf(ELVIZA22, TDate.Value, SDate.Value), R_Date) & "# Order By [NumOrder] Desc"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                e.Graphics.DrawString("آخر فاتورة : " & AccessDR("PayTime") & " - القيمة " & AccessDR("SolNet"), Font7B, Brushes.Black, New RectangleF(5, iY + 110, 265, 20), StringFormat1)
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MyDR = Nothing
            MySQLCmd.CommandType = CommandType.Text
            MySQLCmd.CommandText = "SELECT * FROM Stock_F Where Date = '" & Format(IIf(ELVIZA22, TDate.Value, SDate.Value), R_Date) & "' Order By NumOrder Desc"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                e.Graphics.DrawString("آخر فاتورة : " & MyDR("PayTime") & " - القيمة " & MyDR("SolNet"), Font7B, Brushes.Black, New RectangleF(5, iY + 110, 265, 20), StringFormat1)
            End If
            MyDR.Close()
        End If
        '-----------------------------------------------
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iY + 130, 265, 1))
        ' The closing line holds the print date and time with Users_UserName, followed by a row of
        ' stars.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, Font7B, Brushes.Black, New RectangleF(5, iY + 130, 265, 20), StringFormat1)
        e.Graphics.DrawString("******", Font7B, Brushes.Black, New RectangleF(5, iY + 150, 265, 20), StringFormat1)
        ' Fonts and the string format are created anew for each page and released here.
        Font7Bt.Dispose()
        Font7B.Dispose()
        Font18B.Dispose()
        StringFormat1.Dispose()
        '***********************************************************
        e.HasMorePages = False
    End Sub
End Class
