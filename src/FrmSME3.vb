''' <summary>
''' Shows one button per ACC_X row, ordered by Number and labelled with UserName plus any Note. For
''' each row it also looks up a Draft Stock_F record with CodeInv 8 whose NCustomer and Customer
''' match that row. The button colour marks the result: white for no draft, green-yellow for a draft
''' with CPay 0, and pink otherwise. The lookup reuses the command object that the ACC_X query
''' created for the same DatabaseType, so it depends on that query running first. On a click,
''' ButtonHandler puts the row's Number in FoFo. When xMain is True it also sets T_NumRec and
''' New_Edit(18) and closes with OK. When xMain is False it closes only for rows that have no draft.
''' </summary>
Public Class FrmSME3
    ''' <summary>
    ''' Chooses the click behaviour in ButtonHandler: True returns draft details, False only allows
    ''' rows without a draft.
    ''' </summary>
    Public xMain As Boolean
    Private DT As New DataTable
    Private ItemsList As New List(Of Button)
    Private Sub Ref()
        On Error Resume Next
        Dim ItemGap, ButtonHeight As Integer
        Dim hasorder As Integer
        Dim CountNew, NewBC As Integer
        Dim c2, cr, ColumnCount, RowCount As Integer
        For c2 = 0 To ItemsList.Count - 1
            ItemsList.Item(c2).Dispose()
        Next
        ItemsList.Clear()
        DT.Clear()
        ' Set before the fit test below, so that test counts the 2-pixel top offset.
        ButtonHeight = 2
        cr = 0
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM [ACC_X] Order By [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT * FROM [ACC_X] Order By [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM ACC_X Order By Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            MyDR.Close()
        End If
        ' Tiles are 70 pixels wide at minimum; for example, a panel 400 wide gives 373 \ 70 = 5
        ' columns, and ItemGap becomes 373 / 5 = 74.6, stored as 75.
        ColumnCount = (Panel1.Width - 27) \ 70
        ItemGap = (Panel1.Width - 27) / ColumnCount
        If DT.Rows.Count Mod ColumnCount = 0 Then
            RowCount = DT.Rows.Count \ ColumnCount
        Else
            RowCount = (DT.Rows.Count \ ColumnCount) + 1
        End If
        ' If all rows fit within the panel height, the narrower 14-pixel margin is used and the
        ' column count is recalculated.
        If (RowCount * 70) + ButtonHeight < Panel1.Height Then
            ColumnCount = (Panel1.Width - 14) \ 70
            ItemGap = (Panel1.Width - 14) / ColumnCount
        End If
        For CountNew = 0 To DT.Rows.Count - 1
            Dim myButton As New Button
            myButton.Width = ItemGap
            myButton.Height = 70
            myButton.Name = "btn_Item"
            myButton.Location = New Point(7 + cr * ItemGap, ButtonHeight)
            myButton.Text = DT.Rows(CountNew)("UserName").ToString
            If DT.Rows(CountNew)("Note").ToString <> "" Then
                myButton.Text = myButton.Text & "/" & DT.Rows(CountNew)("Note").ToString
            End If
            ' Changes CommandText on the command built for the ACC_X query, so that query's reader
            ' must already be closed.
            If DatabaseType = 0 Then
                GSQLCmd.CommandText = "SELECT * FROM Stock_F WHERE NCustomer = @NCustomer And Customer = @Customer And SSendE = 'Draft' And CodeInv = 8"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@NCustomer", DT.Rows(CountNew)("Number"))
                GSQLCmd.Parameters.AddWithValue("@Customer", DT.Rows(CountNew)("UserName").ToString)
                GDR = GSQLCmd.ExecuteReader
                ' Read moves to the first matching row, so only the first draft found is used.
                GDR.Read()
                If GDR.HasRows Then
                    ' CPay picks the colour and the draft Number goes to Tag for ButtonHandler.
                    hasorder = GDR("CPay")
                    myButton.Tag = GDR("Number")
                Else
                    ' A Tag of 0 means no draft exists for this row.
                    hasorder = 0
                    myButton.Tag = 0
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = 1 Then
                ' OleDb binds ? placeholders by position, so the two values must be added in this
                ' order.
                AccessCmd.CommandText = "SELECT * FROM Stock_F WHERE NCustomer = ? And Customer = ? And SSendE = 'Draft' And CodeInv = 8"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@NCustomer", DT.Rows(CountNew)("Number"))
                AccessCmd.Parameters.AddWithValue("@Customer", DT.Rows(CountNew)("UserName").ToString)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    hasorder = AccessDR("CPay")
                    myButton.Tag = AccessDR("Number")
                Else
                    hasorder = 0
                    myButton.Tag = 0
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_F WHERE NCustomer = @NCustomer And Customer = @Customer And SSendE = 'Draft' And CodeInv = 8"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@NCustomer", DT.Rows(CountNew)("Number"))
                MySQLCmd.Parameters.AddWithValue("@Customer", DT.Rows(CountNew)("UserName").ToString)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    hasorder = MyDR("CPay")
                    myButton.Tag = MyDR("Number")
                Else
                    hasorder = 0
                    myButton.Tag = 0
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' TabIndex holds the ACC_X Number, which ButtonHandler copies to FoFo.
            myButton.TabIndex = CInt(DT.Rows(CountNew)("Number").ToString)
            Panel1.Controls.Add(myButton)
            ItemsList.Add(myButton)
            AddHandler myButton.Click, AddressOf ButtonHandler
            ItemsList(CountNew).ForeColor = Color.Black
            If myButton.Tag = 0 Then
                ItemsList(CountNew).BackColor = Color.White
            Else
                If hasorder = 0 Then
                    ItemsList(CountNew).BackColor = Color.GreenYellow
                Else
                    ItemsList(CountNew).BackColor = Color.Pink
                End If
            End If
            ItemsList(CountNew).Cursor = Cursors.Hand
            ItemsList(CountNew).TextAlign = ContentAlignment.BottomCenter
            ItemsList(CountNew).BackgroundImageLayout = ImageLayout.Zoom
            ' Each tile shows the form's own background image, zoomed, with the label at the
            ' bottom.
            ItemsList(CountNew).BackgroundImage = Me.BackgroundImage
            ItemsList(CountNew).Font = New Drawing.Font("Tahoma", 10, FontStyle.Bold)
            NewBC = CountNew + 1
            ' After every ColumnCount buttons the column resets and Y moves down one 70-pixel
            ' tile.
            If NewBC Mod ColumnCount = 0 Then
                cr = 0
                ButtonHeight = ButtonHeight + 70
            Else
                cr = cr + 1
            End If
        Next
        DT.Clear()
    End Sub

    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        FoFo = sender.TabIndex
        If xMain Then
            T_NumRec = sender.Tag
            ' A row with no draft always sets New_Edit(18) to True; a row with a draft takes the
            ' value of Users_CheckL(102).
            If T_NumRec = 0 Then
                New_Edit(18) = True
            Else
                New_Edit(18) = Users_CheckL(102)
            End If
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            ' Rows that have a draft are ignored here and the form stays open.
            If sender.Tag = 0 Then
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub FrmSME3_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub
    Private Sub FrmSME3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DialogResult = Windows.Forms.DialogResult.None
        ' Builds the grid once; unlike FrmSME2, there is no filter that triggers a rebuild later.
        Ref()
    End Sub
End Class
