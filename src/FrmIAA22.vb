Imports Microsoft.VisualBasic
Imports System
Imports System.Management
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports MySql.Data

Public Class FrmIAA22
    Dim Xi As Integer, DT As New DataTable(), Ok As Boolean = False
    Dim Width_List As New ListBox, Field_List As New ListBox, Caption1_List As New ListBox, Caption2_List As New ListBox
    Dim TSFilter As String, SWhere As String, STable As String

    ''' <summary>
    ''' Escapes a value for use inside a single-quoted SQL literal by doubling each apostrophe, and
    ''' for DatabaseType 2 also doubling each backslash. Nothing becomes an empty string. Example:
    ''' O'Neil becomes O''Neil, and on type 2 a\b becomes a\\b.
    ''' </summary>
    Private Function Q_Text(ByVal S As String) As String
        If S Is Nothing Then Return ""
        S = Replace(S, "'", "''")
        If DatabaseType = 2 Then S = Replace(S, "\", "\\")
        Return S
    End Function
    ''' <summary>
    ''' Builds the whole WHERE clause into SS, which is passed by reference. The date bounds come
    ''' from FDate and TDate formatted with R_Date. Types 0 and 2 quote the dates with apostrophes,
    ''' and type 1 uses # delimiters.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If DatabaseType = 0 Then
            SS = " Where [Date] Between '" + Format(FDate.Value, R_Date) + "' And '" + Format(TDate.Value, R_Date) + "'"
        ElseIf DatabaseType = 1 Then
            SS = " Where [Date] Between #" + Format(FDate.Value, R_Date) + "# And #" + Format(TDate.Value, R_Date) + "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where [Date] Between '" + Format(FDate.Value, R_Date) + "' And '" + Format(TDate.Value, R_Date) + "'"
        End If
        ' SCode is matched against both Code and Name, and CCode against both CCode and Customer,
        ' with OR inside each pair. Every text box uses Like '%…%', so an empty box matches any
        ' non-null value. Rows with CodeInv 4, and rows whose NoInv equals the literal, are
        ' excluded on every refresh.
        SS = SS + " And ([Code] Like '%" + Q_Text(SCode.Text) + "%' OR [Name] Like '%" + Q_Text(SCode.Text) + "%') And ([CCode] Like '%" + Q_Text(CCode.Text) + "%' OR [Customer] Like '%" + Q_Text(CCode.Text) + "%') And [NumInv] Like '%" + Q_Text(NumInv.Text) + "%' And [G_Name] Like '%" + Q_Text(BName.Text) + "%' And [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع'"

        ' Item code range. Only a from-value gives >=, only a to-value gives <=, and both give an
        ' inclusive range. Boxes that are blank after Trim add nothing.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS + " And G_Code >= '" + Q_Text(F_Code.Text) + "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS + " And G_Code <= '" + Q_Text(T_Code.Text) + "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS + " And G_Code >= '" + Q_Text(F_Code.Text) + "' And G_Code <= '" + Q_Text(T_Code.Text) + "'"
        End If

        ' The group filter is an exact match and is skipped when SGroup is empty.
        If SGroup.Text <> "" Then
            SS = SS + " And [SGroup] = '" + Q_Text(SGroup.Text) + "'"
        End If

        ' While Is_SP is False, only rows with Number = 0 pass. Load sets Is_SP to True before its
        ' first refresh.
        If Not Is_SP Then
            SS = SS + " And [Number] = 0"
        End If

        ' The clause is built with bracketed names. For type 2 the whole string is passed through
        ' Replace_MySql before the queries in Flex_Ref use it.
        If DatabaseType = 2 Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the four parallel column lists in lockstep, so index i in each list describes grid
    ''' column i. The order is Number first, then the columns Read_Records returns for record 27,
    ''' then TypeE, Gather and SVAT. This matches the SELECT order in Flex_Ref, which
    ''' Flex_Size_Caption relies on.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        ' Number is column 0 with width 0. Open_Form reads column 0 of the current row to find the
        ' record.
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 27)

        ' When Users_CheckL(0) is False, the SG_SolRet column gets width 0. S_Enabled uses the
        ' same check to show or hide the profit labels.
        For I = 0 To Field_List.Items.Count - 1
            If Users_CheckL(0) = False And Field_List.Items(I) = "SG_SolRet" Then
                Width_List.Items(I) = 0
            End If
        Next I

        ' The three trailing columns get width 0 and empty captions.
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
    ''' Column lists must be filled before the first Flex_Ref. Setting Width and Height raises
    ''' SizeChanged, which lays out the child controls.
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
    ''' Xi is the change in GroupBox1 width, new minus old. Controls are shifted or widened by that
    ''' delta. Example: the form grows so GroupBox1 goes from 960 to 1160, Xi = 200, and the labels
    ''' move 200 pixels while DG, SCode, CCode and SubTotal grow by 200.
    ''' </summary>
    Private Sub FrmIAA22_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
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
        ' DG takes the height left after the toolbar, the filter box and the totals strip, minus a
        ' fixed 62. The six totals labels each get one sixth of SubTotal's width.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub
    ''' <summary>
    ''' With rows loaded, P06, P09 and P10 follow permission 162 and P11 follows 161. With no rows
    ''' they are all disabled. P08 is then set again from Users_CheckL(0) in both cases, as are the
    ''' profit labels.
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
    ''' Refresh sequence: rebuild SWhere, unbind and clear the grid and DT, run the grouped query
    ''' for the active backend, load the reader into DT and rebind it, then size the columns and
    ''' recompute the totals. Each invoice Number yields one row per distinct combination of the
    ''' grouped header columns. Rows are ordered by Date, then Number.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)

        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        ' Clearing Err here means the later Err.Number check reports only failures from the query,
        ' not errors skipped earlier under On Error Resume Next.
        DT.Clear() : Err.Clear()

        If DatabaseType = 0 Then
            ' TSFilter is inserted after GROUP BY and before ORDER BY, so it must be empty or a
            ' complete HAVING clause. The SVAT expression appears in both SELECT and GROUP BY,
            ' because a selected non-aggregate must be grouped.
            GSQLCmd = New SqlCommand("SELECT [Number], " + STable + ", [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT FROM Stock_F_G" + SWhere + " Group By [Number], [Rmoney], [Stock], [SGroup], [Tsale] , [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend] , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" + TSFilter + " Order By [Date], [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = 1 Then
            ' Access variant of the same query, using IIf in place of CASE.
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " + STable + ", [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT FROM Stock_F_G" + SWhere + " Group By [Number], [Rmoney], [Stock], [SGroup], [Tsale] , [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend] , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" + TSFilter + " Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT Number, " + STable + ", TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT FROM Stock_F_G" + SWhere + " Group By Number, Rmoney, Stock, SGroup, Tsale , NumInv, Date, Code, Name, Ccode, Customer, Ssend , TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" + TSFilter + " Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            Call S_Enabled()
        End If
        ' Under Resume Next, a failed query falls through to here. The error is shown once, and
        ' execution goes on so the column sizing and the zeroed totals still run.
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical) : Err.Clear()

        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' Totals start at zero and stay there when the grid is empty.
        TQtyIn.Text = "مجموع الإدخال : 0"
        SumIn.Text = "قيمة الإدخال : 0"
        TQtyOut.Text = "مجموع المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0"
        SumRet.Text = "قيمة الربح : 0"
        NH.Text = "نسبة الربح : 0"

        ' Totals query. The inner select regroups the same rows as the grid, also dropping rows
        ' whose NoInv equals the second literal, and computes per-group quantity sums, profit and
        ' in/out values. The outer select adds these into one row. A line counts toward TotalIn
        ' only when QtyOut = 0, and toward TotalOut only when QtyIn = 0.
        If DG.RowCount > 0 Then
            If DatabaseType = 0 Then
                ' Users_Check(33) decides whether G_SolRet and GG_Total are multiplied or divided
                ' by SolM. Example: GG_Total 50 and SolM 2 give 100 when the check is set, and 25
                ' otherwise.
                If Users_Check(33) Then
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut, [Number], [Rmoney], [Stock], SGroup , [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" + SWhere + " And [NoInv] <> 'تصحيح' Group By [Number], [Rmoney], [Stock], SGroup, [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" + TSFilter + ") AS STable"
                Else
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut, [Number], [Rmoney], [Stock], SGroup , [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" + SWhere + " And [NoInv] <> 'تصحيح' Group By [Number], [Rmoney], [Stock], SGroup, [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" + TSFilter + ") AS STable"
                End If
                GDR = GSQLCmd.ExecuteReader
                ' Read is called once, because the outer aggregate returns a single row.
                GDR.Read()
                TQtyIn.Text = "مجموع الإدخال : " & Math.Round(GDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "قيمة الإدخال : " & Math.Round(GDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(GDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR("STotalOut"), Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(GDR("SumRet"), Users_Digits)
                ' The margin is SumRet × 100 / STotalOut, rounded to Users_Digits, and skipped
                ' when sales are zero. Example: SumRet 150 and STotalOut 1000 give 15 %.
                If GDR("STotalOut") <> 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round(GDR("SumRet") * 100 / GDR("STotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : 0"
                End If
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                If Users_Check(33) Then
                    ' The Access derived table has no alias, and its VAT expression is unnamed.
                    ' The outer select reads only the five named sums.
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [GG_Total] * [SolM], 0)) AS TotalOut, [Number], [Rmoney], [Stock], SGroup , [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" + SWhere + " And [NoInv] <> 'تصحيح' Group By [Number], [Rmoney], [Stock], SGroup, [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" + TSFilter + ")"
                Else
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [GG_Total] / [SolM], 0)) AS TotalOut, [Number], [Rmoney], [Stock], SGroup , [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" + SWhere + " And [NoInv] <> 'تصحيح' Group By [Number], [Rmoney], [Stock], SGroup, [Tsale], [NumInv], [Date], [Code], [Name], [Ccode], [Customer], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" + TSFilter + ")"
                End If
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                TQtyIn.Text = "مجموع الإدخال : " & Math.Round(AccessDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "قيمة الإدخال : " & Math.Round(AccessDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(AccessDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR("STotalOut"), Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SumRet"), Users_Digits)
                If AccessDR("STotalOut") <> 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round(AccessDR("SumRet") * 100 / AccessDR("STotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : 0"
                End If
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                If Users_Check(33) Then
                    ' MySQL variant with unbracketed names, otherwise identical to the SQL Server
                    ' query.
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 THEN GG_Total * SolM ELSE 0 END) AS TotalOut, Number, Rmoney, Stock, SGroup, Tsale, NumInv, Date, Code, Name, Ccode, Customer, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" + SWhere + " And NoInv <> 'تصحيح' Group By Number, Rmoney, Stock, SGroup, Tsale, NumInv, Date, Code, Name, Ccode, Customer, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" + TSFilter + ") AS STable"
                Else
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 THEN GG_Total / SolM ELSE 0 END) AS TotalOut, Number, Rmoney, Stock, SGroup, Tsale, NumInv, Date, Code, Name, Ccode, Customer, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" + SWhere + " And NoInv <> 'تصحيح' Group By Number, Rmoney, Stock, SGroup, Tsale, NumInv, Date, Code, Name, Ccode, Customer, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" + TSFilter + ") AS STable"
                End If
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                TQtyIn.Text = "مجموع الإدخال : " & Math.Round(MyDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "قيمة الإدخال : " & Math.Round(MyDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(MyDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR("STotalOut"), Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(MyDR("SumRet"), Users_Digits)
                If MyDR("STotalOut") <> 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round(MyDR("SumRet") * 100 / MyDR("STotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : 0"
                End If
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs on every cell formatting event and sets the grid-wide colours: light green base rows
    ''' and white alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmIAA22_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form and F5 reruns the refresh with the current filters.
        If e.KeyCode = Windows.Forms.Keys.Escape Then Me.Close()
        If e.KeyCode = Windows.Forms.Keys.F5 Then Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Is_SP stays False while the dates and the group list are filled, so SGroup's
    ''' SelectedIndexChanged handler exits without refreshing. Auto_Size fills the column lists,
    ''' then one refresh runs with Is_SP True.
    ''' </summary>
    Private Sub FrmIAA22_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        ' TSFilter starts empty, so the first refresh uses no HAVING clause.
        TSFilter = ""
        Call Read_Group(SGroup)

        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub
    Private Sub FrmIAA22_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Opens the filter dialog for record 27. On PassGo, SFilter loses its first five characters
    ''' and gets HAVING in front. For example, " And X &gt; 0" becomes " HAVING X &gt; 0". An empty
    ''' SFilter stays empty and clears the HAVING.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 27
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            If SFilter <> "" Then SFilter = " HAVING " + Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' The print header carries the date range, and the footer joins the six totals labels as
        ' currently shown.
        Header = "الحركة اليومية للمجموعات - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = TQtyIn.Text + "    " + SumIn.Text + "    " + TQtyOut.Text + "    " + SumOut.Text + "    " + SumRet.Text + "    " + NH.Text
        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range with Get_Dates and refreshes.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click
        ' Column setup dialog for record 27. On PassGo, the lists are rebuilt before the refresh,
        ' so Flex_Size_Caption applies the new widths and captions.
        T_NumRec = 27
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Passes the value in column 8 of the current row through tGroup. Which field that is depends
    ''' on the order Get_Fields produces. Users_Check(10) chooses a modeless or a modal window.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        Dim A As New FrmIAA25
        DG.Focus()
        tGroup = DG(8, DG.CurrentRow.Index).Value
        If Users_Check(10) = True Then
            A.Show(Me)
        Else
            A.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Bound to SGroup despite its name. It does nothing while Is_SP is False, which keeps Load's
    ''' list fill from triggering refreshes.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter in any of these filter boxes reruns the query.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BName.KeyDown, SGroup.KeyDown, FDate.KeyDown, TDate.KeyDown, NumInv.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' With permission 1, F4 opens the FrmALA1 lookup seeded through tName. A dialog result of 1
    ''' (OK) or 6 (Yes) copies column 2 of the chosen row into SCode. Enter refreshes.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Windows.Forms.Keys.F4 And Users_CheckL(1) = True Then
            Dim Y As Integer, X As New FrmALA1
            tName = SCode.Text : tCode = "" : FoFo = 0
            Y = X.ShowDialog(Me)
            If Y = 1 Or Y = 6 Then SCode.Text = X.DG(2, X.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Windows.Forms.Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Same lookup pattern for the customer box, using FrmALA5 and its column 2.
    ''' </summary>
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Windows.Forms.Keys.F4 And Users_CheckL(1) = True Then
            Dim Y As Integer, X As New FrmALA5
            tName = CCode.Text : tCode = ""
            Y = X.ShowDialog(Me)
            If Y = 1 Or Y = 6 Then CCode.Text = X.DG(2, X.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Windows.Forms.Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' With permission 11, F4 opens FrmBLA1 seeded with the typed code and the current group, and
    ''' takes column 1 of the chosen row as the lower bound.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Windows.Forms.Keys.F4 And Users_CheckL(11) = True Then
            Dim Y As Integer, X As New FrmBLA1
            tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            Y = X.ShowDialog(Me)
            If Y = 1 Or Y = 6 Then F_Code.Text = X.DG(1, X.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Windows.Forms.Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Same lookup as F_Code, filling the upper bound of the code range.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Windows.Forms.Keys.F4 And Users_CheckL(11) = True Then
            Dim Y As Integer, X As New FrmBLA1
            tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            Y = X.ShowDialog(Me)
            If Y = 1 Or Y = 6 Then T_Code.Text = X.DG(1, X.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Windows.Forms.Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' SuppressKeyPress stops the grid from also moving to the next row, so the record opened is
    ''' the current one.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Call Open_Form()
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Call Open_Form()
    End Sub
    ''' <summary>
    ''' Looks up the Stock_F_G row whose Number matches column 0 of the current row. Val turns the
    ''' cell into a number for the unquoted comparison. CodeInv goes into tNumInv and Number into
    ''' T_NumRec. If no row matches, tNumInv stays 0 and no form opens.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        tNumInv = 0
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows Then
                tNumInv = GDR("CodeInv")
                T_NumRec = GDR("Number")
            End If
            GDR.Close()
            Is_Save(3) = False
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                tNumInv = AccessDR("CodeInv")
                T_NumRec = AccessDR("Number")
            End If
            AccessDR.Close()
            Is_Save(3) = False
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                tNumInv = MyDR("CodeInv")
                T_NumRec = MyDR("Number")
            End If
            MyDR.Close()
            Is_Save(3) = False
        End If

        ' New_Edit(18) is set from permission 102 before the form opens. CodeInv 8, 9 and 10 each
        ' open their own form, modeless when Users_Check(10) is set. Any other value opens
        ' nothing.
        New_Edit(18) = Users_CheckL(102)
        Select Case tNumInv
            Case 8
                Dim X08 As New FrmQUABELIX1
                If Users_Check(10) = True Then
                    X08.Show(Me)
                Else
                    X08.ShowDialog(Me)
                End If
            Case 9
                Dim XO9 As New FrmQUABELIX2
                If Users_Check(10) = True Then
                    XO9.Show(Me)
                Else
                    XO9.ShowDialog(Me)
                End If
            Case 10
                Dim X10 As New FrmQUABELIX3
                If Users_Check(10) = True Then
                    X10.Show(Me)
                Else
                    X10.ShowDialog(Me)
                End If
        End Select
    End Sub
End Class
