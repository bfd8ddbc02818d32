''' <summary>
''' Shows every ACC_X row as a button, marks which rows have an open Draft record in Stock_F with
''' CodeInv 8, and lets the user pick one. Load runs Ref once. For each ACC_X row, Ref runs a second
''' lookup on the same command object; it sets the button's Tag to the draft's Number (0 if there is
''' none) and its colour from the draft's CPay. ButtonHandler then uses TabIndex and Tag to fill
''' FoFo, and in xMain mode also T_NumRec and New_Edit(18), before closing with OK. Escape closes
''' with Cancel.
''' </summary>
Public Class FrmSMA3
    ''' <summary>
    ''' Chooses the click behaviour: when True, any button closes the form; when False, only buttons
    ''' without a draft do.
    ''' </summary>
    Public xMain As Boolean
    Dim DT As New DataTable
    Dim ItemsList As New List(Of Button)


    Private Sub Ref()
        ' There is no Err check here, so with On Error Resume Next a failing statement is skipped
        ' and the loop carries on.
        On Error Resume Next
        Dim X, X1, Btn_H, Btn_W, FTopLoc, FLeftLoc, RowCount, FLeftcount, Columncounter, ColumnLocflage, RowLocflage As Integer
        Dim Btn As Button
        Dim CPay As Integer


        '*******Delete***********
        For I As Integer = 0 To ItemsList.Count - 1
            ItemsList(I).Dispose()
        Next
        ItemsList.Clear()
        DT.Clear()
        FTopLoc = 2
        FLeftLoc = 0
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

        ' Same grid rule as the sales list but with 70 px tiles: a 500 px panel gives X1 = 473 \
        ' 70 = 6 and Btn_W = 79, or X1 = 486 \ 70 = 6 and Btn_W = 81 when all rows fit.
        X1 = (Panel1.Width - 27) \ 70
        Btn_W = (Panel1.Width - 27) / X1
        If DT.Rows.Count Mod X1 = 0 Then
            RowCount = DT.Rows.Count \ X1
        Else
            RowCount = (DT.Rows.Count \ X1) + 1
        End If
        If RowCount * 70 + FTopLoc < Panel1.Height Then
            X1 = (Panel1.Width - 14) \ 70
            Btn_W = (Panel1.Width - 14) / X1
        End If


        For X = 0 To DT.Rows.Count - 1
            Btn = New Button
            Btn.Width = Btn_W
            Btn.Height = 70
            Btn.Name = "btn_Item"
            Btn.Location = New Point(7 + FLeftLoc * Btn_W, FTopLoc)
            Btn.Text = DT.Rows(X)("UserName").ToString
            If DT.Rows(X)("Note").ToString <> "" Then
                Btn.Text &= "/" & DT.Rows(X)("Note").ToString
            End If
            ' Reuses the command created for the ACC_X query by replacing its CommandText, so it
            ' depends on that query having run earlier in this call. The account Number is placed
            ' in the text, while UserName is passed as @Customer.
            If DatabaseType = 0 Then
                GSQLCmd.CommandText = "SELECT * FROM Stock_F WHERE NCustomer = " & DT.Rows(X)("Number").ToString & " And Customer = @Customer And SSendE = 'Draft' And CodeInv = 8"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Customer", DT.Rows(X)("UserName").ToString)
                GDR = GSQLCmd.ExecuteReader
                ' Only the first matching draft is read; HasRows decides whether its CPay and
                ' Number are used or both fall back to zero.
                GDR.Read()
                If GDR.HasRows Then
                    CPay = CInt(GDR("CPay"))
                    Btn.Tag = GDR("Number")
                Else
                    CPay = 0
                    Btn.Tag = 0
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()

            ElseIf DatabaseType = 1 Then
                AccessCmd.CommandText = "SELECT * FROM Stock_F WHERE NCustomer = " & DT.Rows(X)("Number").ToString & " And Customer = @Customer And SSendE = 'Draft' And CodeInv = 8"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Customer", DT.Rows(X)("UserName").ToString)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    CPay = CInt(AccessDR("CPay"))
                    Btn.Tag = AccessDR("Number")
                Else
                    CPay = 0
                    Btn.Tag = 0
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = 2 Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_F WHERE NCustomer = " & DT.Rows(X)("Number").ToString & " And Customer = @Customer And SSendE = 'Draft' And CodeInv = 8"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Customer", DT.Rows(X)("UserName").ToString)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    CPay = CInt(MyDR("CPay"))
                    Btn.Tag = MyDR("Number")
                Else
                    CPay = 0
                    Btn.Tag = 0
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' TabIndex holds the ACC_X Number, and Tag holds the draft's Stock_F Number.
            Btn.TabIndex = CInt(DT.Rows(X)("Number").ToString)
            Panel1.Controls.Add(Btn)
            ItemsList.Add(Btn)
            AddHandler Btn.Click, AddressOf ButtonHandler

            ItemsList(X).ForeColor = Color.Black
            ' White means no draft, GreenYellow means a draft whose CPay is 0, and Pink means a
            ' draft with any other CPay.
            If Btn.Tag = 0 Then
                ItemsList(X).BackColor = Color.White
            Else
                If CPay = 0 Then
                    ItemsList(X).BackColor = Color.GreenYellow
                Else
                    ItemsList(X).BackColor = Color.Pink
                End If
            End If

            ItemsList(X).Cursor = Cursors.Hand
            ItemsList(X).TextAlign = ContentAlignment.BottomCenter
            ItemsList(X).BackgroundImageLayout = ImageLayout.Zoom
            ' Each button shows the form's own background image, zoomed, behind its bottom-aligned
            ' text.
            ItemsList(X).BackgroundImage = Me.BackgroundImage

            ItemsList(X).Font = New Font("Tahoma", 10, FontStyle.Bold)


            If (X + 1) Mod X1 = 0 Then
                FLeftLoc = 0
                FTopLoc = FTopLoc + 70
            Else
                FLeftLoc = FLeftLoc + 1
            End If

        Next
        DT.Clear()

    End Sub
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)

        ' FoFo always gets the clicked ACC_X Number, even when the form stays open.
        FoFo = sender.TabIndex
        If xMain Then
            T_NumRec = sender.Tag
            ' A Tag of 0 means no draft exists, so New_Edit(18) is set to True; otherwise it takes
            ' the value of Users_CheckL(102).
            If T_NumRec = 0 Then
                New_Edit(18) = True
            Else
                New_Edit(18) = Users_CheckL(102)
            End If
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        ElseIf sender.Tag = 0 Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub FrmSMA3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub FrmSMA3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DialogResult = Windows.Forms.DialogResult.None
        Ref()

    End Sub

End Class
