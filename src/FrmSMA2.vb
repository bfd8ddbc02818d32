''' <summary>
''' Shows the Stock_F records of one CodeInv within a date range as a grid of clickable buttons, and
''' returns the picked record through T_NumRec. Load sets both date pickers to today and then runs
''' Ref. Changing either picker reruns Ref, which deletes the old buttons, queries the current
''' database type and lays out one button per row. CodeInv must be set before the form loads,
''' because Load's first Ref already filters on it. Clicking a button closes the form with OK, and
''' Escape closes it with Cancel.
''' </summary>
Public Class FrmSMA2
    Dim Dano As Boolean
    Dim DT As New DataTable
    Public CodeInv As Byte

    Dim ItemsList As New List(Of Button)
    Dim ItemFont As New Font("Tahoma", 10, FontStyle.Bold)


    Private Sub Ref()
        ' With On Error Resume Next, a failing query step is skipped, and the error only shows up
        ' at the Err check after loading.
        On Error Resume Next
        Dim X, X1, Btn_H, Btn_W, FTopLoc, FLeftLoc, RowCount, FLeftcount, Columncounter, ColumnLocflage, RowLocflage As Integer
        Dim Btn As Button

        If Dano = False Then Exit Sub


        '*******Delete***********
        For I As Integer = 0 To ItemsList.Count - 1
            ItemsList(I).Dispose()
        Next
        ItemsList.Clear()
        DT.Clear()
        ' The branches use SQL Server, Access (OleDb) or MySQL, and all three select the same
        ' rows: dates from FDate to TDate inclusive, this CodeInv, no Draft, ordered by Date and
        ' then NumB. Access wraps the dates in #, the others in quotes.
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
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Exit Sub
        End If

        ' Columns are at least 115 px wide; for a 600 px panel, X1 = 573 \ 115 = 4 and Btn_W = 573
        ' / 4, which rounds to 143.
        X1 = (Panel1.Width - 27) \ 115
        Btn_W = (Panel1.Width - 27) / X1
        If DT.Rows.Count Mod X1 = 0 Then
            RowCount = DT.Rows.Count \ X1
        Else
            RowCount = (DT.Rows.Count \ X1) + 1
        End If
        FTopLoc = 2
        ' If every row fits within the panel height, the margin shrinks from 27 to 14, so a 600 px
        ' panel gives X1 = 586 \ 115 = 5 and Btn_W = 117.
        If RowCount * 115 + FTopLoc < Panel1.Height Then
            X1 = (Panel1.Width - 14) \ 115
            Btn_W = (Panel1.Width - 14) / X1
        End If
        FTopLoc = 2
        FLeftLoc = 0

        For X = 0 To DT.Rows.Count - 1
            Btn = New Button
            Btn.Width = Btn_W
            Btn.Height = 115
            Btn.Name = "btn_Item"
            Btn.Location = New Point(7 + FLeftLoc * Btn_W, FTopLoc)

            ' The caption lines come from PayTime, Date, SolNet with RMoney, a payment label for
            ' Cash or Credit, TPay and the customer.
            Btn.Text = "No." & _
            DT.Rows(X)("PayTime").ToString & vbCr & _
            CDate(DT.Rows(X)("Date").ToString) & vbCr & _
            DT.Rows(X)("SolNet").ToString & " " & DT.Rows(X)("RMoney").ToString
            If DT.Rows(X)("PayE").ToString = "Cash" Then
                Btn.Text &= vbCr & "نقدي"
            ElseIf DT.Rows(X)("PayE").ToString = "Credit" Then
                Btn.Text &= vbCr & "بطاقة إئتمان"
            End If
            Btn.Text &= vbCr & DT.Rows(X)("TPay").ToString
            ' For CodeInv 8 the customer line always appears, with a prefix; otherwise it appears
            ' only when Customer is not empty.
            If CodeInv = 8 Then
                Btn.Text &= vbCr & "ط : " & DT.Rows(X)("Customer").ToString
            Else
                If DT.Rows(X)("Customer").ToString <> "" Then
                    Btn.Text &= vbCr & DT.Rows(X)("Customer").ToString
                End If
            End If

            ' TabIndex carries the row's Number, so ButtonHandler can return it even though the
            ' table is cleared after the loop.
            Btn.TabIndex = CInt(DT.Rows(X)("Number").ToString)
            Panel1.Controls.Add(Btn)
            ItemsList.Add(Btn)
            AddHandler Btn.Click, AddressOf ButtonHandler

            ItemsList(X).ForeColor = Color.Black
            ItemsList(X).BackColor = Color.White
            ItemsList(X).Cursor = Cursors.Hand
            ItemsList(X).TextAlign = ContentAlignment.MiddleCenter

            ItemsList(X).Font = ItemFont


            ' After every X1 buttons, the next one starts a new row 115 px lower.
            If (X + 1) Mod X1 = 0 Then
                FLeftLoc = 0
                FTopLoc = FTopLoc + 115
            Else
                FLeftLoc = FLeftLoc + 1
            End If

        Next
        DT.Clear()
    End Sub
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' sender is late bound, and the chosen record's Number goes to T_NumRec.
        T_NumRec = sender.TabIndex
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub FrmSMA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub FrmSMA2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        DialogResult = Windows.Forms.DialogResult.None
        ' Dano stays False while the pickers are assigned, because each assignment raises
        ' ValueChanged; Ref therefore runs only after both dates are set.
        Dano = False

        FDate.Value = Now.Date
        TDate.Value = Now.Date
        Dano = True
        Ref()


    End Sub

    Private Sub FDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FDate.ValueChanged, TDate.ValueChanged
        Ref()
    End Sub
End Class
