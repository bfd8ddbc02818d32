Imports System.Data.OleDb
Public Class FrmZAE4
    ''' <summary>
    ''' Xi first holds GroupBox1's width before a resize, then the change in width that is spread
    ''' across the other controls.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' The grid stays bound to this one table: each refresh clears it and loads it again rather
    ''' than creating a new one.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' The four lists run in parallel, so index i in each describes the same column; entry 0 is
    ''' always the Number column, with width "0" and empty captions.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' TSFilter is empty until the filter dialog returns PassGo, and it is joined straight after
    ''' the last Like condition.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Reading_Record rebuilds SWhere on every refresh; STable is spliced into the SELECT list
    ''' after [Number] and is also passed to Read_Records.
    ''' </summary>
    Dim SWhere, STable As String
    ''' <summary>
    ''' S1 is ByRef, so the caller's variable receives the clause; its six @ names must match those
    ''' in Add_Search_Parameters.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        S1 = " Where [FirstName] Like @FirstName And [LastName] Like @LastName And [Phone1] Like @Phone1 And [Phone3] Like @Phone3 And [Job] Like @Job And [Mark] Like @Mark"
        If DatabaseType = 2 Then
            S1 = Replace_MySql(S1)
        End If
    End Sub
    ''' <summary>
    ''' Parameters are added in the same order as the placeholders in the clause, which matters for
    ''' OleDb because it binds them by position, not by name.
    ''' </summary>
    Private Sub Add_Search_Parameters(ByVal Cmd As System.Data.Common.DbCommand)
        Dim PNames() As String = {"@FirstName", "@LastName", "@Phone1", "@Phone3", "@Job", "@Mark"}
        ' FirstName, LastName and Phone3 match anywhere ("%x%"), while Phone1, Job and Mark match
        ' only a prefix ("x%"); for example Phone1 "05" matches "0512" but not "1205". An empty
        ' box gives "%" or "%%", so it doesn't narrow the search.
        Dim PValues() As String = {"%" & FirstName.Text & "%", "%" & LastName.Text & "%", Phone1.Text & "%", "%" & Phone3.Text & "%", Job.Text & "%", Mark.Text & "%"}
        Dim i As Integer
        For i = 0 To PNames.Length - 1
            Dim P As System.Data.Common.DbParameter = Cmd.CreateParameter()
            P.ParameterName = PNames(i)
            P.Value = PValues(i)
            Cmd.Parameters.Add(P)
        Next
    End Sub
    Private Sub Get_Fields()
        On Error Resume Next
        ' The lists are cleared first so that repeated calls from P08 don't pile up columns.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 147)
    End Sub
    ''' <summary>
    ''' The column lists are loaded here, before Load sets Is_SP and runs the first refresh, which
    ''' then uses them.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Call Get_Fields()
        Top = 20
        Left = 20
        Width = FrmMain.ToolStrip1.Width - 40
        Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' GroupBox1 is stretched to the form width minus 40, and Xi becomes the growth (negative when
    ''' shrinking). Example: 800 to 960 gives Xi = 160, so the grid and SubTotal widen by 160, Job,
    ''' Mark and their labels move 160, and the Phone fields move 80.
    ''' </summary>
    Private Sub FrmZAE4_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width += Xi
        Label5.Left += Xi
        Job.Left += Xi
        Label6.Left += Xi
        Mark.Left += Xi
        ' Xi / 2 is a Double, so the new Left is rounded back to an Integer when it is assigned.
        Label3.Left += Xi / 2
        Phone1.Left += Xi / 2
        Label4.Left += Xi / 2
        Phone3.Left += Xi / 2
        SubTotal.Width += Xi
        ' The grid gets whatever height is left under the toolbar, group box and SubTotal, minus a
        ' fixed 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' P08 is not set in the first branch; the final line sets it in both cases and overrides the
    ''' False set in the Else branch.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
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
        ' Is_SP is False while Load runs Auto_Size, so no query runs until the form is sized and
        ' the column lists are filled.
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)
        ' The grid is unbound before DT is cleared and reloaded, then rebound to the refreshed
        ' table.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Clearing here means the check after the query reports only errors raised by the database
        ' branch.
        Err.Clear()
        ' DatabaseType 0 uses SqlClient, 1 uses OleDb and 2 uses MySQL; any other value leaves DT
        ' empty and the grid unbound.
        If DatabaseType = 0 Then
            ' Search text goes in as parameters, while STable, SWhere and TSFilter are joined into
            ' the SQL as text; rows are sorted by first name, then last name.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM Phones" & SWhere & TSFilter & " Order By [FirstName], [LastName]", GSQLConnection)
            Add_Search_Parameters(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        Else
            If DatabaseType = 1 Then
                AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Phones" & SWhere & TSFilter & " Order By [FirstName], [LastName]", AccessConnection)
                Add_Search_Parameters(AccessCmd)
                AccessDR = AccessCmd.ExecuteReader
                DT.Load(AccessDR)
                DG.DataSource = DT
                AccessDR.Close()
                S_Enabled()
            Else
                If DatabaseType = 2 Then
                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Phones" & SWhere & TSFilter & " Order By FirstName, LastName", MySQLConnection)
                    Add_Search_Parameters(MySQLCmd)
                    MyDR = MySQLCmd.ExecuteReader
                    DT.Load(MyDR)
                    DG.DataSource = DT
                    MyDR.Close()
                    S_Enabled()
                End If
            End If
        End If
        ' Only the read is checked; the reader was closed above even when it failed.
        If Err.Number <> 0 Then Me.Cursor = Cursors.Default : MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Err.Clear()
        ' Caption1_List is not passed here; captions come from Caption2_List.
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            TQty.Text = "Records Total : " & DG.Rows.Count
        Else
            TQty.Text = "Records Total : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, _
                ByVal e As DataGridViewCellFormattingEventArgs) _
                Handles DG.CellFormatting
        ' These grid-wide colours are set again on every formatting event: yellow rows alternate
        ' with white.
        DG.DefaultCellStyle.BackColor = Color.Yellow
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmZAE4_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    Private Sub FrmZAE4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        TSFilter = ""
        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub
    Private Sub FrmZAE4_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(sender As Object, e As EventArgs) Handles P02.Click
        ' T_NumRec is set to 147 before the dialog opens; when PassGo is True, the SFilter text
        ' becomes the extra filter.
        T_NumRec = 147
        FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P03_Click(sender As Object, e As EventArgs) Handles P03.Click
        On Error Resume Next
        ' 6 is MsgBoxResult.Yes; without the Users_Check(1) right, T_NumRec is set straight to 6,
        ' so the delete runs without asking.
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            Call Open_Net()
            For Each Row As DataGridViewRow In DG.SelectedRows
                ' The record is deleted in the database by the Number value in column 0, which is
                ' joined into the condition as text.
                Call Data_Delete("Phones", " Where [Number] = " & DG.Item(0, Row.Index).Value)
                ' The row goes through its bound DataRowView: Mono's Rows.RemoveAt leaves the DataTable as it was.
                CType(Row.DataBoundItem, DataRowView).Delete()
                ' DoEvents lets the form repaint between deletions.
                System.Windows.Forms.Application.DoEvents()
            Next
            Me.Cursor = Cursors.Default
            ' The buttons and the count are updated from the rows left in the grid.
            Call S_Enabled()
            Call Close_Net()
            If DG.RowCount > 0 Then
                TQty.Text = "Records Total : " & DG.Rows.Count
            Else
                TQty.Text = "Records Total : 0"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Also runs on a double-click in the grid; T_NumRec takes the current row's Number through
    ''' Val, and New_Edit(22) copies P04.Enabled.
    ''' </summary>
    Private Sub P04_Click(sender As Object, e As EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim nfrm As New FrmZNE4
        DG.Focus()
        New_Edit(22) = P04.Enabled
        Is_Save(22) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        ' Users_Check(10) decides between a modeless and a modal editor.
        If Users_Check(10) = True Then
            nfrm.Show(Me)
        Else
            nfrm.ShowDialog(Me)
        End If
        If Is_Save(22) = True Then Call Flex_Ref()
    End Sub
    Private Sub P05_Click(sender As Object, e As EventArgs) Handles P05.Click
        On Error Resume Next
        Dim nfrm As New FrmZNE4
        ' T_NumRec 0 with New_Edit(22) True opens the same editor for a new record.
        T_NumRec = 0
        Is_Save(22) = False
        New_Edit(22) = True
        If Users_Check(10) = True Then
            nfrm.Show(Me)
        Else
            nfrm.ShowDialog(Me)
        End If
        If Is_Save(22) = True Then Call Flex_Ref()
    End Sub
    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        Header = "* Telephone Book *"
        ' The printed footer repeats the current record count.
        Footer = TQty.Text
        Call Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(sender As Object, e As EventArgs) Handles P07.Click
        Call Flex_Ref()
    End Sub
    Private Sub P08_Click(sender As Object, e As EventArgs) Handles P08.Click
        T_NumRec = 147
        FrmFixedE.ShowDialog(Me)
        ' On PassGo the column lists are rebuilt before the refresh, so captions and widths match
        ' the new column settings.
        If PassGo = True Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(sender As Object, e As EventArgs) Handles P09.Click
        ' The grid is handed to the export form before it is shown.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Choosing a Job refreshes at once; the text boxes wait for Enter.
    ''' </summary>
    Private Sub Job_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Job.SelectedIndexChanged
        Call Flex_Ref()
    End Sub
    Private Sub FirstName_KeyDown(sender As Object, e As KeyEventArgs) Handles FirstName.KeyDown,
                      LastName.KeyDown, Job.KeyDown, Phone1.KeyDown, Phone3.KeyDown, Mark.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub
    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid from moving to the next row, so CurrentRow is
            ' still the row that was chosen.
            e.SuppressKeyPress = True
            Dim nfrm As New FrmZNE4
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            New_Edit(22) = P04.Enabled
            Is_Save(22) = False
            If Users_Check(10) = True Then
                nfrm.Show(Me)
            Else
                nfrm.ShowDialog(Me)
            End If
            If Is_Save(22) = True Then Call Flex_Ref()
        End If
    End Sub
End Class
