Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' Shows a movement report read from Stock_F_G, with one grid row per Stock, SGroup, G_Code,
''' G_Name, Type and G_NumCode, limited by a date range and several text filters, and a row of five
''' totals under the grid. On load, Get_Fields fills four index-aligned lists (field, width and two
''' captions) through Read_Records. Flex_Ref then builds SWhere through Reading_Record, runs the
''' grouped SELECT for the active DatabaseType (0 SQL Server, 1 OleDb, 2 MySQL) and binds the result
''' to DG. It then runs a second query that sums the same grouped rows into the totals labels.
''' STable (the select list passed to Read_Records), SWhere and TSFilter (an optional HAVING clause)
''' are shared by the grid query and the sums query. Row actions pass the hidden last column and
''' other cells to other forms through shared variables such as T_NumRec, tCode and tGroup.
''' </summary>
Public Class FrmIAE27
    Dim Xi As Integer
    Dim DT As DataTable = New DataTable
    Dim Ok As Boolean = False
    Dim Width_List As ListBox = New ListBox
    Dim Field_List As ListBox = New ListBox
    Dim Caption1_List As ListBox = New ListBox
    Dim Caption2_List As ListBox = New ListBox
    Private TSFilter As String
    Private SWhere As String
    Private STable As String
    '-------------------------------------------------------
    Private Function SqlText(ByVal S As String) As String
        ' Single quotes are doubled so the text can sit inside a quoted SQL literal. MySQL also
        ' treats backslash as an escape, so for DatabaseType 2 it is doubled too: O'Ne\il becomes
        ' O''Ne\\il.
        SqlText = Replace(S, "'", "''")
        If (DatabaseType = 2) Then
            SqlText = Replace(SqlText, "\", "\\")
        End If
    End Function
    '-------------------------------------------------------
    Private Sub Reading_Record(ByRef SS As String)
        'On Error Resume Next
        If (DatabaseType = 0) Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & _
            Format(TDate.Value, R_Date) & "'"
        ElseIf (DatabaseType = 1) Then
            ' Access needs date literals between # signs, whereas SQL Server and MySQL take quoted
            ' strings.
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & _
            Format(TDate.Value, R_Date) & "#"
        ElseIf (DatabaseType = 2) Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & _
            Format(TDate.Value, R_Date) & "'"
        End If
        ' Every text box is matched anywhere in the value, so an empty box gives '%%', which
        ' matches any non-null value. SCode is tried against both Code and Name, and CCode against
        ' both CCode and Customer. Rows with CodeInv 4, and rows whose NoInv equals the fixed
        ' text, are always left out.
        SS = SS & " And ([Code] Like '%" & SqlText(SCode.Text) & "%'" & _
        " OR [Name] Like '%" & SqlText(SCode.Text) & "%') And ([CCode] Like '%" & _
        SqlText(CCode.Text) & "%'" & " OR [Customer] Like '%" & SqlText(CCode.Text) & "%') And [NumInv] Like '%" & _
        SqlText(NumInv.Text) & _
        "%' And [G_Name] Like '%" & SqlText(BName.Text) & _
        "%' And [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع'"
        ' Group Code
        If (Not (Trim(F_Code.Text) = "") And Trim(T_Code.Text) = "") Then
            ' A filled From box alone sets a lower bound, a filled To box alone sets an upper
            ' bound, and both together give a range. G_Code is compared as text, so with From
            ' "100" and To "200", a code "1500" falls inside the range.
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf (Trim(F_Code.Text) = "" And Not (Trim(T_Code.Text) = "")) Then
            SS = SS & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Not (Trim(F_Code.Text) = "") And Not (Trim(T_Code.Text) = "") Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & _
            "' And G_Code <= '" & SqlText(T_Code.Text) & "'"
        End If
        ' An empty group box adds no condition, so every group is listed.
        If Not (SGroup.Text = "") Then
            SS = SS & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        End If
        ' Remove Print By Produciont Query
        If Not (Is_SP) Then
            ' Load sets Is_SP to True before its first refresh, so this restriction applies only
            ' when Is_SP is False at the moment of a refresh.
            SS = SS & " And [G_NumCode] = 0"
        End If
        If (DatabaseType = 2) Then
            ' The finished clause, which still uses bracketed names, is passed through
            ' Replace_MySql only for DatabaseType 2.
            SS = Replace_MySql(SS)
        End If
    End Sub
    '-------------------------------------------------------
    Private Sub Get_Fields()
        'On Error Resume Next
        Field_List.Items.Clear()
        ' The four lists are used by position in Flex_Size_Caption, so they are all cleared and
        ' refilled together to stay the same length.
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 132)
        ' G_NumCode is added as a last, zero-width column to match the ", [G_NumCode]" that
        ' Flex_Ref adds after STable. The edit handlers read it as DG.ColumnCount - 1.
        Field_List.Items.Add("G_NumCode")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        ' A column is hidden by setting its width to 0 when the user lacks a permission: 17 for
        ' SFQty and SumIn1 to SumIn3, 18 for SumOut, 0 for SG_SolRet. S_Enabled uses the same
        ' permissions to hide the matching totals labels.
        For I = 0 To Field_List.Items.Count - 1
            If (Not (Users_CheckL(17)) And Field_List.Items(I) = "SFQty") Then
                Width_List.Items(I) = 0
            End If
            If (Not (Users_CheckL(17)) And Field_List.Items(I) = "SumIn1") Then
                Width_List.Items(I) = 0
            End If
            If (Not (Users_CheckL(17)) And Field_List.Items(I) = "SumIn2") Then
                Width_List.Items(I) = 0
            End If
            If (Not (Users_CheckL(17)) And Field_List.Items(I) = "SumIn3") Then
                Width_List.Items(I) = 0
            End If
            If (Not (Users_CheckL(18)) And Field_List.Items(I) = "SumOut") Then
                Width_List.Items(I) = 0
            End If
            If (Not (Users_CheckL(0)) And Field_List.Items(I) = "SG_SolRet") Then
                Width_List.Items(I) = 0
            End If
        Next
    End Sub
    '-------------------------------------------------------
    Private Sub Auto_Size()
        'On Error Resume Next
        Get_Fields()
        ' Get_Fields runs first so the column lists are ready before any refresh. Changing the
        ' size then fires SizeChanged, which lays out the controls.
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    '-------------------------------------------------------
    Private Sub FrmIAE27_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        'On Error Resume Next
        Xi = GroupBox1.Width
        ' Xi holds the change in GroupBox1's width. For example, with GroupBox1 at 900 and a new
        ' form width of 1000, the box becomes 960 and Xi = 60. Right-hand controls then move 60 to
        ' the right, and DG, SCode, CCode and SubTotal grow by 60.
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label10.Left = Label10.Left + Xi
        F_Code.Left = F_Code.Left + Xi
        Label13.Left = Label13.Left + Xi
        T_Code.Left = T_Code.Left + Xi
        Label2.Left = Label2.Left + Xi
        BName.Left = BName.Left + Xi
        SCode.Width = SCode.Width + Xi
        CCode.Width = CCode.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left below the toolbar and the filter box and above the totals
        ' bar.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        'SubTotal Width
        SumIn1.Width = SubTotal.Width / 5
        SumIn2.Width = SubTotal.Width / 5
        SumIn3.Width = SubTotal.Width / 5
        SumOut.Width = SubTotal.Width / 5
        SG_SolRet.Width = SubTotal.Width / 5
    End Sub
    '-------------------------------------------------------
    Private Sub S_Enabled()
        'On Error Resume Next
        If (DG.RowCount > 0) Then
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
        ' P08 is assigned again after the If, so in the end it depends only on permission 17, even
        ' when the grid is empty.
        P08.Enabled = Users_CheckL(17)
        SumIn1.Visible = Users_CheckL(17)
        SumIn2.Visible = Users_CheckL(17)
        SumIn3.Visible = Users_CheckL(17)
        SumOut.Visible = Users_CheckL(18)
        SG_SolRet.Visible = Users_CheckL(0)
    End Sub
    '-------------------------------------------------------
    Private Sub Flex_Ref()
        'On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' SWhere is rebuilt from the current control values on every refresh.
        Call Reading_Record(SWhere)
        ' Bind Data To Grid
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If (DatabaseType = 0) Then
            ' The query shape is SELECT list, WHERE, GROUP BY, then TSFilter, then ORDER BY.
            ' TSFilter is either empty or a HAVING clause, so it has to sit between GROUP BY and
            ' ORDER BY. The three branches differ only in provider and name quoting.
            GSQLCmd = New SqlCommand("SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup], [G_Code], [G_Name], [Type], [G_NumCode]" & TSFilter & " Order By [SGroup], [G_Code], [Stock], [Type]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader()
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            Call S_Enabled()
        ElseIf (DatabaseType = 1) Then
            AccessCmd = New OleDbCommand("SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup], [G_Code], [G_Name], [Type], [G_NumCode]" & TSFilter & " Order By [SGroup], [G_Code], [Stock], [Type]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader()
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            Call S_Enabled()
        ElseIf (DatabaseType = 2) Then
            MySQLCmd = New MySqlCommand("SELECT " & STable & ", G_NumCode FROM Stock_F_G" & SWhere & " Group By Stock, SGroup, G_Code, G_Name, Type, G_NumCode" & TSFilter & " Order By SGroup, G_Code, Stock, Type", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader()
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            Call S_Enabled()
        End If
        ' Captions and widths are applied after binding, because the grid columns exist only once
        ' DataSource is set.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' The labels are reset first, so an empty result shows zeros.
        SumIn1.Text = "Input Cost : 0"
        SumIn2.Text = "Sales Cost : 0"
        SumOut.Text = "Sales Value : 0"
        SumIn3.Text = "Balance Cost : 0"
        SG_SolRet.Text = "Profit Value : 0"
        If (DG.RowCount > 0) Then
            If (DatabaseType = 0) Then
                ' The sums are taken over the same grouped and HAVING-filtered subquery, so they
                ' match the rows shown in the grid. The command object from the grid query is
                ' reused, which works because its reader was closed above.
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], SGroup , [G_Code], [G_Name], [Type], [G_NumCode]" & TSFilter & ") AS STable"
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                ' Each sum is rounded to Users_Digits decimal places.
                SumIn1.Text = "Input Cost : " & Math.Round(GDR.Item("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(GDR.Item("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(GDR.Item("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Cost : " & Math.Round(GDR.Item("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(GDR.Item("SSG_SolRet"), Users_Digits)
                GDR.Close()
            ElseIf (DatabaseType = 1) Then
                ' The Access form of the query gives the derived table no alias, while the other
                ' two name it STable.
                AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], SGroup , [G_Code], [G_Name], [Type], [G_NumCode]" & TSFilter & ")"
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                SumIn1.Text = "Input Cost : " & Math.Round(AccessDR.Item("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(AccessDR.Item("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(AccessDR.Item("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Cost : " & Math.Round(AccessDR.Item("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(AccessDR.Item("SSG_SolRet"), Users_Digits)
                AccessDR.Close()
            ElseIf (DatabaseType = 2) Then
                MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & ", G_NumCode FROM Stock_F_G" & SWhere & " Group By Stock, SGroup, G_Code, G_Name, Type, G_NumCode" & TSFilter & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                SumIn1.Text = "Input Cost : " & Math.Round(MyDR.Item("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(MyDR.Item("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(MyDR.Item("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Cost : " & Math.Round(MyDR.Item("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(MyDR.Item("SSG_SolRet"), Users_Digits)
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub
    '-------------------------------------------------------
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs for every formatted cell and sets the grid-wide colors: violet rows alternating
        ' with white.
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmIAE27_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Esc closes the form and F5 reruns the query with the current filters.
        If (e.KeyCode = Keys.Escape) Then
            Me.Close()
        ElseIf (e.KeyCode = Keys.F5) Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub FrmIAE27_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Is_SP stays False while Read_Group fills SGroup, so SelectedIndexChanged exits without
        ' querying. It is set to True just before the one explicit first refresh.
        Is_SP = False ' For Only SP (Program Produciont)
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        TSFilter = ""
        Call Read_Group(SGroup)
        Call Auto_Size()
        Is_SP = True ' For Only SP (Program Produciont)
        Call Flex_Ref()
    End Sub
    Private Sub FrmIAE27_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Releases the loaded rows when the form closes.
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 132
        ' T_NumRec tells the filter dialog which record number to use, the same 132 given to
        ' Read_Records.
        FrmFilterE.ShowDialog(Me)
        If (PassGo) Then
            If (SFilter <> "") Then
                ' Mid from position 6 drops the first five characters, and HAVING is put in front,
                ' so the filter applies to grouped rows. For example, " And [Type] = 1" becomes "
                ' HAVING [Type] = 1". If the dialog is cancelled (PassGo False), the previous
                ' TSFilter is kept.
                SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            End If
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        'On Error Resume Next
        If (DG.RowCount = 0) Then Exit Sub
        Dim F As FrmBNE1 = New FrmBNE1

        New_Edit(3) = P04.Enabled
        DG.Focus()
        Is_Save(3) = False
        ' The record number comes from the hidden G_NumCode column. Val turns an empty or
        ' non-numeric value into 0.
        T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
        GSearch(1) = "SELECT Number FROM Stock_A Order By Code"
        ' Permission 10 decides whether the edit form opens modeless or modal.
        If (Users_Check(10)) Then
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Print_DataGridView reads the Header and Footer globals. The footer copies the totals as
        ' last shown, so it reflects the latest refresh.
        Header = "Total Products Movement - From " & FDate.Value & " To " & _
        TDate.Value
        Footer = "" & SumIn1.Text & "    " & SumIn2.Text & _
        "    " & SumOut.Text & "    " & SumIn3.Text & _
        "    " & SG_SolRet.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Restores the default date range and reloads.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 132
        FrmFixedE.ShowDialog(Me)
        If (PassGo) Then
            ' After the column settings dialog is accepted, the lists are rebuilt before the
            ' refresh, so new widths and captions take effect.
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The export form gets a reference to this grid, not a copy of its rows.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        'On Error Resume Next
        If (DG.RowCount > 0) Then
            Dim F As FrmIAE24 = New FrmIAE24
            DG.Focus()
            tColor = ""
            tMensure = ""
            ' Columns 2 and 1 of the current row are taken as code and group, so this depends on
            ' the column order that Read_Records puts in STable.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
            If (Users_Check(10)) Then
                F.Show(Me)
            Else
                F.ShowDialog(Me)
            End If
        End If
    End Sub

    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        ' Ignores the change events raised while Load is filling the list.
        If Not (Is_SP) Then Exit Sub ' For Only SP (Program Produciont)
        Call Flex_Ref()
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BName.KeyDown, NumInv.KeyDown, FDate.KeyDown, TDate.KeyDown, SGroup.KeyDown
        ' Enter in any of these filter boxes reruns the query.
        If (e.KeyCode = Keys.Enter) Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        'On Error Resume Next
        If (e.KeyCode = Keys.F4 And Users_CheckL(1)) Then
            Dim F As FrmALE1 = New FrmALE1
            tName = SCode.Text
            tCode = ""
            FoFo = 0
            Dim I As Integer = F.ShowDialog(Me)
            If (I = 1 Or I = 6) Then
                SCode.Text = F.DG.Item(2, F.DG.CurrentRow.Index).Value
            End If
        ElseIf (e.KeyCode = Keys.Enter) Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        'On Error Resume Next
        If (e.KeyCode = Keys.F4 And Users_CheckL(1)) Then
            Dim F As FrmALE5 = New FrmALE5
            tName = CCode.Text
            tCode = ""
            Dim I As Integer = F.ShowDialog(Me)
            If (I = 1 Or I = 6) Then
                CCode.Text = F.DG.Item(2, F.DG.CurrentRow.Index).Value
            End If
        ElseIf (e.KeyCode = Keys.Enter) Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        'On Error Resume Next
        If (e.KeyCode = Keys.F4 And Users_CheckL(11)) Then
            Dim F As FrmBLE1 = New FrmBLE1
            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim I As Integer = F.ShowDialog(Me)
            If (I = 1 Or I = 6) Then
                F_Code.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
            End If
        ElseIf (e.KeyCode = Keys.Enter) Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        'On Error Resume Next
        If (e.KeyCode = Keys.F4 And Users_CheckL(11)) Then
            Dim F As FrmBLE1 = New FrmBLE1
            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim I As Integer = F.ShowDialog(Me)
            If (I = 1 Or I = 6) Then
                T_Code.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
            End If
        ElseIf (e.KeyCode = Keys.Enter) Then
            Call Flex_Ref()
        End If
    End Sub
    ' Edit Record
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' The same edit path as P04 and a double-click. SuppressKeyPress keeps Enter from moving
        ' the grid to the next row, so the row whose number was read stays current.
        If (e.KeyCode = Keys.Enter And DG.RowCount > 0) Then
            Dim F As FrmBNE1 = New FrmBNE1
            e.SuppressKeyPress = True
            T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            GSearch(1) = "SELECT Number FROM Stock_A Order By Code"
            If (Users_Check(10)) Then
                F.Show(Me)
            Else
                F.ShowDialog(Me)
            End If
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        ' Opens the current row rather than e.RowIndex, so a double-click on a header cell still
        ' opens whichever row is current.
        If (DG.RowCount > 0) Then
            Dim F As FrmBNE1 = New FrmBNE1
            T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            GSearch(1) = "SELECT Number FROM Stock_A Order By Code"
            If (Users_Check(10)) Then
                F.Show(Me)
            Else
                F.ShowDialog(Me)
            End If
        End If
    End Sub
End Class
