Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class FrmBLA1
    ''' <summary>
    ''' Ek keeps the value that Users_Check(10) had when the form loaded, so FormClosing can put it
    ''' back. Ni is the Stock_A Number that Write_DG re-reads after an edit.
    ''' </summary>
    Dim Ek As Boolean, Ni As Integer = 0
    ''' <summary>
    ''' DT is the single table the grid binds to, and it is cleared and reloaded on every refresh.
    ''' TSFilter is extra SQL from the filter dialog and starts empty on load. S1 holds the group
    ''' condition built in Flex_Ref.
    ''' </summary>
    Dim DT As New DataTable, TSFilter As String, S1 As String

    ''' <summary>
    ''' Prepares text for use inside a quoted SQL literal by doubling each single quote. For
    ''' DatabaseType 2 it first doubles each backslash, so O'Ne\x becomes O''Ne\\x there and O''Ne\x
    ''' for the other types.
    ''' </summary>
    Private Function SqlText(ByVal s As String) As String
        Dim r As String = s
        If DatabaseType = 2 Then r = Replace(r, "\", "\\")
        Return Replace(r, "'", "''")
    End Function

    ''' <summary>
    ''' Refreshes only the current grid row from Stock_A by Ni, through the provider that
    ''' DatabaseType selects, instead of reloading the whole list. Cells 1–4, 7 and 8 are
    ''' overwritten. Cells 5 and 6, the rounded quantities, keep their earlier values. Under On
    ''' Error Resume Next a failed step simply falls through to the next statement.
    ''' </summary>
    Private Sub Write_DG()
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = GDR("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = GDR("NameA")
            DG.Item(3, DG.CurrentRow.Index).Value = GDR("SGroup")
            DG.Item(4, DG.CurrentRow.Index).Value = GDR("NameE")
            DG.Item(7, DG.CurrentRow.Index).Value = GDR("NoPec")
            DG.Item(8, DG.CurrentRow.Index).Value = GDR("SSelect")
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = AccessDR("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = AccessDR("NameA")
            DG.Item(3, DG.CurrentRow.Index).Value = AccessDR("SGroup")
            DG.Item(4, DG.CurrentRow.Index).Value = AccessDR("NameE")
            DG.Item(7, DG.CurrentRow.Index).Value = AccessDR("NoPec")
            DG.Item(8, DG.CurrentRow.Index).Value = AccessDR("SSelect")
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = MyDR("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = MyDR("NameA")
            DG.Item(3, DG.CurrentRow.Index).Value = MyDR("SGroup")
            DG.Item(4, DG.CurrentRow.Index).Value = MyDR("NameE")
            DG.Item(7, DG.CurrentRow.Index).Value = MyDR("NoPec")
            DG.Item(8, DG.CurrentRow.Index).Value = MyDR("SSelect")
            MyDR.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sets the buttons from the row count and user rights. P05 depends only on Users_CheckL(13).
    ''' P03 needs at least one row. P04 needs rows and Users_CheckL(12).
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(13)
        If DG.RowCount > 0 Then
            P03.Enabled = True
            P04.Enabled = Users_CheckL(12)
        Else
            P03.Enabled = False
            P04.Enabled = False
        End If
    End Sub

    Private Sub Flex_Ref()
        On Error Resume Next
        ' Is_SP is False while Load fills the search controls, so the change events those fills
        ' raise do not each run a query.
        If Not Is_SP Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        ' The grid is unbound and DT emptied before loading, so the new result does not mix with
        ' rows from the previous query.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' Clearing Err here means the Err.Number check after ExecuteReader only reflects errors
        ' from this query.
        Err.Clear()
        ' An empty group box means no group condition. Otherwise the group must match exactly,
        ' unlike the Like matches on the other boxes.
        If SGroup.Text <> "" Then
            S1 = " And SGroup = '" & SqlText(SGroup.Text) & "'"
        Else
            S1 = ""
        End If
        If DatabaseType = 0 Then
            ' The select list fixes the positions used below: 0 Number, 1 Code, 2 NameA, 3 SGroup,
            ' 4 NameE, 5 Exp1, 6 Exp2, 7 NoPec, 8 SSelect. US picks the quantity columns: empty
            ' reads NumNow1 and NumNow2, "U" reads UNumNow1 and UNumNow2. Both are rounded to
            ' Users_Digits. The name box is matched against NameA or NameE, so typing "12" in
            ' SCode keeps codes containing 12 in any position.
            GSQLCmd = New SqlCommand("SELECT [Number], [Code], [NameA], [SGroup], [NameE], Round([" & US & "NumNow1], " & Users_Digits & ") AS Exp1, Round([" & US & "NumNow2], " & Users_Digits & ") AS Exp2, [NoPec], SSelect FROM Stock_A Where [Code] Like '%" & SqlText(SCode.Text) & "%' And ([NameA] Like '%" & SqlText(NameA.Text) & "%' Or [NameE] Like '%" & SqlText(NameA.Text) & "%') And [Quality] Like '%" & SqlText(Quality.Text) & "%'" & S1 & TSFilter & " Order By [Code]", GSQLConnection)
            ' GSearch(1) keeps the same filter and order with only Number selected, in shared
            ' state outside this form.
            GSearch(1) = "SELECT [Number] FROM Stock_A Where [Code] Like '%" & SqlText(SCode.Text) & "%' And ([NameA] Like '%" & SqlText(NameA.Text) & "%' Or [NameE] Like '%" & SqlText(NameA.Text) & "%') And [Quality] Like '%" & SqlText(Quality.Text) & "%'" & S1 & TSFilter & " Order By [Code]"
            GDR = GSQLCmd.ExecuteReader
            ' The error is shown, but execution continues with the lines below.
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], [Code], [NameA], [SGroup], [NameE], Round([" & US & "NumNow1], " & Users_Digits & ") AS Exp1, Round([" & US & "NumNow2], " & Users_Digits & ") AS Exp2, [NoPec], SSelect FROM Stock_A Where [Code] Like '%" & SqlText(SCode.Text) & "%' And ([NameA] Like '%" & SqlText(NameA.Text) & "%' Or [NameE] Like '%" & SqlText(NameA.Text) & "%') And [Quality] Like '%" & SqlText(Quality.Text) & "%'" & S1 & TSFilter & " Order By [Code]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            DT.Load(AccessDR)
            GSearch(1) = "SELECT [Number] FROM Stock_A Where [Code] Like '%" & SqlText(SCode.Text) & "%' And ([NameA] Like '%" & SqlText(NameA.Text) & "%' Or [NameE] Like '%" & SqlText(NameA.Text) & "%') And [Quality] Like '%" & SqlText(Quality.Text) & "%'" & S1 & TSFilter & " Order By [Code]"
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, Code, NameA, SGroup, NameE, Round(" & US & "NumNow1, " & Users_Digits & ") AS Exp1, Round(" & US & "NumNow2, " & Users_Digits & ") AS Exp2, NoPec, SSelect FROM Stock_A Where Code Like '%" & SqlText(SCode.Text) & "%' And (NameA Like '%" & SqlText(NameA.Text) & "%' Or NameE Like '%" & SqlText(NameA.Text) & "%') And Quality Like '%" & SqlText(Quality.Text) & "%'" & S1 & TSFilter & " Order By Code", MySQLConnection)
            GSearch(1) = "SELECT Number FROM Stock_A Where Code Like '%" & SqlText(SCode.Text) & "%' And (NameA Like '%" & SqlText(NameA.Text) & "%' Or NameE Like '%" & SqlText(NameA.Text) & "%') And Quality Like '%" & SqlText(Quality.Text) & "%'" & S1 & TSFilter & " Order By Code"
            MyDR = MySQLCmd.ExecuteReader
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' Headers and widths are set by column position, so they depend on the select list order
        ' above.
        DG.Columns(1).HeaderText = "رمز المادة"
        DG.Columns(2).HeaderText = "إسم المادة"
        DG.Columns(3).HeaderText = "المجموعة"
        DG.Columns(4).HeaderText = "إسم المادة الثاني"
        DG.Columns(5).HeaderText = "الكمية المتبقية"
        DG.Columns(6).HeaderText = "الكمية المتبقية"
        DG.Columns(7).HeaderText = "النوع"
        DG.Columns(8).HeaderText = "#"
        ' Number stays hidden but is still read as cell 0 by P04_Click and DG_Click.
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 80
        DG.Columns(3).Width = 120
        DG.Columns(4).Width = 240
        DG.Columns(5).Width = 60
        DG.Columns(6).Width = 60
        DG.Columns(7).Width = 60
        DG.Columns(8).Width = 20

        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        If DG.RowCount > 0 Then
            TQty.Text = "عدد المواد : " & DG.Rows.Count()
        Else
            TQty.Text = "عدد المواد : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs on every cell formatting event and gives rows alternating violet and white
        ' backgrounds.
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmBLA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmBLA1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Clears the SSelect mark in Stock_A with an empty condition argument before the list is
        ' first shown.
        Data_UpDate("Stock_A", "[SSelect] = ''", "")
        Is_SP = False
        Read_Group(SGroup)
        ' The saved value is restored in FormClosing after Users_Check(10) is forced to False for
        ' the life of this form.
        Ek = Users_Check(10)
        TSFilter = ""
        US = ""
        Users_Check(10) = False
        ' The seed values raise TextChanged, but Flex_Ref returns early because Is_SP is still
        ' False. The single query runs at the end of Load.
        SCode.Text = tCode
        SGroup.Text = tGroup
        NameA.Text = tName
        Style.Checked = True
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmBLA1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Users_Check(10) = Ek
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec is set to 3 before the filter dialog opens. If PassGo comes back True, SFilter
        ' becomes the extra WHERE text used by every later refresh.
        T_NumRec = 3
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            ' Yes separates this button from Enter and double-click, which close with OK.
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            DG.Focus()
            Me.Close()
        End If
    End Sub

    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        ' The editor receives the current row's Number through T_NumRec and whether editing is
        ' allowed through New_Edit(3). Is_Save(3) is reset first so a True afterwards means the
        ' editor saved. Only then is the single row re-read through Ni.
        Dim F As New FrmBNA1
        tGroup = SGroup.Text
        DG.Focus()
        New_Edit(3) = P04.Enabled
        Is_Save(3) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        Ni = T_NumRec
        F.ShowDialog(Me)
        If Is_Save(3) Then Write_DG()
    End Sub

    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim f As New FrmBNA1
        Is_Save(3) = False
        ' T_NumRec 0 opens the editor for a new item. After a save the whole list is reloaded,
        ' since the new row's place in Code order is not known here.
        T_NumRec = 0
        tGroup = SGroup.Text
        New_Edit(3) = True
        f.ShowDialog(Me)
        If Is_Save(3) Then Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub

    Private Sub Style_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Style.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub CHK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK.CheckedChanged
        ' The check box only switches the US prefix on the quantity columns and then re-queries.
        If CHK.Checked Then
            CHK.Text = "مرحل وغير مرحل"
            US = "U"
        Else
            CHK.Text = "مرحل فقط"
            US = ""
        End If
        Flex_Ref()
    End Sub

    Private Sub SGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Every edit to any of the four search boxes re-runs the full query.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameA.TextChanged, SCode.TextChanged, SGroup.TextChanged, Quality.TextChanged
        Flex_Ref()
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NameA.KeyDown, SCode.KeyDown, SGroup.KeyDown, Quality.KeyDown
        ' Enter moves focus to the next control, as Tab would.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops the grid from moving to the next row before the form
            ' closes with OK.
            e.SuppressKeyPress = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the X mark in the last column, which is SSelect, in both Stock_A and the visible
    ''' cell. The grid then matches the database without a reload. The row is found through the
    ''' hidden Number in cell 0.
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

    Private Sub DG_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click
        On Error Resume Next
        ' The key dialog opens prefilled with the current text. Accepting it changes SCode, whose
        ' TextChanged handler then refreshes the list.
        Dim f As New FrmKey
        f.Text1.Text = SCode.Text
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SCode.Text = f.Text1.Text
        End If
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        Dim f As New FrmKey
        f.Text1.Text = NameA.Text
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            NameA.Text = f.Text1.Text
        End If
    End Sub

End Class
