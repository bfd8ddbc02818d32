' Lists customer rows from ACC_B in the DG grid, filtered by the search boxes, and lets the user
' add, edit, delete, mark, print and export them. Flex_Ref drives the path. Reading_Record turns
' the search boxes into SWhere, the SELECT appends TSFilter after it, and the result loads into
' DT, which is bound to DG. S_Enabled then sets the buttons from the user's rights and the row
' count. Is_SP gates refreshing: Load keeps it False while it fills the address lists and clears
' the marks, then sets it and refreshes once. Each query branches on DatabaseType: 0 uses
' SqlClient, 1 uses OleDb and 2 uses MySQL.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Partial Class FrmAAE5

    ''' <summary>
    ''' Used only in SizeChanged, first for the old GroupBox1 width and then for how much it grew.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' The single table reused by every refresh; Flex_Ref clears and reloads it rather than
    ''' creating a new one.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' These four lists are kept parallel: entry i in each describes grid column i, with entry 0
    ''' always the hidden Number column.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' Extra filter text from FrmFilterE, appended after SWhere; it stays in force across refreshes
    ''' until P02 replaces it.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Rebuilt by Reading_Record on every refresh; P10 reuses whatever the last refresh left here.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Column list placed after Number in each grid SELECT and passed to Read_Records in
    ''' Get_Fields.
    ''' </summary>
    Dim STable As String
    '-------------------------------
    Private Function SqlText(ByVal V As Object) As String
        Dim S As String = Convert.ToString(V)
        If DatabaseType = 2 Then S = S.Replace("\", "\\")
        Return S.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Builds the WHERE clause into the ByRef argument. Each box becomes a contains-match, so SCode
    ''' "A1" gives [Code] Like '%A1%', and an empty box gives '%%', which matches any non-null
    ''' value. Rows are limited to Allow = 0 and CodeR equal to Users_Code13.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where [Code] Like '%" & SqlText(SCode.Text) & "%' And [Name] Like '%" & SqlText(SName.Text) & "%' And [Note] Like '%" & SqlText(Note.Text) & _
             "%' And [Identity] Like '%" & SqlText(Identity.Text) & "%' And [Addr1] Like '%" & SqlText(Addr1.Text) & "%' And [Addr2] Like '%" & _
             SqlText(Addr2.Text) & "%' And [Addr3] Like '%" & SqlText(Addr3.Text) & "%' And [Addr4] Like '%" & SqlText(Addr4.Text) & "%' And [Phone1] Like '%" & _
             SqlText(Phone1.Text) & "%' And [Phone2] Like '%" & SqlText(Phone2.Text) & "%' And [Phone3] Like '%" & SqlText(Phone3.Text) & "%' And [Fax] Like '%" & _
             SqlText(Fax.Text) & "%' And [Allow] = " & 0 & " And [CodeR] = '" & Users_Code13 & "'"
        ' Limits the list to rows marked with X, which DG_Click sets.
        If CheckBox3.Checked = True Then
            S1 = S1 & " And [SSelect] = '" & "X" & "'"
        End If
        If Is_SP = False Then S1 = S1 & " And [Number] = " & 0
        If DatabaseType = 2 Then S1 = Replace_MySql(S1)
    End Sub
    ''' <summary>
    ''' Seeds entry 0 as Number with width 0, so list index i matches grid column i, since every
    ''' SELECT puts Number first. Read_Records then appends the configured columns for 102, the same
    ''' value P02 and P08 place in T_NumRec.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        '--------------
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 102)
    End Sub
    ''' <summary>
    ''' Field lists are loaded before the first refresh because Flex_Size_Caption needs them.
    ''' Setting Width and Height raises SizeChanged, which lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Call Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Moves controls by the change in GroupBox1 width, not by absolute positions. If the group box
    ''' grows by 400, the address boxes shift 400, the phone and fax boxes shift 300, SName and Note
    ''' widen by 200, and CheckBox3 shifts 200.
    ''' </summary>
    Private Sub FrmAAE5_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next
        '-------------------------------------
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label16.Left = Label16.Left + Xi
        Addr1.Left = Addr1.Left + Xi
        Label27.Left = Label27.Left + Xi
        Addr2.Left = Addr2.Left + Xi
        Label28.Left = Label28.Left + Xi
        Addr3.Left = Addr3.Left + Xi
        Label29.Left = Label29.Left + Xi
        Addr4.Left = Addr4.Left + Xi
        ' Xi / 4 * 3 is a Double; CType rounds it to even, so Xi = 10 gives 7.5, which becomes 8.
        Label7.Left = CType(Label7.Left + Xi / 4 * 3, Integer)
        Phone1.Left = CType(Phone1.Left + Xi / 4 * 3, Integer)
        Label8.Left = CType(Label8.Left + Xi / 4 * 3, Integer)
        Phone2.Left = CType(Phone2.Left + Xi / 4 * 3, Integer)
        Label9.Left = CType(Label9.Left + Xi / 4 * 3, Integer)
        Phone3.Left = CType(Phone3.Left + Xi / 4 * 3, Integer)
        Label26.Left = CType(Label26.Left + Xi / 4 * 3, Integer)
        Fax.Left = CType(Fax.Left + Xi / 4 * 3, Integer)
        SName.Width = CType(SName.Width + Xi / 2, Integer)
        Note.Width = CType(Note.Width + Xi / 2, Integer)
        CheckBox3.Left = CType(CheckBox3.Left + Xi / 2, Integer)
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes whatever height is left below the toolbar and group box and above
        ' SubTotal, less a fixed 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = CType(SubTotal.Width / 3, Integer)
    End Sub
    '---------------------------------------
    Private Sub S_Enabled()
        On Error Resume Next
        If Users_CheckL(3) = True Then
            P05.Enabled = True
        Else
            P05.Enabled = False
        End If
        If DG.RowCount > 0 Then
            If Users_CheckL(4) = True Then
                P03.Enabled = True
            Else
                P03.Enabled = False
            End If
            If Users_CheckL(2) = True Then
                P04.Enabled = True
            Else
                P04.Enabled = False
            End If
            If Users_CheckL(5) = True Then
                P06.Enabled = True
                P09.Enabled = True
                P10.Enabled = True
            Else
                P06.Enabled = False
                P09.Enabled = False
                P10.Enabled = False
            End If
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
        If Users_CheckL(0) = True Then
            P08.Enabled = True
        Else
            P08.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Does nothing while Is_SP is False, so the address combo events raised during Load run no
    ''' query.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)
        '---------------------------------------------------------
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Under On Error Resume Next, clearing here makes the later Err check report only a
        ' failure from this query.
        Err.Clear()
        If DatabaseType = 0 Then
            ' Number is selected first to match entry 0 of the field lists, and rows are ordered
            ' by Code.
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM ACC_B" & SWhere & TSFilter & " Order By [Code]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            Call S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM ACC_B" & SWhere & TSFilter & " Order By [Code]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            Call S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM ACC_B" & SWhere & TSFilter & " Order By Code", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            Call S_Enabled()
        End If
        ' Applies the captions and widths from the parallel lists, which hides Number at width 0.
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        '-------------
        If DG.RowCount > 0 Then
            TQty.Text = "Customers Total : " & DG.Rows.Count
        Else
            TQty.Text = "Customers Total : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reassigns the row colours on every cell format: light green for normal rows, white for
    ''' alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Escape closes the form; F5 reruns the query with the current search boxes and filter.
    ''' </summary>
    Private Sub FrmAAE5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP stays False while the address combos are filled, so their selection events do not
    ''' query early.
    ''' </summary>
    Private Sub FrmAAE5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        TSFilter = ""
        Call Read_Text_Where(Addr1, "ACC_B", "Addr1", " Where Allow = 0")
        Call Read_Text_Where(Addr2, "ACC_B", "Addr2", " Where Allow = 0")
        Call Read_Text_Where(Addr3, "ACC_B", "Addr3", " Where Allow = 0")
        Call Read_Text_Where(Addr4, "ACC_B", "Addr4", " Where Allow = 0")

        ' With an empty condition, every ACC_B row has its SSelect mark cleared, so marks do not
        ' carry over into this session.
        Call Data_UpDate("ACC_B", "[SSelect] = ''", "")
        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub
    Private Sub FrmAAE5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' PassGo comes back True only when the filter is accepted; only then is SFilter adopted and
    ''' the grid requeried.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 102
        FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Without the confirm right, T_NumRec is set to 6, which equals vbYes, so deletion proceeds
    ''' without asking.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            Call Open_Net()
            ' Each selected row is deleted only if two checks both find nothing. The first looks
            ' for entries in ACC_E whose CCode equals the row's column 1 value. The second looks
            ' for rows in ACC_B whose CodeR equals it.
            For Each WRows As DataGridViewRow In DG.SelectedRows
                PassGo = True
                Err.Clear()
                If PassGo = True Then
                    If DatabaseType = 0 Then
                        ' Column 1 is the first configured column after the hidden Number column.
                        GSQLCmd.CommandText = "SELECT * FROM ACC_E Where [CCode] = '" & SqlText(DG.Item(1, WRows.Index).Value) & "'"
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()
                        If GDR.HasRows = True Then PassGo = False
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM ACC_E Where [CCode] = '" & SqlText(DG.Item(1, WRows.Index).Value) & "'"
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If AccessDR.HasRows = True Then PassGo = False
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_E Where CCode = '" & SqlText(DG.Item(1, WRows.Index).Value) & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows = True Then PassGo = False
                        MyDR.Close()
                    End If
                End If
                ' A failed check query counts as a blocking reference, so the row is kept.
                If Err.Number <> 0 Then PassGo = False
                If PassGo = True Then
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_B] Where [CodeR] = '" & SqlText(DG.Item(1, WRows.Index).Value) & "'"
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()
                        If GDR.HasRows = True Then PassGo = False
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_B] Where [CodeR] = '" & SqlText(DG.Item(1, WRows.Index).Value) & "'"
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If AccessDR.HasRows = True Then PassGo = False
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_B Where CodeR = '" & SqlText(DG.Item(1, WRows.Index).Value) & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows = True Then PassGo = False
                        MyDR.Close()
                    End If
                    If Err.Number <> 0 Then PassGo = False
                    If PassGo = True Then
                        ' The database row is deleted by Number from column 0, and then the bound
                        ' row is removed from DT.
                        Call Data_Delete("ACC_B", " Where [Number] = " & DG.Item(0, WRows.Index).Value)
                        ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
                        CType(WRows.DataBoundItem, DataRowView).Delete()
                    Else
                        MsgBox("You can't delete the customer for the existence of the customers of subsidiary", MsgBoxStyle.Exclamation, STitle)
                    End If
                Else
                    MsgBox("You can't delete an customer related with journal entry", MsgBoxStyle.Exclamation, STitle)
                End If
                ' Lets the window repaint between rows during long multi-row deletions.
                System.Windows.Forms.Application.DoEvents()
            Next
            Me.Cursor = Cursors.Default
            ' Buttons and the count are updated from the grid as it now stands, without
            ' requerying.
            Call S_Enabled()
            Call Close_Net()
            If DG.RowCount > 0 Then
                TQty.Text = "Customers Total : " & DG.Rows.Count
            Else
                TQty.Text = "Customers Total : 0"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also runs on grid double-click. It passes the current row's Number to FrmANE5 through
    ''' T_NumRec. New_Edit(1) follows P04.Enabled, so a user without the edit right opens the record
    ''' without editing.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FClient As FrmANE5 = New FrmANE5
        tCodeR = ""
        DG.Focus()
        New_Edit(1) = P04.Enabled
        Is_Save(1) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' The modeless path returns at once with Is_Save(1) still False, so its refresh comes from
        ' FClient_FormClosed. The modal path checks Is_Save(1) after the dialog closes.
        If Users_Check(10) = True Then
            AddHandler FClient.FormClosed, AddressOf FClient_FormClosed
            FClient.Show(Me)
        Else
            FClient.ShowDialog(Me)
        End If
        If Is_Save(1) = True Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Runs when a modeless FrmANE5 closes; refreshes only if that window saved.
    ''' </summary>
    Private Sub FClient_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        If Is_Save(1) = True Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' T_NumRec = 0 together with New_Edit(1) = True opens FrmANE5 for a new record.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FClient As FrmANE5 = New FrmANE5
        tCodeR = ""
        T_NumRec = 0
        Is_Save(1) = False
        New_Edit(1) = True
        If Users_Check(10) = True Then
            AddHandler FClient.FormClosed, AddressOf FClient_FormClosed
            FClient.Show(Me)
        Else
            FClient.ShowDialog(Me)
        End If
        If Is_Save(1) = True Then Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Header and Footer are shared values set before printing; the footer repeats the current
    ''' total line.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* Customers Table *"
        Footer = TQty.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' The fixed-column dialog can change the column setup, so the field lists are reloaded before
    ''' requerying.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 102
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Uses the SWhere and TSFilter left by the last refresh but selects every ACC_B column, not
    ''' only the grid's columns.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS As DataSet = New DataSet
        Call Read_To_DataSet("SELECT * FROM ACC_B" & SWhere & TSFilter & " Order By [Code]", "ACC_B", DS)
        Call ClassReportE.Print_Crystal(DS, 102, True)
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Enter in any search box reruns the query with all boxes as they stand.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Identity.KeyDown, Note.KeyDown, Addr1.KeyDown, Addr2.KeyDown, Addr3.KeyDown, _
                                                                                       Addr4.KeyDown, Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, Fax.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Choosing an address value refreshes at once, except during Load while Is_SP is False.
    ''' </summary>
    Private Sub Addr1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Addr1.SelectedIndexChanged, Addr2.SelectedIndexChanged, Addr3.SelectedIndexChanged, Addr4.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Call Flex_Ref()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter (key 13) opens the current row like P04. SuppressKeyPress stops the grid from also
    ''' moving to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = 13 And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim FClient As FrmANE5 = New FrmANE5
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            tCodeR = ""
            New_Edit(1) = P04.Enabled
            Is_Save(1) = False
            If Users_Check(10) = True Then
                AddHandler FClient.FormClosed, AddressOf FClient_FormClosed
                FClient.Show(Me)
            Else
                FClient.ShowDialog(Me)
            End If
            If Is_Save(1) = True Then Call Flex_Ref()
        End If

    End Sub
    ''' <summary>
    ''' Treats the last grid column as the mark. A click toggles it between "" and "X" in ACC_B by
    ''' Number and in the grid cell, so CheckBox3's filter sees the change on the next refresh.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Call Data_UpDate("ACC_B", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Call Data_UpDate("ACC_B", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub
End Class
