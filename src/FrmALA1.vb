Imports System.Windows.Forms.DataGridViewContentAlignment
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports Analog

Public Class  FrmALA1
    ''' <summary>
    ''' Ek keeps the value Users_Check(10) had when the form loaded, so FormClosing can put it back
    ''' after Load switches it off; Xi is scratch space for the width change in the SizeChanged
    ''' handler.
    ''' </summary>
    Dim Ek As Boolean, Xi As Integer
    ''' <summary>
    ''' Ni holds the Number of the record last opened for editing by P04_Click, and Write_DG reads
    ''' that same record back.
    ''' </summary>
    Dim Ni As Integer
    ''' <summary>
    ''' DT is kept for the life of the form, and each Flex_Ref clears and reloads it instead of
    ''' building a new table.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' TSFilter is pasted into the SQL text after the CodeR condition and before Order By, so it
    ''' must be empty or begin with its own connective such as " And ...". Load resets it to empty,
    ''' and P02_Click sets it from SFilter.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Writes one ACC_A record back into columns 1 to 8 of the current grid row after an edit,
    ''' instead of reloading the whole list. Column order matches the Flex_Ref SELECT, and column 0
    ''' (Number) is left as it is. The result of Read() is not checked, so if no record matches,
    ''' Item raises an error and ErrW shows its message.
    ''' </summary>
    Private Sub Write_DG()
        On Error GoTo ErrW
        ' The three branches differ only in provider: 0 uses SqlClient, 1 uses OleDb and 2 uses
        ' MySQL, whose query drops the square-bracket quoting.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = GDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = GDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = GDR.Item("SNoName")
            DG.Item(4, DG.CurrentRow.Index).Value = GDR.Item("Rased")
            DG.Item(5, DG.CurrentRow.Index).Value = GDR.Item("RMoney")
            DG.Item(6, DG.CurrentRow.Index).Value = GDR.Item("SRased")
            DG.Item(7, DG.CurrentRow.Index).Value = GDR.Item("Phone3")
            DG.Item(8, DG.CurrentRow.Index).Value = GDR.Item("SSelect")
            GDR.Close()

        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = AccessDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = AccessDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = AccessDR.Item("SNoName")
            DG.Item(4, DG.CurrentRow.Index).Value = AccessDR.Item("Rased")
            DG.Item(5, DG.CurrentRow.Index).Value = AccessDR.Item("RMoney")
            DG.Item(6, DG.CurrentRow.Index).Value = AccessDR.Item("SRased")
            DG.Item(7, DG.CurrentRow.Index).Value = AccessDR.Item("Phone3")
            DG.Item(8, DG.CurrentRow.Index).Value = AccessDR.Item("SSelect")
            AccessDR.Close()

        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM ACC_A Where Number = " & Ni
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            DG.Item(1, DG.CurrentRow.Index).Value = MyDR.Item("Code")
            DG.Item(2, DG.CurrentRow.Index).Value = MyDR.Item("Name")
            DG.Item(3, DG.CurrentRow.Index).Value = MyDR.Item("SNoName")
            DG.Item(4, DG.CurrentRow.Index).Value = MyDR.Item("Rased")
            DG.Item(5, DG.CurrentRow.Index).Value = MyDR.Item("RMoney")
            DG.Item(6, DG.CurrentRow.Index).Value = MyDR.Item("SRased")
            DG.Item(7, DG.CurrentRow.Index).Value = MyDR.Item("Phone3")
            DG.Item(8, DG.CurrentRow.Index).Value = MyDR.Item("SSelect")
            MyDR.Close()
        End If
        Exit Sub
ErrW:
        ' The message is saved before cleanup. An open reader is closed here because the shared
        ' command and connection are used again by later queries.
        Dim WMsg As String = Err.Description
        If DatabaseType = 0 AndAlso GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
        If DatabaseType = 1 AndAlso AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
        If DatabaseType = 2 AndAlso MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
        MsgBox(WMsg, MsgBoxStyle.Exclamation)
    End Sub
    ''' <summary>
    ''' Sets button states from the current rows and permissions. P05 depends only on
    ''' Users_CheckL(3). P03 needs at least one row, and P04 needs rows plus Users_CheckL(2).
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(3)
        If DG.RowCount > 0 Then
            P03.Enabled = True
            P04.Enabled = Users_CheckL(2)
        Else
            P03.Enabled = False : P04.Enabled = False
        End If
    End Sub
    Private Sub Flex_Ref()

        On Error Resume Next
        ' Is_SP stops queries while Load fills SCode and SName, since each assignment fires
        ' TextChanged. Load sets it True afterwards and then calls this once.
        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        ' This unbinding runs under Resume Next so a failure here cannot skip the query. Only
        ' after that does ErrQ take over.
        DG.DataBindings.Clear() : DG.DataMember = ""
        DG.ClearSelection() : DG.DataSource = Nothing : DT.Clear()
        On Error GoTo ErrQ

        If DatabaseType = 0 Then
            ' Code and Name are matched as substrings by wrapping them in %, so SCode "12" matches
            ' codes like "A12B". CodeR must equal Users_Code13 exactly, and the "" & prefix turns
            ' Nothing into an empty string.
            GSQLCmd = New SqlCommand("SELECT [Number], [Code], [Name], [SNoName], [Rased], [RMoney], [SRased], [Phone3], [SSelect] FROM ACC_A Where [Code] Like @SCode And [Name] Like @SName And [CodeR] = @CodeR" & TSFilter & " Order By [Code]", GSQLConnection)
            GSQLCmd.Parameters.AddWithValue("@SCode", "%" & SCode.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@SName", "%" & SName.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@CodeR", "" & Users_Code13)
            GDR = GSQLCmd.ExecuteReader() : DT.Load(GDR)
            DG.DataSource = DT : GDR.Close() : S_Enabled()

        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDbCommand("SELECT [Number], [Code], [Name], [SNoName], [Rased], [RMoney], [SRased], [Phone3], [SSelect] FROM ACC_A Where [Code] Like @SCode And [Name] Like @SName And [CodeR] = @CodeR" & TSFilter & " Order By [Code]", AccessConnection)
            AccessCmd.Parameters.AddWithValue("@SCode", "%" & SCode.Text & "%")
            AccessCmd.Parameters.AddWithValue("@SName", "%" & SName.Text & "%")
            AccessCmd.Parameters.AddWithValue("@CodeR", "" & Users_Code13)
            AccessDR = AccessCmd.ExecuteReader() : DT.Load(AccessDR)
            DG.DataSource = DT : AccessDR.Close() : S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT Number, Code, Name, SNoName, Rased, RMoney, SRased, Phone3, SSelect FROM ACC_A Where Code Like @SCode And Name Like @SName And CodeR = @CodeR" & TSFilter & " Order By Code", MySQLConnection)
            MySQLCmd.Parameters.AddWithValue("@SCode", "%" & SCode.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@SName", "%" & SName.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@CodeR", "" & Users_Code13)
            MyDR = MySQLCmd.ExecuteReader() : DT.Load(MyDR)
            DG.DataSource = DT : MyDR.Close() : S_Enabled()
        End If
        ' Layout goes back to Resume Next, so a failure on one column setting does not stop the
        ' remaining settings, the row count or the cursor reset.
        On Error Resume Next

        ' Indexes follow the SELECT order. Column 0 (Number) is hidden but still read by P04_Click
        ' and DG_Click, and column 8 (SSelect) is the narrow mark column that DG_Click toggles.
        DG.Columns(1).HeaderText = "رمز الحساب" : DG.Columns(2).HeaderText = "إسم الحساب" : DG.Columns(3).HeaderText = "نوعه"
        DG.Columns(4).HeaderText = "الرصيد" : DG.Columns(5).HeaderText = "العملة" : DG.Columns(6).HeaderText = "نوعه"
        DG.Columns(7).HeaderText = "رقم الموبايل" : DG.Columns(8).HeaderText = "#" : DG.Columns(0).Visible = False
        DG.Columns(1).Width = 80 : DG.Columns(3).Width = 55 : DG.Columns(4).Width = 100 : DG.Columns(5).Width = 45
        DG.Columns(6).Width = 40 : DG.Columns(7).Width = 180 : DG.Columns(8).Width = 20
        ' The balance-related columns 4 and 6 are shown only when the user has permission 6.
        DG.Columns(4).Visible = Users_CheckL(6) : DG.Columns(6).Visible = Users_CheckL(6)

        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        If DG.RowCount > 0 Then
            TQty.Text = "عدد الحسابات : " & DG.Rows.Count
        Else
            TQty.Text = "عدد الحسابات : 0"
        End If

        Me.Cursor = Cursors.Default
        Exit Sub
ErrQ:
        Dim QMsg As String = Err.Description
        If DatabaseType = 0 AndAlso GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
        If DatabaseType = 1 AndAlso AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
        If DatabaseType = 2 AndAlso MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
        Me.Cursor = Cursors.Default
        MsgBox(QMsg, MsgBoxStyle.Exclamation)
    End Sub
    ''' <summary>
    ''' This runs for every cell being formatted and sets the grid-wide styles each time. Its effect
    ''' is yellow plain rows and white alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Yellow
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Xi becomes the change in DG width. For example, if the form grows by 100, the group box and
    ''' DG grow by 100 and Xi = 100, so Label1 and SCode shift right by 100 while SName and SubTotal
    ''' widen by 100. DG's height takes what remains after the toolbar, the group box, SubTotal and
    ''' a 62-pixel margin.
    ''' </summary>
    Private Sub FrmALA1_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        GroupBox1.Width = Me.Width - 40
        Xi = DG.Width : DG.Width = GroupBox1.Width : Xi = DG.Width - Xi
        Label1.Left = Label1.Left + Xi : SCode.Left = SCode.Left + Xi
        Label2.Left = Label2.Left + Xi : SName.Width = SName.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
    End Sub
    Private Sub FrmALA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes with Cancel, and F5 reloads the list.
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel : Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Load clears the SSelect mark on every ACC_A row and suspends refreshes. It then resets the
    ''' filter, saves and switches off Users_Check(10), fills the search boxes from tCode and tName,
    ''' and finally runs a single refresh.
    ''' </summary>
    Private Sub FrmALA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Data_UpDate("ACC_A", "[SSelect] = ''", "") : Is_SP = False : TSFilter = ""
        Ek = Users_Check(10) : Users_Check(10) = False : SCode.Text = tCode : SName.Text = tName
        Is_SP = True : Flex_Ref()
    End Sub
    Private Sub FrmALA1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Puts back the Users_Check(10) value that Load saved.
        Users_Check(10) = Ek
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        DialogResult = Windows.Forms.DialogResult.Cancel : Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' If PassGo comes back False after the filter dialog, the current filter and list are left
        ' unchanged.
        T_NumRec = 1
        FrmFilterA.ShowDialog(Me)
        If Not PassGo Then Return
        TSFilter = SFilter
        Flex_Ref()
    End Sub
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        ' Closes with Yes, which is a different result from the OK returned by Enter or a
        ' double-click on the grid.
        If DG.RowCount > 0 Then DialogResult = Windows.Forms.DialogResult.Yes : DG.Focus() : Close()
    End Sub
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        ' Opens the current row for editing. Its Number comes from hidden column 0 into T_NumRec
        ' and Ni, and New_Edit(0) mirrors whether P04 is enabled. If Is_Save(0) is set afterwards,
        ' only this row is refreshed through Write_DG.
        Dim J As New FrmANA1
        tCodeR = "" : DG.Focus()
        New_Edit(0) = P04.Enabled : Is_Save(0) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value) : Ni = T_NumRec
        J.ShowDialog(Me) : If Is_Save(0) Then Write_DG()
    End Sub
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next

        Dim J As New FrmANA1
        ' T_NumRec = 0 with New_Edit(0) True opens a blank record. A full Flex_Ref follows a save
        ' because the new record still has to be fetched and placed in Code order.
        tCodeR = "" : T_NumRec = 0 : Is_Save(0) = False : New_Edit(0) = True
        J.ShowDialog(Me) : If Is_Save(0) Then Flex_Ref()
    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Every change in either search box runs a new query.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged, SName.TextChanged
        Flex_Ref()
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown
        ' Enter moves focus from a search box to the grid, where a second Enter closes the form
        ' with OK.
        If e.KeyCode = Keys.Enter Then DG.Focus()
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' SuppressKeyPress keeps the grid from moving to the next row on Enter, so the caller
            ' sees the row that was chosen.
            e.SuppressKeyPress = True : DialogResult = Windows.Forms.DialogResult.OK : Close()
        End If
    End Sub
    Private Sub DG_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then DialogResult = Windows.Forms.DialogResult.OK : Close()

    End Sub
    ''' <summary>
    ''' Each click toggles "X" in SSelect for the current record, both in the table and in the last
    ''' grid column, so several records can be marked without a reload. Load clears every mark again
    ''' the next time the form opens.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "" Then
            Data_UpDate("ACC_A", "[SSelect] = 'X'", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = "X"
        Else
            Data_UpDate("ACC_A", "[SSelect] = ''", " Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value))
            DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = ""
        End If
    End Sub
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        ' Opens FrmKey with the current text. On OK the result is written back, and TextChanged
        ' then refreshes the list.
        Dim FrmKey1 As New FrmKey : FrmKey1.Text1.Text = SCode.Text
        If FrmKey1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SCode.Text = FrmKey1.Text1.Text
    End Sub
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        ' Does the same for the name search box.
        Dim FrmKey1 As New FrmKey : FrmKey1.Text1.Text = SName.Text
        If FrmKey1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SName.Text = FrmKey1.Text1.Text
    End Sub
End Class
