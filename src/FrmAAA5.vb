Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Public Class FrmAAA5
    ''' <summary>
    ''' Holds the width change of GroupBox1 during FrmAAA5_SizeChanged. It first stores the old
    ''' width, then the difference that every anchored control is shifted or stretched by.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' The grid's data source. Flex_Ref clears and reloads it in place, so the grid is unbound
    ''' before the table is emptied.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' The four ListBoxes are parallel lists: the same index in each describes one grid column
    ''' (field, width, two captions). Get_Fields fills them and Flex_Size_Caption reads them.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' Extra condition text set by the filter dialog in P02_Click. It is appended after SWhere in
    ''' both the grid query and the report query.
    ''' </summary>
    Private TSFilter As String
    ''' <summary>
    ''' SWhere is rebuilt by Reading_Record on every refresh and reused by P10_Click. STable is
    ''' passed to Read_Records and then used as the column list after [Number] in the grid SELECT.
    ''' </summary>
    Private SWhere As String, STable As String

    ''' <summary>
    ''' Escapes text for a quoted SQL literal by doubling single quotes, so O'Neil becomes O''Neil.
    ''' For DatabaseType 2 backslashes are doubled as well, so a\b'c becomes a\\b''c.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = 2 Then
            Return Replace(Replace(S, "\", "\\"), "'", "''")
        End If
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Builds the WHERE clause into S1 from every search box. Each box becomes Like '%text%', so an
    ''' empty box gives '%%', which matches any non-null value in that column. Rows must also have
    ''' [Allow] = 0 and a [CodeR] equal to Users_Code13.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & _
                "%' And [Note] Like '%" & Sql_Text(Note.Text) & _
                "%' And [Identity] Like '%" & Sql_Text(Identity.Text) & _
                "%' And [Addr1] Like '%" & Sql_Text(Addr1.Text) & _
                "%' And [Addr2] Like '%" & Sql_Text(Addr2.Text) & _
                "%' And [Addr3] Like '%" & Sql_Text(Addr3.Text) & _
                "%' And [Addr4] Like '%" & Sql_Text(Addr4.Text) & _
                "%' And [Phone1] Like '%" & Sql_Text(Phone1.Text) & _
                "%' And [Phone2] Like '%" & Sql_Text(Phone2.Text) & _
                "%' And [Phone3] Like '%" & Sql_Text(Phone3.Text) & _
                "%' And [Fax] Like '%" & Sql_Text(Fax.Text) & _
                "%' And [Allow] = 0 And [CodeR] = '" & Users_Code13 & "'"
        ' With CheckBox3 ticked, only rows marked with 'X' by DG_Click are listed.
        If CheckBox3.Checked Then
            S1 = S1 & " And [SSelect] = 'X'"
        End If

        If Not Is_SP Then
            S1 = S1 & " And [Number] = 0"
        End If

        ' The grid query for DatabaseType 2 uses unbracketed names, so the finished clause is
        ' passed through Replace_MySql before use.
        If DatabaseType = 2 Then
            S1 = Replace_MySql(S1)
        End If
    End Sub

    ''' <summary>
    ''' Index 0 of every list is reserved for [Number] with width 0, because every grid SELECT puts
    ''' [Number] first. Read_Records then appends the remaining columns in mode 2.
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
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 2)
    End Sub

    ''' <summary>
    ''' Loads the column lists before the first refresh. Changing Width and Height afterwards raises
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
    ''' Moves right-side controls and stretches wide ones by the change in GroupBox1 width. Example:
    ''' if GroupBox1 goes from 960 to 1060, Xi becomes 100, so DG and SName grow by 100 and SCode
    ''' moves 100 to the right.
    ''' </summary>
    Private Sub FrmAAA5_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label1.Left = Label1.Left + Xi
        SCode.Left = SCode.Left + Xi
        Label2.Left = Label2.Left + Xi
        SName.Width = SName.Width + Xi
        Label6.Left = Label6.Left + Xi
        Identity.Left = Identity.Left + Xi
        Label24.Left = Label24.Left + Xi
        Note.Width = Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left over after the toolbar, the search box and the total bar.
        ' TQty is kept at a third of the total bar's width.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = CInt(SubTotal.Width / 3)
    End Sub


    ''' <summary>
    ''' Enables toolbar buttons from the user's rights. Actions that need a row stay off while the
    ''' grid is empty. P08 is set after the branch, so its state comes only from Users_CheckL(0).
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(3)
        If DG.RowCount > 0 Then
            P03.Enabled = Users_CheckL(4)
            P04.Enabled = Users_CheckL(2)
            P06.Enabled = Users_CheckL(5)
            P09.Enabled = Users_CheckL(5)
            P10.Enabled = Users_CheckL(5)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Reloads the grid from ACC_B using the current search boxes and TSFilter. It returns at once
    ''' while Is_SP is False, which keeps FrmAAA5_Load from refreshing while it fills the address
    ''' lists.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        With DG
            ' The grid is detached from DT before DT is cleared, so the grid is not redrawn
            ' against rows being removed.
            .DataBindings.Clear()
            .DataMember = ""
            .ClearSelection()
            .DataSource = Nothing
            DT.Clear()
            ' Under On Error Resume Next, clearing Err here means the message below reports only
            ' errors from this load.
            Err.Clear()
            If DatabaseType = 0 Then
                ' The query is SELECT [Number], the STable columns, then SWhere, TSFilter and
                ' Order By [Code]. Only the dialect of names differs between the three database
                ' types.
                GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM ACC_B" & SWhere & TSFilter & " Order By [Code]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT.Load(GDR)
                .DataSource = DT
                GDR.Close()
                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
                S_Enabled()
            ElseIf DatabaseType = 1 Then
                AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM ACC_B" & SWhere & TSFilter & " Order By [Code]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT.Load(AccessDR)
                .DataSource = DT
                AccessDR.Close()
                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
                S_Enabled()
            ElseIf DatabaseType = 2 Then
                MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM ACC_B" & SWhere & TSFilter & " Order By Code", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT.Load(MyDR)
                .DataSource = DT
                MyDR.Close()
                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
                S_Enabled()
            End If
            ' Applies widths and captions from the parallel lists to the freshly bound columns.
            Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

            ' Shows the number of customers currently listed, or 0 for an empty grid.
            If DG.RowCount > 0 Then
                TQty.Text = "عدد الزبائن : " & CStr(DG.Rows.Count)
            Else
                TQty.Text = "عدد الزبائن : 0"
            End If
        End With
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reapplies the alternating green and white row colours on every formatting event.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmAAA5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub


    ''' <summary>
    ''' The order matters here. Is_SP stays False while the address lists fill, so their change
    ''' events do not query. Marks in [SSelect] are reset through Data_UpDate with an empty
    ''' condition before anything is shown. Only then is Is_SP set and the grid loaded.
    ''' </summary>
    Private Sub FrmAAA5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        TSFilter = ""
        Read_Text_Where(Addr1, "ACC_B", "Addr1", " Where Allow = 0")
        Read_Text_Where(Addr2, "ACC_B", "Addr2", " Where Allow = 0")
        Read_Text_Where(Addr3, "ACC_B", "Addr3", " Where Allow = 0")
        Read_Text_Where(Addr4, "ACC_B", "Addr4", " Where Allow = 0")
        Data_UpDate("ACC_B", "[SSelect] = ''", "")
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmAAA5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The filter dialog reads T_NumRec = 2 and reports through PassGo and SFilter. A cancelled
    ''' dialog leaves TSFilter unchanged.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 2
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub


    ''' <summary>
    ''' Deletes the selected customers. When Users_Check(1) is set, the user must confirm, and 6 is
    ''' the Yes result of MsgBox; otherwise deletion goes ahead without a prompt.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If

        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            ' This step reuses the command objects created in Flex_Ref and only changes their
            ' CommandText. It therefore needs a prior refresh, which is implied because P03 is
            ' enabled only when the grid has rows.
            Open_Net()
            ' Each row passes two checks in turn. First, no ACC_E entry may have [CCode] equal to
            ' the row's code in column 1. Second, no ACC_B row may have that code in [CodeR]. Any
            ' query error also blocks the deletion.
            For Each Xrow As DataGridViewRow In DG.SelectedRows
                PassGo = True
                Err.Clear()
                If PassGo Then
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM ACC_E Where [CCode] = '" & Sql_Text(DG(1, Xrow.Index).Value & "") & "'"
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()
                        If GDR.HasRows Then
                            PassGo = False
                        End If
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM ACC_E Where [CCode] = '" & Sql_Text(DG(1, Xrow.Index).Value & "") & "'"
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If AccessDR.HasRows Then
                            PassGo = False
                        End If
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_E Where CCode = '" & Sql_Text(DG(1, Xrow.Index).Value & "") & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows Then
                            PassGo = False
                        End If
                        MyDR.Close()
                    End If
                End If
                If Err.Number <> 0 Then PassGo = False

                If PassGo Then
                    If DatabaseType = 0 Then
                        GSQLCmd.CommandText = "SELECT * FROM [ACC_B] Where [CodeR] = '" & Sql_Text(DG(1, Xrow.Index).Value & "") & "'"
                        GDR = GSQLCmd.ExecuteReader
                        GDR.Read()
                        If GDR.HasRows Then
                            PassGo = False
                        End If
                        GDR.Close()
                    ElseIf DatabaseType = 1 Then
                        AccessCmd.CommandText = "SELECT * FROM [ACC_B] Where [CodeR] = '" & Sql_Text(DG(1, Xrow.Index).Value & "") & "'"
                        AccessDR = AccessCmd.ExecuteReader
                        AccessDR.Read()
                        If AccessDR.HasRows Then
                            PassGo = False
                        End If
                        AccessDR.Close()
                    ElseIf DatabaseType = 2 Then
                        MySQLCmd.CommandText = "SELECT * FROM ACC_B Where CodeR = '" & Sql_Text(DG(1, Xrow.Index).Value & "") & "'"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        If MyDR.HasRows Then
                            PassGo = False
                        End If
                        MyDR.Close()
                    End If
                    If Err.Number <> 0 Then PassGo = False

                    If PassGo Then
                        ' The database row is removed by its [Number] in column 0, then the grid
                        ' row, so the grid matches without a reload.
                        Data_Delete("ACC_B", " Where [Number] = " & DG(0, Xrow.Index).Value)
                        ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
                        CType(Xrow.DataBoundItem, DataRowView).Delete()
                    Else
                        MsgBox("لا تستطيع حذف الزبون لوجود زبائن تابعة له", MsgBoxStyle.Exclamation, STitle)
                    End If
                Else
                    MsgBox("لا تستطيع حذف زبون مرتبط بعمليات حسابية", MsgBoxStyle.Exclamation, STitle)
                End If
                ' Keeps the form responsive and redrawn between rows of a long selection.
                Application.DoEvents()
            Next
            Me.Cursor = Cursors.Default
            S_Enabled()
            Close_Net()

            If DG.RowCount > 0 Then
                TQty.Text = "عدد الزبائن : " & CStr(DG.Rows.Count)
            Else
                TQty.Text = "عدد الزبائن : 0"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmANA5 on the current row's [Number] through T_NumRec. The form is editable only if
    ''' P04 is enabled. When Users_Check(10) is set, it opens modeless and FrmF_FormClosed does the
    ''' refresh; otherwise it opens modally and Is_Save(1) is checked after it closes.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmF As New FrmANA5()
        tCodeR = ""
        DG.Focus()
        New_Edit(1) = P04.Enabled
        Is_Save(1) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        If Users_Check(10) Then
            AddHandler FrmF.FormClosed, AddressOf FrmF_FormClosed
            FrmF.Show(Me)
        Else
            FrmF.ShowDialog(Me)
        End If
        If Is_Save(1) Then Flex_Ref()
    End Sub
    Private Sub FrmF_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        If Is_Save(1) Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmANA5 for a new customer. T_NumRec = 0 and New_Edit(1) = True mark it as a new
    ''' record.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FrmF As New FrmANA5()
        tCodeR = ""
        T_NumRec = 0
        Is_Save(1) = False
        New_Edit(1) = True
        If Users_Check(10) Then
            AddHandler FrmF.FormClosed, AddressOf FrmF_FormClosed
            FrmF.Show(Me)
        Else
            FrmF.ShowDialog(Me)
        End If
        If Is_Save(1) Then Flex_Ref()
    End Sub


    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values read by the printer class. The footer repeats the
        ' customer count label.
        Header = "* قائمة بطاقات الزبائن *"
        Footer = TQty.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub


    ''' <summary>
    ''' Column setup dialog. On PassGo, the field lists are rebuilt before reloading, so new widths
    ''' and captions apply.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 2
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' The report uses SELECT * with the same SWhere and TSFilter as the last refresh, so it lists
    ''' the same rows as the grid.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS As New DataSet
        Read_To_DataSet("SELECT * FROM ACC_B" & SWhere & TSFilter & " Order By [Code]", "ACC_B", DS)
        ClassReportA.Print_Crystal(DS, 2, True)
        DS.Clear()
    End Sub


    ''' <summary>
    ''' Pressing Enter in any search box runs the search.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Note.KeyDown, Identity.KeyDown, Addr1.KeyDown, Addr2.KeyDown, Addr3.KeyDown, Addr4.KeyDown, Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, Fax.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Choosing an address value refreshes the grid, except during FrmAAA5_Load, while Is_SP is
    ''' False.
    ''' </summary>
    Private Sub Addr1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Addr1.SelectedIndexChanged, Addr2.SelectedIndexChanged, Addr3.SelectedIndexChanged, Addr4.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub


    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        Flex_Ref()
    End Sub


    ''' <summary>
    ''' SuppressKeyPress stops the grid from moving to the next row, so the editor opens on the row
    ''' that had focus.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim FrmF As New FrmANA5()
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            tCodeR = ""
            New_Edit(1) = P04.Enabled
            Is_Save(1) = False
            If Users_Check(10) Then
                AddHandler FrmF.FormClosed, AddressOf FrmF_FormClosed
                FrmF.Show(Me)
            Else
                FrmF.ShowDialog(Me)
            End If
            If Is_Save(1) Then Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Treats the last grid column as the [SSelect] mark and toggles it between '' and 'X'. The
    ''' database row is updated by [Number] first, then the cell, so the grid agrees without a
    ''' reload.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("ACC_B", "[SSelect] = 'X'", " Where [Number] = " & CStr(Val(DG.Item(0, DG.CurrentRow.Index).Value)))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("ACC_B", "[SSelect] = ''", " Where [Number] = " & CStr(Val(DG.Item(0, DG.CurrentRow.Index).Value)))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub

End Class
