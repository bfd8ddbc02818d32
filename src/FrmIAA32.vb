''' <summary>
''' Shows sales for the invoice types labelled tables, takeaway and delivery (CodeInv 8, 9, 10 and
''' above), summed by item group, with payment-kind totals, and prints the result as a grouped
''' receipt or as a one-figure total slip. The filter controls feed Reading_Record, which writes the
''' WHERE clause into SWhere. Flex_Ref runs the grouped query into DT, binds it to DG and computes
''' Cash, Credit, Debit, Discount, VAT, Other and Total for the labels. The two print handlers reuse
''' SWhere, the grid rows and those fields, so a printout reflects the last refresh rather than the
''' current state of the controls. Every query is written in three dialects picked by DatabaseType
''' 0, 1 or 2 and runs on shared global commands and readers. Is_SP suppresses refreshes while Load
''' sets up the controls.
''' </summary>
Public Class FrmIAA32
    ''' <summary>
    ''' WHERE clause from the last Reading_Record call, starting with " Where". Flex_Ref's two
    ''' queries and PrintPageHandler1's per-type sums all append to it.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' The only table bound to DG. It is cleared and refilled on each refresh and never replaced.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Select list and GROUP BY built by Flex_Ref. The column order (group, quantity, value, type
    ''' label, code) is fixed because the grid headers and PrintPageHandler1 address the columns by
    ''' index 0 to 4.
    ''' </summary>
    Private STable As String, SGroupBy As String
    ''' <summary>
    ''' Cash through Total are set by Flex_Ref after unchecked payment kinds are taken out. They
    ''' drive the summary labels and both print handlers.
    ''' </summary>
    Dim Cash As Double
    Dim Credit As Double
    Dim Debit As Double
    Dim Discount As Double
    Dim VAT As Double
    Dim Other As Double
    Dim Total As Double
    ''' <summary>
    ''' Writes the WHERE clause into SS by reference. The date condition must come first because
    ''' every later condition begins with " And". SQL Server (0) quotes dates, Access (1) wraps them
    ''' in #, and MySQL (2) quotes them and then passes the finished clause through Replace_MySql.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        ' SAMER22 picks an inclusive Between range from FDate to TDate, or a single day from
        ' SDate. S_Enabled shows the pickers that match.
        If SAMER22 = True Then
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

        ' Unchecking CheckBox1, 2 or 3 drops codes 8, 9 or 10. Together with "[CodeInv] >= 8"
        ' below, codes above 10 stay in whatever CheckBox3 is set to.
        If CheckBox1.Checked = False Then
            SS = SS & " And [CodeInv] <> 8"
        End If
        If CheckBox2.Checked = False Then
            SS = SS & " And [CodeInv] <> 9"
        End If
        If CheckBox3.Checked = False Then
            SS = SS & " And [CodeInv] <> 10"
        End If

        ' CheckBox6 is cash (SolD), CheckBox7 is card (SolPay - SolD) and CheckBox8 is on account
        ' (SolNet - SolPay), the same split as the totals query. With one or two boxes checked, an
        ' invoice is kept if any checked kind is nonzero. All checked or none checked adds
        ' nothing. Example: only CheckBox6 checked gives "SolD <> 0", so an invoice paid wholly on
        ' account drops out.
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

        ' SQL Server compares Send as the text 'True' or 'False'; the other engines use boolean
        ' literals. If both boxes are checked, both conditions are added.
        If CheckBox4.Checked = True And DatabaseType = 0 Then
            SS = SS & " And [Send] = 'True'"
        End If
        If CheckBox4.Checked = True And DatabaseType <> 0 Then
            SS = SS & " And [Send] = True"
        End If
        If CheckBox5.Checked = True And DatabaseType = 0 Then
            SS = SS & " And [Send] = 'False'"
        End If
        If CheckBox5.Checked = True And DatabaseType <> 0 Then
            SS = SS & " And [Send] = False"
        End If

        ' Quotes in TPay are doubled. An empty TPay gives '%%', which matches any non-null value.
        SS = SS & " And [TPay] Like '%" & Replace(TPay.Text, "'", "''") & "%' And [CodeInv] >= 8"

        ' An empty UserName, which is the blank item added in Load, leaves users unfiltered.
        If UserName.Text <> "" Then SS = SS & " And [UserName] = '" & Replace(UserName.Text, "'", "''") & "'"
        ' "Number = 0" is added only while Is_SP is False. Load sets Is_SP to True before its
        ' Flex_Ref call, so the first grid does not carry it.
        If Is_SP = False Then SS = SS & " And [Number] = 0"
        ' Replace_MySql runs only after the whole clause is built, so it sees every condition.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Enables the print and export buttons only when the grid has rows and Users_CheckL(162)
    ''' allows it. It also swaps the single-day picker for the range pickers to match SAMER22.
    ''' Flex_Ref calls it right after each bind.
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

        FDate.Visible = SAMER22
        TDate.Visible = SAMER22
        Label3.Visible = SAMER22
        Label4.Visible = SAMER22

        SDate.Visible = Not SAMER22
        Label0.Visible = Not SAMER22
    End Sub
    ''' <summary>
    ''' Main refresh. It builds the WHERE clause, detaches and empties the grid, builds and runs the
    ''' grouped query, sets the headers, then computes and lays out the totals. Under On Error
    ''' Resume Next a failing statement is skipped, so a failed query leaves the grid empty and the
    ''' totals at zero, and the cursor is still reset at the end.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)

        'Binding
        DG.DataBindings.Clear()
        ' The grid is detached before DT is cleared. DT.Load appends to any rows DT already holds,
        ' so the Clear is what stops rows from piling up across refreshes.
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' Quantity counts outgoing lines only. Rows whose NoInv is 'أول المدة' or whose QtyIn
            ' is nonzero add 0. Access gets IIf in place of CASE, with the same meaning.
            STable = "[SGroup], " & _
                     "Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN [QtyOut] ELSE 0 END), " & Users_Digits & ") AS SQtyOut"
        ElseIf DatabaseType = 1 Then
            STable = "[SGroup], " & _
                     "Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, [QtyOut], 0)), " & Users_Digits & ") AS SQtyOut"
        End If

        If DatabaseType = 0 Or DatabaseType = 2 Then
            ' Users_Check(33) decides whether GG_Total is multiplied or divided by SolM. Example:
            ' GG_Total 100 and SolM 4 give 400 or 25.
            If Users_Check(33) = True Then
                STable = STable & ", " & _
                         "Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total * [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
            Else
                STable = STable & ", " & _
                         "Round(Sum(CASE WHEN [NoInv] <> 'أول المدة' And [QtyIn] = 0 THEN GG_Total / [SolM] ELSE 0 END), " & Users_Digits & ") AS SumOut"
            End If
        ElseIf DatabaseType = 1 Then
            If Users_Check(33) = True Then
                STable = STable & ", " & _
                         "Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total * [SolM], 0)), " & Users_Digits & ") AS SumOut"
            Else
                STable = STable & ", " & _
                         "Round(Sum(IIf([NoInv] <> 'أول المدة' And [QtyIn] = 0, GG_Total / [SolM], 0)), " & Users_Digits & ") AS SumOut"
            End If
        End If
        ' The type label is 'طاولات' for code 8 and 'سفري' for code 9. Every other code gets
        ' 'توصيل', so codes 10, 11 and up share one label.
        If DatabaseType = 0 Or DatabaseType = 2 Then
            STable = STable & ", " & _
                     "CASE WHEN [CodeInv] = 8 THEN 'طاولات' WHEN [CodeInv] = 9 THEN 'سفري' ELSE 'توصيل' END AS SCodeInv"
        ElseIf DatabaseType = 1 Then
            STable = STable & ", " & _
                     "IIf([CodeInv] = 8, 'طاولات', IIf ([CodeInv] = 9, 'سفري', 'توصيل')) AS SCodeInv"
        End If
        ' The raw code is kept as column 4. The grid hides it, but PrintPageHandler1 reads it to
        ' run the per-type sums.
        STable = STable & ", " & _
                 "[CodeInv]"

        If DatabaseType = 2 Then STable = Replace_MySql(STable)

        ' The label expression is repeated because SQL Server and Access do not accept the select
        ' alias in GROUP BY. Grouping by CodeInv as well keeps different codes with the same label
        ' on separate rows.
        If DatabaseType = 0 Or DatabaseType = 2 Then
            SGroupBy = " Group By [SGroup], CASE WHEN [CodeInv] = 8 THEN 'طاولات' WHEN [CodeInv] = 9 THEN 'سفري' ELSE 'توصيل' END, [CodeInv]"
        ElseIf DatabaseType = 1 Then
            SGroupBy = " Group By [SGroup], IIf([CodeInv] = 8, 'طاولات', IIf([CodeInv] = 9, 'سفري', 'توصيل')), [CodeInv]"
        End If

        If DatabaseType = 2 Then SGroupBy = Replace_MySql(SGroupBy)

        Dim I As String
        If DatabaseType = 0 Then
            ' "TypeE = ''" is joined to SWhere, which already holds the Where. Ordering by CodeInv
            ' and then SGroup keeps each invoice type in one run of rows. PrintPageHandler1
            ' depends on that, since it starts a new group whenever the label changes.
            GSQLCmd = New SqlClient.SqlCommand("SELECT " & STable & _
                                             " FROM Stock_F_G" & SWhere & _
                                             " And TypeE = ''" & SGroupBy & _
                                             " Order By [CodeInv], [SGroup]", GSQLConnection)
            ' The reader is closed before the same global command runs the totals query. SqlClient
            ' allows only one open reader per connection unless MARS is on.
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT " & STable & _
                                             " FROM Stock_F_G" & SWhere & _
                                             " And TypeE = ''" & SGroupBy & _
                                             " Order By [CodeInv], [SGroup]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & STable & _
                                             " FROM Stock_F_G" & SWhere & _
                                             " And TypeE = ''" & SGroupBy & _
                                             " Order By CodeInv, SGroup", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            Call S_Enabled()
        End If

        ' The header indexes follow the STable column order. Column 4 is hidden but still bound.
        DG.Columns(0).HeaderText = "المجموعة"
        DG.Columns(1).HeaderText = "الكمية"
        DG.Columns(2).HeaderText = "القيمة الإجمالية"
        DG.Columns(3).HeaderText = "نوع الفاتورة"
        DG.Columns(4).HeaderText = "CodeInv"
        DG.Columns(4).Visible = False
        DG.Columns(1).Width = 70
        DG.Columns(2).Width = 120
        DG.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
        DG.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' The totals are reset on every refresh. When the grid is empty they stay at zero, and the
        ' block below hides every label.
        Cash = 0
        Credit = 0
        Debit = 0
        Discount = 0
        VAT = 0
        Other = 0
        Total = 0

        If DG.RowCount > 0 Then
            ' The totals come from the invoice table Stock_F with the same SWhere but without the
            ' TypeE condition. Each invoice splits into cash SolD, card SolPay - SolD and
            ' on-account SolNet - SolPay, and the three add up to SolNet. Example: SolNet 100,
            ' SolPay 70, SolD 50 gives 50 cash, 20 card and 30 on account.
            I = "Select Sum(SolNet) AS STotal, Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther, Sum(SolD) AS SCash, Sum(SolPay - SolD) As SCredit, Sum(SolNet - SolPay) As SDebit From Stock_F" & SWhere

            If DatabaseType = 0 Then
                GSQLCmd.CommandText = I
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()

                ' If a sum comes back NULL, converting it raises an error. On Error Resume Next
                ' skips that assignment, and the value stays 0.
                Cash = Math.Round(GDR("SCash"), Users_Digits)
                Credit = Math.Round(GDR("SCredit"), Users_Digits)
                Debit = Math.Round(GDR("SDebit"), Users_Digits)
                Discount = Math.Round(GDR("SSolH"), Users_Digits)
                VAT = Math.Round(GDR("SMVAT"), Users_Digits)
                Other = Math.Round(GDR("SSolOther"), Users_Digits)
                Total = Math.Round(GDR("STotal"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd.CommandText = I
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
                MySQLCmd.CommandText = I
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

            ' Matches the row filter in Reading_Record: each unchecked payment kind is taken out
            ' of Total and shown as zero. Example: CheckBox6 unchecked, Total 500 and Cash 200
            ' give Total 300 and Cash 0.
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

            ' The amounts are joined to the Arabic captions using default number formatting.
            TCash.Text = "نقداً : " & Cash
            TCredit.Text = "بطاقة إئتمان : " & Credit
            TDebit.Text = "على الحساب : " & Debit
            TDiscount.Text = "الحسميات : " & Discount
            TVAT.Text = "الضرائب : " & VAT
            TOther.Text = "الإضافي : " & Other
            TTotal.Text = "الإجمالي : " & Total
        End If

        ' RF counts the nonzero amounts. Each zero amount's label is hidden.
        Dim RF As Byte = 0
        If Cash = 0 Then
            TCash.Visible = False
        Else
            TCash.Visible = True
            RF = RF + 1
        End If

        If Credit = 0 Then
            TCredit.Visible = False
        Else
            TCredit.Visible = True
            RF = RF + 1
        End If

        If Debit = 0 Then
            TDebit.Visible = False
        Else
            TDebit.Visible = True
            RF = RF + 1
        End If

        If Discount = 0 Then
            TDiscount.Visible = False
        Else
            TDiscount.Visible = True
            RF = RF + 1
        End If

        If VAT = 0 Then
            TVAT.Visible = False
        Else
            TVAT.Visible = True
            RF = RF + 1
        End If

        If Other = 0 Then
            TOther.Visible = False
        Else
            TOther.Visible = True
            RF = RF + 1
        End If

        If Total = 0 Then
            TTotal.Visible = False
        Else
            TTotal.Visible = True
            RF = RF + 1
        End If

        ' The visible labels share SubTotal's width evenly. Example: a width of 700 and RF 3 give
        ' 233.33, which is rounded to 233 when stored in Width. Hidden labels also get the width,
        ' with no visible effect. RF 0 skips the step, which also avoids dividing by zero.
        If RF <> 0 Then
            TCash.Width = SubTotal.Width / RF
            TCredit.Width = SubTotal.Width / RF
            TDebit.Width = SubTotal.Width / RF
            TVAT.Width = SubTotal.Width / RF
            TDiscount.Width = SubTotal.Width / RF
            TOther.Width = SubTotal.Width / RF
            TTotal.Width = SubTotal.Width / RF
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the grid-wide row colors on every formatting event, giving cyan rows that alternate
    ''' with white ones.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 refreshes it.
    ''' </summary>
    Private Sub FrmIAA32_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Is_SP is turned off first. Setting the check boxes below raises CheckedChanged, and the off
    ''' flag stops each of those from refreshing, so only the final Flex_Ref runs.
    ''' </summary>
    Private Sub FrmIAA32_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        ' Get_Dates receives both picker values and the Stock_F table name. Both range ends are
        ' then set to SDate, so the range starts as that one day.
        Get_Dates(FDate.Value, SDate.Value, "Stock_F")
        FDate.Value = SDate.Value
        TDate.Value = SDate.Value

        CheckBox1.Checked = True
        CheckBox2.Checked = True
        CheckBox3.Checked = True
        CheckBox6.Checked = True
        CheckBox7.Checked = True
        CheckBox8.Checked = True

        Call Read_Text(UserName, "Users", "UserName")
        ' The blank item lets the user clear the user filter.
        UserName.Items.Add("")

        Is_SP = True
        Call Flex_Ref()
    End Sub
    Private Sub FrmIAA32_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Empties the bound table when the form closes.
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values, set before Print_DataGridView is called. Footer
        ' joins all seven label texts, including hidden ones.
        If SAMER22 = True Then
            Header = "تقرير المبيعات اليومي (إجمالي) - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Else
            Header = "تقرير المبيعات اليومي (إجمالي) - " & SDate.Value
        End If
        Footer = TCash.Text & "    " & TCredit.Text & "    " & TDebit.Text & "    " & TDiscount.Text & "    " & TVAT.Text & "    " & TOther.Text & "    " & TTotal.Text

        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Flex_Ref()
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Passes the grid to the export form and shows it modally.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    Private Sub P10_Click(sender As Object, e As EventArgs) Handles P10.Click
        ' Prints the grouped receipt (PrintPageHandler1) on the printer named in Users_Text01. The
        ' handler is attached only for this Print and removed afterwards, so repeated clicks do
        ' not stack handlers.
        Dim myPrintDocument As New Drawing.Printing.PrintDocument
        myPrintDocument.PrinterSettings.PrinterName = Users_Text01
        AddHandler myPrintDocument.PrintPage, AddressOf PrintPageHandler1
        myPrintDocument.Print()
        RemoveHandler myPrintDocument.PrintPage, AddressOf PrintPageHandler1
    End Sub
    Private Sub P02_Click(sender As Object, e As EventArgs) Handles P02.Click
        ' Same as P10, but prints the one-figure total slip (PrintPageHandler2).
        Dim myPrintDocument As New Drawing.Printing.PrintDocument
        myPrintDocument.PrinterSettings.PrinterName = Users_Text01
        AddHandler myPrintDocument.PrintPage, AddressOf PrintPageHandler2
        myPrintDocument.Print()
        RemoveHandler myPrintDocument.PrintPage, AddressOf PrintPageHandler2
    End Sub
    Private Sub TPay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TPay.SelectedIndexChanged, UserName.SelectedIndexChanged
        ' Selection changes refresh only while Is_SP is True. Pressing Enter in TPay_KeyDown
        ' refreshes regardless of the flag.
        If Is_SP = True Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged
        If Is_SP = True Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub TPay_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TPay.KeyDown, UserName.KeyDown, SDate.KeyDown, FDate.KeyDown, TDate.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub
    Private Sub PrintPageHandler1(ByVal sender As System.Object, _
         ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' A failing draw or query is skipped, and the rest of the page is still drawn.
        On Error Resume Next

        ' The fonts are created for each page and disposed at the end.
        Dim F_Cell As Font = New Font("Tahoma", 8)
        Dim F_CellB As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim F_Logo As Font = New Font("Tahoma", 14, FontStyle.Bold)
        Dim Fsize As Integer

        ' One StringFormat is shared. Its Alignment is changed before each block, and it lays text
        ' out right to left.
        Dim St As New StringFormat()
        St.Alignment = StringAlignment.Center
        St.LineAlignment = StringAlignment.Center
        St.Trimming = StringTrimming.EllipsisCharacter
        St.FormatFlags = StringFormatFlags.DirectionRightToLeft

        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            Dim LogoImg As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
            e.Graphics.DrawImage(LogoImg, 70, 5, 135, 100)
            LogoImg.Dispose()
            Fsize = 110
        Else
            Fsize = 10
        End If
        St.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And Fsize = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), F_Logo, Brushes.Black, New RectangleF(5, Fsize, 265, 20), St)
            Fsize = Fsize + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), F_Cell, Brushes.Black, New RectangleF(5, Fsize, 265, 15), St)
            Fsize = Fsize + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), F_Cell, Brushes.Black, New RectangleF(5, Fsize, 265, 15), St)
            Fsize = Fsize + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), F_Cell, Brushes.Black, New RectangleF(5, Fsize, 265, 15), St)
            Fsize = Fsize + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), F_Cell, Brushes.Black, New RectangleF(5, Fsize, 265, 15), St)
            Fsize = Fsize + 15
        End If

        St.Alignment = StringAlignment.Center
        ' After a 10-point gap: the date line at Fsize, the boxed title at Fsize+20 and the TPay
        ' text at Fsize+40. The rows start 60 points below.
        Fsize = Fsize + 10
        If SAMER22 = True Then
            e.Graphics.DrawString("من " & FDate.Value & " لغاية " & TDate.Value, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 265, 20), St)
        Else
            e.Graphics.DrawString(SDate.Value, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 265, 20), St)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Fsize + 20, 265, 20))
        e.Graphics.DrawString("تقرير المبيعات اليومي - إجمالي", F_CellB, Brushes.Black, New RectangleF(5, Fsize + 20, 265, 20), St)

        St.Alignment = StringAlignment.Far
        e.Graphics.DrawString(TPay.Text, F_CellB, Brushes.Black, New RectangleF(5, Fsize + 40, 50, 20), St)
        Fsize = Fsize + 60

        ' tmp holds the current group's label, and Qty holds that group's CodeInv from column 4.
        ' ResetLine marks the last row of a group.
        Dim tmp As String = "", Qty As Integer, ResetLine As Boolean
        Dim i As Integer
        With DG
            For i = 0 To .RowCount - 1
                ' A change of label starts a new group. The first row always does, because the
                ' type label is never empty.
                If tmp <> .Item(3, i).Value Then
                    tmp = .Item(3, i).Value
                    Qty = Val(.Item(4, i).Value)
                    'Header Group
                    St.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(.Item(3, i).Value, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 265, 20), St)
                    Fsize = Fsize + 20
                End If
                St.Alignment = StringAlignment.Near
                'Qty Group
                e.Graphics.DrawString(.Item(0, i).Value, F_Cell, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                ' Each row shows the item group at x 115, the quantity at x 75 and the value at x
                ' 5.
                e.Graphics.DrawString(.Item(1, i).Value, F_CellB, Brushes.Black, New RectangleF(75, Fsize, 40, 20), St)
                'Sum Group
                e.Graphics.DrawString(.Item(2, i).Value, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                'Check Line
                If i + 1 = .RowCount Then
                    ' A group ends at the last grid row or when the next row's label differs.
                    ResetLine = True
                Else
                    If tmp <> .Item(3, i + 1).Value Then ResetLine = True Else ResetLine = False
                End If
                If ResetLine = True Then
                    ' Sums for the group's invoice type. Qty comes from the group's first row, and
                    ' 10 or more becomes ">= 10", so every code under the shared delivery label is
                    ' summed together. Example: Qty 9 gives "CodeInv = 9", while Qty 10 or 11
                    ' gives "CodeInv >= 10".
                    Dim SDa As String = "Select Sum(SolNet) AS STotal, Sum(SolH) AS SSolH, Sum(MVAT) AS SMVAT, Sum(SolOther) AS SSolOther From Stock_F" & SWhere & " And CodeInv " & If(Qty >= 10, ">= 10", "= " & Qty)

                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = SDa
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()

                        ' Each nonzero sum moves down 20 points and then draws one line. The
                        ' discount is printed with a trailing minus sign.
                        If Math.Round(GDR("SSolH"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("حسم", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(GDR("SSolH"), Users_Digits) & "-", F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        If Math.Round(GDR("SMVAT"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("ضريبة", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(GDR("SMVAT"), Users_Digits), F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        If Math.Round(GDR("SSolOther"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("إضافي", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(GDR("SSolOther"), Users_Digits), F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        If Math.Round(GDR("STotal"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("المجموع", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(GDR("STotal"), Users_Digits), F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        ' Closing the reader frees the shared command for the next group's query.
                        ' The Access and MySQL branches below draw the same lines.
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = SDa
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()

                        If Math.Round(AccessDR("SSolH"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("حسم", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(AccessDR("SSolH"), Users_Digits) & "-", F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        If Math.Round(AccessDR("SMVAT"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("ضريبة", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(AccessDR("SMVAT"), Users_Digits), F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        If Math.Round(AccessDR("SSolOther"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("إضافي", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(AccessDR("SSolOther"), Users_Digits), F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        If Math.Round(AccessDR("STotal"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("المجموع", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(AccessDR("STotal"), Users_Digits), F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = SDa
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()

                        If Math.Round(MyDR("SSolH"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("حسم", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(MyDR("SSolH"), Users_Digits) & "-", F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        If Math.Round(MyDR("SMVAT"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("ضريبة", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(MyDR("SMVAT"), Users_Digits), F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        If Math.Round(MyDR("SSolOther"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("إضافي", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(MyDR("SSolOther"), Users_Digits), F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        If Math.Round(MyDR("STotal"), Users_Digits) <> 0 Then
                            Fsize = Fsize + 20
                            e.Graphics.DrawString("المجموع", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
                            e.Graphics.DrawString(Math.Round(MyDR("STotal"), Users_Digits), F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
                        End If

                        MyDR.Close()
                    End If
                End If
                ' Every row advances 20 points after it is drawn, including a row followed by a
                ' group footer.
                Fsize = Fsize + 20
            Next
        End With
        ' A 1-point-tall rectangle serves as a divider. The payment lines below draw first and
        ' then advance, unlike the group footer lines.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Fsize, 265, 1))
        ' Cash, Credit, Debit and Total come from the last Flex_Ref, with unchecked kinds already
        ' zeroed. Zero amounts are left off the receipt.
        If Cash <> 0 Then
            e.Graphics.DrawString("نقداً", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
            e.Graphics.DrawString(Cash, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
            Fsize = Fsize + 20
        End If
        If Credit <> 0 Then
            e.Graphics.DrawString("بطاقة إئتمان", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
            e.Graphics.DrawString(Credit, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
            Fsize = Fsize + 20
        End If
        If Debit <> 0 Then
            e.Graphics.DrawString("على الحساب", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
            e.Graphics.DrawString(Debit, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
            Fsize = Fsize + 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Fsize, 265, 1))
        If Total <> 0 Then
            e.Graphics.DrawString("المجموع العام", F_CellB, Brushes.Black, New RectangleF(115, Fsize, 155, 20), St)
            e.Graphics.DrawString(Total, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 70, 20), St)
            Fsize = Fsize + 20
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Fsize, 265, 1))

        F_Cell.Dispose()
        F_CellB.Dispose()
        F_Logo.Dispose()
        St.Dispose()
        ' The whole receipt is drawn on one page. Anything past the page's bottom is not
        ' continued.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Prints a short slip: the header lines, the date, the grand total in a large font, the latest
    ''' invoice of the day, and a print stamp.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As System.Object, _
         ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim F_Cell As Font = New Font("Tahoma", 8)
        Dim F_CellB As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim F_Logo As Font = New Font("Tahoma", 18, FontStyle.Bold)

        Dim St As New StringFormat()
        St.Alignment = StringAlignment.Center
        St.LineAlignment = StringAlignment.Center
        St.Trimming = StringTrimming.EllipsisCharacter
        St.FormatFlags = StringFormatFlags.DirectionRightToLeft

        Dim Fsize As Integer = 10
        St.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And Fsize = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), F_Logo, Brushes.Black, New RectangleF(5, Fsize, 265, 20), St)
            Fsize = Fsize + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), F_Cell, Brushes.Black, New RectangleF(5, Fsize, 265, 15), St)
            Fsize = Fsize + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), F_Cell, Brushes.Black, New RectangleF(5, Fsize, 265, 15), St)
            Fsize = Fsize + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), F_Cell, Brushes.Black, New RectangleF(5, Fsize, 265, 15), St)
            Fsize = Fsize + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), F_Cell, Brushes.Black, New RectangleF(5, Fsize, 265, 15), St)
            Fsize = Fsize + 15
        End If

        St.Alignment = StringAlignment.Center
        Fsize = Fsize + 10
        If SAMER22 = True Then
            e.Graphics.DrawString("من " & FDate.Value & " لغاية " & TDate.Value, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 265, 20), St)
        Else
            e.Graphics.DrawString(SDate.Value, F_CellB, Brushes.Black, New RectangleF(5, Fsize, 265, 20), St)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Fsize + 20, 265, 20))
        e.Graphics.DrawString("المجموع العام", F_CellB, Brushes.Black, New RectangleF(5, Fsize + 20, 265, 20), St)

        St.Alignment = StringAlignment.Far
        ' Shows the selected user when a user filter is set, otherwise the TPay text.
        If UserName.Text = "" Then
            e.Graphics.DrawString(TPay.Text, F_CellB, Brushes.Black, New RectangleF(5, Fsize + 40, 50, 20), St)
        Else
            e.Graphics.DrawString(UserName.Text, F_CellB, Brushes.Black, New RectangleF(5, Fsize + 40, 50, 20), St)
        End If

        St.Alignment = StringAlignment.Center
        ' Total is printed with Users_Digits decimals and digit grouping on, in a 30-point-high
        ' box. The divider below sits at Fsize+110.
        e.Graphics.DrawString(FormatNumber(Total, Users_Digits, TriState.UseDefault, TriState.UseDefault, TriState.True), F_Logo, Brushes.Black, New RectangleF(5, Fsize + 60, 265, 30), St)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Fsize + 110, 265, 1))
        If DatabaseType = 0 Then
            GDR = Nothing
            GSQLCmd.CommandType = CommandType.Text
            ' The latest invoice is looked up on the last shown day only, by NumOrder descending, and
            ' none of the grid filters apply. Nothing is printed when that day has no invoices.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F] Where [Date] = '" & Format(If(SAMER22, TDate.Value, SDate.Value), R_Date) & "' Order By [NumOrder] Desc"
            GDR = GSQLCmd.ExecuteReader
            ' Only the first row, the highest NumOrder, is read. HasRows being False skips the
            ' line.
            GDR.Read()
            If GDR.HasRows Then
                e.Graphics.DrawString("آخر فاتورة : " & GDR("PayTime") & " - القيمة " & GDR("SolNet"), F_CellB, Brushes.Black, New RectangleF(5, Fsize + 110, 265, 20), St)
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessDR = Nothing
            AccessCmd.CommandType = CommandType.Text
            AccessCmd.CommandText = "SELECT * FROM [Stock_F] Where [Date] = #" & Format(If(SAMER22, TDate.Value, SDate.Value), R_Date) & "# Order By [NumOrder] Desc"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                e.Graphics.DrawString("آخر فاتورة : " & AccessDR("PayTime") & " - القيمة " & AccessDR("SolNet"), F_CellB, Brushes.Black, New RectangleF(5, Fsize + 110, 265, 20), St)
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MyDR = Nothing
            MySQLCmd.CommandType = CommandType.Text
            MySQLCmd.CommandText = "SELECT * FROM Stock_F Where Date = '" & Format(If(SAMER22, TDate.Value, SDate.Value), R_Date) & "' Order By NumOrder Desc"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                e.Graphics.DrawString("آخر فاتورة : " & MyDR("PayTime") & " - القيمة " & MyDR("SolNet"), F_CellB, Brushes.Black, New RectangleF(5, Fsize + 110, 265, 20), St)
            End If
            MyDR.Close()
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Fsize + 130, 265, 1))
        ' The stamp is the print date and time plus Users_UserName, held in the shared gStr. A
        ' line of asterisks follows it.
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, F_CellB, Brushes.Black, New RectangleF(5, Fsize + 130, 265, 20), St)
        e.Graphics.DrawString("******", F_CellB, Brushes.Black, New RectangleF(5, Fsize + 150, 265, 20), St)

        F_Cell.Dispose()
        F_CellB.Dispose()
        F_Logo.Dispose()
        St.Dispose()
        e.HasMorePages = False
    End Sub
End Class
