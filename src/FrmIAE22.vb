Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Microsoft.VisualBasic.Strings

Public Class FrmIAE22
    ''' <summary>
    ''' Scratch value for the resize handler. It first holds GroupBox1's old width, then the change
    ''' in width, which is applied to the controls that shift or stretch.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' One DataTable is reused for the life of the form. Flex_Ref clears it, reloads it from the
    ''' grid query and binds it to DG.
    ''' </summary>
    Dim DT As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Field_List, Width_List, Caption1_List and Caption2_List are hidden ListBoxes used as four
    ''' parallel lists. Item i in each one describes the same grid column, so every add in
    ''' Get_Fields must touch all four to keep them the same length.
    ''' </summary>
    Dim Width_List As New ListBox()
    Dim Field_List As New ListBox()
    Dim Caption1_List As New ListBox()
    Dim Caption2_List As New ListBox()
    ''' <summary>
    ''' A HAVING clause from the filter dialog. It is appended right after the Group By of both the
    ''' grid query and the totals query, and is empty after Load.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' The WHERE clause built by Reading_Record. The grid query and the totals query both reuse it,
    ''' so the totals always cover the same date range and filters as the grid.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Passed to Read_Records and spliced into the grid SELECT between [Number] and [TypeE].
    ''' </summary>
    Dim STable As String

    ''' <summary>
    ''' Doubles each single quote so typed text can sit inside a '...' literal, for example O'Neil
    ''' becomes O''Neil. When DatabaseType is 2 it also doubles backslashes, so a\b becomes a\\b
    ''' only for that database type.
    ''' </summary>
    Private Function SqlStr(ByVal S As String) As String
        SqlStr = Replace(S, "'", "''")
        If DatabaseType = 2 Then SqlStr = Replace(SqlStr, "\", "\\")
    End Function

    ''' <summary>
    ''' Writes the WHERE clause into the ByRef argument. Only the date delimiter depends on
    ''' DatabaseType: quotes for types 0 and 2, # for type 1. With every text box blank, each Like
    ''' test becomes '%%', so only the date range and the fixed exclusions narrow the rows.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If DatabaseType = 0 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "'" & " And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "#" & " And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "'" & " And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each search box is matched as a substring against two columns: SCode against Code or
        ' Name, and CCode against CCode or Customer. Rows with CodeInv 4 and rows with the fixed
        ' NoInv text are always left out.
        SS = SS & " And ([Code] Like '%" & SqlStr(SCode.Text) & "%' OR [Name] Like '%" & SqlStr(SCode.Text) & "%') And ([CCode] Like '%" & SqlStr(CCode.Text) & "%'" &
            " OR [Customer] Like '%" & SqlStr(CCode.Text) & "%') And [NumInv] Like '%" & SqlStr(NumInv.Text) &
            "%' And [G_Name] Like '%" & SqlStr(BName.Text) & "%' And [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع'"
        ' Either end of the G_Code range may be blank. The bounds are quoted strings, so the
        ' comparison is lexical: "10" sorts before "9".
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlStr(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & SqlStr(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & SqlStr(F_Code.Text) & "' And G_Code <= '" & SqlStr(T_Code.Text) & "'"
        End If
        ' The group filter is an exact match and is added only when SGroup has text.
        If SGroup.Text <> "" Then SS = SS & " And [SGroup] = '" & SqlStr(SGroup.Text) & "'"
        ' While Is_SP is False, only rows with Number 0 pass. Load sets Is_SP to True before its
        ' first refresh.
        If Not Is_SP Then SS = SS & " And [Number] = 0"
        ' Replace_MySql is applied only after every part has been appended, so it receives the
        ' complete clause.
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub

    ''' <summary>
    ''' Rebuilds the column lists in the same order as the grid SELECT. It adds a hidden Number
    ''' column first (width 0), then the columns Read_Records returns for record 127, then hidden
    ''' TypeE, Gather and SVAT. This keeps list index i equal to grid column i for
    ''' Flex_Size_Caption.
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
        ' Read Records...
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 127)
        ' Users without right 0 get the SG_SolRet column at width 0. This matches S_Enabled hiding
        ' the profit labels for the same right.
        For i = 0 To Field_List.Items.Count - 1
            If Not Users_CheckL(0) And Field_List.Items(i) = "SG_SolRet" Then Width_List.Items(i) = 0
        Next
        Field_List.Items.Add("TypeE")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Field_List.Items.Add("Gather")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Field_List.Items.Add("SVAT")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
    End Sub

    ''' <summary>
    ''' Loads the column lists, then places the form 20 pixels from the main window's corner and
    ''' sizes it 40 pixels smaller. The size change raises SizeChanged, which reflows the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Call Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    Private Sub FrmIAE22_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next
        ' The old width is saved before GroupBox1 is resized, so the difference can be applied to
        ' the other controls. For example, 800 to 1000 gives Xi = 200: DG and the three search
        ' boxes widen by 200, and the labels and code boxes move 200 to the right.
        Xi = GroupBox1.Width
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
        ' The grid height is recomputed from the form height each time rather than adjusted by a
        ' difference.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' Each of the six total labels takes a sixth of SubTotal's width, rounded by CInt. For
        ' example, 900 gives 150 each.
        TQtyIn.Width = CInt(SubTotal.Width / 6)
        TQtyOut.Width = CInt(SubTotal.Width / 6)
        SumIn.Width = CInt(SubTotal.Width / 6)
        SumOut.Width = CInt(SubTotal.Width / 6)
        SumRet.Width = CInt(SubTotal.Width / 6)
        NH.Width = CInt(SubTotal.Width / 6)
    End Sub

    ''' <summary>
    ''' The print, export and P10 buttons need right 162 and P11 needs right 161, but only while the
    ''' grid has rows. P08 and the profit labels are set after the branch from right 0 alone, so
    ''' that line overrides P08 being disabled in the empty case.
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
        P08.Enabled = Users_CheckL(0)
        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Main refresh. It rebuilds SWhere, unbinds the grid, reloads DT with a grouped query on the
    ''' connection chosen by DatabaseType, then sizes and captions the columns. It resets the six
    ''' totals to zero and, if rows came back, runs an aggregate query over the same SWhere and
    ''' TSFilter to fill them.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        ' Clearing Err here stops an error left over from earlier steps under On Error Resume Next
        ' from being reported as a load failure.
        DT.Clear() : Err.Clear()
        If DatabaseType = 0 Then
            ' TSFilter follows the Group By, so it filters grouped rows. Each grid row is one
            ' distinct combination of the grouped columns, with SVAT taking VAT only when CodeInv
            ' is 6.
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT FROM Stock_F_G" & SWhere & " Group By [Number], [Rmoney], [Stock], [SGroup], [TSaleE], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [SsendE], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & " Order By [Date], [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader : DT.Load(GDR) : DG.DataSource = DT : GDR.Close : Call S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT FROM Stock_F_G" & SWhere & " Group By [Number], [Rmoney], [Stock], [SGroup], [TSaleE], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [SsendE], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & " Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader : DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close : Call S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & ", TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT FROM Stock_F_G" & SWhere & " Group By Number, Rmoney, Stock, SGroup, TSaleE, NumInv, Date, Code, Name, Ccode, Customer, SsendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & " Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader : DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close : Call S_Enabled()
        End If
        ' Any error from the load is shown once. The method then continues, so the grid is still
        ' sized and the totals are reset.
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical) : Err.Clear()
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        TQtyIn.Text = "Total In : 0"
        SumIn.Text = "Input Value : 0"
        TQtyOut.Text = "Total Sales : 0"
        SumOut.Text = "Sales Value : 0"
        SumRet.Text = "Profit Value : 0"
        NH.Text = "Profit Ratio : 0"
        ' Totals are queried only when the grid has rows; otherwise the zero texts set above stay.
        If DG.RowCount > 0 Then
            If DatabaseType = 0 Then
                ' Users_Check(33) decides whether G_SolRet and GG_Total are multiplied or divided
                ' by SolM. For example, GG_Total 100 with SolM 2 gives 200 in the first case and
                ' 50 in the second. The inner query groups like the grid but also drops a second
                ' fixed NoInv text, and the outer query sums all groups.
                If Users_Check(33) Then
                    ' TotalIn counts GG_Total only on rows whose QtyOut is 0, and TotalOut only on
                    ' rows whose QtyIn is 0. A row with both quantities nonzero adds to neither
                    ' value total.
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut, [Number], [Rmoney], [Stock], SGroup , [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Rmoney], [Stock], SGroup, [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & ") AS STable"
                Else
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut, [Number], [Rmoney], [Stock], SGroup , [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Rmoney], [Stock], SGroup, [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & ") AS STable"
                End If
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                TQtyIn.Text = "Total In : " & Math.Round(GDR.Item("SSQtyIn"), Users_Digits)
                SumIn.Text = "Input Value : " & Math.Round(GDR.Item("STotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(GDR.Item("SSQtyOut"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(GDR.Item("STotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(GDR.Item("SumRet"), Users_Digits)
                ' The profit ratio is profit over sales value as a percentage. For example, SumRet
                ' 150 and STotalOut 1000 give 15 %. A zero sales value shows 0 instead of
                ' dividing.
                If GDR.Item("STotalOut") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round((GDR.Item("SumRet") * 100) / GDR.Item("STotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                If Users_Check(33) Then
                    ' Same totals as the first provider, written with IIf instead of CASE and with
                    ' no alias on the derived table.
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [GG_Total] * [SolM], 0)) AS TotalOut, [Number], [Rmoney], [Stock], SGroup , [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Rmoney], [Stock], SGroup, [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & ")"
                Else
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [GG_Total] / [SolM], 0)) AS TotalOut, [Number], [Rmoney], [Stock], SGroup , [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Rmoney], [Stock], SGroup, [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & ")"
                End If
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                TQtyIn.Text = "Total In : " & Math.Round(AccessDR.Item("SSQtyIn"), Users_Digits)
                SumIn.Text = "Input Value : " & Math.Round(AccessDR.Item("STotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(AccessDR.Item("SSQtyOut"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(AccessDR.Item("STotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(AccessDR.Item("SumRet"), Users_Digits)
                If AccessDR.Item("STotalOut") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round((AccessDR.Item("SumRet") * 100) / AccessDR.Item("STotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                If Users_Check(33) Then
                    ' Same totals as the first provider, written without bracketed names.
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 THEN GG_Total * SolM ELSE 0 END) AS TotalOut, Number, Rmoney, Stock, SGroup, Tsale, NumInv, Date, Code, Name, Ccode, Customer, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' Group By Number, Rmoney, Stock, SGroup, Tsale, NumInv, Date, Code, Name, Ccode, Customer, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & ") AS STable"
                Else
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 THEN GG_Total / SolM ELSE 0 END) AS TotalOut, Number, Rmoney, Stock, SGroup, Tsale, NumInv, Date, Code, Name, Ccode, Customer, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' Group By Number, Rmoney, Stock, SGroup, Tsale, NumInv, Date, Code, Name, Ccode, Customer, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & ") AS STable"
                End If
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                TQtyIn.Text = "Total In : " & Math.Round(MyDR.Item("SSQtyIn"), Users_Digits)
                SumIn.Text = "Input Value : " & Math.Round(MyDR.Item("STotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(MyDR.Item("SSQtyOut"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(MyDR.Item("STotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(MyDR.Item("SumRet"), Users_Digits)
                If MyDR.Item("STotalOut") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round((MyDR.Item("SumRet") * 100) / MyDR.Item("STotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs for every cell being formatted and resets the grid-wide colours: light green rows
    ''' alternating with white.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen : DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reruns the query with the current filters.
    ''' </summary>
    Private Sub FrmIAE22_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP is False while Read_Group fills SGroup, so the SGroup change handler skips refreshing.
    ''' It is then set True, and one explicit Flex_Ref loads the grid. TSFilter is cleared so a new
    ''' form starts unfiltered.
    ''' </summary>
    Private Sub FrmIAE22_Load(sender As Object, e As EventArgs) Handles Me.Load
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F") : TSFilter = ""
        Call Read_Group(SGroup)
        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub

    Private Sub FrmIAE22_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(sender As Object, e As EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the filter dialog for record 127, the same record Get_Fields uses. On PassGo, the
    ''' first five characters of SFilter are replaced with " HAVING ". For example, " And [Qty] &gt;
    ''' 5" becomes " HAVING [Qty] &gt; 5". An empty SFilter clears the filter.
    ''' </summary>
    Private Sub P02_Click(sender As Object, e As EventArgs) Handles P02.Click
        T_NumRec = 127
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            If SFilter <> "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter : Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The header shows the date range and the footer repeats the six total labels before the grid
    ''' is printed.
    ''' </summary>
    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        Header = "Daily Categories Statement - From " & FDate.Value & " To " & TDate.Value
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Restores the default date range from "Stock_F" and refreshes; the other filters are kept.
    ''' </summary>
    Private Sub P07_Click(sender As Object, e As EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' After the column setup dialog for record 127 succeeds, the lists are rebuilt before the
    ''' refresh so captions and widths match the new columns.
    ''' </summary>
    Private Sub P08_Click(sender As Object, e As EventArgs) Handles P08.Click
        T_NumRec = 127
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(sender As Object, e As EventArgs) Handles P09.Click
        ' The export dialog receives the grid itself, so it sees the rows currently shown.
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Passes the value in grid column 8 of the current row to FrmIAE25 through tGroup. That index
    ''' depends on the column order built by Get_Fields. The form opens modeless when
    ''' Users_Check(10) is set, otherwise modal.
    ''' </summary>
    Private Sub P11_Click(sender As Object, e As EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim FrmIAE25 As New FrmIAE25()
            DG.Focus() : tGroup = DG(8, DG.CurrentRow.Index).Value
            If Users_Check(10) Then
                FrmIAE25.Show(Me)
            Else
                FrmIAE25.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Despite its name, this handles SGroup. It returns early while Is_SP is False, as during
    ''' Load.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SGroup.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Call Flex_Ref()
    End Sub

    Private Sub SName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BName.KeyDown, SGroup.KeyDown, NumInv.KeyDown, FDate.KeyDown, TDate.KeyDown
        ' Enter in any of these search fields reruns the query.
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' F4 needs right 1 and opens FrmALE1 seeded through the shared tName, tCode and FoFo. A result
    ''' of 1 or 6 (OK or Yes) copies column 2 of the chosen row into SCode. Enter refreshes instead.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim FrmALE1 As New FrmALE1() : Dim i As Integer
            tName = SCode.Text : tCode = "" : FoFo = 0
            i = FrmALE1.ShowDialog(Me)
            If i = 1 Or i = 6 Then SCode.Text = FrmALE1.DG(2, FrmALE1.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Works like the SCode lookup but uses FrmALE5 and leaves FoFo unchanged.
    ''' </summary>
    Private Sub CCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim FrmALE5 As New FrmALE5() : Dim i As Integer
            tName = CCode.Text : tCode = ""
            i = FrmALE5.ShowDialog(Me)
            If i = 1 Or i = 6 Then CCode.Text = FrmALE5.DG(2, FrmALE5.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The item lookup needs right 11 and is narrowed to the selected group through tGroup. Column
    ''' 1 of the chosen row becomes the lower G_Code bound.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim FrmBLE1 As New FrmBLE1() : Dim i As Integer
            tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            i = FrmBLE1.ShowDialog(Me)
            If i = 1 Or i = 6 Then F_Code.Text = FrmBLE1.DG(1, FrmBLE1.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as F_Code, filling the upper G_Code bound.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim FrmBLE1 As New FrmBLE1() : Dim i As Integer
            tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            i = FrmBLE1.ShowDialog(Me)
            If i = 1 Or i = 6 Then T_Code.Text = FrmBLE1.DG(1, FrmBLE1.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub DG_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' SuppressKeyPress keeps the grid from moving to the next row before the current row
            ' is opened.
            e.SuppressKeyPress = True : Call Open_Form()
        End If
    End Sub

    Private Sub DG_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Call Open_Form()
    End Sub

    ''' <summary>
    ''' Reads the record whose Number is in column 0 of the current row. It stores CodeInv in
    ''' tNumInv and Number in T_NumRec for the form being opened, then opens FrmSNE1, FrmSNE2 or
    ''' FrmSNE3 for CodeInv 8, 9 or 10.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        ' Resetting tNumInv means that when no row is found, Select Case matches nothing and no
        ' form opens.
        tNumInv = 0
        If DatabaseType = 0 Then
            ' Val turns a non-numeric cell into 0, so the lookup then targets Number 0.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader()
            GDR.Read()
            If GDR.HasRows Then
                tNumInv = GDR.Item("CodeInv")
                T_NumRec = GDR.Item("Number")
            End If
            GDR.Close()
            Is_Save(3) = False
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            If AccessDR.HasRows Then
                tNumInv = AccessDR.Item("CodeInv")
                T_NumRec = AccessDR.Item("Number")
            End If
            AccessDR.Close()
            Is_Save(3) = False
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            If MyDR.HasRows Then
                tNumInv = MyDR("CodeInv")
                T_NumRec = MyDR("Number")
            End If
            MyDR.Close()
            Is_Save(3) = False
        End If
        ' Set before the form is chosen, so whichever form opens sees the current value of right
        ' 102.
        New_Edit(18) = Users_CheckL(102)
        ' Any other CodeInv, including 0 from a failed lookup, opens nothing.
        Select Case tNumInv
            Case 8
                Dim FrmSNE1 As New FrmSNE1()
                ' Users_Check(10) opens the form modeless; otherwise it is modal and blocks until
                ' closed.
                If Users_Check(10) Then
                    FrmSNE1.Show(Me)
                Else
                    FrmSNE1.ShowDialog(Me)
                End If
            Case 9
                Dim FrmSNE2 As New FrmSNE2()
                If Users_Check(10) Then
                    FrmSNE2.Show(Me)
                Else
                    FrmSNE2.ShowDialog(Me)
                End If
            Case 10
                Dim FrmSNE3 As New FrmSNE3()
                If Users_Check(10) Then
                    FrmSNE3.Show(Me)
                Else
                    FrmSNE3.ShowDialog(Me)
                End If
        End Select
    End Sub
End Class
