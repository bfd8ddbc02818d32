' Lists rows of the Phones table in the DG grid, filtered by the search boxes on the form and an
' optional extra filter, and opens FrmZNA4 to add or edit a row. Load sizes the form and loads the
' column layout. Flex_Ref then builds one SELECT for the provider that DatabaseType picks, binds
' parameters from the boxes and loads the result into DT. Search keys, the filter dialog, saves
' and deletes all end in Flex_Ref or S_Enabled. Record numbers and save flags pass to other forms
' through shared values such as T_NumRec, New_Edit(22) and Is_Save(22).
Imports System.Data.OleDb
Imports System.Data.sqlclient
Imports MySql.Data.MySqlClient

Public Class FrmZAA4

    Dim Xi As Integer
    Dim DT As New DataTable
    Dim Width_List As New ListBox, Field_List As New ListBox
    Dim Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' SWhere holds the search clause and TSFilter is appended right after it; STable is used
    ''' verbatim as the column list that follows [Number] in the SELECT.
    ''' </summary>
    Dim TSFilter, SWhere, STable As String

    ''' <summary>
    ''' Writes a WHERE clause back through the ByRef argument; its six placeholders appear in the
    ''' same order as the parameters that Add_Search_Parameters adds.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where [FirstName] Like @FirstName And [LastName] Like @LastName And [Phone1] Like @Phone1" + _
            " And [Phone3] Like @Phone3 And [Job] Like @Job And [Mark] Like @Mark"
        If DatabaseType = 2 Then S1 = Replace_MySql(S1)
    End Sub

    ''' <summary>
    ''' The call order must follow the placeholders in Reading_Record, because OleDb matches
    ''' parameters by position, not by name. Names and Phone3 match anywhere in the column, and
    ''' Phone1, Job and Mark match only at the start: LastName "ali" becomes "%ali%", while Job
    ''' "Eng" becomes "Eng%". An empty box gives "%", which matches any non-null value but no NULL
    ''' column.
    ''' </summary>
    Private Sub Add_Search_Parameters(ByVal Cmd As System.Data.Common.DbCommand)
        Add_Search_Parameter(Cmd, "@FirstName", "%" & FirstName.Text & "%")
        Add_Search_Parameter(Cmd, "@LastName", "%" & LastName.Text & "%")
        Add_Search_Parameter(Cmd, "@Phone1", Phone1.Text & "%")
        Add_Search_Parameter(Cmd, "@Phone3", "%" & Phone3.Text & "%")
        Add_Search_Parameter(Cmd, "@Job", Job.Text & "%")
        Add_Search_Parameter(Cmd, "@Mark", Mark.Text & "%")
    End Sub

    Private Sub Add_Search_Parameter(ByVal Cmd As System.Data.Common.DbCommand, ByVal Name As String, ByVal Value As String)
        ' The parameter is created by the command itself, so the same code gives a parameter of
        ' the right provider type for SqlClient, OleDb or MySQL commands.
        Dim P As System.Data.Common.DbParameter = Cmd.CreateParameter()
        P.ParameterName = Name
        P.Value = Value
        Cmd.Parameters.Add(P)
    End Sub

    Private Sub Get_Fields()
        On Error Resume Next
        ' The four lists stay index-aligned, with one entry per grid column. The first entry,
        ' width "0", is for [Number], which every SELECT puts first. Read_Records appends the
        ' other columns, using the same 47 that P02 and P08 put in T_NumRec.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 47)
    End Sub

    Private Sub Auto_Size()
        On Error Resume Next
        ' The column layout is loaded before the form is placed, so it is ready when Load calls
        ' Flex_Ref.
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    Private Sub FrmZAA4_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Xi is the change in GroupBox1's width, so controls move by the resize amount instead of
        ' being placed absolutely. Growing the form by 100 pixels moves FirstName and LastName 100
        ' to the right and moves Phone1, Phone3 and their labels 50. The half is a Double that is
        ' rounded back to an integer position.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width += Xi
        Label1.Left += Xi
        FirstName.Left += Xi
        Label2.Left += Xi
        LastName.Left += Xi
        Label3.Left += Xi / 2
        Phone1.Left += Xi / 2
        Label4.Left += Xi / 2
        Phone3.Left += Xi / 2
        SubTotal.Width += Xi
        ' The grid height is recomputed from the form height on every resize, not shifted by a
        ' difference.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub

    Private Sub S_Enabled()
        On Error Resume Next
        ' In both branches P08 ends up with the Users_CheckL(0) result, so its state depends on
        ' the user, not on the row count.
        If DG.RowCount > 0 Then
            P03.Enabled = True
            P04.Enabled = True
            P06.Enabled = True
            P09.Enabled = True
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
    End Sub

    Private Sub Flex_Ref()
        On Error Resume Next
        ' Load keeps Is_SP False while Auto_Size runs, so no query runs until the layout is in
        ' place.
        If Is_SP = False Then Exit Sub
        Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' The grid is unbound before DT.Clear so it doesn't react to each removed row. DT keeps
        ' its columns, and Load fills it again.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Under On Error Resume Next a failing step is skipped and the rest still run. Clearing
        ' here means the check after the queries reports only a failure in the query steps.
        Err.Clear()
        ' DatabaseType 0 uses SqlClient, 1 uses OleDb and 2 uses MySQL; the MySQL text leaves out
        ' the square brackets around names.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " + STable + " FROM Phones" + SWhere + TSFilter + _
                                               " Order By [FirstName], [LastName]", GSQLConnection)
            Add_Search_Parameters(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], " + STable + " FROM Phones" + SWhere + TSFilter + _
                                         " Order By [FirstName], [LastName]", AccessConnection)
            Add_Search_Parameters(AccessCmd)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT Number, " + STable + " FROM Phones" + SWhere + TSFilter + _
                                        " Order By FirstName, LastName", MySQLConnection)
            Add_Search_Parameters(MySQLCmd)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' The cursor is reset before the message box, so a failure doesn't leave the wait cursor
        ' showing.
        If Err.Number <> 0 Then Cursor = Cursors.Default : MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Err.Clear()
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            TQty.Text = "عدد السجلات : " & DG.Rows.Count
        Else
            TQty.Text = "عدد السجلات : 0"
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Gives a striped grid: yellow rows alternate with white rows.
        DG.DefaultCellStyle.BackColor = Color.Yellow
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmZAA4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmZAA4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Is_SP is set True only after Auto_Size, so Flex_Ref runs once the fields and size are
        ' set.
        Is_SP = False
        TSFilter = ""
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmZAA4_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Drops the loaded rows when the form closes.
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' The same 47 used in Get_Fields goes in T_NumRec before the dialog. When the dialog sets
        ' PassGo, its SFilter becomes TSFilter and the grid reloads.
        T_NumRec = 47
        FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        ' When Users_Check(1) is True the user must confirm first; otherwise the delete goes ahead
        ' without asking.
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = vbYes
        End If
        If T_NumRec = vbYes Then
            Cursor = Cursors.WaitCursor
            Open_Net()
            Dim SR As DataGridViewRow
            For Each SR In DG.SelectedRows
                ' Column 0 holds [Number], so each selected row is deleted from Phones by that key
                ' before it leaves the grid.
                Data_Delete("Phones", " Where [Number] = " & DG.Item(0, SR.Index).Value)
                ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
                CType(SR.DataBoundItem, DataRowView).Delete()
                ' Lets the form repaint between deletes.
                Application.DoEvents()
            Next
            Cursor = Cursors.Default
            S_Enabled()
            Close_Net()
            ' The count is taken from the grid as it now stands, without a new query.
            If DG.RowCount > 0 Then
                TQty.Text = "عدد السجلات : " & DG.Rows.Count
            Else
                TQty.Text = "عدد السجلات : 0"
            End If
        End If
    End Sub

    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim T As New FrmZNA4

        DG.Focus()
        ' New_Edit(22) takes P04's enabled state, and Is_Save(22) is cleared, so only a save made
        ' in FrmZNA4 triggers a reload. T_NumRec carries the current row's Number; Val gives 0 for
        ' a value that isn't numeric.
        New_Edit(22) = P04.Enabled
        Is_Save(22) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' Users_Check(10) chooses between a modeless Show and a modal ShowDialog.
        If Users_Check(10) = True Then
            T.Show(Me)
        Else
            T.ShowDialog(Me)
        End If
        If Is_Save(22) = True Then Flex_Ref()
    End Sub

    Private Sub P05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim T As New FrmZNA4

        ' T_NumRec 0 together with New_Edit(22) True opens FrmZNA4 for a new record.
        T_NumRec = 0
        Is_Save(22) = False
        New_Edit(22) = True
        If Users_Check(10) = True Then
            T.Show(Me)
        Else
            T.ShowDialog(Me)
        End If
        If Is_Save(22) = True Then Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* جدول دليل الهاتف *"
        ' Header and Footer are set before printing; the footer repeats the record count shown in
        ' TQty.
        Footer = TQty.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 47
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            ' Get_Fields runs before Flex_Ref, so the new column layout is in place when the query
            ' and captions are built.
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The grid is handed to ExpExcelA before its dialog opens.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    Private Sub Job_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Job.SelectedIndexChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter in any search box reruns the query; Job also reruns it on a change of selection.
    ''' </summary>
    Private Sub FirstName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FirstName.KeyDown, LastName.KeyDown, Mark.KeyDown, Phone1.KeyDown, Phone3.KeyDown, Job.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' SuppressKeyPress stops the grid from moving to the next row on Enter, so the row
            ' opened is the one that was selected.
            e.SuppressKeyPress = True
            Dim T As New FrmZNA4

            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            New_Edit(22) = P04.Enabled
            Is_Save(22) = False
            If Users_Check(10) = True Then
                T.Show(Me)
            Else
                T.ShowDialog(Me)
            End If
            If Is_Save(22) = True Then Flex_Ref()
        End If
    End Sub

End Class
