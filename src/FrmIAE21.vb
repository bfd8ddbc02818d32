''' <summary>
''' Shows rows of Stock_F_G for a date range, text searches, an item-code range and a group, with
''' summed quantities, values and profit below the grid. Flex_Ref is the central path:
''' Reading_Record builds the WHERE text into SWhere, TSFilter from the filter dialog is appended,
''' the row query fills DT and the grid, and a second aggregate query over the same conditions fills
''' the six total labels. Get_Fields fills four parallel lists that give each grid column its name,
''' width and captions, and Auto_Size runs it before the first refresh. Load keeps the shared Is_SP
''' flag False during setup so the group combo cannot trigger a refresh early. Toolbar, key and grid
''' handlers open lookup, detail, print and export forms, passing values through shared globals such
''' as T_NumRec, tCode and tGroup.
''' </summary>
Public Class FrmIAE21
    ''' <summary>
    ''' Xi holds how much GroupBox1's width changed during one resize pass. DT is reused across
    ''' refreshes: Flex_Ref detaches it from the grid, clears it and loads the new rows into it.
    ''' </summary>
    Dim Xi As Integer, DT As New DataTable, Ok As Boolean = False
    ''' <summary>
    ''' Item i in each of the four lists belongs to the same grid column, so Get_Fields adds to all
    ''' four in step.
    ''' </summary>
    Dim Width_List As New ListBox, Field_List As New ListBox
    Dim Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' SWhere is rebuilt by Reading_Record on every refresh. TSFilter is appended straight after
    ''' SWhere, so it is either empty, as Load sets it, or text that continues the WHERE clause.
    ''' STable is placed as a column list between Number and Num in the SELECT.
    ''' </summary>
    Dim TSFilter As String, SWhere As String, STable As String


    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal. Each quote is doubled, and for
    ''' DatabaseType 2 (MySQL) each backslash is doubled first, because MySQL treats a backslash in
    ''' a string as an escape. Example: O'Ne\l becomes O''Ne\\l on type 2 and O''Ne\l otherwise.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        If DatabaseType = 2 Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Builds the whole WHERE clause into SS, which is ByRef, so the caller's SWhere receives it.
    ''' Date literals differ by provider: quoted text for types 0 and 2, #...# for type 1 (OleDb).
    ''' Both dates use the R_Date format, and Between includes both ends.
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

        ' Each text box becomes a Like '%text%' test, so an empty box adds no restriction on
        ' non-null values. SqlText doubles quotes (and backslashes for MySQL). Rows with
        ' CodeInv 4, and rows with the NoInv value shown here, are always left out.
        SS = SS & " And ([Code] Like '%" & SqlText(SCode.Text) & "%' OR [Name] Like '%" & SqlText(SCode.Text) & "%') And ([CCode] Like '%" & SqlText(CCode.Text) & _
                  "%' OR [Customer] Like '%" & SqlText(CCode.Text) & "%') And [NumInv] Like '%" & SqlText(NumInv.Text) & "%' And [G_Name] Like '%" & SqlText(BName.Text) _
                  & "%' And [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع'"
        ' The item-code range is open on either side: From alone gives >=, To alone gives <=, both
        ' give a closed range, and neither adds nothing. Trim is used only for the emptiness test;
        ' the untrimmed text goes into the query.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "' And G_Code <= '" & SqlText(T_Code.Text) & "'"
        End If
        ' The group filter is an exact match, added only when the combo text is not empty.
        If SGroup.Text <> "" Then
            SS = SS & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        End If
        ' Is_SP is a shared flag: while it is False, every row must also have Number = 0. Load
        ' sets it to True just before its first Flex_Ref.
        If Not Is_SP Then
            SS = SS & " And [Number] = 0"
        End If
        ' Replace_MySql is applied last, so it receives the whole clause, brackets included.
        If DatabaseType = 2 Then
            SS = Replace_MySql(SS)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the column lists in the same order as the SELECT in Flex_Ref: Number first, then
    ''' what Read_Records adds for record set 126, then Num last. Number and Num get width 0 and
    ''' empty captions. Flex_Ref's SELECT and the detail handlers rely on Number being column 0 and
    ''' Num the last column.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        ' All four are cleared together so their indexes stay aligned.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' 126 is the same value that P02 and P08 put in T_NumRec before opening their dialogs.
        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 126)

        Field_List.Items.Add("Num")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' Without permission 0, the G_SolRet entry's width is forced to 0. This runs after
        ' Read_Records, so it overrides whatever width was read.
        For i As Integer = 0 To Field_List.Items.Count - 1
            If Not Users_CheckL(0) And Field_List.Items(i) = "G_SolRet" Then
                Width_List.Items(i) = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the column lists, then places the form 20 pixels in from the top-left, 40 less than
    ''' the main toolbar's width and the main form's height. If the size changes, SizeChanged lays
    ''' out the inner controls.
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
    ''' Stretches GroupBox1 to the form width less 40 and keeps in Xi how much it grew, which is
    ''' negative when the form shrinks. Example: a form going from 1000 to 1200 wide takes GroupBox1
    ''' from 960 to 1160, so Xi = 200. The grid, both search boxes and SubTotal widen by Xi, and the
    ''' code-range and BName controls shift right by Xi, keeping their distance from the right edge.
    ''' </summary>
    Private Sub FrmIAE21_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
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

        ' The grid takes the height left below the toolbar and GroupBox1 and above SubTotal, less
        ' a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' Each of the six total labels gets one sixth of SubTotal's width. The Double result is
        ' rounded when assigned to Width. Example: SubTotal 900 wide gives 150 each.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub

    ''' <summary>
    ''' With rows in the grid, P04, P06, P09 and P11 each follow a permission (P06 and P09 share
    ''' 162). With no rows, all of them are off. P08 and the visibility of the profit value and
    ''' ratio labels depend only on permission 0, so P08 is set again after the Else branch clears
    ''' it.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P11.Enabled = Users_CheckL(161)
        Else
            P04.Enabled = False : P06.Enabled = False : P08.Enabled = False : P09.Enabled = False : P11.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
        NH.Visible = Users_CheckL(0) : SumRet.Visible = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Reloads the grid and the totals. SWhere is rebuilt first, then the grid is detached from DT
    ''' and DT is cleared, so old rows are dropped before new ones load. The three branches run the
    ''' same query and differ only in identifier quoting and the provider's command and reader. Rows
    ''' are ordered by Date, Number, Num and TypeE.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)

        DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection()
        ' Clearing Err here drops any error left from the steps above, so the check after the load
        ' reports only failures from running and loading the query.
        DG.DataSource = Nothing : DT.Clear() : Err.Clear()

        If DatabaseType = 0 Then
            ' Number comes first and Num last around STable, matching the order Get_Fields gives
            ' the column lists.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & ", [Num] FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [Number], [Num], [TypeE]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR) : DG.DataSource = DT
            GDR.Close() : S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & ", [Num] FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [Number], [Num], [TypeE]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR) : DG.DataSource = DT
            AccessDR.Close() : S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & ", Num FROM Stock_F_G" & SWhere & TSFilter & " Order By Date, Number, Num, TypeE", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR) : DG.DataSource = DT
            MyDR.Close() : S_Enabled()
        End If
        ' Under On Error Resume Next, a failed query would otherwise pass silently. The message
        ' shows it, and the error is cleared so later checks start fresh.
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical) : Err.Clear()
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' Labels are reset to zero first, so they read 0 when the grid is empty and the totals
        ' query is skipped.
        TQtyIn.Text = "Total In : 0"
        SumIn.Text = "Input Value : 0"
        TQtyOut.Text = "Total Sales : 0"
        SumOut.Text = "Sales Value : 0"
        SumRet.Text = "Profit Value : 0"
        NH.Text = "Profit Ratio : 0"

        ' Totals run only when rows were loaded. They reuse SWhere and TSFilter but also exclude
        ' rows whose NoInv equals a second fixed text, so the totals can cover fewer rows than the
        ' grid.
        If DG.RowCount > 0 Then
            If DatabaseType = 0 Then
                ' Users_Check(33) chooses whether values are multiplied or divided by SolM.
                ' Example: SolM 2 and GG_Total 50 add 100 when multiplying and 25 when dividing.
                ' In both forms, TotalIn sums only rows with QtyOut 0, and TotalOut sums only rows
                ' with QtyIn 0.
                If Users_Check(33) Then
                    GSQLCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SumRet, Sum(CASE WHEN [QtyOut] = 0 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                Else
                    GSQLCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SumRet, Sum(CASE WHEN [QtyOut] = 0 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                End If
                ' An aggregate without GROUP BY returns exactly one row, so Read is called once
                ' without a check.
                GDR = GSQLCmd.ExecuteReader : GDR.Read()

                ' Each sum is rounded to Users_Digits decimals for display only.
                TQtyIn.Text = "Total In : " & Math.Round(GDR("SQtyIn"), Users_Digits) : SumIn.Text = "Input Value : " & Math.Round(GDR("TotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(GDR("SQtyOut"), Users_Digits) : SumOut.Text = "Sales Value : " & Math.Round(GDR("TotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(GDR("SumRet"), Users_Digits)
                ' The ratio is profit as a percentage of the sales value. A zero sales value shows
                ' 0 instead of dividing. Example: SumRet 30 and TotalOut 120 give 30*100/120 = 25
                ' %.
                If GDR("TotalOut") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round((GDR("SumRet") * 100) / GDR("TotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If

                GDR.Close()
            ElseIf DatabaseType = 1 Then
                ' Access SQL has no CASE expression, so IIf produces the same conditional sums as
                ' the other two branches.
                If Users_Check(33) Then
                    AccessCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [GG_Total] * [SolM], 0)) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                Else
                    AccessCmd.CommandText = "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SumRet, Sum(IIf ([QtyOut] = 0, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0, [GG_Total] / [SolM], 0)) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And [NoInv] <> 'تصحيح'"
                End If

                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()

                TQtyIn.Text = "Total In : " & Math.Round(AccessDR("SQtyIn"), Users_Digits) : SumIn.Text = "Input Value : " & Math.Round(AccessDR("TotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(AccessDR("SQtyOut"), Users_Digits) : SumOut.Text = "Sales Value : " & Math.Round(AccessDR("TotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(AccessDR("SumRet"), Users_Digits)
                If AccessDR("TotalOut") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round((AccessDR("SumRet") * 100) / AccessDR("TotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If

                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                ' Same sums as the SQL Server branch, written with unbracketed names.
                If Users_Check(33) Then
                    MySQLCmd.CommandText = "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SumRet, Sum(CASE WHEN QtyOut = 0 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 THEN GG_Total * SolM ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And NoInv <> 'تصحيح'"
                Else
                    MySQLCmd.CommandText = "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SumRet, Sum(CASE WHEN QtyOut = 0 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 THEN GG_Total / SolM ELSE 0 END) AS TotalOut From Stock_F_G" & SWhere & TSFilter & " And NoInv <> 'تصحيح'"
                End If

                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()

                TQtyIn.Text = "Total In : " & Math.Round(MyDR("SQtyIn"), Users_Digits) : SumIn.Text = "Input Value : " & Math.Round(MyDR("TotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(MyDR("SQtyOut"), Users_Digits) : SumOut.Text = "Sales Value : " & Math.Round(MyDR("TotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(MyDR("SumRet"), Users_Digits)
                If MyDR("TotalOut") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round((MyDR("SumRet") * 100) / MyDR("TotalOut"), Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If

                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on every cell format and sets grid-wide styles, giving alternating violet and white
    ''' rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Escape closes the form; F5 refreshes with the current filters.
    ''' </summary>
    Private Sub FrmIAE21_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP stays False while the dates and group list load, so SGroup's change handler does not
    ''' query during setup. Auto_Size then builds the column lists before the single Flex_Ref.
    ''' </summary>
    Private Sub FrmIAE21_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        TSFilter = "" : Call Read_Group(SGroup)
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmIAE21_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clearing DT drops the loaded rows when the form closes.
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' T_NumRec is set to 126 before FrmFilterE opens. Only when PassGo is set is SFilter copied
    ''' into TSFilter and the grid refreshed; otherwise the previous filter stays.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 126
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Finds the selected row by Number (column 0) and Num (last column), copies its G_NumCode into
    ''' the shared T_NumRec and opens FrmBNE1. New_Edit(3) takes P04's enabled state, and Is_Save(3)
    ''' is reset before opening. If no row matches, T_NumRec keeps its earlier value.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmNewB As New FrmBNE1
        DG.Focus()

        New_Edit(3) = P04.Enabled

        If DatabaseType = 0 Then
            ' Val turns the cell text into a number and gives 0 for empty or non-numeric text.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows Then
                T_NumRec = GDR("G_NumCode")
            End If
            GDR.Close() : Is_Save(3) = False
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                T_NumRec = AccessDR("G_NumCode")
            End If
            AccessDR.Close() : Is_Save(3) = False
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And Num = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                T_NumRec = MyDR("G_NumCode")
            End If
            MyDR.Close() : Is_Save(3) = False
        End If

        ' GSearch(1) is set to a Number query over Stock_A, ordered by Code, before the form
        ' opens.
        GSearch(1) = "SELECT Number FROM Stock_A Order By Code"
        ' With Users_Check(10) the form opens modeless; otherwise it opens modally.
        If Users_Check(10) Then
            FrmNewB.Show(Me)
        Else
            FrmNewB.ShowDialog(Me)
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before Print_DataGridView runs. The footer reuses the current
        ' label texts, so it shows the totals from the last refresh.
        Header = "Daily Products Statement - From " & FDate.Value & " To " & TDate.Value
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range through Get_Dates, as Load does, then refreshes. The other filters
        ' are left as they are.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        ' Opens FrmFixedE for record set 126. On PassGo, Get_Fields runs before Flex_Ref so the
        ' lists are rebuilt before the grid is sized.
        T_NumRec = 126
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Call Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The export dialog receives the grid itself through its DG member.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Finds the selected row by Number and Num like P04, but copies its G_Code and SGroup into
    ''' tCode and tGroup, clears tColor and tMensure, and opens FrmIAE24.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        Dim FrmNewB As New FrmIAE24
        DG.Focus()

        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows Then
                tCode = GDR("G_Code") : tGroup = GDR("SGroup")
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And [Num] = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                tCode = AccessDR("G_Code") : tGroup = AccessDR("SGroup")
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value) & " And Num = " & Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                tCode = MyDR("G_Code") : tGroup = MyDR("SGroup")
            End If
            MyDR.Close()
        End If

        tColor = "" : tMensure = ""

        If Users_Check(10) Then
            FrmNewB.Show(Me)
        Else
            FrmNewB.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Handles SGroup despite its name. It refreshes on each selection change only while Is_SP is
    ''' True, which keeps Load's Read_Group call from starting queries.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        If Not Is_SP Then
        Else
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter in any of these five filter controls refreshes the grid.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SGroup.KeyDown, NumInv.KeyDown, FDate.KeyDown, TDate.KeyDown, BName.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' F4 with permission 1 opens the FrmALE1 lookup, seeded with the current text in tName, tCode
    ''' cleared and FoFo 0. On OK or Yes, column 2 of the lookup's current row replaces the text.
    ''' Enter refreshes.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim FrmNewB As New FrmALE1
            tName = SCode.Text : tCode = "" : FoFo = 0
            Dim Result As DialogResult = FrmNewB.ShowDialog(Me)
            If Result = DialogResult.OK Or Result = DialogResult.Yes Then SCode.Text = FrmNewB.DG.Item(2, FrmNewB.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as SCode with the FrmALE5 lookup; FoFo is not set here.
    ''' </summary>
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim FrmNewB As New FrmALE5
            tName = CCode.Text : tCode = ""
            Dim Result As DialogResult = FrmNewB.ShowDialog(Me)
            If Result = DialogResult.OK Or Result = DialogResult.Yes Then CCode.Text = FrmNewB.DG.Item(2, FrmNewB.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub


    ''' <summary>
    ''' F4 with permission 11 opens FrmBLE1, seeded with the code in tCode and the current group in
    ''' tGroup. On OK or Yes, column 1 of its current row becomes the start of the code range.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim FrmNewB As New FrmBLE1
            tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text

            Dim Result As DialogResult = FrmNewB.ShowDialog(Me)
            If Result = DialogResult.OK Or Result = DialogResult.Yes Then F_Code.Text = FrmNewB.DG.Item(1, FrmNewB.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors F_Code_KeyDown for the end of the code range.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim FrmNewB As New FrmBLE1
            tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text

            Dim Result As DialogResult = FrmNewB.ShowDialog(Me)
            If Result = DialogResult.OK Or Result = DialogResult.Yes Then T_Code.Text = FrmNewB.DG.Item(1, FrmNewB.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' SuppressKeyPress stops the grid's own Enter handling, which would move to the next row,
    ''' before the selected row is opened.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True : Call Open_Form()
        End If
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Call Open_Form()
    End Sub

    ''' <summary>
    ''' Looks up the selected row by Number only, reads its CodeInv into tNumInv and its Number into
    ''' T_NumRec, then opens a form chosen by that code: 8, 9 and 10 open FrmSNE1, FrmSNE2 and
    ''' FrmSNE3. tNumInv is reset to 0 first, so a missing row or a failed query opens nothing, as
    ''' does any other code.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        tNumInv = 0
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If GDR.HasRows Then
                tNumInv = GDR("CodeInv") : T_NumRec = GDR("Number")
            End If
            GDR.Close() : Is_Save(3) = False
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If AccessDR.HasRows Then
                tNumInv = AccessDR("CodeInv") : T_NumRec = AccessDR("Number")
            End If
            AccessDR.Close() : Is_Save(3) = False
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If MyDR.HasRows Then
                tNumInv = MyDR("CodeInv") : T_NumRec = MyDR("Number")
            End If
            MyDR.Close() : Is_Save(3) = False
        End If

        ' New_Edit(18) takes permission 102 before one of the forms below opens.
        New_Edit(18) = Users_CheckL(102)

        Select Case tNumInv
            Case 8
                Dim FrmNewB As New FrmSNE1
                If Users_Check(10) Then FrmNewB.Show(Me) Else FrmNewB.ShowDialog(Me)
            Case 9
                Dim FrmNewB As New FrmSNE2
                If Users_Check(10) Then FrmNewB.Show(Me) Else FrmNewB.ShowDialog(Me)
            Case 10
                Dim FrmNewB As New FrmSNE3
                If Users_Check(10) Then FrmNewB.Show(Me) Else FrmNewB.ShowDialog(Me)
        End Select
    End Sub
End Class
