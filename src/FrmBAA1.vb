' Lists rows of the Stock_A table in the DG grid, filtered by the search boxes, check boxes and
' combo boxes, and runs add, edit, delete, print, export and transfer actions on them. On load,
' Get_Fields fills four parallel list boxes with field names, widths and captions. Read_Table
' turns them into the select list STable, and Flex_Ref joins STable with the WHERE text from
' Reading_Record and the extra filter TSFilter. Every query is written three times and chosen by
' DatabaseType 0, 1 or 2. The shared flag Is_SP stays False during loading so control events do
' not requery early.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmBAA1
    ''' <summary>
    ''' Scratch value for FrmBAA1_SizeChanged: it first holds the old GroupBox1 width, then the
    ''' change in width that is applied to the other controls.
    ''' </summary>
    Dim Xi As Integer
    Dim DS As New DataSet
    ''' <summary>
    ''' The grid's data source is kept for the life of the form: Flex_Ref clears and reloads it on
    ''' each query instead of making a new table, and P03 deletes rows from it directly.
    ''' </summary>
    Dim DT As New DataTable
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' Extra WHERE text taken from SFilter after FrmFilterA. It is pasted straight after the last
    ''' condition of SWhere in every query.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' WHERE clause rebuilt by Reading_Record on each refresh. P12 also uses it for the report, and
    ''' P13 passes it to FrmChangeA through SFilter.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Comma-separated column list built by Read_Table without the Number key; Flex_Ref puts Number
    ''' in front of it.
    ''' </summary>
    Dim STable As String
    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted SQL literal, for example O'Neil
    ''' becomes O''Neil. Concatenating with an empty string turns Nothing into empty text first.
    ''' </summary>
    Private Function SqlText(ByVal V As Object) As String
        Return Replace(V & "", "'", "''")
    End Function
    ''' <summary>
    ''' Writes the whole WHERE clause into S1 through ByRef. Each text box becomes a contains match
    ''' with % on both sides, so an empty box matches every non-null value. Name, type and serial
    ''' each test two columns joined by Or. Checked boxes and non-empty combos then add more And
    ''' conditions.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where [Code] Like '%" & SqlText(SCode.Text) & "%' And " _
           & "([NameA] Like '%" & SqlText(SName.Text) & "%' Or [NameE] Like '%" & SqlText(SName.Text) & "%') And [Quality] Like '%" & SqlText(Quality.Text) & "%' And " _
           & "([Type1] Like '%" & SqlText(SType.Text) & "%' Or [Type2] Like '%" & SqlText(SType.Text) & "%') And " _
           & "([Serial1] Like '%" & SqlText(Serial.Text) & "%' Or [Serial2] Like '%" & SqlText(Serial.Text) & "%')"
        If Style.Checked = True Then S1 = S1 & " And Style = ''"
        If Check1.Checked = True Then S1 = S1 & " And ([NumNow1] <> 0 Or [NumNow2] <> 0)"
        ' Gather is compared as the text 'True' for SQL Server and as a boolean literal for the
        ' other two database types.
        If Check3.Checked = True And DatabaseType = 0 Then S1 = S1 & " And [Gather] = 'True'"
        If Check3.Checked = True And DatabaseType <> 0 Then S1 = S1 & " And [Gather] = True"
        If Check4.Checked = True Then S1 = S1 & " And [SSelect] = 'X'"
        ' Keeps items whose NoPec equals the fixed text and whose total quantity is below NumLow.
        ' Example: NumNow1 = 2, NumNow2 = 1 and NumType = 12 give 2 + 12 = 14, so the row shows
        ' when NumLow is 15.
        If Check5.Checked = True Then S1 = S1 & " And [NoPec] = 'مخزنية' And ([NumNow1] + ([NumNow2] * [NumType])) < [NumLow]"
        If Place.Text <> "" Then S1 = S1 & " And [Place] = '" & SqlText(Place.Text) & "'"
        If SGroup.Text <> "" Then S1 = S1 & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        If Mensure.Text <> "" Then S1 = S1 & " And [Mensure] = '" & SqlText(Mensure.Text) & "'"
        If Is_SP = False Then S1 = S1 & " And [Number] = 0"
        ' For MySQL the finished clause goes to Replace_MySql as a whole, after every bracketed
        ' name is in place.
        If DatabaseType = 2 Then S1 = Replace_MySql(S1)
    End Sub
    ''' <summary>
    ''' Builds STable from Field_List starting at index 1, because index 0 is the Number key that
    ''' Flex_Ref selects on its own. The price fields are aliased: the column named in SPrice1 or
    ''' SPrice2, read after Get_Prices runs with the chosen sale price, is renamed Price1 or Price2.
    ''' This keeps the grid column names equal to Field_List.
    ''' </summary>
    Private Sub Read_Table()
        STable = ""
        Get_Prices(SalePrice.Text)
        For I As Integer = 1 To Field_List.Items.Count - 1
                If STable <> "" Then STable = STable & ", "
            If Field_List.Items(I) = "Price1" Then
                STable = STable & "[" & SPrice1 & "] AS Price1"
                ' The price caption follows the SalePrice combo, so choosing another price
                ' relabels the column when Flex_Size_Caption next runs.
                Caption2_List.Items(I) = SalePrice.Text
            ElseIf Field_List.Items(I) = "Price2" Then
                STable = STable & "[" & SPrice2 & "] AS Price2"
                Caption2_List.Items(I) = SalePrice.Text
            Else
                STable = STable & "[" & Field_List.Items(I) & "]"
            End If
        Next
        If DatabaseType = 2 Then STable = Replace_MySql(STable)
    End Sub
    ''' <summary>
    ''' Refills the four parallel lists. Number goes first by hand with width 0, then the lists are
    ''' passed to Read_Records with the argument 3. The loop hides columns the user may not see by
    ''' setting their width to 0 rather than removing them. This keeps the indexes in all four lists
    ''' aligned, and Read_Table still selects those columns.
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
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 3)
        For I As Integer = 0 To Field_List.Items.Count - 1
            ' SolRet is hidden when Users_CheckL(0) is False; S_Enabled uses the same flag for
            ' P08.
            If Users_CheckL(0) = False And Field_List.Items(I) = "SolRet" Then Width_List.Items(I) = "0"
            If Users_CheckL(16) = False Then
                If Field_List.Items(I) = "NumIn1" _
                Or Field_List.Items(I) = "NumOut1" _
                Or Field_List.Items(I) = "NumNow1" _
                Or Field_List.Items(I) = "FNum1" _
                Or Field_List.Items(I) = "NumIn2" _
                Or Field_List.Items(I) = "NumOut2" _
                Or Field_List.Items(I) = "NumNow2" _
                Or Field_List.Items(I) = "FNum2" Then Width_List.Items(I) = "0"
            End If
            If Users_CheckL(17) = False Then
                If Field_List.Items(I) = "Pur01" Or Field_List.Items(I) = "Pur02" _
                Or Field_List.Items(I) = "Pur03" Or Field_List.Items(I) = "Pur04" Or Field_List.Items(I) = "Pur05" Or Field_List.Items(I) = "Pur06" _
                Or Field_List.Items(I) = "Pur11" Or Field_List.Items(I) = "Pur12" Or Field_List.Items(I) = "Pur13" Or Field_List.Items(I) = "Pur14" Or Field_List.Items(I) = "Pur15" Or Field_List.Items(I) = "Pur16" _
                Or Field_List.Items(I) = "PurF11" Or Field_List.Items(I) = "PurF12" _
                Or Field_List.Items(I) = "PurF21" Or Field_List.Items(I) = "PurF22" _
                Or Field_List.Items(I) = "Rased1" Then Width_List.Items(I) = "0"
            End If
            If Users_CheckL(18) = False Then
                If Field_List.Items(I) = "Sale01" Or Field_List.Items(I) = "Sale02" _
                Or Field_List.Items(I) = "Sale03" Or Field_List.Items(I) = "Sale04" Or Field_List.Items(I) = "Sale05" Or Field_List.Items(I) = "Sale06" _
                Or Field_List.Items(I) = "Sale11" Or Field_List.Items(I) = "Sale12" Or Field_List.Items(I) = "Sale13" Or Field_List.Items(I) = "Sale14" Or Field_List.Items(I) = "Sale15" Or Field_List.Items(I) = "Sale16" _
                Or Field_List.Items(I) = "LSale1" Or Field_List.Items(I) = "OSale1" Or Field_List.Items(I) = "WSale1" Or Field_List.Items(I) = "ASale1" _
                Or Field_List.Items(I) = "LSale2" Or Field_List.Items(I) = "OSale2" Or Field_List.Items(I) = "WSale2" Or Field_List.Items(I) = "ASale2" _
                Or Field_List.Items(I) = "Rased2" Then Width_List.Items(I) = "0"
            End If
            ' Price columns are hidden only when flags 17 and 18 are both False; either flag alone
            ' keeps them visible.
            If Users_CheckL(17) = False And Users_CheckL(18) = False Then
                If Field_List.Items(I) = "Price1" Or Field_List.Items(I) = "Price2" Then Width_List.Items(I) = "0"
            End If
            ' Users_Check (not Users_CheckL) index 9 hides every second-unit column, including
            ' Price2 and Type2, even when the earlier checks left them visible.
            If Users_Check(9) = False Then
                If Field_List.Items(I) = "NumIn2" _
                Or Field_List.Items(I) = "NumOut2" _
                Or Field_List.Items(I) = "NumNow2" _
                Or Field_List.Items(I) = "FNum2" _
                Or Field_List.Items(I) = "Price2" _
                Or Field_List.Items(I) = "Type2" Then Width_List.Items(I) = "0"
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs Get_Fields before sizing. It then places the form 20 pixels in from the main window, 40
    ''' narrower than its tool strip and 40 shorter. The size change raises FrmBAA1_SizeChanged.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        Style.Visible = Users_CheckL(19)
    End Sub
    ''' <summary>
    ''' Lays controls out by deltas. It measures how much GroupBox1 grows when set to the form width
    ''' minus 40, then widens or shifts the other controls by that amount. Example: GroupBox1 going
    ''' from 760 to 860 gives Xi = 100, so DG grows by 100 and the labels move 100 to the right.
    ''' </summary>
    Private Sub FrmBAA1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label4.Left = Label4.Left + Xi
        SCode.Left = SCode.Left + Xi
        Label5.Left = Label5.Left + Xi
        SName.Width = SName.Width + Xi
        Label3.Left = Label3.Left + Xi
        Quality.Width = Quality.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' Height is set absolutely, not by delta: the grid fills the space below the tool strip
        ' and group box and above SubTotal, less 62 pixels.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' TQty takes a third of SubTotal's width, converted back to an integer.
        TQty.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Sets button states from permission flags. While the grid has no rows, every row action is
    ''' turned off. P05 does not depend on rows. P08 is set last, so its permission overrides the
    ''' False written in the empty branch.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(13) 'اضافة مادة
        If DG.RowCount > 0 Then
            P03.Enabled = Users_CheckL(14)
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(15) 'طباعة(جدول)
            P09.Enabled = Users_CheckL(15) 'تصدير
            P11.Enabled = Users_CheckL(161) 'طباعة(جرد)
            P12.Enabled = Users_CheckL(15) 'طباعي(تقرير)
            P13.Enabled = Users_CheckL(12) 'تحويل
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P13.Enabled = False
            P11.Enabled = False
            P12.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0) 'عرض مخفيات(عرض)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid: SWhere is made fresh from the controls, the grid is detached, DT is
    ''' emptied, and the SELECT for the current DatabaseType is loaded into DT. It does nothing
    ''' while Is_SP is False. GSearch(1) receives the same query with only the Number column, in the
    ''' grid's order.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' The grid is detached first so DT can be cleared and reloaded before it is bound again.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Err is reset here so the check after ExecuteReader reports only a failure of this query.
        Err.Clear()
        If DatabaseType = 0 Then
            ' Rows are ordered by SGroup then Code, and TSFilter follows SWhere directly so both
            ' form one WHERE clause.
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]", GSQLConnection)
            GSearch(1) = "SELECT [Number] FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]"
            GDR = GSQLCmd.ExecuteReader()
            ' After an error the following lines still run under Resume Next, so the grid ends up
            ' bound to the emptied DT.
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]", AccessConnection)
            GSearch(1) = "SELECT [Number] FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]"
            AccessDR = AccessCmd.ExecuteReader()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            ' MySQL text uses bare names; the bracketed parts inside STable and SWhere have
            ' already been through Replace_MySql.
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_A" & SWhere & TSFilter & " Order By SGroup, Code", MySQLConnection)
            GSearch(1) = "SELECT Number FROM Stock_A" & SWhere & TSFilter & " Order By SGroup, Code"
            MyDR = MySQLCmd.ExecuteReader()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' Captions and widths are applied after binding, once the grid has built its columns from
        ' DT.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            TQty.Text = "عدد المواد : " & DG.Rows.Count
        Else
            TQty.Text = "عدد المواد : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs for every formatted cell and only resets the two row colours, so rows alternate between
    ''' violet and white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmBAA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Order matters. First, all SSelect marks in Stock_A are cleared. Is_SP stays False while the
    ''' combos are filled and SalePrice is set, so their change events skip Flex_Ref. Read_Table
    ''' must run before Flex_Ref so that STable is built from the fields Auto_Size loaded.
    ''' </summary>
    Private Sub FrmBAA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Data_UpDate("Stock_A", "[SSelect] = ''", "")
        Is_SP = False
        TSFilter = ""
        Read_Group(SGroup)
        Read_Mensure(Mensure)
        Read_SType(SType)
        Read_TSale(SalePrice)
        Auto_Size()
        SalePrice.Text = Users_SalePrice
        Read_Text(Place, "Stock_W", "UserName")
        Is_SP = True
        Read_Table()
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Only the cached rows are dropped here; SSelect marks stay in the database until the next
    ''' load clears them.
    ''' </summary>
    Private Sub FrmBAA1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' FrmFilterA is opened with T_NumRec = 3. When it sets PassGo, its SFilter replaces TSFilter
    ''' completely before the refresh.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 3
        FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Deletes every selected row after an optional confirmation. Each item is first looked up by
    ''' Code in Stock_G; a match or any lookup error keeps it. Otherwise it is removed from Stock_A,
    ''' Stock_B, Stock_C (by Number and by NumCode) and Stock_D (by CodeB). Grid column 0 is Number
    ''' and column 1 is used as the Code.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        ' T_NumRec holds the message box answer here. Without Users_Check(1), the answer is taken
        ' as Yes.
        If Users_Check(1) = True Then T_NumRec = MsgBox(LMessage(6), vbCritical + vbYesNo, STitle) Else T_NumRec = vbYes
        If T_NumRec = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            Open_Net()
            For Each Row As DataGridViewRow In DG.SelectedRows
                PassGo = True
                Err.Clear()
                If PassGo = True Then
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM Stock_G Where [Code] = '" & SqlText(DG.Item(1, Row.Index).Value) & "'"
                        GDR = GSQLCmd.ExecuteReader()
                        GDR.Read()
                        ' Any Stock_G row with this code marks the item as in use, so it is kept.
                        If GDR.HasRows Then PassGo = False
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM Stock_G Where [Code] = '" & SqlText(DG.Item(1, Row.Index).Value) & "'"
                        AccessDR = AccessCmd.ExecuteReader()
                        AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_G Where Code = '" & SqlText(DG.Item(1, Row.Index).Value) & "'"
                        MyDR = MySQLCmd.ExecuteReader()
                        MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close()
                    End If
                    If Err.Number <> 0 Then PassGo = False
                End If
                If PassGo = True Then
                    Data_Delete("Stock_A", " Where [Number] = " & DG.Item(0, Row.Index).Value)
                    Data_Delete("Stock_B", " Where [Number] = " & DG.Item(0, Row.Index).Value)
                    Data_Delete("Stock_C", " Where [Number] = " & DG.Item(0, Row.Index).Value)
                    Data_Delete("Stock_C", " Where [NumCode] = " & DG.Item(0, Row.Index).Value)
                    Data_Delete("Stock_D", " Where [CodeB] = '" & SqlText(DG.Item(1, Row.Index).Value) & "'")
                    ' Only the grid row is removed; no requery follows, so the count is recomputed
                    ' below.
                    ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
                    CType(Row.DataBoundItem, DataRowView).Delete()
                Else
                    MsgBox("لا تستطيع حذف مادة مرتبط بعمليات حسابية", vbExclamation, STitle)
                End If
                ' DoEvents lets the form repaint between rows during a long delete.
                Application.DoEvents()
            Next
            ' S_Enabled runs again so that deleting the last rows turns the row actions off.
            S_Enabled()
            Close_Net()
            Me.Cursor = Cursors.Default
            If DG.RowCount > 0 Then
                TQty.Text = "عدد المواد : " & DG.Rows.Count
            Else
                TQty.Text = "عدد المواد : 0"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens FrmBNA1 for the current row, on P04 or on a double-click in the grid. T_NumRec carries
    ''' the row's Number and New_Edit(3) copies whether P04 is enabled. With Users_Check(10) the
    ''' form opens modeless and Show returns at once, so the Is_Save(3) check only sees saves made
    ''' through the modal path.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick, P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim F As New FrmBNA1
        DG.Focus()
        tGroup = SGroup.Text
        New_Edit(3) = P04.Enabled
        Is_Save(3) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If Users_Check(10) = True Then F.Show(Me) Else F.ShowDialog(Me)
        If Is_Save(3) = True Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Works like P04 but for a new item: T_NumRec = 0 and New_Edit(3) = True, with tGroup taken
    ''' from the current group filter.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim F As New FrmBNA1
        Is_Save(3) = False
        New_Edit(3) = True
        T_NumRec = 0
        tGroup = SGroup.Text
        If Users_Check(10) = True Then F.Show(Me) Else F.ShowDialog(Me)
        If Is_Save(3) = True Then Flex_Ref()
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before Print_DataGridView is called; the footer reuses the
        ' item count shown in TQty.
        Header = "* قائمة بطاقات المواد *"
        Footer = TQty.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' After FrmFixedA sets PassGo, the field lists, the select list and the grid are rebuilt in
    ''' that order, since each step reads what the one before produced.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 3
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            Read_Table()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The export form is given the grid itself, so it sees the rows and columns as currently
        ' shown.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Looks up Code and SGroup for the current row's Number in Stock_A and passes them through
    ''' tCode and tGroup, with tColor and tMensure emptied, before opening FrmIAA24. If no row
    ''' matches, tCode and tGroup keep their earlier values.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim F As New FrmIAA24
            DG.Focus()
            If DatabaseType = 0 Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                If GDR.HasRows Then
                    tCode = GDR.Item("Code")
                    tGroup = GDR.Item("SGroup")
                End If
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                If AccessDR.HasRows Then
                    tCode = AccessDR.Item("Code")
                    tGroup = AccessDR.Item("SGroup")
                End If
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Number = " & DG.Item(0, DG.CurrentRow.Index).Value
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                If MyDR.HasRows Then
                    tCode = MyDR.Item("Code")
                    tGroup = MyDR.Item("SGroup")
                End If
                MyDR.Close()
            End If
            tColor = ""
            tMensure = ""
            If Users_Check(10) = True Then F.Show(Me) Else F.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' The report reads every Stock_A column with the same WHERE and filter as the last grid query.
    ''' This local DS hides the class field of the same name. SalePriceE in Constants holds the
    ''' chosen sale price only while printing, then is set back to Users_Money1.
    ''' </summary>
    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        Dim DS As New DataSet
        Read_To_DataSet("SELECT * FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]", "Stock_A", DS)
        Data_UpDate("Constants", "[SalePriceE] = '" & SalePrice.Text & "'", " Where [Number] = " & Users_Number)
        ClassReportA.Print_Crystal(DS, 51, True)
        DS.Clear()
        Data_UpDate("Constants", "[SalePriceE] = '" & Users_Money1 & "'", " Where [Number] = " & Users_Number)
    End Sub
    ''' <summary>
    ''' FrmChangeA receives the grid's current filter through SFilter, and a Yes result reloads the
    ''' grid.
    ''' </summary>
    Private Sub P13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P13.Click
        Dim F As New FrmChangeA
        SFilter = SWhere & TSFilter
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Only Enter in a search box or combo requeries; typing alone does not.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Quality.KeyDown, Serial.KeyDown, SType.KeyDown, SGroup.KeyDown, Mensure.KeyDown, Place.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Each toggle requeries at once. This handler has no Is_SP guard, but Flex_Ref checks Is_SP
    ''' itself.
    ''' </summary>
    Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged, Check3.CheckedChanged, Check4.CheckedChanged, Check5.CheckedChanged, Style.CheckedChanged
        Flex_Ref()
    End Sub
    Private Sub SGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Place.SelectedIndexChanged, Mensure.SelectedIndexChanged, SType.SelectedIndexChanged, SGroup.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' A new sale price changes which columns are aliased as Price1 and Price2, so Read_Table must
    ''' run before the query.
    ''' </summary>
    Private Sub SalePrice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalePrice.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Read_Table()
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter opens the same edit form as P04. SuppressKeyPress stops the grid from first moving to
    ''' the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim F As New FrmBNA1
            tGroup = SGroup.Text
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then F.Show(Me) Else F.ShowDialog(Me)
            If Is_Save(3) = True Then Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Toggles the mark on the current row. The last grid column is treated as SSelect: the new
    ''' value is written to Stock_A and mirrored in the cell, so no requery is needed. Check4 later
    ''' filters on rows marked X.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("Stock_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("Stock_A", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub
End Class
