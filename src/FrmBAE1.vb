Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' Lists products from table Stock_A and lets the user search, filter, edit, delete, print and
''' export them. On load the combo boxes are filled while Is_SP is False, so their change handlers
''' do not refresh yet. Get_Fields then builds the four parallel column lists, Read_Table turns them
''' into a select list, and Flex_Ref loads the query result into DT and binds it to DG. Every
''' refresh rebuilds the WHERE text from the search controls with Reading_Record and appends
''' TSFilter, the condition returned by the filter dialog. The fields STable, SWhere and TSFilter
''' carry this state between handlers. Edit, filter and column dialogs exchange values through
''' shared variables such as T_NumRec, PassGo, Is_Save and SFilter.
''' </summary>
Public Class FrmBAE1
    ''' <summary>
    ''' In the resize handler this first holds GroupBox1's old width, then the change in width that
    ''' every right-anchored control is moved by.
    ''' </summary>
    Dim Xi As Integer
    Dim DS As New DataSet()
    Dim DT As New DataTable
    ''' <summary>
    ''' Width_List, Field_List and the two caption lists stay parallel by index; index 0 is always
    ''' Number, with width 0 and empty captions.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' SWhere is rebuilt on every refresh. TSFilter keeps the last filter-dialog result until a new
    ''' one replaces it. STable is the comma-separated column list that follows Number in the
    ''' SELECT.
    ''' </summary>
    Dim TSFilter, SWhere, STable As String

    ''' <summary>
    ''' Doubling single quotes lets text sit inside a quoted SQL literal. For MySQL, backslashes are
    ''' doubled first because MySQL treats a backslash as an escape inside strings. For example,
    ''' O'B\x becomes O''B\\x on MySQL and O''B\x elsewhere.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = 2 Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Each text box becomes a Like '%text%' test, so an empty box matches any non-null value in
    ''' that column. The name, type and serial boxes each match either of two columns.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where [Code] Like '%" & Sql_Text(SCode.Text) & "%' And ([NameA] Like '%" & Sql_Text(SName.Text) & "%' Or [NameE] Like '%" & Sql_Text(SName.Text) & "%')" & _
        " And [Quality] Like '%" & Sql_Text(Quality.Text) & "%' And ([Type1] Like '%" & Sql_Text(SType.Text) & "%' Or [Type2] Like '%" & Sql_Text(SType.Text) & "%')" & _
        " And ([Serial1] Like '%" & Sql_Text(Serial.Text) & "%' Or [Serial2] Like '%" & Sql_Text(Serial.Text) & "%')"
        If Style.Checked = True Then S1 = S1 & " And Style = ''"
        If Check1.Checked = True Then S1 = S1 & " And ([NumNow1] <> 0 Or [NumNow2] <> 0)"
        ' SQL Server compares Gather with the string 'True', while Access and MySQL compare it
        ' with the boolean True.
        If (Check3.Checked = True) And (DatabaseType = 0) Then S1 = S1 & " And [Gather] = 'True'"
        If (Check3.Checked = True) And (DatabaseType <> 0) Then S1 = S1 & " And [Gather] = True"
        If Check4.Checked = True Then S1 = S1 & " And [SSelect] = 'X'"
        ' Combined stock is NumNow1 plus NumNow2 times NumType. For example, 2 + 1 × 12 = 14, so
        ' the row is listed only if NumLow is above 14 and NoPec equals the fixed text.
        If Check5.Checked = True Then S1 = S1 & " And [NoPec] = 'مخزنية' And ([NumNow1] + ([NumNow2] * [NumType])) < [NumLow]"
        ' Combo boxes filter by exact match and only when they are not empty.
        If Place.Text <> "" Then S1 = S1 & " And [Place] = '" & Sql_Text(Place.Text) & "'"
        If SGroup.Text <> "" Then S1 = S1 & " And [SGroup] = '" & Sql_Text(SGroup.Text) & "'"
        If Mensure.Text <> "" Then S1 = S1 & " And [Mensure] = '" & Sql_Text(Mensure.Text) & "'"
        If Is_SP = False Then S1 = S1 & " And [Number] = 0"
        If DatabaseType = 2 Then S1 = Replace_MySql(S1)
    End Sub

    ''' <summary>
    ''' The loop starts at index 1 because Flex_Ref already selects Number explicitly. Get_Prices
    ''' runs first with the chosen SalePrice entry, and the loop then reads SPrice1 and SPrice2.
    ''' </summary>
    Private Sub Read_Table()
        STable = ""
        Get_Prices(SalePrice.Text)
        For I = 1 To Field_List.Items.Count - 1
            If STable <> "" Then STable = STable & ", "
            ' The price columns are aliased back to Price1 and Price2, so the grid column names
            ' stay fixed whichever price column is read. Their caption becomes the chosen
            ' SalePrice text. For example, fields Number, Code, Price1 give "[Code], [<SPrice1>]
            ' AS Price1".
            If Field_List.Items(I) = "Price1" Then
                STable = STable & "[" & SPrice1 & "] AS Price1"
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
    ''' Rebuilds the column lists from stored settings under number 103, after seeding index 0 with
    ''' Number. Columns the user may not see are only given width 0. Read_Table still selects them,
    ''' so their data stays in DT.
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
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 103)
        For I = 0 To Field_List.Items.Count - 1
            ' Each permission check below zeroes the width of a fixed set of column names, and a
            ' column is hidden if any of the checks hits it.
            If Users_CheckL(0) = False And Field_List.Items(I) = "SolRet" Then Width_List.Items(I) = 0
            If Users_CheckL(16) = False Then
                If (Field_List.Items(I) = "NumIn1") Or (Field_List.Items(I) = "NumOut1") Or (Field_List.Items(I) = "NumNow1") Or (Field_List.Items(I) = "FNum1") Or _
                   (Field_List.Items(I) = "NumIn2") Or (Field_List.Items(I) = "NumOut2") Or (Field_List.Items(I) = "NumNow2") Or (Field_List.Items(I) = "FNum2") Then _
                    Width_List.Items(I) = 0
            End If
            If Users_CheckL(17) = False Then
                If (Field_List.Items(I) = "Pur01") Or (Field_List.Items(I) = "Pur02") Or (Field_List.Items(I) = "Pur03") Or (Field_List.Items(I) = "Pur04") Or _
                   (Field_List.Items(I) = "Pur05") Or (Field_List.Items(I) = "Pur06") Or (Field_List.Items(I) = "Pur11") Or (Field_List.Items(I) = "Pur12") Or _
                   (Field_List.Items(I) = "Pur13") Or (Field_List.Items(I) = "Pur14") Or (Field_List.Items(I) = "Pur15") Or (Field_List.Items(I) = "Pur16") Or _
                   (Field_List.Items(I) = "PurF11") Or (Field_List.Items(I) = "PurF12") Or (Field_List.Items(I) = "PurF21") Or (Field_List.Items(I) = "PurF22") Or (Field_List.Items(I) = "Rased1") Then Width_List.Items(I) = 0
            End If
            If Users_CheckL(18) = False Then
                If (Field_List.Items(I) = "Sale01") Or (Field_List.Items(I) = "Sale02") Or (Field_List.Items(I) = "Sale03") Or (Field_List.Items(I) = "Sale04") Or _
                   (Field_List.Items(I) = "Sale05") Or (Field_List.Items(I) = "Sale06") Or (Field_List.Items(I) = "Sale11") Or (Field_List.Items(I) = "Sale12") Or _
                   (Field_List.Items(I) = "Sale13") Or (Field_List.Items(I) = "Sale14") Or (Field_List.Items(I) = "Sale15") Or (Field_List.Items(I) = "Sale16") Or _
                   (Field_List.Items(I) = "LSale1") Or (Field_List.Items(I) = "OSale1") Or (Field_List.Items(I) = "WSale1") Or (Field_List.Items(I) = "ASale1") Or _
                   (Field_List.Items(I) = "LSale2") Or (Field_List.Items(I) = "OSale2") Or (Field_List.Items(I) = "WSale2") Or (Field_List.Items(I) = "ASale2") Or _
                   (Field_List.Items(I) = "Rased2") Then Width_List.Items(I) = 0
            End If
            ' Price1 and Price2 are hidden only when both Users_CheckL(17) and Users_CheckL(18)
            ' are False.
            If (Users_CheckL(17) = False) And (Users_CheckL(18) = False) Then If (Field_List.Items(I) = "Price1") Or (Field_List.Items(I) = "Price2") Then Width_List.Items(I) = 0
            ' This check uses Users_Check rather than Users_CheckL. It hides the columns ending in
            ' 2 together with Type2.
            If Users_Check(9) = False Then If (Field_List.Items(I) = "NumIn2") Or (Field_List.Items(I) = "NumOut2") Or (Field_List.Items(I) = "NumNow2") Or (Field_List.Items(I) = "FNum2") Or (Field_List.Items(I) = "Price2") Or (Field_List.Items(I) = "Type2") Then Width_List.Items(I) = 0
        Next I
    End Sub

    ''' <summary>
    ''' Get_Fields must run before Read_Table walks Field_List, so it is called here during load.
    ''' Setting Width and Height fires the SizeChanged handler, which lays out the controls.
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
    ''' The layout shifts by a difference, so each resize applies only the change. For example, with
    ''' GroupBox1 at 900 and the form resized to 1000, GroupBox1 becomes 960, Xi becomes 60, and
    ''' each right-side control moves 60 to the right.
    ''' </summary>
    Private Sub FrmBAE1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Dim X As Integer
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        X = GroupBox1.Width
        Xi = X - Xi
        DG.Width = DG.Width + Xi
        Label1.Left = Label1.Left + Xi
        SType.Left = SType.Left + Xi
        Label6.Left = Label6.Left + Xi
        Serial.Left = Serial.Left + Xi
        Label7.Left = Label7.Left + Xi
        SalePrice.Left = SalePrice.Left + Xi
        Check1.Left = Check1.Left + Xi
        Style.Left = Style.Left + Xi
        Check3.Left = Check3.Left + Xi
        Check4.Left = Check4.Left + Xi
        Check5.Left = Check5.Left + Xi
        Label2.Left = Label2.Left + Xi
        SGroup.Left = SGroup.Left + Xi
        Label9.Left = Label9.Left + Xi
        Place.Left = Place.Left + Xi
        Label8.Left = Label8.Left + Xi
        Mensure.Left = Mensure.Left + Xi
        SName.Width = SName.Width + Xi
        Quality.Width = Quality.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes the height left after the toolbar, the group box and SubTotal, minus a 62-pixel
        ' margin. TQty takes a third of SubTotal's width.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' P05 depends only on the user's rights. Buttons that act on rows are also disabled when there
    ''' are no rows. P08 is set after the If, so its rights value wins over the False set in the
    ''' Else branch.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(13)
        If DG.RowCount > 0 Then
            P03.Enabled = Users_CheckL(14)
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(15)
            P09.Enabled = Users_CheckL(15)
            P11.Enabled = Users_CheckL(161)
            P12.Enabled = Users_CheckL(15)
            P13.Enabled = Users_CheckL(12)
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
        P08.Enabled = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' This is the single refresh path; it does nothing while Is_SP is False. The binding is
    ''' detached and DT is cleared before loading, so DT.Load refills it from scratch rather than
    ''' merging with old rows.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Dim SQLQ As String
        If Is_SP = False Then Exit Sub
        Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Clearing the error state just before the query makes the check after ExecuteReader
        ' report only this query's error. Under Resume Next, execution still continues into
        ' DT.Load.
        Err.Clear()
        If DatabaseType = 0 Then
            ' Number is always the first column, and other handlers read column 0 as Number and
            ' column 1 as the product Code. The MySQL branch differs only in leaving out the
            ' square brackets.
            SQLQ = "SELECT [Number], " & STable & " FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]"
            GSQLCmd = New SqlCommand(SQLQ, GSQLConnection)
            ' GSearch(1) receives the same filter and order but selects only Number.
            GSearch(1) = "SELECT [Number] FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]"
            GDR = GSQLCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            SQLQ = "SELECT [Number], " & STable & " FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]"
            AccessCmd = New OleDbCommand(SQLQ, AccessConnection)
            GSearch(1) = "SELECT [Number] FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]"
            AccessDR = AccessCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            SQLQ = "SELECT Number, " & STable & " FROM Stock_A" & SWhere & TSFilter & " Order By SGroup, Code"
            MySQLCmd = New MySqlCommand(SQLQ, MySQLConnection)
            GSearch(1) = "SELECT Number FROM Stock_A" & SWhere & TSFilter & " Order By SGroup, Code"
            MyDR = MySQLCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' Captions come from Caption2_List, which Read_Table updates for the price columns.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            TQty.Text = "Products Total : " & DG.Rows.Count
        Else
            TQty.Text = "Products Total : 0"
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' These colours are set on every cell format event. Rows alternate between violet and
        ' white.
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmBAE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The order matters here. SSelect marks are cleared on all rows first, so Check4 starts empty.
    ''' Is_SP stays False while the combos are filled and SalePrice is set, and Read_Table runs
    ''' after Auto_Size has built Field_List. Only then does a single Flex_Ref run.
    ''' </summary>
    Private Sub FrmBAE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Data_UpDate("Stock_A", "[SSelect] = ''", "")
        Is_SP = False
        TSFilter = ""
        Read_Group(SGroup)
        Read_Mensure(Mensure)
        Read_SType(SType)
        Read_TSale(SalePrice)
        Auto_Size()
        SalePrice.Text = Users_SalePriceE
        Read_Text(Place, "Stock_W", "UserName")
        Is_SP = True
        Read_Table()
        Flex_Ref()
    End Sub

    Private Sub FrmBAE1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' 103 tells the filter dialog which column settings to use. PassGo True means the user
        ' confirmed, and SFilter then holds the new condition.
        T_NumRec = 103
        FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' When Users_Check(1) is True the user is asked to confirm, and MsgBox returns 6 for Yes.
    ''' Otherwise 6 is set directly so the deletion runs without asking.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Cursor = Cursors.WaitCursor
            Open_Net()
            Dim row As DataGridViewRow
            For Each row In DG.SelectedRows
                ' PassGo is reset for each row, so a previous row that was blocked does not block
                ' this one.
                PassGo = True
                Err.Clear()
                If PassGo = True Then
                    If DatabaseType = 0 Then
                        ' A product whose Code appears in Stock_G is not deleted.
                        GSQLCmd.CommandText = "SELECT * FROM Stock_G Where [Code] = '" & Sql_Text(DG.Item(1, row.Index).Value & "") & "'"
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()
                        If GDR.HasRows Then PassGo = False
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM Stock_G Where [Code] = '" & Sql_Text(DG.Item(1, row.Index).Value & "") & "'"
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If AccessDR.HasRows Then PassGo = False
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM Stock_G Where Code = '" & Sql_Text(DG.Item(1, row.Index).Value & "") & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows Then PassGo = False
                        MyDR.Close()
                    End If
                    ' A failed lookup also blocks the deletion, because the product cannot be
                    ' shown to be absent from Stock_G.
                    If Err.Number <> 0 Then PassGo = False
                End If
                If PassGo = True Then
                    ' The row is removed from Stock_A, Stock_B and Stock_C by Number, from Stock_C
                    ' again by NumCode, and from Stock_D by its code in CodeB.
                    Data_Delete("Stock_A", " Where [Number] = " & DG.Item(0, row.Index).Value)
                    Data_Delete("Stock_B", " Where [Number] = " & DG.Item(0, row.Index).Value)
                    Data_Delete("Stock_C", " Where [Number] = " & DG.Item(0, row.Index).Value)
                    Data_Delete("Stock_C", " Where [NumCode] = " & DG.Item(0, row.Index).Value)
                    Data_Delete("Stock_D", " Where [CodeB] = '" & Sql_Text(DG.Item(1, row.Index).Value & "") & "'")
                    ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
                    CType(row.DataBoundItem, DataRowView).Delete()
                Else
                    MsgBox("You can't delete a product related with journal entry", MsgBoxStyle.Exclamation, STitle)
                End If
                ' Lets the form repaint between rows while many selected rows are being processed.
                Application.DoEvents()
            Next row
            S_Enabled()
            Close_Net()
            Cursor = Cursors.Default
            ' The count comes from the rows left in DG, without querying again.
            If DG.RowCount > 0 Then
                TQty.Text = "Products Total : " & DG.Rows.Count
            Else
                TQty.Text = "Products Total : 0"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking DG also runs this handler. T_NumRec passes the current row's Number to
    ''' FrmBNE1, and New_Edit(3) follows whether editing is allowed. Is_Save(3) is reset, so only a
    ''' save made in the form causes a refresh. When Users_Check(10) is True the form is modeless
    ''' and Show returns at once, so the Is_Save check runs before any save.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim XForm As New FrmBNE1
        DG.Focus()
        tGroup = SGroup.Text
        New_Edit(3) = P04.Enabled
        Is_Save(3) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If Users_Check(10) = True Then
            XForm.Show(Me)
        Else
            XForm.ShowDialog(Me)
        End If
        If Is_Save(3) = True Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' T_NumRec 0 with New_Edit(3) True opens FrmBNE1 for a new product. The current group is
    ''' passed through tGroup.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim XForm As New FrmBNE1
        Is_Save(3) = False
        New_Edit(3) = True
        T_NumRec = 0
        tGroup = SGroup.Text
        If Users_Check(10) = True Then
            XForm.Show(Me)
        Else
            XForm.ShowDialog(Me)
        End If
        If Is_Save(3) = True Then Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* Products Table *"
        Footer = TQty.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        ' After the column dialog is confirmed, the lists are rebuilt before Read_Table reads
        ' them, and only then is the data reloaded.
        T_NumRec = 103
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            Read_Table()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Reads Code and SGroup of the current row's Number into tCode and tGroup, clears tColor and
    ''' tMensure, and opens FrmIAE24. If no row is found, tCode and tGroup keep their earlier
    ''' values.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim XForm As New FrmIAE24
            DG.Focus()
            If DatabaseType = 0 Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If GDR.HasRows Then
                    tCode = GDR.Item("Code")
                    tGroup = GDR.Item("SGroup")
                End If
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & DG.Item(0, DG.CurrentRow.Index).Value
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    tCode = AccessDR.Item("Code")
                    tGroup = AccessDR.Item("SGroup")
                End If
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Number = " & DG.Item(0, DG.CurrentRow.Index).Value
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    tCode = MyDR.Item("Code")
                    tGroup = MyDR.Item("SGroup")
                End If
                MyDR.Close()
            End If
            tColor = ""
            tMensure = ""
            If Users_Check(10) = True Then
                XForm.Show(Me)
            Else
                XForm.ShowDialog(Me)
            End If
        End If
    End Sub

    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        Dim S As New DataSet
        ' The report uses the same WHERE and filter but selects every column.
        Read_To_DataSet("SELECT * FROM Stock_A" & SWhere & TSFilter & " Order By [SGroup], [Code]", "Stock_A", S)
        ' SalePriceE in Constants for this user is set to the chosen price while report 151
        ' prints, then set back to Users_Money1.
        Data_UpDate("Constants", "[SalePriceE] = '" & Sql_Text(SalePrice.Text & "") & "'", " Where [Number] = " & Users_Number)
        ClassReportE.Print_Crystal(S, 151, True)
        S.Clear()
        Data_UpDate("Constants", "[SalePriceE] = '" & Sql_Text(Users_Money1 & "") & "'", " Where [Number] = " & Users_Number)
    End Sub

    Private Sub P13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P13.Click
        Dim Xform As New FrmChangeE
        ' FrmChangeE receives the current WHERE plus filter through SFilter, and the list reloads
        ' only if it returns Yes.
        SFilter = SWhere & TSFilter
        If Xform.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then Flex_Ref()
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, SType.KeyDown, SGroup.KeyDown, Place.KeyDown, Mensure.KeyDown, Quality.KeyDown, Serial.KeyDown
        ' Enter in any search box refreshes, while checkbox changes refresh immediately.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    Private Sub Check1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged, Check3.CheckedChanged, Style.CheckedChanged, Check4.CheckedChanged, Check5.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub SGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged, SType.SelectedIndexChanged, Place.SelectedIndexChanged, Mensure.SelectedIndexChanged
        ' Ignores changes made while Is_SP is False, such as combo filling during load.
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub

    Private Sub SalePrice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalePrice.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        ' A new price choice changes the selected price columns, so the select list is rebuilt
        ' before reloading.
        Read_Table()
        Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key press stops Enter from also moving to the next row, and the
            ' handler then opens the current row like P04.
            e.SuppressKeyPress = True
            Dim XForm As New FrmBNE1
            tGroup = SGroup.Text
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                XForm.Show(Me)
            Else
                XForm.ShowDialog(Me)
            End If
            If Is_Save(3) = True Then Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the mark in the last column between "X" and empty, both in Stock_A's SSelect and in
    ''' the cell. This is what Check4's SSelect = 'X' filter reads.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If DG.Item((DG.ColumnCount - 1), DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("Stock_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item((DG.ColumnCount - 1), DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("Stock_A", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item((DG.ColumnCount - 1), DG.CurrentRow.Index).Value = ""
        End If
    End Sub
End Class
