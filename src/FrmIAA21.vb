Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmIAA21
    ''' <summary>
    ''' Used only by the SizeChanged handler. It first holds GroupBox1's old width, then the change
    ''' that every dependent control is shifted or stretched by. A negative value moves and shrinks
    ''' them when the form gets narrower.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' One table serves every refresh and stays bound to DG between refreshes. Flex_Ref clears and
    ''' reloads it, and FormClosing empties it.
    ''' </summary>
    Private DT As New DataTable
    Private Ok As Boolean = False
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' Extra condition text from the filter dialog in P02. It is appended unchanged after SWhere in
    ''' the grid query and in every totals query, and Load starts it empty.
    ''' </summary>
    Private TSFilter As String
    ''' <summary>
    ''' Rebuilt by Reading_Record at the start of every Flex_Ref, then reused unchanged by the
    ''' totals query in the same call.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' Column text placed between Number and Num in the grid SELECT. Get_Fields passes it to
    ''' Read_Records along with the four column lists.
    ''' </summary>
    Private STable As String
    '**********************************************************
    Private Function SqlText(ByVal S As String) As String
        ' Doubles each single quote so typed text stays inside its quoted literal: O'Neil becomes
        ' O''Neil.
        If DatabaseType = 2 Then S = Replace(S, "\", "\\")
        ' With DatabaseType 2 the backslash step runs before the quote step, so a\'x becomes
        ' a\\''x. The backslash stays plain text and cannot escape the quote that follows it.
        Return Replace(S, "'", "''")
    End Function
    '**********************************************************
    Private Sub Reading_Record(ByRef SS As String)
        ' Builds the WHERE clause shared by the grid query and the totals query. An empty text box
        ' gives Like '%%', which matches every non-null value, so that filter only drops rows
        ' where the column is null. An empty SGroup adds no group condition. Rows with CodeInv 4
        ' or NoInv 'نموذج صنع' are always left out. While Is_SP is False, only rows with Number 0
        ' are kept. For DatabaseType 2 the whole clause goes through Replace_MySql at the end, so
        ' new conditions must be added before that call.
        On Error Resume Next
        '--------------------------------------------------
        If DatabaseType = 0 Then
            ' Only the date literal differs: quotes for DatabaseType 0 and 2, # delimiters for
            ' type 1 (Access). Between includes both ends.
            SS = " Where [Date] Between '" + Format(FDate.Value, R_Date) + "' And '" + Format(TDate.Value, R_Date) + "'"
        ElseIf DatabaseType = 1 Then
            ' Access reads the #-delimited text as a date, so R_Date must give a form it accepts.
            ' The other branches send the same text quoted.
            SS = " Where [Date] Between #" + Format(FDate.Value, R_Date) + "# And #" + Format(TDate.Value, R_Date) + "#"
        ElseIf DatabaseType = 2 Then
            ' Any other DatabaseType leaves SS as it came in, so the conditions below are appended
            ' to that text, or start with And while SWhere is still empty on the first call.
            SS = " Where [Date] Between '" + Format(FDate.Value, R_Date) + "' And '" + Format(TDate.Value, R_Date) + "'"
        End If
        '-----------------------------------------------
        SS += " And ([Code] Like '%" + SqlText(SCode.Text) + "%' OR [Name] Like '%" + SqlText(SCode.Text) + "%')" +
              " And ([CCode] Like '%" + SqlText(CCode.Text) + "%' OR [Customer] Like '%" + SqlText(CCode.Text) + "%')" +
              " And [NumInv] Like '%" + SqlText(NumInv.Text) + "%' And [G_Name] Like '%" + SqlText(BName.Text) + "%' And [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع'"
        '-----------------------------------------------------
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            ' Code bounds are inclusive, and a blank box leaves that end of the range open.
            SS += " And G_Code >= '" + SqlText(F_Code.Text) + "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            ' The Trim tests only decide which bound applies. The text itself goes in untrimmed,
            ' so a leading space typed in F_Code or T_Code becomes part of the compared code.
            SS += " And G_Code <= '" + SqlText(T_Code.Text) + "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            ' With both bounds set, a From code above the To code leaves no row that can match.
            SS += " And G_Code >= '" + SqlText(F_Code.Text) + "' And G_Code <= '" + SqlText(T_Code.Text) + "'"
        End If
        '--------------------------------------------------
        If SGroup.Text <> "" Then SS += " And [SGroup] = '" + SqlText(SGroup.Text) + "'"
        '--------------------------------------------------
        If Not Is_SP Then SS += " And [Number] = 0"
        '-------------------------------------------------
        If DatabaseType = 2 Then SS = Replace_MySql(SS)
    End Sub
    '**********************************************************
    Private Sub Get_Fields()
        ' With Resume Next, a failure inside Read_Records leaves the lists holding only the
        ' entries added before it, and the following lines still run.
        On Error Resume Next
        '------------------------------------------------------------------
        Field_List.Items.Clear() : Width_List.Items.Clear()
        Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        '--------------------------------------------------
        Field_List.Items.Add("Number") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        '--------------------------------------------------
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 26)
        '------------------------------------------------------------------------
        Field_List.Items.Add("Num") : Width_List.Items.Add("0")
        Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        ''------------------------------------------------------------------
        For I = 0 To Field_List.Items.Count - 1
            ' The G_SolRet column gets width 0 for users without Users_CheckL(0), matching the
            ' profit labels S_Enabled hides for them.
            If Not Users_CheckL(0) And Field_List.Items.Item(I) = "G_SolRet" Then
                ' Only the width changes here. The column is still selected, and its values are
                ' still loaded into DT.
                Width_List.Items.Item(I) = 0
            End If
        Next
    End Sub
    '***********************************************************
    Private Sub Auto_Size() 'Make Auto size For The Form
        ' Get_Fields runs here, before Load's first Flex_Ref, so the column lists are ready when
        ' Flex_Size_Caption runs.
        On Error Resume Next
        '--------------------------------------------------
        Get_Fields()
        '----------------------------------
        Me.Top = 20 : Me.Left = 20
        ' A size change here raises SizeChanged, which lays out the child controls.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        ' Example: with a ToolStrip 1200 pixels wide, the form sits at Left 20 and is 1160 wide,
        ' leaving 20 pixels on each side. The height leaves the same 40-pixel total gap against
        ' FrmMain.
        Me.Height = FrmMain.Height - 40
    End Sub
    '******************************************************
    Private Sub FrmIAA21_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Resume Next lets the handler run through even when it fires before every control is
        ' ready.
        On Error Resume Next
        '---------------------------
        Xi = GroupBox1.Width : GroupBox1.Width = Me.Width - 40
        ' Example: the form grows from 1000 to 1100 wide, GroupBox1 goes from 960 to 1060, Xi
        ' becomes 100, and DG is widened by 100 as well.
        Xi = GroupBox1.Width - Xi : DG.Width += Xi
        '---------------------------------------------
        Label3.Left += Xi : FDate.Left += Xi : Label4.Left += Xi
        TDate.Left += Xi : Label6.Left += Xi : NumInv.Left += Xi
        Label9.Left += Xi : SGroup.Left += Xi : Label1.Left += Xi
        SCode.Width += Xi : Label11.Left += Xi : CCode.Width += Xi
        '-----------------------------------------------
        SubTotal.Width += Xi
        '-------------------------
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        '-------------------------------------------------------
        TQtyIn.Width = SubTotal.Width / 6 : TQtyOut.Width = SubTotal.Width / 6
        ' Each of the six total labels gets one sixth of SubTotal's width. The Double is rounded
        ' when stored as an Integer width, so 1000 gives 167 each.
        SumIn.Width = SubTotal.Width / 6 : SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6 : NH.Width = SubTotal.Width / 6
        '---------------------------------------------------------------------
    End Sub
    '******************************************************
    Private Sub S_Enabled()
        On Error Resume Next
        '---------------------------------------
        If DG.RowCount > 0 Then
            ' With rows present, each button follows its own user check. P06 and P09 both follow
            ' Users_CheckL(162).
            P04.Enabled = Users_CheckL(12) : P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162) : P11.Enabled = Users_CheckL(161)
        Else
            ' P08 is set again after this block, so its state depends only on Users_CheckL(0),
            ' with or without rows.
            P04.Enabled = False : P06.Enabled = False
            P08.Enabled = False : P09.Enabled = False
            P11.Enabled = False
        End If
        '--------------------------------- 
        P08.Enabled = Users_CheckL(0)
        ' Profit and margin labels show only for users passing Users_CheckL(0).
        NH.Visible = Users_CheckL(0) : SumRet.Visible = Users_CheckL(0)
    End Sub
    '******************************************************
    Private Sub Flex_Ref()  ' Flex Refresh
        ' Resume Next keeps the refresh going after a failed command. The Err test after loading
        ' is where such a failure is reported.
        On Error Resume Next
        ' The wait cursor is put back only on the last line. No Exit Sub comes before it, so every
        ' call reaches it.
        Me.Cursor = Cursors.WaitCursor
        ' SWhere is rebuilt from the current box values on every refresh, so edits in the boxes
        ' take effect only when Flex_Ref runs.
        Call Reading_Record(SWhere)
        '-----------------------------------------------
        DG.DataBindings.Clear() : DG.DataMember = ""
        DG.ClearSelection() : DG.DataSource = Nothing
        ' DT is reused across refreshes, so the grid is unbound and the old rows cleared before
        ' loading.
        DT.Clear() : Err.Clear()
        '---------------------------------------------------
        If DatabaseType = 0 Then
            ' Column order Number, fields, Num must match Field_List from Get_Fields. Sorting by
            ' Date, Number, Num and then TypeE keeps each record's lines together in a fixed
            ' order.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " + STable + ", [Num] FROM Stock_F_G" + SWhere + TSFilter + " Order By [Date], [Number], [Num], [TypeE]", GSQLConnection) : GDR = GSQLCmd.ExecuteReader
            ' Binding happens after Load and before S_Enabled, so S_Enabled sees the new row
            ' count. The reader is closed first so the same connection can take the totals query.
            DT.Load(GDR) : DG.DataSource = DT : GDR.Close() : Call S_Enabled()
            '-----------------------------------
        ElseIf DatabaseType = 1 Then
            ' Same query shape as the first branch; only the command, connection and reader types
            ' differ.
            AccessCmd = New OleDbCommand("SELECT [Number], " + STable + ", [Num] FROM Stock_F_G" + SWhere + TSFilter + " Order By [Date], [Number], [Num], [TypeE]", AccessConnection) : AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close() : Call S_Enabled()
            '-----------------------------------
        ElseIf DatabaseType = 2 Then
            ' Column names are written bare here, while SWhere has already passed through
            ' Replace_MySql in Reading_Record. TSFilter is appended as it is.
            MySQLCmd = New MySqlCommand("SELECT Number, " + STable + ", Num FROM Stock_F_G" + SWhere + TSFilter + " Order By Date, Number, Num, TypeE", MySQLConnection) : MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close() : Call S_Enabled()
        End If
        ' Because Err was cleared together with DT, a message here comes from running or loading
        ' the grid query. Errors raised further down are not shown.
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical) : Err.Clear()
        '-----------------------------------------------------
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        '------------------------------------------------------------
        TQtyIn.Text = "مجموع الإدخال : 0"
        ' All six labels are reset first, so when the grid comes back empty they show 0 instead of
        ' the figures from the previous refresh.
        SumIn.Text = "قيمة الإدخال : 0"
        TQtyOut.Text = "مجموع المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0"
        SumRet.Text = "قيمة الربح : 0"
        NH.Text = "نسبة الربح : 0"
        '----------------------------------------------------------
        If DG.RowCount > 0 Then
            ' Totals are queried only when the grid has rows. The query reuses SWhere and
            ' TSFilter, so it works on the same rows the grid lists.
            If DatabaseType = 0 Then
                ' Rows whose NoInv is 'تصحيح' are left out of these totals but still listed in the
                ' grid. TotalIn sums only rows with QtyOut = 0, and TotalOut only rows with QtyIn
                ' = 0. With Users_Check(33) values are multiplied by SolM, otherwise divided by
                ' it: GG_Total 100 with SolM 4 counts as 400 or 25.
                If Users_Check(33) = True Then
                    GSQLCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SumRet, Sum(CASE WHEN [QtyOut] = 0 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut From Stock_F_G" + SWhere + TSFilter + " And [NoInv] <> 'تصحيح'"
                Else
                    GSQLCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SumRet, Sum(CASE WHEN [QtyOut] = 0 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut From Stock_F_G" + SWhere + TSFilter + " And [NoInv] <> 'تصحيح'"
                End If
                ' The grid's reader was closed above, so this one can open on the same connection.
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                '---------------------------------------------------------------
                TQtyIn.Text = "مجموع الإدخال : " & Math.Round(GDR("SQtyIn"), Users_Digits)
                ' Math.Round rounds halves to even, so with Users_Digits 0 a sum of 2.5 shows 2
                ' and 3.5 shows 4.
                SumIn.Text = "قيمة الإدخال : " & Math.Round(GDR("TotalIn"), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(GDR("SQtyOut"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR("TotalOut"), Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(GDR("SumRet"), Users_Digits)
                ' Margin is profit over sales value: SumRet 250 and TotalOut 1000 show 25 %. A
                ' zero TotalOut shows 0 instead of dividing.
                If GDR("TotalOut") <> 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round(GDR("SumRet") * 100 / GDR("TotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : 0"
                End If
                ' Closing the reader frees GSQLConnection for the next command, such as the
                ' lookups in Open_Form, P04 and P11, which reuse GSQLCmd.
                GDR.Close()
                '------------------------------------------------------------------------------------------- 
            ElseIf DatabaseType = 1 Then
                ' The Access text swaps CASE WHEN for IIf but keeps the same aliases, so the label
                ' code below matches the other branches.
                If Users_Check(33) = True Then
                    AccessCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [GG_Total] * [SolM], 0)) AS TotalOut From Stock_F_G" + SWhere + TSFilter + " And [NoInv] <> 'تصحيح'"
                Else
                    AccessCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [GG_Total] / [SolM], 0)) AS TotalOut From Stock_F_G" + SWhere + TSFilter + " And [NoInv] <> 'تصحيح'"
                End If
                ' Read moves to the single row the aggregate query returns, before any value is
                ' taken from it.
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                '---------------------------------------------------------------------
                TQtyIn.Text = "مجموع الإدخال : " & Math.Round(AccessDR("SQtyIn"), Users_Digits)
                SumIn.Text = "قيمة الإدخال : " & Math.Round(AccessDR("TotalIn"), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(AccessDR("SQtyOut"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR("TotalOut"), Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SumRet"), Users_Digits)
                ' Same zero test on TotalOut as in the first branch, so the division never runs on
                ' a zero sales value.
                If AccessDR("TotalOut") <> 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round(AccessDR("SumRet") * 100 / AccessDR("TotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : 0"
                End If
                AccessDR.Close()
                '------------------------------------------------------------------------------------------- 
            ElseIf DatabaseType = 2 Then
                ' Same aggregate as the first branch with bare column names. The aliases stay the
                ' same for the label code below.
                If Users_Check(33) = True Then
                    MySQLCmd.CommandText = "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SumRet, Sum(CASE WHEN QtyOut = 0 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 THEN GG_Total * SolM ELSE 0 END) AS TotalOut From Stock_F_G" + SWhere + TSFilter + " And NoInv <> 'تصحيح'"
                Else
                    MySQLCmd.CommandText = "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SumRet, Sum(CASE WHEN QtyOut = 0 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 THEN GG_Total / SolM ELSE 0 END) AS TotalOut From Stock_F_G" + SWhere + TSFilter + " And NoInv <> 'تصحيح'"
                End If
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                '---------------------------------------------------------------
                TQtyIn.Text = "مجموع الإدخال : " & Math.Round(MyDR("SQtyIn"), Users_Digits)
                SumIn.Text = "قيمة الإدخال : " & Math.Round(MyDR("TotalIn"), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(MyDR("SQtyOut"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR("TotalOut"), Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(MyDR("SumRet"), Users_Digits)
                If MyDR("TotalOut") <> 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round(MyDR("SumRet") * 100 / MyDR("TotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : 0"
                End If
                MyDR.Close()
            End If
            '-----------------------------------------------------------------------------------------------
        End If

        '-------------------------------------------------
        Me.Cursor = Cursors.Default
        '-------------------------
    End Sub
    '**************************************************
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs for every formatted cell and sets the same grid-wide styles each time, giving
        ' violet rows alternating with white ones.
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    '***************************************************
    Private Sub FrmIAA21_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is on, so Escape and F5 reach here from any control on the form.
        If e.KeyCode = Keys.Escape Then
            ' Closing raises FormClosing, which empties DT.
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            ' F5 refreshes with the current boxes and the current TSFilter.
            Call Flex_Ref()
        End If
    End Sub
    '**************************************************
    Private Sub FrmIAA21_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '---------------------------------------------
        Is_SP = False
        ' Is_SP is False while Read_Group fills SGroup, so any SelectedIndexChanged raised then
        ' exits without a refresh. Is_SP is set True just before the single Flex_Ref below.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        ' Each newly loaded form starts without the extra dialog filter.
        TSFilter = ""
        Read_Group(SGroup)
        ' Auto_Size runs before the first query, so Get_Fields has filled the column lists and the
        ' form has its final size when the grid loads.
        Call Auto_Size()
        Is_SP = True
        ' With Is_SP now True, later selection changes in SGroup refresh the grid.
        Call Flex_Ref()
    End Sub
    '******************************************************
    Private Sub FrmIAA21_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only the rows are cleared; DG stays bound to DT while the form closes.
        DT.Clear()
    End Sub
    '*****************************************************
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        ' Closes the form the same way Escape does.
        Me.Close()
    End Sub
    '*****************************************************
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        '-------
        T_NumRec = 26
        ' T_NumRec is set to 26, the number Get_Fields passes to Read_Records, just before the
        ' dialog opens modally. The PassGo test runs only after the dialog closes.
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            ' TSFilter changes only when PassGo is set after the dialog; otherwise the previous
            ' filter stays. It is appended after SWhere in every query.
            TSFilter = SFilter
            Call Flex_Ref()
        End If
        '-------
    End Sub
    '**********************************************
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        '-------------
        If DG.RowCount = 0 Then Exit Sub
        '------------------
        Dim FrmBNA1 As New FrmBNA1
        ' New_Edit(3) carries P04's enabled state, which S_Enabled set from Users_CheckL(12) when
        ' the grid had rows.
        DG.Focus() : New_Edit(3) = P04.Enabled
        '----------------
        If DatabaseType = 0 Then
            ' Number from the first column and Num from the last identify the selected line. Val
            ' turns the cells into numbers, so they go into the SQL unquoted.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            ' If no line matches, T_NumRec keeps its earlier value, such as the 26 left there by
            ' P02 or P08.
            GDR = GSQLCmd.ExecuteReader() : GDR.Read()
            '--------------------------------
            If GDR.HasRows Then T_NumRec = GDR("G_NumCode")
            '----------------------------------------------
            GDR.Close() : Is_Save(3) = False
            '-----------------------------------------------
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
            '--------------------------------
            If AccessDR.HasRows Then T_NumRec = AccessDR("G_NumCode")
            '----------------------------------------------
            AccessDR.Close() : Is_Save(3) = False
            '-----------------------------------------------
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And Num = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
            '--------------------------------
            If MyDR.HasRows Then T_NumRec = MyDR("G_NumCode")
            '----------------------------------------------
            MyDR.Close() : Is_Save(3) = False
            '-----------------------------------------------
        End If
        '---------------------------------------------------------------------------------------------------
        GSearch(1) = "SELECT Number FROM Stock_A Order By Code"
        ' Users_Check(10) opens the window modeless instead of modal.
        If Users_Check(10) Then FrmBNA1.Show(Me) Else FrmBNA1.ShowDialog(Me)
        '-------------
    End Sub
    '*****************************************************
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' FDate.Value and TDate.Value are joined with &, so they print in the current culture's
        ' default date and time text rather than in R_Date.
        Header = "الحركة اليومية للمواد - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        ' The footer copies the label texts as they stand, so it carries the totals of the last
        ' refresh even if the boxes were edited since.
        Footer = TQtyIn.Text + "    " + SumIn.Text + "    " + TQtyOut.Text + "    " + SumOut.Text + "    " + SumRet.Text + "    " + NH.Text
        '---------
        ClassPrinterA.Print_DataGridView(DG)
        '----------------------
    End Sub
    '*****************************************************
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Reloads the date range the same way Load does, then refreshes.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        ' The text boxes, the group and TSFilter are left as they are; only the dates are
        ' reloaded.
        Call Flex_Ref()
    End Sub
    '*****************************************************
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        '---------
        T_NumRec = 26
        ' In a single-line If, every statement after Then belongs to it, so both Get_Fields and
        ' Flex_Ref run only when PassGo is True.
        FrmFixedA.ShowDialog(Me)
        ' The column choice may have changed, so Get_Fields rebuilds the lists before the refresh.
        If PassGo Then Call Get_Fields() : Call Flex_Ref()
        '-------
    End Sub
    '**********************************************
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        '-------
        ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
        '---------
    End Sub
    '**********************************************
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        '-------------
        If DG.RowCount = 0 Then Exit Sub
        '------------------
        Dim FrmIAA24 As New FrmIAA24
        ' The lookup below reads Number from column 0 and Num from the last column of the current
        ' row, the same pair P04 uses.
        DG.Focus()
        '------------------------
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            ' The colon-joined statements all belong to the single-line If, so tCode and tGroup
            ' are both set only when a row matches. Otherwise both keep their earlier values.
            GDR = GSQLCmd.ExecuteReader() : GDR.Read()
            '----------------------------
            If GDR.HasRows Then tCode = GDR("G_Code") : tGroup = GDR("SGroup")
            '------------------------------------------------------------------
            GDR.Close()
            '---------------------
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
            '----------------------------
            If AccessDR.HasRows Then tCode = AccessDR("G_Code") : tGroup = AccessDR("SGroup")
            '------------------------------------------------------------------
            AccessDR.Close()
            '---------------------
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And Num = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
            '----------------------------
            If MyDR.HasRows Then tCode = MyDR("G_Code") : tGroup = MyDR("SGroup")
            '------------------------------------------------------------------
            MyDR.Close()
            '---------------------
        End If
        ' Cleared so no earlier tColor or tMensure value reaches FrmIAA24.
        tColor = "" : tMensure = ""
        ' Users_Check(10) chooses between modeless and modal here, as it does in P04.
        If Users_Check(10) Then FrmIAA24.Show(Me) Else FrmIAA24.ShowDialog(Me)
        '--------------
    End Sub
    '*****************************************************
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        ' Skips the refresh while Load is still filling the group list.
        If Not Is_SP Then Exit Sub
        ' Any change of SGroup's selection, not only Enter, refreshes the grid.
        Call Flex_Ref()
    End Sub
    '*****************************************************
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, NumInv.KeyDown, SGroup.KeyDown, BName.KeyDown
        ' BName feeds the G_Name condition. SGroup refreshes both on Enter and on a selection
        ' change.
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub
    '*****************************************************
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        '--------------------------
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            ' F4 opens the picker only for users passing Users_CheckL(1). OK and Yes both accept,
            ' and column 2 of the chosen row becomes the search text.
            Dim FrmALA1 As New FrmALA1 : tName = SCode.Text : tCode = ""
            ' FoFo is reset only before this picker; the CCode and code-range pickers leave it
            ' unchanged.
            FoFo = 0
            Dim RdAns As Integer = FrmALA1.ShowDialog(Me)
            If RdAns = DialogResult.OK Or RdAns = DialogResult.Yes Then
                ' Picking a row only fills SCode; the grid refreshes on the next Enter or F5.
                SCode.Text = FrmALA1.DG(2, FrmALA1.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    '******************************************************
    Private Sub CCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        '-------------------------
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            ' Works like the SCode picker: the typed text goes into tName, tCode is cleared, and
            ' column 2 of the chosen row fills CCode.
            Dim FrmALA5 As New FrmALA5 : tName = CCode.Text : tCode = ""
            Dim RdAns As Integer = FrmALA5.ShowDialog(Me)
            If RdAns = DialogResult.OK Or RdAns = DialogResult.Yes Then
                CCode.Text = FrmALA5.DG(2, FrmALA5.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    '******************************************************
    Private Sub F_Code_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        '-------------------------------------------------
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            ' The picker starts from the typed code and the current group. Column 1 of the chosen
            ' row fills this bound.
            Dim FrmBLA1 As New FrmBLA1 : tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim RdAns As Integer = FrmBLA1.ShowDialog(Me)
            If RdAns = DialogResult.OK Or RdAns = DialogResult.Yes Then
                ' Unlike the name pickers, this one takes column 1. It also needs Users_CheckL(11)
                ' rather than Users_CheckL(1).
                F_Code.Text = FrmBLA1.DG(1, FrmBLA1.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
        '--------------------------------------------------
    End Sub
    '*********************************************************
    Private Sub T_Code_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        '-------------------------------------------------
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            ' Same picker as for F_Code, filling the upper bound instead. A pick does not refresh
            ' until Enter.
            Dim FrmBLA1 As New FrmBLA1 : tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim RdAns As Integer = FrmBLA1.ShowDialog(Me)
            If RdAns = DialogResult.OK Or RdAns = DialogResult.Yes Then
                T_Code.Text = FrmBLA1.DG(1, FrmBLA1.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
        '--------------------------------------------------
    End Sub
    '******************************************************
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress keeps Enter from moving the grid to the next row before the invoice
        ' opens.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then e.SuppressKeyPress = True : Call Open_Form()
    End Sub
    '*****************************************************
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Call Open_Form()
    End Sub
    '*****************************************************
    Private Sub Open_Form()
        On Error Resume Next
        ' tNumInv starts at 0, so when no row matches, Select Case finds no case and no form
        ' opens.
        tNumInv = 0
        '-------------
        If DatabaseType = 0 Then
            ' Only Number is matched here, so the first row returned for it supplies CodeInv and
            ' T_NumRec.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader() : GDR.Read()
            '--------------------------------
            If GDR.HasRows Then tNumInv = GDR("CodeInv") : T_NumRec = GDR("Number")
            ' Is_Save(3) is set False whether or not a row was found, and T_NumRec keeps its
            ' earlier value when none was.
            GDR.Close() : Is_Save(3) = False
            '-----------------------------------
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
            '--------------------------------
            If AccessDR.HasRows Then tNumInv = AccessDR("CodeInv") : T_NumRec = AccessDR("Number")
            AccessDR.Close() : Is_Save(3) = False
            '-----------------------------------
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
            '--------------------------------
            If MyDR.HasRows Then tNumInv = MyDR("CodeInv") : T_NumRec = MyDR("Number")
            MyDR.Close() : Is_Save(3) = False
        End If
        '------------------------------------------------------------------------------
        New_Edit(18) = Users_CheckL(102)
        '------------------------------
        Select Case tNumInv
            '--------------------------
            Case 8
                ' Only CodeInv 8, 9 and 10 have a form to open; other codes open nothing.
                Dim FrmQUABELIX1 As New FrmQUABELIX1
                ' With Users_Check(10) the form opens modeless and this handler returns at once.
                ' Otherwise ShowDialog waits until the form is closed.
                If Users_Check(10) Then FrmQUABELIX1.Show(Me) Else FrmQUABELIX1.ShowDialog(Me)
                '--------------------
            Case 9
                Dim FrmQUABELIX2 As New FrmQUABELIX2
                If Users_Check(10) Then FrmQUABELIX2.Show(Me) Else FrmQUABELIX2.ShowDialog(Me)
                '--------------------
            Case 10
                Dim FrmQUABELIX3 As New FrmQUABELIX3
                If Users_Check(10) Then FrmQUABELIX3.Show(Me) Else FrmQUABELIX3.ShowDialog(Me)
        End Select
        '--------------------------
    End Sub
    '*****************************************************
End Class
