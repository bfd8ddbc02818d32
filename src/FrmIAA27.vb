' Produces a grouped stock-movement report from Stock_F_G for a date range and shows it in DG,
' with five totals beneath it, on SQL Server, Access or MySQL depending on DatabaseType.
' Get_Fields loads report 32's column list, captions and widths into hidden list boxes.
' Reading_Record turns the filter controls into a WHERE clause. Flex_Ref runs the grouped query,
' binds it, then wraps the same query as a subquery to sum the cost and sales columns. The HAVING
' filter lives in TSFilter and is appended after GROUP BY on every refresh. The hidden last
' column, G_NumCode, is the record number handed to FrmBNA1 through T_NumRec.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Drawing
Public Class FrmIAA27
    ''' <summary>
    ''' Holds GroupBox1's width before a resize, then the difference that other controls are moved
    ''' or stretched by.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' Reused across refreshes: it is cleared rather than replaced, so every load fills the same
    ''' table object.
    ''' </summary>
    Private DT As New DataTable
    Private Ok As Boolean = False
    ''' <summary>
    ''' The four list boxes act as parallel string lists, so index i in each describes the same grid
    ''' column.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' STable is handed to Read_Records and then used as the SELECT column list. SWhere is rebuilt
    ''' on each refresh. TSFilter is either empty or a full " HAVING ..." clause.
    ''' </summary>
    Private TSFilter, SWhere, STable As String
    ''' <summary>
    ''' Example: O'Neil becomes O''Neil. Under MySQL, a\b first becomes a\\b, because MySQL treats a
    ''' backslash inside a literal as an escape.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        If DatabaseType = 2 Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function
    ''' <summary>
    ''' Access (type 1) delimits dates with # and the other two types use quotes. The R_Date format
    ''' applies to both bounds, so the whole To day is included only if that format carries no time
    ''' part.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        ' Any failing step is skipped and the remaining clauses are still appended to SS.
        On Error Resume Next
        If DatabaseType = 0 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each text box is wrapped in %...%, so an empty box matches any non-null value. SqlText
        ' doubles quotes (and backslashes for MySQL) so typed text stays inside the literal.
        ' CodeInv 4 and the fixed NoInv text are always excluded.
        SS = SS & " And ([Code] Like '%" & SqlText(SCode.Text) & "%' OR [Name] Like '%" & SqlText(SCode.Text) & "%') And ([CCode] Like '%" & SqlText(CCode.Text) & "%' OR [Customer] Like '%" & SqlText(CCode.Text) _
            & "%') And [NumInv] Like '%" & SqlText(NumInv.Text) & "%' And [G_Name] Like '%" & SqlText(BName.Text) & "%' And [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع'"
        ' Only the bounds actually typed are applied. For example, From "A10" with an empty To
        ' gives just G_Code >= 'A10'.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "' And G_Code <= '" & SqlText(T_Code.Text) & "'"
        End If
        ' An empty group box means all groups.
        If SGroup.Text <> "" Then
            SS = SS & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        End If
        ' Is_SP is a shared flag. Load sets it to True before its own refresh, so this clause is
        ' added only when another path leaves it False at refresh time.
        If Is_SP = False Then
            SS = SS & " And [G_NumCode] = 0"
        End If
        ' This runs last so Replace_MySql sees the complete clause, including the code-range and
        ' group parts.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' The lists are cleared first, so a second call from P08 rebuilds them instead of appending
    ''' duplicates.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 32)
        ' This matches the extra G_NumCode column that Flex_Ref selects after STable. The lists
        ' stay aligned with the grid, and the zero width hides a column the row handlers still
        ' read as the last one.
        Field_List.Items.Add("G_NumCode") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        ' Cost columns are hidden unless right 17 is held, SumOut needs right 18 and SG_SolRet
        ' needs right 0. These are the same rights S_Enabled uses for the total labels.
        For i As Integer = 0 To Field_List.Items.Count - 1
            If Users_CheckL(17) = False And Field_List.Items(i) = "SFQty" Then Width_List.Items(i) = 0
            If Users_CheckL(17) = False And Field_List.Items(i) = "SumIn1" Then Width_List.Items(i) = 0
            If Users_CheckL(17) = False And Field_List.Items(i) = "SumIn2" Then Width_List.Items(i) = 0
            If Users_CheckL(17) = False And Field_List.Items(i) = "SumIn3" Then Width_List.Items(i) = 0
            If Users_CheckL(18) = False And Field_List.Items(i) = "SumOut" Then Width_List.Items(i) = 0
            If Users_CheckL(0) = False And Field_List.Items(i) = "SG_SolRet" Then Width_List.Items(i) = 0
        Next
    End Sub
    ''' <summary>
    ''' Fields are loaded before resizing. Setting Width and Height raises SizeChanged, which lays
    ''' out the inner controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = (FrmMain.ToolStrip1.Width) - 40
        Me.Height = (FrmMain.Height) - 40
    End Sub
    ''' <summary>
    ''' Only the width change is applied, so controls keep their designer offsets. Example: if
    ''' GroupBox1 was 800 wide and the form grows to 1240, the box becomes 1200 and Xi is 400. DG,
    ''' SCode, CCode and SubTotal then grow by 400, and the right-hand labels and pickers shift
    ''' right by 400.
    ''' </summary>
    Private Sub FrmIAA27_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi
        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label6.Left = Label6.Left + Xi
        NumInv.Left = NumInv.Left + Xi
        Label9.Left = Label9.Left + Xi
        SGroup.Left = SGroup.Left + Xi
        Label1.Left = Label1.Left + Xi
        SCode.Width = SCode.Width + Xi
        Label11.Left = Label11.Left + Xi
        CCode.Width = CCode.Width + Xi

        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left over after the toolbar, the filter box, the totals strip
        ' and a 62-pixel margin.
        DG.Height = (Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62)

        ' Each total label gets a fifth of SubTotal; a 1000-wide strip gives 200 each.
        SumIn1.Width = (SubTotal.Width / 5)
        SumIn2.Width = (SubTotal.Width / 5)
        SumIn3.Width = (SubTotal.Width / 5)
        SumOut.Width = (SubTotal.Width / 5)
        SG_SolRet.Width = (SubTotal.Width / 5)
    End Sub
    ''' <summary>
    ''' The action buttons depend on both the user's rights and the grid having rows. P08's
    ''' assignment after the If overrides both branches, so P08 follows right 17 alone.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P10.Enabled = Users_CheckL(162)
            P11.Enabled = Users_CheckL(161)
        Else
            P04.Enabled = False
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
    ''' Order matters: the WHERE clause is built first, the grid is unbound before DT is cleared and
    ''' reloaded, and the totals query runs only after the grid shows rows.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Flex_Err
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = 0 Then
            ' G_NumCode is appended to STable's columns. The GROUP BY lists the non-aggregated
            ' columns, and TSFilter's HAVING must sit between GROUP BY and ORDER BY.
            GSQLCmd = New SqlCommand("SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup], [G_Code], [G_Name], [Type], [G_NumCode]" & TSFilter & " Order By [SGroup], [G_Code], [Stock], [Type]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close() : S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup], [G_Code], [G_Name], [Type], [G_NumCode]" & TSFilter & " Order By [SGroup], [G_Code], [Stock], [Type]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close() : S_Enabled()
        ElseIf DatabaseType = 2 Then
            ' Identifiers are unbracketed here because MySQL does not accept [ ] quoting.
            MySQLCmd = New MySqlCommand("SELECT " & STable & ", G_NumCode FROM Stock_F_G" & SWhere & " Group By Stock, SGroup, G_Code, G_Name, Type, G_NumCode" & TSFilter & " Order By SGroup, G_Code, Stock, Type", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close() : S_Enabled()
        End If
        ' Sizing and captions are applied after binding, once the grid's columns exist.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' Labels are reset to zero first. An empty result then shows 0 instead of the previous
        ' figures.
        SumIn1.Text = "تكلفة الإدخال : 0" : SumIn2.Text = "تكلفة المبيعات : 0" : SumOut.Text = "قيمة المبيعات : 0"
        SumIn3.Text = "تكلفة المتبقي : 0" : SG_SolRet.Text = "قيمة الربح : 0"
        ' The totals query wraps the grouped query as a derived table and reuses the same command
        ' object. Its sums therefore cover exactly the rows shown, HAVING filter included.
        If DG.RowCount > 0 Then
            If DatabaseType = 0 Then
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], SGroup , [G_Code], [G_Name], [Type], [G_NumCode]" & TSFilter & ") AS STable"
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                ' Each total is rounded to Users_Digits decimals; 1234.5678 with 2 digits shows
                ' 1234.57.
                SumIn1.Text = "تكلفة الإدخال : " & Math.Round(GDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "تكلفة المبيعات : " & Math.Round(GDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR("SSumOut"), Users_Digits)
                SumIn3.Text = "تكلفة المتبقي : " & Math.Round(GDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(GDR("SSG_SolRet"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], SGroup , [G_Code], [G_Name], [Type], [G_NumCode]" & TSFilter & ")"
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                SumIn1.Text = "تكلفة الإدخال : " & Math.Round(AccessDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "تكلفة المبيعات : " & Math.Round(AccessDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR("SSumOut"), Users_Digits)
                SumIn3.Text = "تكلفة المتبقي : " & Math.Round(AccessDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SSG_SolRet"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & ", G_NumCode FROM Stock_F_G" & SWhere & " Group By Stock, SGroup, G_Code, G_Name, Type, G_NumCode" & TSFilter & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                SumIn1.Text = "تكلفة الإدخال : " & Math.Round(MyDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "تكلفة المبيعات : " & Math.Round(MyDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR("SSumOut"), Users_Digits)
                SumIn3.Text = "تكلفة المتبقي : " & Math.Round(MyDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(MyDR("SSG_SolRet"), Users_Digits)
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
        ' Keeps the normal path from falling into the error handler.
        Exit Sub
Flex_Err:
        ' Resume leaves the handler first, so a failing Close below cannot escape Flex_Ref.
        Dim ErrMsg As String = Err.Description
        Resume Flex_End
' The readers are shared objects, so any one left open by the failure is closed here; otherwise
' the next command on that connection could not run.
Flex_End:
        On Error Resume Next
        If GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
        If AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
        If MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
        Me.Cursor = Cursors.Default
        MsgBox(ErrMsg, MsgBoxStyle.Critical)
    End Sub
    ''' <summary>
    ''' The whole grid's row colours are set on every cell-formatting event, so rows alternate
    ''' violet and white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 refreshes it with the current filters.
    ''' </summary>
    Private Sub FrmIAA27_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Is_SP stays False while Read_Group fills SGroup, so the SelectedIndexChanged handler exits
    ''' instead of refreshing for each item. A single refresh runs at the end, after sizing.
    ''' </summary>
    Private Sub FrmIAA27_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        TSFilter = ""
        Read_Group(SGroup)
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Releases the loaded rows when the form closes.
    ''' </summary>
    Private Sub FrmIAA27_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' FrmFilterA reports back through the shared PassGo and SFilter. SFilter's first five
    ''' characters are dropped and replaced with HAVING; an empty SFilter leaves TSFilter empty,
    ''' which removes any filter.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 32 : FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            If SFilter <> "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Opens the record whose number is in the hidden last column. The shared New_Edit, Is_Save and
    ''' GSearch values are set before the form is shown, and right 10 decides modeless versus modal.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim X As New FrmBNA1
        New_Edit(3) = P04.Enabled : DG.Focus() : Is_Save(3) = False : T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
        GSearch(1) = "SELECT Number FROM Stock_A Order By Code"
        If Users_Check(10) = True Then
            X.Show(Me)
        Else
            X.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Header and Footer are shared values set before printing; the footer carries the five current
    ''' totals.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "حركة إجمالي المواد - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SumIn1.Text & "    " & SumIn2.Text & "    " & SumOut.Text & "    " & SumIn3.Text & "    " & SG_SolRet.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' Restores the default date range and refreshes, leaving the other filters as they are.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' After a confirmed layout change the fields are reloaded before refreshing, so new widths and
    ''' captions take effect.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 32 : FrmFixedA.ShowDialog(Me)
        If PassGo = True Then Get_Fields() : Flex_Ref()
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The export form receives this grid directly and reads whatever it currently shows.
        ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Group and code are read by position from columns 1 and 2, so this depends on the column
    ''' order in STable.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim X As New FrmIAA24
            DG.Focus() : tColor = "" : tMensure = "" : tCode = DG(2, DG.CurrentRow.Index).Value : tGroup = DG(1, DG.CurrentRow.Index).Value
            If Users_Check(10) = True Then
                X.Show(Me)
            Else
                X.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skipped while Is_SP is False, which is the case during Load's group fill.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SGroup.KeyDown, NumInv.KeyDown, FDate.KeyDown, TDate.KeyDown, BName.KeyDown
        ' Pressing Enter in any of these controls refreshes with the current filters.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the lookup, seeded with the typed text, only for users holding right 1. A
        ' result of 1 (OK) or 6 (Yes) copies column 2 of the chosen row.
        If e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim X As New FrmALA1
            Dim SR As Integer
            tName = SCode.Text : tCode = "" : FoFo = 0
            SR = X.ShowDialog(Me)
            If SR = 1 Then SCode.Text = X.DG(2, X.DG.CurrentRow.Index).Value
            If SR = 6 Then SCode.Text = X.DG(2, X.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        ' Same lookup pattern for the customer box, using FrmALA5.
        If e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim X As New FrmALA5
            Dim SR As Integer
            tName = CCode.Text : tCode = ""
            SR = X.ShowDialog(Me)
            If SR = 1 Then CCode.Text = X.DG(2, X.DG.CurrentRow.Index).Value
            If SR = 6 Then CCode.Text = X.DG(2, X.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' The item lookup is seeded with the current group and needs right 11. The chosen code
        ' comes from column 1, not column 2.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim X As New FrmBLA1
            Dim SR As Integer
            tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            SR = X.ShowDialog(Me)
            If SR = 1 Then F_Code.Text = X.DG(1, X.DG.CurrentRow.Index).Value
            If SR = 6 Then F_Code.Text = X.DG(1, X.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        ' Same lookup as the From code box, filling the upper bound instead.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim X As New FrmBLA1
            Dim SR As Integer
            tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            SR = X.ShowDialog(Me)
            If SR = 1 Then T_Code.Text = X.DG(1, X.DG.CurrentRow.Index).Value
            If SR = 6 Then T_Code.Text = X.DG(1, X.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress stops the grid from moving to the next row, so the record opened is the
        ' one under the cursor.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim X As New FrmBNA1
            e.SuppressKeyPress = True : T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value) : New_Edit(3) = P04.Enabled : Is_Save(3) = False
            GSearch(1) = "SELECT Number FROM Stock_A Order By Code"

            If Users_Check(10) = True Then
                X.Show(Me)
            Else
                X.ShowDialog(Me)
            End If
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        ' Double-clicking opens the same record that P04 and Enter open, read from the hidden last
        ' column.
        If DG.RowCount = 0 Then Exit Sub
        Dim X As New FrmBNA1
        T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
        New_Edit(3) = P04.Enabled : Is_Save(3) = False
        GSearch(1) = "SELECT Number FROM Stock_A Order By Code"

        If Users_Check(10) = True Then
            X.Show(Me)
        Else
            X.ShowDialog(Me)
        End If
    End Sub
End Class
