' Lists invoice line items joined from Stock_F headers and Stock_M lines for a date range and a
' name filter, and shows their row count, summed quantity and summed value under the grid.
' Reading_Record builds the shared WHERE text in SWhere, and Flex_Ref reuses it for both the list
' query and the totals query, so the two always cover the same rows. The provider is chosen by
' DatabaseType, where 0 is SqlClient, 1 is OleDb and 2 is MySQL. Double-clicking a row, or
' pressing Enter on it, opens that invoice in one of three editing forms and refreshes the list if
' it was saved.
Imports POS.MdlConnection
Public Class FrmIAA4
    Dim Xi As Integer
    Dim DS As New DataSet
    Dim DT As New DataTable
    Dim SWhere As String = ""
    ''' <summary>
    ''' Writes the WHERE clause into SS, which is SWhere when called from Flex_Ref. Only the date
    ''' delimiter differs by provider: OleDb takes #date# literals and the others take quoted
    ''' strings, both formatted with R_Date. Single quotes in the name are doubled, so O'Neil is
    ''' matched as O''Neil inside the Like pattern.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If DatabaseType = 0 Then
            SS = " Where Stock_F.Date Between '" & Format(FDate.Value, R_Date) &
        "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = 1 Then
            SS = " Where Stock_F.Date Between #" & Format(FDate.Value, R_Date) &
        "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = 2 Then
            SS = " Where Stock_F.Date Between '" & Format(FDate.Value, R_Date) &
        "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        SS = SS & " And Stock_M.Name Like '%" & SName.Text.Replace("'", "''") & "%'"
        ' Is_SP is False while FrmIAA4_Load runs Get_Dates and Auto_Size, and the Number = 0
        ' condition is added only in that state.
        If Is_SP = False Then
            SS = SS & " And Stock_F.Number = 0"
        End If

        ' Only MySQL text is passed through Replace_MySql, after the whole clause has been built.
        If DatabaseType = 2 Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = POS.FrmMain.ToolStrip1.Width - 40
        Me.Height = POS.FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Moves and stretches controls by the change in the group box width. For example, if the form
    ''' widens from 800 to 900, the group box goes from 760 to 860, so Xi becomes 100, the grid and
    ''' name box grow by 100, and the date labels and pickers shift 100 to the right.
    ''' </summary>
    Private Sub FrmIAA4_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label1.Left = Label1.Left + Xi
        SName.Width = SName.Width + Xi
        ' The grid height is set outright from the form height rather than by a delta, so it also
        ' follows vertical resizing.
        DG.Height = (Me.Height - ToolStrip1.Height) - GroupBox1.Height - SubTotal.Height - 62
        TQty.Width = SubTotal.Width / 3
        Qty.Width = SubTotal.Width / 3
        Total.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Print (P06) and export (P09) are enabled only when the grid has rows and Users_CheckL(166)
    ''' allows them.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(166)
            P09.Enabled = Users_CheckL(166)
        Else
            P06.Enabled = False
            P09.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Reloads the grid and the totals from the current filter fields. The grid is unbound and DT
    ''' is emptied before the query, so rows from the previous filter never mix with new ones.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT Stock_F.Number, Stock_F.PayTime, Stock_F.Date, Stock_M.Name, Stock_M.Qty, Stock_M.UPrice, Stock_M.Total, Stock_M.Note, Stock_F.Customer FROM Stock_F INNER JOIN Stock_M ON Stock_F.Number = Stock_M.Number" & SWhere & " Order By Stock_F.Date, Stock_F.Number", GSQLConnection)
            ' The reader is closed after DT.Load because the same command object is reused below
            ' for the totals query.
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT Stock_F.Number, Stock_F.PayTime, Stock_F.Date, Stock_M.Name, Stock_M.Qty, Stock_M.UPrice, Stock_M.Total, Stock_M.Note, Stock_F.Customer FROM Stock_F INNER JOIN Stock_M ON Stock_F.Number = Stock_M.Number" & SWhere & " Order By Stock_F.Date, Stock_F.Number", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Stock_F.Number, Stock_F.PayTime, Stock_F.Date, Stock_M.Name, Stock_M.Qty, Stock_M.UPrice, Stock_M.Total, Stock_M.Note, Stock_F.Customer FROM Stock_F INNER JOIN Stock_M ON Stock_F.Number = Stock_M.Number" & SWhere & " Order By Stock_F.Date, Stock_F.Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' Captions and widths are set by column position, so they depend on the order of the
        ' SELECT list above. Column 0 (Number) is hidden but is still read to open an invoice.
        DG.Columns(1).HeaderText = "رقم الفاتورة"
        DG.Columns(2).HeaderText = "تاريخ الفاتورة"
        DG.Columns(3).HeaderText = "إسم المادة"
        DG.Columns(4).HeaderText = "الكمية"
        DG.Columns(5).HeaderText = "السعر الإفرادي"
        DG.Columns(6).HeaderText = "السعر الإجمالي"
        DG.Columns(7).HeaderText = "إسم المستخدم"
        DG.Columns(8).HeaderText = "إسم الزبون"

        DG.Columns(0).Visible = False
        DG.Columns(1).Width = 70
        DG.Columns(2).Width = 90
        DG.Columns(7).Width = 200
        DG.Columns(4).Width = 60
        DG.Columns(5).Width = 70
        DG.Columns(6).Width = 80
        DG.Columns(8).Width = 150

        DG.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' The labels are reset to zero first, so an empty result shows zeros and the sum query is
        ' skipped.
        TQty.Text = "عدد الأقلام : 0"
        Qty.Text = "الكمية : 0"
        Total.Text = "القيمة : 0"
        If DG.RowCount > 0 Then
            TQty.Text = "عدد الأقلام : " & DG.Rows.Count
            ' Uses the same SWhere as the list, so the sums match the rows shown. Both sums are
            ' rounded to Users_Digits decimals.
            Dim GSQL As String = "Select Sum(Stock_M.Qty) AS SQty, Sum(Stock_M.Total) AS STotal From Stock_F INNER JOIN Stock_M ON Stock_F.Number = Stock_M.Number" & SWhere
            If DatabaseType = 0 Then
                GSQLCmd.CommandText = GSQL
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                Qty.Text = "الكمية : " & Math.Round(GDR("SQty"), Users_Digits)
                Total.Text = "القيمة : " & Math.Round(GDR("STotal"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd.CommandText = GSQL
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                Qty.Text = "الكمية : " & Math.Round(AccessDR("SQty"), Users_Digits)
                Total.Text = "القيمة : " & Math.Round(AccessDR("STotal"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = GSQL
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Qty.Text = "الكمية : " & Math.Round(MyDR("SQty"), Users_Digits)
                Total.Text = "القيمة : " & Math.Round(MyDR("STotal"), Users_Digits)
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs on every cell format, reapplying violet and white alternating row colours.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object,
    ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub FrmIAA4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Is_SP is held False until the dates and size are set, then turned True before the first
    ''' load.
    ''' </summary>
    Private Sub FrmIAA4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub
    Private Sub FrmIAA4_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before printing. The footer copies the three total labels, so
        ' it reflects the last Flex_Ref.
        Header = "جدول المواد الملغية - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = TQty.Text & "    " & Qty.Text & "    " & Total.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range through Get_Dates before reloading, unlike Enter in the filter
        ' fields, which keeps the typed dates.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Enter in the name box or in either date picker reloads with the current values.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, FDate.KeyDown, TDate.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Opens the invoice for the current row, chosen by its CodeInv (8, 9 or 10), only when
    ''' ELVIZA22 is True. Shared state (New_Edit(18), Is_Save(18), tNoInv and T_NumRec) is set first
    ''' for the invoice form to use.
    ''' </summary>
    Private Sub DG_MouseDoubleClick_Click(sender As Object, e As EventArgs) Handles DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Or ELVIZA22 = False Then Exit Sub
        DG.Focus()
        New_Edit(18) = ELVIZA22
        Is_Save(18) = False
        tNoInv = "نقاط البيع"
        ' T_NumRec comes from hidden column 0. Val turns an empty cell into 0.
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
        If DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 8 Then
            Dim FrmQUABELIX1 As New FrmQUABELIX1
            If MdlConnection.Users_Check(10) = True Then
                ' With Show the call returns at once, so the Is_Save(18) check below runs
                ' immediately. With ShowDialog it runs only after the invoice form closes.
                FrmQUABELIX1.Show(Me)
            Else
                FrmQUABELIX1.ShowDialog(Me)
            End If
        ElseIf DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 9 Then
            Dim FrmQUABELIX2 As New FrmQUABELIX2
            If MdlConnection.Users_Check(10) = True Then
                FrmQUABELIX2.Show(Me)
            Else
                FrmQUABELIX2.ShowDialog(Me)
            End If
        ElseIf DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 10 Then
            Dim FrmQUABELIX3 As New FrmQUABELIX3
            If MdlConnection.Users_Check(10) = True Then
                FrmQUABELIX3.Show(Me)
            Else
                FrmQUABELIX3.ShowDialog(Me)
            End If
        End If
        ' DS is cleared so the next Read_To_DataSet call starts from an empty Stock_F table,
        ' keeping Rows(0) the freshly read invoice.
        DS.Clear()
        ' Reloads the list only if the invoice form set Is_Save(18) to True.
        If Is_Save(18) = True Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Handles Enter on the grid the same way as a double-click, for keyboard users.
    ''' </summary>
    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 And ELVIZA22 = True Then
            Is_Save(18) = False
            tNoInv = "نقاط البيع"
            ' Suppressing the key stops the grid moving down a row on Enter, so CurrentRow is
            ' still the row the user was on when T_NumRec is read.
            e.SuppressKeyPress = True
            New_Edit(18) = ELVIZA22
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
            If DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 8 Then
                Dim FrmQUABELIX1 As New FrmQUABELIX1
                If MdlConnection.Users_Check(10) = True Then
                    FrmQUABELIX1.Show(Me)
                Else
                    FrmQUABELIX1.ShowDialog(Me)
                End If
            ElseIf DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 9 Then
                Dim FrmQUABELIX2 As New FrmQUABELIX2
                If MdlConnection.Users_Check(10) = True Then
                    FrmQUABELIX2.Show(Me)
                Else
                    FrmQUABELIX2.ShowDialog(Me)
                End If
            ElseIf DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 10 Then
                Dim FrmQUABELIX3 As New FrmQUABELIX3
                If MdlConnection.Users_Check(10) = True Then
                    FrmQUABELIX3.Show(Me)
                Else
                    FrmQUABELIX3.ShowDialog(Me)
                End If
            End If
            DS.Clear()
            If Is_Save(18) = True Then
                Flex_Ref()
            End If
        End If
    End Sub

End Class
