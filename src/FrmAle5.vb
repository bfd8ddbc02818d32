' Lists records from table ACC_B in a grid, filtered by code, phone and name text, against one of
' three backends picked by DatabaseType: SqlClient for 0, OleDb for 1 and MySQL for 2. Flex_Ref
' rebuilds the whole list, Write_DG refreshes just the current row after an edit, and a grid click
' toggles the SSelect mark in both the table and the grid. Load clears the marks, seeds the search
' boxes from tCode and tName, and then runs one refresh. The caller reads the DialogResult: OK
' from Enter or a double-click, Yes from P03, and Cancel from Escape or P01.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmALE5

    ''' <summary>
    ''' Holds the value Users_Check(10) had at load, because Load clears that shared flag while the
    ''' form is open and FormClosing puts it back.
    ''' </summary>
    Dim Ek As Boolean 'Control
    ''' <summary>
    ''' Xi is a scratch width difference used only in SizeChanged; Ni is the Number of the record
    ''' Write_DG re-reads after an edit.
    ''' </summary>
    Dim Xi, Ni As Integer
    ''' <summary>
    ''' The same table is reused on every refresh: Flex_Ref clears and reloads it instead of
    ''' creating a new one.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Extra SQL text appended after the CodeR condition, taken from SFilter after the filter
    ''' dialog; an empty string adds nothing.
    ''' </summary>
    Dim TSFilter As String

    ''' <summary>
    ''' Copies columns 1 to 9 of the record with Number = Ni into the current grid row, in the same
    ''' order as Flex_Ref's SELECT so the indices line up; column 0 is left as it is, and
    ''' DG.CurrentRow must still be the edited row.
    ''' </summary>
    Private Sub Write_DG()
        On Error Resume Next
        ' Any DatabaseType other than 0, 1 or 2 reads nothing and leaves the row unchanged.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM [ACC_B] Where [Number] = " & Ni
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            DG(1, DG.CurrentRow.Index).Value = GDR("Code")
            DG(2, DG.CurrentRow.Index).Value = GDR("Name")
            DG(3, DG.CurrentRow.Index).Value = GDR("SNoNameE")
            DG(4, DG.CurrentRow.Index).Value = GDR("Rased")
            DG(5, DG.CurrentRow.Index).Value = GDR("RMoney")
            DG(6, DG.CurrentRow.Index).Value = GDR("SRasedE")
            DG(7, DG.CurrentRow.Index).Value = GDR("Phone3")
            DG(8, DG.CurrentRow.Index).Value = GDR("SSelect")
            DG(9, DG.CurrentRow.Index).Value = GDR("KindR")
            ' The reader is closed here so the shared command and connection can run the next
            ' query.
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM [ACC_B] Where [Number] = " & Ni
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            DG(1, DG.CurrentRow.Index).Value = AccessDR("Code")
            DG(2, DG.CurrentRow.Index).Value = AccessDR("Name")
            DG(3, DG.CurrentRow.Index).Value = AccessDR("SNoNameE")
            DG(4, DG.CurrentRow.Index).Value = AccessDR("Rased")
            DG(5, DG.CurrentRow.Index).Value = AccessDR("RMoney")
            DG(6, DG.CurrentRow.Index).Value = AccessDR("SRasedE")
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
            DG(3, DG.CurrentRow.Index).Value = MyDR("SNoNameE")
            DG(4, DG.CurrentRow.Index).Value = MyDR("Rased")
            DG(5, DG.CurrentRow.Index).Value = MyDR("RMoney")
            DG(6, DG.CurrentRow.Index).Value = MyDR("SRasedE")
            DG(7, DG.CurrentRow.Index).Value = MyDR("Phone3")
            DG(8, DG.CurrentRow.Index).Value = MyDR("SSelect")
            DG(9, DG.CurrentRow.Index).Value = MyDR("KindR")
            MyDR.Close()
        End If
        ' With On Error Resume Next, any failure above is only reported here, once, after all the
        ' assignments have been attempted.
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
    End Sub

    ''' <summary>
    ''' P05 depends only on permission 3; P03 and P04 need at least one row, and P04 also needs
    ''' permission 2.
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
    
    ''' <summary>
    ''' Returns at once while Is_SP is False, so Load can set the search text without querying.
    ''' Otherwise it unbinds the grid, empties DT, and reloads it through a parameterized query.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = 0 Then
            ' The code text is wrapped in % and matched against Code and three phone columns, so
            ' "12" finds any row whose code or phone contains 12. CodeR must equal Users_Code13,
            ' or "" when that is Nothing.
            GSQLCmd = New SqlCommand("SELECT [Number], [Code], [Name], [SNoNameE], [Rased], [RMoney], [SRasedE], [Phone3], [SSelect], [KindR] FROM ACC_B Where ([Code] Like @Code or [Phone1] Like @Code Or [Phone2] Like @Code Or [Phone3] Like @Code) And [Name] Like @Name And [CodeR] = @CodeR" & TSFilter & " Order By [Code]", GSQLConnection)
            GSQLCmd.Parameters.AddWithValue("@Code", "%" & SCode.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@Name", "%" & SName.Text & "%")
            GSQLCmd.Parameters.AddWithValue("@CodeR", If(Users_Code13, ""))
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            ' OleDb placeholders are positional, so the code value is added four times. The
            ' AddWithValue calls must follow the order of the ? marks, because their names are
            ' ignored.
            AccessCmd = New OleDbCommand("SELECT [Number], [Code], [Name], [SNoNameE], [Rased], [RMoney], [SRasedE], [Phone3], [SSelect], [KindR] FROM ACC_B Where ([Code] Like ? or [Phone1] Like ? Or [Phone2] Like ? Or [Phone3] Like ?) And [Name] Like ? And [CodeR] = ?" & TSFilter & " Order By [Code]", AccessConnection)
            AccessCmd.Parameters.AddWithValue("@Code1", "%" & SCode.Text & "%")
            AccessCmd.Parameters.AddWithValue("@Code2", "%" & SCode.Text & "%")
            AccessCmd.Parameters.AddWithValue("@Code3", "%" & SCode.Text & "%")
            AccessCmd.Parameters.AddWithValue("@Code4", "%" & SCode.Text & "%")
            AccessCmd.Parameters.AddWithValue("@Name", "%" & SName.Text & "%")
            AccessCmd.Parameters.AddWithValue("@CodeR", If(Users_Code13, ""))
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySqlCommand("SELECT Number, Code, Name, SNoNameE, Rased, RMoney, SRasedE, Phone3, SSelect, KindR FROM ACC_B Where (Code Like @Code or Phone1 Like @Code Or Phone2 Like @Code Or Phone3 Like @Code) And Name Like @Name And CodeR = @CodeR" & TSFilter & " Order By Code", MySQLConnection)
            MySQLCmd.Parameters.AddWithValue("@Code", "%" & SCode.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@Name", "%" & SName.Text & "%")
            MySQLCmd.Parameters.AddWithValue("@CodeR", If(Users_Code13, ""))
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
            S_Enabled()
        End If
        '==============================================
        DG.Columns(1).HeaderText = "Customer Code"
        DG.Columns(2).HeaderText = "Customer Name"
        DG.Columns(3).HeaderText = "Type"
        DG.Columns(4).HeaderText = "Balance"
        DG.Columns(5).HeaderText = "Curr Code"
        DG.Columns(6).HeaderText = "BLNC Type"
        DG.Columns(7).HeaderText = "Mobile No."
        DG.Columns(8).HeaderText = "#"
        ' Number (0) and KindR (9) are hidden but stay in the grid, so P04 and DG_Click can still
        ' read Number from column 0.
        DG.Columns(9).Visible = False
        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 80
        DG.Columns(3).Width = 55
        DG.Columns(4).Width = 100
        DG.Columns(5).Width = 45
        DG.Columns(6).Width = 40
        DG.Columns(7).Width = 180
        DG.Columns(8).Width = 20
        ' Balance and its type column are shown only to users with permission 6.
        DG.Columns(4).Visible = Users_CheckL(6)
        DG.Columns(6).Visible = Users_CheckL(6)
        DG.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        If DG.RowCount > 0 Then
            TQty.Text = "Customers Total : " & DG.Rows.Count
        Else
            TQty.Text = "Customers Total : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Applies the two row colours on every formatting event; cell values are untouched.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Xi records how much the grid widened so the search box and subtotal grow by the same amount;
    ''' for example, a grid going from 500 to 600 gives Xi = 100 and SName grows by 100. The grid
    ''' height takes what is left after the toolbar, group box, subtotal and a 62-pixel margin.
    ''' </summary>
    Private Sub FrmALE5_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        GroupBox1.Width = Me.Width - 40
        Xi = DG.Width
        DG.Width = GroupBox1.Width
        Xi = DG.Width - Xi
        SName.Width = SName.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = CInt(SubTotal.Width / 3)
    End Sub

    Private Sub FrmALE5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes as Cancel, and F5 reloads the list.
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The SSelect marks are reset through Data_UpDate before anything is shown.
    ''' </summary>
    Private Sub FrmALE5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Data_UpDate("ACC_B", "[SSelect] = ''", "")
        ' Setting SCode and SName below fires TextChanged; Is_SP stays False until both are set,
        ' so only the single Flex_Ref at the end queries.
        Is_SP = False
        TSFilter = ""
        Ek = Users_Check(10) 'Save Status :.  فيه خاصية في البيع الاجمالي اذا كانت مفحوصه
        Users_Check(10) = False 'Save Status
        SCode.Text = tCode
        SName.Text = tName
        Is_SP = True
        Call Flex_Ref()
    End Sub

    Private Sub FrmALE5_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Restores the flag saved in Ek at load.
        Users_Check(10) = Ek 'Save Status
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' T_NumRec is set to 102 before the filter dialog opens; only when PassGo comes back True does
    ''' SFilter replace TSFilter and the list reload.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 102
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Closes with Yes only when there is a row to pick.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            DG.Focus()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Passes the current row's Number to FrmANE5 through T_NumRec and keeps it in Ni. Is_Save(1)
    ''' is cleared first, so Write_DG runs only if the edit form saved, and then refreshes only that
    ''' row.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        tCodeR = ""
        DG.Focus()
        T_NumRec = CInt(Val(DG(0, DG.CurrentRow.Index).Value))
        Dim TForm As New FrmANE5
        New_Edit(1) = P04.Enabled
        Is_Save(1) = False
        Ni = T_NumRec
        TForm.ShowDialog(Me)
        If Is_Save(1) Then
            Write_DG()
        End If
    End Sub

    ''' <summary>
    ''' T_NumRec = 0 with New_Edit(1) True opens FrmANE5 for a new record; after a save the whole
    ''' list reloads so the new row appears in code order.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim TForm As New FrmANE5
        tCodeR = ""
        T_NumRec = 0
        Is_Save(1) = False
        New_Edit(1) = True
        TForm.ShowDialog(Me)
        If Is_Save(1) Then Call Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Either search box re-runs the full query on every text change.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SName.TextChanged, SCode.TextChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Return moves focus to the grid, where Enter then picks the row.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown
        If e.KeyCode = Keys.Return Then DG.Focus()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' SuppressKeyPress stops the grid from moving to the next row, so the row that was current
        ' is the one returned with OK.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub DG_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Toggles SSelect between "" and "X", both in the table and in column ColumnCount - 2; with
    ''' the ten selected columns that is index 8, SSelect. The record is found by the Number in
    ''' column 0.
    ''' </summary>
    Private Sub DG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value = "" Then
            Call Data_UpDate("ACC_B", "[SSelect] = 'X'", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value = "X"
        Else
            Call Data_UpDate("ACC_B", "[SSelect] = ''", " Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value))
            DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value = ""
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmKey with the current code text; on OK the new text is written back, which fires
    ''' TextChanged and reloads the list.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        Dim TForm As New FrmKey
        TForm.Text1.Text = SCode.Text
        If TForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SCode.Text = TForm.Text1.Text
        End If
    End Sub

    ''' <summary>
    ''' Same as Label1 but for the name search box.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        Dim TForm As New FrmKey
        TForm.Text1.Text = SName.Text
        If TForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SName.Text = TForm.Text1.Text
        End If
    End Sub

End Class
