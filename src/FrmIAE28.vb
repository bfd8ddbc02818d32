Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmIAE28
    ''' <summary>
    ''' Holds the GroupBox1 width from before a resize, then the change in width, so that the resize
    ''' handler can move and stretch the other controls by the same amount.
    ''' </summary>
    Dim Xi As Int32
    ''' <summary>
    ''' DG is bound to this one table on every refresh; it is emptied and loaded again rather than
    ''' replaced.
    ''' </summary>
    Dim DT As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' These four lists run in parallel: index i in each refers to the same column, so its field
    ''' name, both captions and its width stay matched up.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' Holds a HAVING clause from the filter dialog, or an empty string. Every query adds it right
    ''' after Group By, so its conditions apply to the grouped rows.
    ''' </summary>
    Dim TSFilter As String
    Dim SWhere As String
    ''' <summary>
    ''' Used as the select list in each query. Get_Fields passes it to Read_Records, and nothing
    ''' else in this form assigns it.
    ''' </summary>
    Dim STable As String
    ''' <summary>
    ''' Doubles each single quote so typed text stays inside a quoted SQL literal; for example,
    ''' O'Neil becomes O''Neil. Backslashes are doubled only for DatabaseType 2, because MySQL
    ''' treats a backslash inside a string as an escape.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        SqlText = Replace(S, "'", "''")
        If DatabaseType = 2 Then SqlText = Replace(SqlText, "\", "\\")
    End Function
    ''' <summary>
    ''' Builds the full WHERE clause into SS by reference: a date range in the syntax each database
    ''' accepts, then the text filters, the group code range, the group and the stock condition.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If DatabaseType = 0 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            ' Access (type 1) needs dates wrapped in # marks; the other two types take quoted
            ' strings.
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Each search box is matched against both a code column and a name column. An empty box
        ' gives the pattern '%%', which leaves that condition open, so blank boxes do not narrow
        ' the rows.
        SS = SS & " And ([Code] Like '%" & SqlText(SCode.Text) & "%' OR [Name] Like '%" & SqlText(SCode.Text) & "%')" _
        & " And ([CCode] Like '%" & SqlText(CCode.Text) & "%' OR [Customer] Like '%" & SqlText(CCode.Text) & "%')" _
        & " And [NumInv] Like '%" & SqlText(NumInv.Text) & "%' And [G_Name] Like '%" & SqlText(BName.Text) & "%'" _
        & " And [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع'"

        ' Only a From code gives a lower bound and only a To code gives an upper bound; with both
        ' the range is closed at each end, and with neither there is no condition. The values are
        ' compared as quoted literals.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "' And G_Code <= '" & SqlText(T_Code.Text) & "'"
        End If

        If SGroup.Text <> "" Then SS = SS & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        ' When Is_SP is False, rows are limited to those with an empty Stock value.
        If Is_SP = False Then
            SS = SS & " And [Stock] = ''"
        End If

        ' The bracketed column syntax built above goes through Replace_MySql before it is used
        ' with MySQL. The MySQL queries in Flex_Ref also write Group By and Order By without
        ' brackets.
        If DatabaseType = 2 Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    ''' <summary>
    ''' Clears the lists first so that calling this again, as P08 does, does not add duplicate
    ''' columns. It then reloads the column set for 133, the same number given as T_NumRec to the
    ''' filter and column dialogs.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 133)

        For i As Integer = 0 To Field_List.Items.Count - 1
            ' A column is hidden by setting its width to 0, which Flex_Size_Caption later applies
            ' to the grid. The permission numbers match those S_Enabled uses to show or hide the
            ' total labels: 17 for the SumIn columns, 18 for SumOut and 0 for SG_SolRet.
            If Not Users_CheckL(17) And Field_List.Items(i) = "SFQty" Then Width_List.Items(i) = 0
            If Not Users_CheckL(17) And Field_List.Items(i) = "SumIn1" Then Width_List.Items(i) = 0
            If Not Users_CheckL(17) And Field_List.Items(i) = "SumIn2" Then Width_List.Items(i) = 0
            If Not Users_CheckL(17) And Field_List.Items(i) = "SumIn3" Then Width_List.Items(i) = 0
            If Not Users_CheckL(18) And Field_List.Items(i) = "SumOut" Then Width_List.Items(i) = 0
            If Not Users_CheckL(0) And Field_List.Items(i) = "SG_SolRet" Then Width_List.Items(i) = 0
        Next
    End Sub
    Private Sub Auto_Size()
        On Error Resume Next
        Call Get_Fields()
        Me.Top = 20
        Me.Left = 20
        ' Setting the size here raises SizeChanged, and that handler lays out the inner controls.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

    End Sub

    Private Sub FrmIAE28_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Xi starts as the old width and becomes the change in width. For example, a group box 900
        ' wide that grows to 1200 gives Xi = 300: the grid and the search boxes widen by 300, and
        ' the controls on the right move 300 to the right. Shrinking the form gives a negative Xi.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width += Xi
        Label10.Left += Xi
        F_Code.Left += Xi
        Label13.Left += Xi
        T_Code.Left += Xi
        Label2.Left += Xi
        BName.Left += Xi
        SCode.Width += Xi
        CCode.Width += Xi
        SubTotal.Width += Xi
        ' The grid takes the height left after the toolbar, the group box, the totals strip and a
        ' margin of 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The five total labels split SubTotal evenly; for example, a width of 1000 gives 200
        ' each.
        SumIn1.Width = SubTotal.Width / 5
        SumIn2.Width = SubTotal.Width / 5
        SumIn3.Width = SubTotal.Width / 5
        SumOut.Width = SubTotal.Width / 5
        SG_SolRet.Width = SubTotal.Width / 5
    End Sub

    ''' <summary>
    ''' The output buttons need both some rows and a permission. P08 is set after the If block, so
    ''' it depends only on permission 17, even when the grid is empty.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P10.Enabled = Users_CheckL(162)
            P11.Enabled = Users_CheckL(161)
        Else
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If
        P08.Enabled = Users_CheckL(17)
        SumIn1.Visible = Users_CheckL(17)
        SumIn2.Visible = Users_CheckL(17)
        SumIn3.Visible = Users_CheckL(17)
        SumOut.Visible = Users_CheckL(18)
        SG_SolRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Builds the WHERE clause, unbinds the grid, loads the grouped rows for the current database
    ''' type, and sizes and captions the columns. When rows exist, it runs a second query for the
    ''' totals.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Flex_Err
        Cursor = Cursors.WaitCursor

        Call Reading_Record(SWhere)

        ' The grid is detached before DT is emptied and is bound again only after the new rows
        ' have loaded.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        If DatabaseType = 0 Then  'SqlServer
            ' The query has the shape SELECT ... FROM Stock_F_G WHERE ... GROUP BY Stock, SGroup,
            ' then the HAVING filter, then ORDER BY. The filter must be a HAVING clause because it
            ' comes after Group By.
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup]" & TSFilter & " Order By [SGroup], [Stock]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()

            S_Enabled()

        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup]" & TSFilter & " Order By [SGroup], [Stock]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()

            S_Enabled()

        ElseIf DatabaseType = 2 Then  'MySql
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By Stock, SGroup" & TSFilter & " Order By SGroup, Stock", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()

            S_Enabled()
        End If

        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' The labels are reset first so that an empty result shows zeros and the totals query is
        ' skipped.
        SumIn1.Text = "Input Cost : 0"
        SumIn2.Text = "Sales Cost : 0"
        SumOut.Text = "Sales Value : 0"
        SumIn3.Text = "Balance Cost : 0"
        SG_SolRet.Text = "Profit Value : 0"

        If DG.RowCount > 0 Then
            If DatabaseType = 0 Then  'SqlServer
                ' This reuses the same command and connection with new text. It wraps the same
                ' grouped select as a derived table, so the sums respect the HAVING filter and
                ' match the rows in the grid. SQL Server and MySQL require an alias for the
                ' derived table; the Access form of the query has none.
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup]" & TSFilter & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Each value is rounded to Users_Digits decimals; for example, 1234.5678 with 2
                ' digits becomes 1234.57.
                SumIn1.Text = "Input Cost : " & Math.Round(GDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(GDR("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(GDR("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Cost : " & Math.Round(GDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(GDR("SSG_SolRet"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = 1 Then 'MS_Access_2003
                AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup]" & TSFilter & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                SumIn1.Text = "Input Cost : " & Math.Round(AccessDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(AccessDR("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(AccessDR("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Cost : " & Math.Round(AccessDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(AccessDR("SSG_SolRet"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then 'MySql
                MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By Stock, SGroup" & TSFilter & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                SumIn1.Text = "Input Cost : " & Math.Round(MyDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(MyDR("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(MyDR("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Cost : " & Math.Round(MyDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(MyDR("SSG_SolRet"), Users_Digits)
                MyDR.Close()
            End If
        End If

        Cursor = Cursors.Default
        Exit Sub
Flex_Err:
        Cursor = Cursors.Default
        ' The message is copied before Resume, because Resume clears Err.
        Dim ErrMsg As String = Err.Description
        Resume Flex_End
Flex_End:
        ' Whichever reader belongs to the current database type may already be closed or never
        ' have been opened, so the closes run with errors ignored.
        On Error Resume Next
        ' The reader is closed before the message box waits.
        If DatabaseType = 0 Then
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MyDR.Close()
        End If
        S_Enabled()
        MsgBox(ErrMsg, MsgBoxStyle.Critical)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Each time a cell is formatted, this sets the grid-wide colours: green rows alternating
        ' with white ones.
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmIAE28_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub FrmIAE28_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Is_SP stays False while the group list is filled, so any SelectedIndexChanged it raises
        ' does not query before the dates and columns are set. It is set to True just before the
        ' single refresh at the end.
        Is_SP = False

        ' Fills the date range pickers using "Stock_F".
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        TSFilter = ""
        Call Read_Group(SGroup)

        ' Must run before Flex_Ref, which needs the column lists and widths.
        Call Auto_Size()

        Is_SP = True
        Call Flex_Ref()
    End Sub
    Private Sub FrmIAE28_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 133
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            ' Drops the first five characters of SFilter and puts HAVING in front. For example, if
            ' SFilter were " And X > 0", it would become " HAVING X > 0". An empty filter clears
            ' TSFilter.
            If SFilter <> "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' The printout's header shows the date range, and its footer repeats the five total
        ' labels.
        Header = "Total Categories Movement - From " & FDate.Value & " To " & TDate.Value
        Footer = SumIn1.Text & "    " & SumIn2.Text & "    " & SumOut.Text & "    " & SumIn3.Text & "    " & SG_SolRet.Text
        Call Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range and queries again.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 133
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            ' The column setup may have changed, so the lists are reloaded before the refresh.
            Call Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Hands the grid itself to the export form.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub P11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim FrmIAE25 As New FrmIAE25
            DG.Focus()
            ' Stores column 1 of the current row in tGroup before FrmIAE25 opens. Users_Check(10)
            ' decides whether that form opens modeless or modal.
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
            If Users_Check(10) Then
                FrmIAE25.Show(Me)
            Else
                FrmIAE25.ShowDialog(Me)
            End If
        End If

    End Sub

    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        ' Refreshes when the group changes, except while Load has Is_SP set to False.
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, SGroup.KeyDown, BName.KeyDown, NumInv.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the item lookup when permission 1 is granted; the typed text is placed in tName
        ' and tCode is cleared. A result of 1 or 6 (DialogResult OK or Yes) copies column 2 of the
        ' row chosen in the lookup. This local Xi hides the form field of the same name.
        If e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim FrmALE1 As New FrmALE1     '- الاصناف 
            tName = SCode.Text
            tCode = ""
            Dim Xi As Integer = FrmALE1.ShowDialog(Me)
            If Xi = 1 Or Xi = 6 Then
                SCode.Text = FrmALE1.DG.Item(2, FrmALE1.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim FrmALE5 As New FrmALE5     'العملاء 
            tName = CCode.Text
            tCode = ""
            ' Same pattern as the item lookup, with FoFo also reset to 0 before the customer
            ' lookup opens.
            FoFo = 0
            Dim Xi As Integer = FrmALE5.ShowDialog(Me)
            If Xi = 1 Or Xi = 6 Then
                CCode.Text = FrmALE5.DG.Item(2, FrmALE5.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' F4 opens the group lookup when permission 11 is granted, starting from the typed code
        ' and the current group. Column 1 of the chosen row becomes the lower bound of the code
        ' range.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FrmBLE1 As New FrmBLE1     ' المجموعات
            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim Xi As Integer = FrmBLE1.ShowDialog(Me)
            If Xi = 1 Or Xi = 6 Then
                F_Code.Text = FrmBLE1.DG.Item(1, FrmBLE1.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FrmBLE1 As New FrmBLE1     ' المجموعات
            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim Xi As Integer = FrmBLE1.ShowDialog(Me)
            If Xi = 1 Or Xi = 6 Then
                ' Same as F_Code, but the chosen code becomes the upper bound.
                T_Code.Text = FrmBLE1.DG.Item(1, FrmBLE1.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub DG_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' Marks every key pressed in the grid as handled and suppressed, so the grid does not act
        ' on it.
        e.SuppressKeyPress = True
    End Sub
End Class
