Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
''' <summary>
''' Customer picker form: lists ACC_B rows matching the search boxes, lets the user mark rows and
''' add or edit records, and reports the choice to its caller through DialogResult (OK from Enter or
''' double-click, Yes from P03, Cancel from Escape or P01).
''' </summary>
Public Class FrmALA5
    ''' <summary>
    ''' Holds Users_Check(10) as it was at load; it is set back on closing because Load forces it to
    ''' False.
    ''' </summary>
    Dim Ek As Boolean
    ''' <summary>
    ''' Scratch value for the width change computed in FrmALA5_SizeChanged.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Number of the ACC_B record that Write_DG re-reads; P04_Click sets it from T_NumRec.
    ''' </summary>
    Dim Ni As Integer
    ''' <summary>
    ''' One table reused by every refresh: Flex_Ref clears it and loads it again.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Extra SQL text placed directly after the CodeR condition and before Order By, so it needs
    ''' its own leading space; empty on load, replaced by SFilter after the filter dialog.
    ''' </summary>
    Dim TSFilter As String

    ''' <summary>
    ''' Re-reads the single ACC_B row with Number = Ni and copies its fields into columns 1 to 9 of
    ''' the current grid row, in the same order as the Flex_Ref SELECT, so an edited record shows
    ''' without a full reload.
    ''' </summary>
    Private Sub Write_DG()
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [ACC_B] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            DG(1, DG.CurrentRow.Index).Value = GDR("Code")
            DG(2, DG.CurrentRow.Index).Value = GDR("Name")
            DG(3, DG.CurrentRow.Index).Value = GDR("SNoName")
            DG(4, DG.CurrentRow.Index).Value = GDR("Rased")
            DG(5, DG.CurrentRow.Index).Value = GDR("RMoney")
            DG(6, DG.CurrentRow.Index).Value = GDR("SRased")
            DG(7, DG.CurrentRow.Index).Value = GDR("Phone3")
            DG(8, DG.CurrentRow.Index).Value = GDR("SSelect")
            DG(9, DG.CurrentRow.Index).Value = GDR("KindR")
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [ACC_B] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG(1, DG.CurrentRow.Index).Value = AccessDR("Code")
            DG(2, DG.CurrentRow.Index).Value = AccessDR("Name")
            DG(3, DG.CurrentRow.Index).Value = AccessDR("SNoName")
            DG(4, DG.CurrentRow.Index).Value = AccessDR("Rased")
            DG(5, DG.CurrentRow.Index).Value = AccessDR("RMoney")
            DG(6, DG.CurrentRow.Index).Value = AccessDR("SRased")
            DG(7, DG.CurrentRow.Index).Value = AccessDR("Phone3")
            DG(8, DG.CurrentRow.Index).Value = AccessDR("SSelect")
            DG(9, DG.CurrentRow.Index).Value = AccessDR("KindR")
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM ACC_B Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            DG(1, DG.CurrentRow.Index).Value = MyDR("Code")
            DG(2, DG.CurrentRow.Index).Value = MyDR("Name")
            DG(3, DG.CurrentRow.Index).Value = MyDR("SNoName")
            DG(4, DG.CurrentRow.Index).Value = MyDR("Rased")
            DG(5, DG.CurrentRow.Index).Value = MyDR("RMoney")
            DG(6, DG.CurrentRow.Index).Value = MyDR("SRased")
            DG(7, DG.CurrentRow.Index).Value = MyDR("Phone3")
            DG(8, DG.CurrentRow.Index).Value = MyDR("SSelect")
            DG(9, DG.CurrentRow.Index).Value = MyDR("KindR")
            MyDR.Close()
        End If
        ' With On Error Resume Next, a failure on any line above falls through to here and is
        ' shown as one message.
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
    End Sub

    ''' <summary>
    ''' P05 depends only on Users_CheckL(3); P03 and P04 need at least one row, and P04 also needs
    ''' Users_CheckL(2).
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(3)
        If DG.RowCount > 0 Then
            P03.Enabled = True
            P04.Enabled = Users_CheckL(2)
        Else
            P03.Enabled = False
            P04.Enabled = False
        End If
    End Sub

    Private Sub Flex_Ref()
        On Error Resume Next
        ' Is_SP is False while Load fills SCode and SName, so the TextChanged events raised there
        ' do not each run a query.
        If Not Is_SP Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        ' The grid is unbound before DT.Clear so that it does not keep showing the table while it
        ' is being emptied and reloaded.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = 0 Then
            ' SCode is matched as a substring of Code or of any of the three phone columns, and
            ' SName as a substring of Name. Rows are limited to CodeR = Users_Code13.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], [Code], [Name], [SNoName], [Rased], [RMoney], [SRased], [Phone3], [SSelect], [KindR] FROM ACC_B Where ([Code] Like '%' + @SCode + '%' or [Phone1] Like '%' + @SCode + '%' Or [Phone2] Like '%' + @SCode + '%' Or [Phone3] Like '%' + @SCode + '%') And [Name] Like '%' + @SName + '%' And [CodeR] = '" & Users_Code13 & "'" & TSFilter & " Order By [Code]", GSQLConnection)
            GSQLCmd.Parameters.AddWithValue("@SCode", SCode.Text)
            GSQLCmd.Parameters.AddWithValue("@SName", SName.Text)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], [Code], [Name], [SNoName], [Rased], [RMoney], [SRased], [Phone3], [SSelect], [KindR] FROM ACC_B Where ([Code] Like '%' & ? & '%' or [Phone1] Like '%' & ? & '%' Or [Phone2] Like '%' & ? & '%' Or [Phone3] Like '%' & ? & '%') And [Name] Like '%' & ? & '%' And [CodeR] = '" & Users_Code13 & "'" & TSFilter & " Order By [Code]", AccessConnection)
            ' OleDb parameters are positional: four copies of SCode fill the four code and phone
            ' placeholders in order, then SName fills the Name placeholder.
            AccessCmd.Parameters.AddWithValue("?", SCode.Text)
            AccessCmd.Parameters.AddWithValue("?", SCode.Text)
            AccessCmd.Parameters.AddWithValue("?", SCode.Text)
            AccessCmd.Parameters.AddWithValue("?", SCode.Text)
            AccessCmd.Parameters.AddWithValue("?", SName.Text)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            ' Same query for MySQL, using CONCAT in place of string concatenation and names
            ' without brackets.
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, Code, Name, SNoName, Rased, RMoney, SRased, Phone3, SSelect, KindR FROM ACC_B Where (Code Like CONCAT('%', @SCode, '%') or Phone1 Like CONCAT('%', @SCode, '%') Or Phone2 Like CONCAT('%', @SCode, '%') Or Phone3 Like CONCAT('%', @SCode, '%')) And Name Like CONCAT('%', @SName, '%') And CodeR = '" & Users_Code13 & "'" & TSFilter & " Order By Code", MySQLConnection)
            MySQLCmd.Parameters.AddWithValue("@SCode", SCode.Text)
            MySQLCmd.Parameters.AddWithValue("@SName", SName.Text)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()
        End If
        ' Column indexes follow the SELECT order. Number (0) and KindR (9) are hidden; Number is
        ' still read by P04 and DG_Click.
        DG.Columns(1).HeaderText = "رمز الزبون"
        DG.Columns(2).HeaderText = "إسم الزبون"
        DG.Columns(3).HeaderText = "نوعه"
        DG.Columns(4).HeaderText = "الرصيد"
        DG.Columns(5).HeaderText = "العملة"
        DG.Columns(6).HeaderText = "نوعه"
        DG.Columns(7).HeaderText = "رقم الموبايل"
        DG.Columns(8).HeaderText = "#"
        DG.Columns(9).Visible = False
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 80
        DG.Columns(3).Width = 55
        DG.Columns(4).Width = 100
        DG.Columns(5).Width = 45
        DG.Columns(6).Width = 40
        DG.Columns(7).Width = 180
        DG.Columns(8).Width = 20
        ' The two balance-related columns are shown only when Users_CheckL(6) allows it.
        DG.Columns(4).Visible = Users_CheckL(6)
        DG.Columns(6).Visible = Users_CheckL(6)
        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        If DG.RowCount > 0 Then
            TQty.Text = "عدد الزبائن : " & DG.Rows.Count
        Else
            TQty.Text = "عدد الزبائن : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Gives rows alternating light green and white backgrounds.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Xi becomes the change in grid width after the group box is sized to the form. The controls
    ''' in the search row move or stretch by that amount. For example, if the form widens by 100 and
    ''' the grid matched the group box, Xi = 100, so Label1, SCode and Label2 shift 100 to the right
    ''' while SName and SubTotal grow by 100.
    ''' </summary>
    Private Sub FrmALA5_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        GroupBox1.Width = Me.Width - 40
        Xi = DG.Width
        DG.Width = GroupBox1.Width
        Xi = DG.Width - Xi
        Label1.Left = Label1.Left + Xi
        SCode.Left = SCode.Left + Xi
        Label2.Left = Label2.Left + Xi
        SName.Width = SName.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The count label takes a third of the total bar's width.
        TQty.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' Escape cancels and closes the form; F5 reloads the grid.
    ''' </summary>
    Private Sub FrmALA5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Calls Data_UpDate to clear SSelect with an empty condition argument. It then suspends
    ''' Users_Check(10) until the form closes. It fills the search boxes from tCode and tName with
    ''' refresh suppressed, then runs one refresh.
    ''' </summary>
    Private Sub FrmALA5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Data_UpDate("ACC_B", "[SSelect] = ''", "")
        Is_SP = False
        TSFilter = ""
        Ek = Users_Check(10)
        Users_Check(10) = False
        SCode.Text = tCode
        SName.Text = tName
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmALA5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Users_Check(10) = Ek
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec is set to 2 before FrmFilterA opens. Only when PassGo comes back True is the
        ' new SFilter applied and the list reloaded.
        T_NumRec = 2
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Closes with Yes only when a row exists, so the caller can tell this button apart from an OK
    ''' selection.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            DG.Focus()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads the record Number from the hidden column 0 into T_NumRec and Ni, then opens FrmANA5.
    ''' If Is_Save(1) comes back True, only the current row is refreshed through Write_DG.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        tCodeR = ""
        DG.Focus()
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        Dim FRM As New FrmANA5
        ' Passes the current enabled state of P04 through New_Edit(1) before FrmANA5 opens.
        New_Edit(1) = P04.Enabled
        Is_Save(1) = False
        Ni = T_NumRec
        FRM.ShowDialog(Me)
        If Is_Save(1) Then
            Write_DG()
        End If
    End Sub

    ''' <summary>
    ''' T_NumRec = 0 and New_Edit(1) = True open FrmANA5 for a new record. After a save the whole
    ''' list is reloaded, because the new row is not yet in DT.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FRM As New FrmANA5
        tCodeR = ""
        T_NumRec = 0
        Is_Save(1) = False
        New_Edit(1) = True
        FRM.ShowDialog(Me)
        If Is_Save(1) Then
            Flex_Ref()
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Every keystroke in either search box runs the query again.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SName.TextChanged, SCode.TextChanged
        Flex_Ref()
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown
        ' Enter in a search box moves focus to the grid so that a second Enter selects.
        If e.KeyCode = Keys.Enter Then
            DG.Focus()
        End If
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' SuppressKeyPress keeps the grid from moving to the next row, so the row under the
            ' cursor is the one left current when the form closes with OK.
            e.SuppressKeyPress = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' A double-click selects the current row just as Enter does.
    ''' </summary>
    Private Sub DG_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the SSelect mark on the clicked row in both the database and the grid. Column
    ''' ColumnCount - 2 is SSelect: with the 10 loaded columns that is index 8. A blank becomes "X"
    ''' and an "X" becomes blank.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            Exit Sub
        End If
        If DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("ACC_B", "[SSelect] = 'X'", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("ACC_B", "[SSelect] = ''", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value = ""
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmKey pre-filled with the code text. On OK the result is written back, and its
    ''' TextChanged event reloads the list.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        Dim FRM As New FrmKey
        FRM.Text1.Text = SCode.Text
        If FRM.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SCode.Text = FRM.Text1.Text
        End If
    End Sub

    ''' <summary>
    ''' Does the same for the name box.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        Dim FRM As New FrmKey
        FRM.Text1.Text = SName.Text
        If FRM.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SName.Text = FRM.Text1.Text
        End If
    End Sub

End Class
