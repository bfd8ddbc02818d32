Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmIAA28
    Dim Xi As Integer
    Dim DT As New DataTable
    Dim Ok As Boolean = False
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    Dim TSFilter As String
    Dim SWhere As String
    Dim STable As String
    ''' <summary>
    ''' SqlText doubles each single quote so user text fits inside a '...' literal, and for
    ''' DatabaseType 2 it also doubles each backslash, since MySQL treats backslash as an escape in
    ''' string literals; for example O'Ne\x becomes O''Ne\\x.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        SqlText = Replace(S, "'", "''")
        If DatabaseType = 2 Then SqlText = Replace(SqlText, "\", "\\")
    End Function
    ''' <summary>
    ''' Reading_Record rebuilds the whole WHERE clause into SS from the form's current filters, so
    ''' Flex_Ref must call it before every query. Date bounds are quoted strings for types 0 and 2
    ''' and #...# literals for type 1.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next

        If DatabaseType = 0 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each text box adds a Like '%text%' test, so an empty box still matches any non-null
        ' value. Rows with CodeInv 4 or the fixed NoInv text are always excluded.
        SS = SS & " And ([Code] Like '%" & SqlText(SCode.Text) & "%' OR [Name] Like '%" & SqlText(SCode.Text) & "%')" & " And ([CCode] Like '%" & SqlText(CCode.Text) & "%' OR [Customer] Like '%" & SqlText(CCode.Text) & "%')" & " And [NumInv] Like '%" & SqlText(NumInv.Text) & "%'" & " And [G_Name] Like '%" & SqlText(BName.Text) & "%'" & " And [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع'"

        ' The code range takes three shapes: only the from box gives >=, only the to box gives <=,
        ' and both give both bounds. When both are blank, no bound is added.
        If Not Trim(F_Code.Text) = "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Not Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Not Trim(F_Code.Text) = "" And Not Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "' And G_Code <= '" & SqlText(T_Code.Text) & "'"
        End If
        If Not SGroup.Text = "" Then
            SS = SS & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        End If
        ' The Stock = '' condition is added only while Is_SP is False. Load sets Is_SP to True
        ' before its first Flex_Ref, so that refresh runs without it.
        If Is_SP = False Then
            SS = SS & " And [Stock] = ''"
        End If
        ' Replace_MySql runs last, over the finished clause. Brackets written above therefore
        ' still pass through it for MySQL, while the MySQL queries in Flex_Ref write their own
        ' Group By and Order By without brackets.
        If DatabaseType = 2 Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    Private Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 33)
        For I As Integer = 0 To Field_List.Items.Count - 1
            If Users_CheckL(17) = False And Field_List.Items(I) = "SFQty" Then Width_List.Items(I) = 0
            If Users_CheckL(17) = False And Field_List.Items(I) = "SumIn1" Then Width_List.Items(I) = 0
            If Users_CheckL(17) = False And Field_List.Items(I) = "SumIn2" Then Width_List.Items(I) = 0
            If Users_CheckL(17) = False And Field_List.Items(I) = "SumIn3" Then Width_List.Items(I) = 0
            If Users_CheckL(18) = False And Field_List.Items(I) = "SumOut" Then Width_List.Items(I) = 0
            If Users_CheckL(0) = False And Field_List.Items(I) = "SG_SolRet" Then Width_List.Items(I) = 0
        Next
    End Sub
    ''' <summary>
    ''' The form is placed 20 from the top-left and sized from FrmMain. The size change raises
    ''' SizeChanged, which lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Xi is the old GroupBox1 width, read before that width changes, subtracted from the new one.
    ''' For example, a group of 800 in a form of 1000 becomes 960, so Xi is 160. DG and the two code
    ''' boxes then widen by 160, and the right-hand labels and inputs move right by 160.
    ''' </summary>
    Private Sub FrmIAA28_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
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

        ' DG takes the height left after the toolbar, the filter group and the totals strip, less
        ' 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The five totals labels share SubTotal equally, so a width of 1000 gives each label 200.
        SumIn1.Width = CInt(SubTotal.Width / 5)
        SumIn2.Width = CInt(SubTotal.Width / 5)
        SumIn3.Width = CInt(SubTotal.Width / 5)
        SumOut.Width = CInt(SubTotal.Width / 5)
        SG_SolRet.Width = CInt(SubTotal.Width / 5)
    End Sub
    ''' <summary>
    ''' With rows present, P06, P09 and P10 follow flag 162 and P11 follows flag 161. P08 is set
    ''' after the If from flag 17 in both cases, so that assignment wins over the False in the empty
    ''' branch.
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
    ''' Flex_Ref rebuilds SWhere, unbinds DG and empties DT, loads one grouped query for the active
    ''' backend, and rebinds. It then applies captions and widths and fills the totals labels from a
    ''' second query.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo ErrHandler

        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        If DatabaseType = 0 Then
            ' Grouping by Stock and SGroup yields one row per pair. TSFilter, either empty or a
            ' HAVING clause, must sit between Group By and Order By.
            GSQLCmd = New SqlClient.SqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup]" & TSFilter & " Order By [SGroup], [Stock]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            ' The reader is closed before S_Enabled and before the totals query, which reuses this
            ' same command object.
            GDR.Close()
            S_Enabled()

        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup]" & TSFilter & " Order By [SGroup], [Stock]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()

        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By Stock, SGroup" & TSFilter & " Order By SGroup, Stock", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()

        End If
        ' Flex_Size_Caption applies Caption2_List and Width_List to DG, so widths zeroed in
        ' Get_Fields hide those columns.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' The labels are reset to zero first, so an empty result still shows zero totals.
        SumIn1.Text = "تكلفة الإدخال : 0"
        SumIn2.Text = "تكلفة المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0"
        SumIn3.Text = "تكلفة المتبقي : 0"
        SG_SolRet.Text = "قيمة الربح : 0"
        If DG.RowCount > 0 Then
            If DatabaseType = 0 Then
                ' Summing over the grouped query used as a subquery makes the totals honour the
                ' same WHERE and HAVING filters as the visible rows.
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup]" & TSFilter & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Each sum is rounded to Users_Digits decimal places before display.
                SumIn1.Text = "تكلفة الإدخال : " & Math.Round(GDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "تكلفة المبيعات : " & Math.Round(GDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR("SSumOut"), Users_Digits)
                SumIn3.Text = "تكلفة المتبقي : " & Math.Round(GDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(GDR("SSG_SolRet"), Users_Digits)
                GDR.Close()

            ElseIf DatabaseType = 1 Then
                ' The Access form of the subquery has no alias, while the other two backends name
                ' it STable.
                AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup]" & TSFilter & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                SumIn1.Text = "تكلفة الإدخال : " & Math.Round(AccessDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "تكلفة المبيعات : " & Math.Round(AccessDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR("SSumOut"), Users_Digits)
                SumIn3.Text = "تكلفة المتبقي : " & Math.Round(AccessDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SSG_SolRet"), Users_Digits)
                AccessDR.Close()

            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By Stock, SGroup" & TSFilter & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                SumIn1.Text = "تكلفة الإدخال : " & Math.Round(MyDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "تكلفة المبيعات : " & Math.Round(MyDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR("SSumOut"), Users_Digits)
                SumIn3.Text = "تكلفة المتبقي : " & Math.Round(MyDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(MyDR("SSG_SolRet"), Users_Digits)
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
ErrHandler:
        ' Resume leaves the handler first, so a failing Close below cannot escape Flex_Ref; the
        ' reader is closed before the message box waits.
        Dim ErrMsg As String = Err.Description
        Resume ErrClose
ErrClose:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        ' Only the reader of the active backend is closed. The IsNot Nothing test covers a failure
        ' that happens before any reader was opened.
        If DatabaseType = 0 AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = 1 AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = 2 AndAlso MyDR IsNot Nothing Then MyDR.Close()
        MsgBox(ErrMsg, MsgBoxStyle.Critical)
    End Sub
    ''' <summary>
    ''' The event fires for every cell being formatted. It sets the grid-wide styles so rows
    ''' alternate between light green and white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmIAA28_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Is_SP stays False while Read_Group fills SGroup, so selection changes during setup skip
    ''' refreshing. Get_Dates sets the default range from Stock_F, and a single Flex_Ref then runs
    ''' once everything is ready.
    ''' </summary>
    Private Sub FrmIAA28_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        TSFilter = ""
        Read_Group(SGroup)
        Call Auto_Size()
        '=============================================
        Is_SP = True
        Call Flex_Ref()
    End Sub
    Private Sub FrmIAA28_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(sender As System.Object, e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The filter dialog works on report 33 and sets PassGo and SFilter.
    ''' </summary>
    Private Sub P02_Click(sender As System.Object, e As System.EventArgs) Handles P02.Click
        T_NumRec = 33
        FrmFilterA.ShowDialog(Me)

        If PassGo Then
            ' Mid(SFilter, 6) drops the first five characters; for example " And Qty > 0" becomes
            ' " HAVING Qty > 0". An empty SFilter leaves TSFilter empty, which clears any earlier
            ' filter.
            If SFilter <> "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Header and Footer are shared values read by the printer class. The footer copies the totals
    ''' labels as they stand, so it reflects the last refresh.
    ''' </summary>
    Private Sub P06_Click(sender As System.Object, e As System.EventArgs) Handles P06.Click
        Header = "حركة إجمالي المجموعات - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SumIn1.Text & "    " & SumIn2.Text & "    " & SumOut.Text & "    " & SumIn3.Text & "    " & SG_SolRet.Text

        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' Only the dates are reset to their defaults; the other filters keep their text.
    ''' </summary>
    Private Sub P07_Click(sender As System.Object, e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' After FrmFixedA changes the column setup, Get_Fields must run before Flex_Ref so the new
    ''' widths and captions apply.
    ''' </summary>
    Private Sub P08_Click(sender As System.Object, e As System.EventArgs) Handles P08.Click
        T_NumRec = 33
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(sender As System.Object, e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' The value in column 1 of the current row is passed through tGroup to a new FrmIAA25. The
    ''' form opens modeless when Users_Check(10) is True and modal otherwise.
    ''' </summary>
    Private Sub P11_Click(sender As System.Object, e As System.EventArgs) Handles P11.Click
        On Error Resume Next

        If DG.RowCount > 0 Then
            Dim TForm As New FrmIAA25
            DG.Focus()
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
            If Users_Check(10) = True Then
                Call TForm.Show(Me)
            Else
                Call TForm.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' This handler is attached to SGroup. It refreshes on every selection except while Is_SP is
    ''' False during Load.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Call Flex_Ref()
    End Sub
    Private Sub SName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles BName.KeyDown, NumInv.KeyDown, FDate.KeyDown, TDate.KeyDown, SGroup.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' With flag 1, F4 opens FrmALA1 seeded through tName, tCode and FoFo. A result of 1 or 6 (OK
    ''' or Yes) copies column 2 of the chosen row into SCode, and Enter refreshes instead.
    ''' </summary>
    Private Sub SCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim TForm As New FrmALA1
            tName = SCode.Text
            tCode = ""
            FoFo = 0
            Dim A As Integer = TForm.ShowDialog(Me)
            If A = 1 Or A = 6 Then
                SCode.Text = TForm.DG(2, TForm.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' This works the same as the SCode lookup but uses FrmALA5 and leaves FoFo untouched.
    ''' </summary>
    Private Sub CCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim TForm As New FrmALA5
            tName = CCode.Text
            tCode = ""
            Dim A As Integer = TForm.ShowDialog(Me)
            If A = 1 Or A = 6 Then
                CCode.Text = TForm.DG(2, TForm.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' With flag 11, F4 opens FrmBLA1 seeded with the typed code and the current SGroup text. An OK
    ''' or Yes result copies column 1 of the chosen row back.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim TForm As New FrmBLA1
            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim A As Integer = TForm.ShowDialog(Me)
            If A = 1 Or A = 6 Then
                F_Code.Text = TForm.DG(1, TForm.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' This mirrors F_Code_KeyDown for the upper bound of the code range.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim TForm As New FrmBLA1
            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim A As Integer = TForm.ShowDialog(Me)
            If A = 1 Or A = 6 Then
                T_Code.Text = TForm.DG(1, TForm.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' SuppressKeyPress also marks the key handled, so no KeyPress event follows any key pressed in
    ''' DG.
    ''' </summary>
    Private Sub DG_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        e.SuppressKeyPress = True
    End Sub
End Class
