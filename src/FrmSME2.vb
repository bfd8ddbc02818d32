''' <summary>
''' Shows a grid of buttons, one per non-Draft Stock_F record whose CodeInv matches the form's
''' CodeInv and whose Date lies between FDate and TDate, ordered by date and NumB. Ref rebuilds the
''' grid: it queries whichever database DatabaseType selects, lays the buttons out in rows, and
''' stores each record's Number in its button's TabIndex. ButtonHandler copies that number to
''' T_NumRec and closes the form with OK, and Escape closes it with Cancel. Dano stays False while
''' Load sets both dates, so those ValueChanged events skip Ref until Load calls it once.
''' </summary>
Public Class FrmSME2
    ''' <summary>
    ''' While False, Ref returns at once, so the date pickers can be set without each change
    ''' rebuilding the grid.
    ''' </summary>
    Private Dano As Boolean
    Private DT As New DataTable
    ''' <summary>
    ''' Value matched against Stock_F.CodeInv; when it is 8 the customer line is always shown with a
    ''' "T : " prefix.
    ''' </summary>
    Public CodeInv As Byte
    ''' <summary>
    ''' Buttons from the last rebuild, kept so Ref can dispose of them before it adds new ones.
    ''' </summary>
    Private ItemsList As New List(Of Button)
    Private ItemFont As New Drawing.Font("Tahoma", 10, FontStyle.Bold)

    Private Sub Ref()
        On Error Resume Next
        Dim ItemGap, ButtonHeight As Integer
        Dim CountNew, NewBC As Integer
        Dim c2, cr, ColumnCount, RowCount As Integer
        If Dano = False Then Exit Sub
        ' Disposing a button also removes it from Panel1, so old buttons leave the panel before
        ' the new set is added.
        For c2 = 0 To ItemsList.Count - 1
            ItemsList.Item(c2).Dispose()
        Next
        ItemsList.Clear()
        DT.Clear()
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "' And [CodeInv] = " & CodeInv & " And [SSendE] <> 'Draft' Order By [Date], [NumB]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "# And [CodeInv] = " & CodeInv & " And [SSendE] <> 'Draft' Order By [Date], [NumB]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM Stock_F Where Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "' And CodeInv = " & CodeInv & " And SSendE <> 'Draft' Order By Date, NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            MyDR.Close()
        End If
        ' Because of On Error Resume Next, a failed query only sets Err, so the message is shown
        ' here and layout is skipped.
        If Err.Number <> 0 Then MsgBox(Err.Description) : Exit Sub
        ' Tiles are 115 pixels wide at minimum; for example, a panel 600 wide gives 573 \ 115 = 4
        ' columns, and ItemGap becomes 573 / 4 = 143.25, stored as 143.
        ColumnCount = (Panel1.Width - 27) \ 115
        ItemGap = (Panel1.Width - 27) / ColumnCount
        ' Rounds the row count up: 9 records in 4 columns need 3 rows.
        If DT.Rows.Count Mod ColumnCount = 0 Then
            RowCount = DT.Rows.Count \ ColumnCount
        Else
            RowCount = (DT.Rows.Count \ ColumnCount) + 1
        End If
        ' Y position of the current row, starting 2 pixels below the panel top.
        ButtonHeight = 2
        ' When every row fits within the panel height, the 14-pixel margin replaces the 27-pixel
        ' one, so 600 wide gives 586 \ 115 = 5 columns of width 117.
        If (RowCount * 115) + ButtonHeight < Panel1.Height Then
            ColumnCount = (Panel1.Width - 14) \ 115
            ItemGap = (Panel1.Width - 14) / ColumnCount
        End If
        ButtonHeight = 2
        cr = 0
        For CountNew = 0 To DT.Rows.Count - 1
            Dim myButton As New Button
            myButton.Width = ItemGap
            myButton.Height = 115
            myButton.Name = "btn_Item"
            myButton.Location = New Point(7 + cr * ItemGap, ButtonHeight)
            myButton.Text = "No." & DT.Rows(CountNew)("PayTime").ToString & vbCr & CDate(DT.Rows(CountNew)("Date").ToString) & vbCr & DT.Rows(CountNew)("SolNet").ToString & " " & DT.Rows(CountNew)("RMoney").ToString
            If DT.Rows(CountNew)("PayE").ToString = "Cash" Then
                myButton.Text = myButton.Text & vbCr & "CASH"
            ElseIf DT.Rows(CountNew)("PayE").ToString = "Credit" Then
                myButton.Text = myButton.Text & vbCr & "CREDIT CARD"
            End If
            myButton.Text = myButton.Text & vbCr & DT.Rows(CountNew)("TPayE").ToString
            If CodeInv = 8 Then
                myButton.Text = myButton.Text & vbCr & "T : " & DT.Rows(CountNew)("Customer").ToString
            ElseIf DT.Rows(CountNew)("Customer").ToString <> "" Then
                myButton.Text = myButton.Text & vbCr & DT.Rows(CountNew)("Customer").ToString
            End If
            ' TabIndex holds the record Number so ButtonHandler can return it.
            myButton.TabIndex = CInt(DT.Rows(CountNew)("Number").ToString)
            Panel1.Controls.Add(myButton)
            ItemsList.Add(myButton)
            AddHandler myButton.Click, AddressOf ButtonHandler
            ItemsList(CountNew).ForeColor = Color.Black
            ItemsList(CountNew).BackColor = Color.White
            ItemsList(CountNew).Cursor = Cursors.Hand
            ItemsList(CountNew).TextAlign = ContentAlignment.MiddleCenter
            ItemsList(CountNew).Font = ItemFont
            NewBC = CountNew + 1
            ' After every ColumnCount buttons the column resets and Y moves down one 115-pixel
            ' tile.
            If NewBC Mod ColumnCount = 0 Then
                cr = 0
                ButtonHeight = ButtonHeight + 115
            Else
                cr = cr + 1
            End If
        Next
        ' The buttons already hold everything the handler needs, so the table rows are dropped.
        DT.Clear()
    End Sub
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        T_NumRec = sender.TabIndex
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FrmSME2_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub
    Private Sub FrmSME2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DialogResult = Windows.Forms.DialogResult.None
        Me.Dano = False
        FDate.Value = Now.Date
        TDate.Value = Now.Date
        Me.Dano = True
        ' Dano is True again, so this call and later date changes rebuild the grid.
        Me.Ref()
    End Sub
    Private Sub FDate_ValueChanged(sender As Object, e As EventArgs) Handles FDate.ValueChanged, TDate.ValueChanged
        Me.Ref()
    End Sub
End Class
