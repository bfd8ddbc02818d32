''' <summary>
''' Shows draft Stock_F records for one CodeInv as a grid of buttons and lets the user pick one. On
''' load, Get_Dates fills the date range while Dano is False, then Ref queries the active database
''' type and builds one button per row. Changing either date picker reruns Ref. Each button carries
''' the record's Number in its TabIndex; a click copies it to T_NumRec and closes with OK, Escape
''' closes with Cancel.
''' </summary>
Public Class FrmSME1
    Private Dano As Boolean
    Private SS As String = ""
    Private DT As New DataTable
    Public CodeInv As Byte
    Public tFoFo As Integer
    Private ItemsList As List(Of Button) = New List(Of Button)
    Private BtnFont As New Font("Tahoma", 10, FontStyle.Bold)

    Private Sub Ref()
        On Error Resume Next
        ' Dano stays False while Load sets the pickers, so their ValueChanged events do not query
        ' before the range is complete.
        If Not Dano Then Exit Sub
        Dim H As Integer = 2
        ' Old buttons are disposed before the list is cleared, which also removes them from
        ' Panel1, so each refresh starts from an empty grid.
        For I As Integer = 0 To ItemsList.Count - 1
            ItemsList.Item(I).Dispose()
        Next
        ItemsList.Clear()
        DT.Clear()
        Err.Clear()
        ' A nonzero tFoFo adds a customer filter. SS is never reset, so the filter persists for
        ' later refreshes.
        If tFoFo Then SS = " And NCustomer = " & tFoFo
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "' And [CodeInv] = " & CodeInv & " And [SSendE] = 'Draft'" & SS & " Order By [Date], [NumB]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "# And [CodeInv] = " & CodeInv & " And [SSendE] = 'Draft'" & SS & " Order By [Date], [NumB]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM Stock_F Where Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "' And CodeInv = " & CodeInv & " And SSendE = 'Draft'" & SS & " Order By Date, NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            MyDR.Close()
        End If
        If Err.Number <> 0 Then MsgBox(Err.Description) : Exit Sub
        Dim TList As Integer
        Dim Js As Integer
        Dim Element As Integer

        ' Columns are sized to about 115 pixels. Example: width 600 gives 573\115 = 4 columns of
        ' CInt(573/4) = 143 pixels.
        TList = (Panel1.Width - 27) \ 115
        Js = CInt((Panel1.Width - 27) / TList)

        ' Rows are rounded up. With 4 columns, 9 records give 9\4 + 1 = 3 rows.
        If DT.Rows.Count Mod TList = 0 Then
            Element = DT.Rows.Count \ TList
        Else
            Element = DT.Rows.Count \ TList + 1
        End If

        ' If all rows fit in the panel height, the 27 pixel margin shrinks to 14. Example: 3*115+2
        ' = 347 < 400 gives 586\115 = 5 columns of 117 pixels.
        If (Element * 115 + H) < Panel1.Height Then
            TList = (Panel1.Width - 14) \ 115
            Js = CInt((Panel1.Width - 14) / TList)
        End If


        H = 2
        Dim R = 0
        For W = 0 To DT.Rows.Count - 1
            Dim btn_Item As New Button()
            btn_Item.Width = Js
            btn_Item.Height = 115
            btn_Item.Name = "btn_Item"
            btn_Item.Location = New System.Drawing.Point(7 + R * Js, H)
            btn_Item.Text = "No." & DT.Rows(W).Item("PayTime").ToString() & vbCr & CDate(DT.Rows(W).Item("Date").ToString()) & vbCr & DT.Rows(W).Item("SolNet").ToString() & " " & DT.Rows(W).Item("RMoney").ToString() & vbCr & DT.Rows(W).Item("TPayE").ToString()
            If CodeInv = 8 Then
                btn_Item.Text = btn_Item.Text & vbCr & "T : " & DT.Rows(W).Item("Customer").ToString()
            Else
                If DT.Rows(W).Item("Customer").ToString() <> "" Then
                    btn_Item.Text = btn_Item.Text & vbCr & DT.Rows(W).Item("Customer").ToString()
                End If
            End If
            ' The record Number is stored in TabIndex so ButtonHandler can recover it from the
            ' sender alone.
            btn_Item.TabIndex = DT.Rows(W).Item("Number").ToString()
            Panel1.Controls.Add(btn_Item)
            ItemsList.Add(btn_Item)
            AddHandler btn_Item.Click, AddressOf ButtonHandler
            ItemsList(W).ForeColor = Color.Black
            ItemsList(W).BackColor = Color.White
            ItemsList(W).Cursor = Cursors.Hand
            ItemsList(W).TextAlign = ContentAlignment.MiddleCenter
            ItemsList(W).Font = BtnFont
            ' After every TList buttons the column resets and the top moves down one button
            ' height. With 5 columns, W = 4 starts the second row.
            If (W + 1) Mod TList = 0 Then
                R = 0
                H = H + 115
            Else
                R = R + 1
            End If
        Next
        ' Button texts already hold the values, so the table is emptied once the grid is built.
        DT.Clear()
        If Err.Number <> 0 Then MsgBox(Err.Description)
    End Sub

    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' T_NumRec holds the chosen record for the caller, which can read it once the dialog
        ' returns OK.
        T_NumRec = sender.TabIndex
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FrmSME1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub FrmSME1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DialogResult = Windows.Forms.DialogResult.None
        Dano = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Dano = True
        Call Ref()
    End Sub

    Private Sub FDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FDate.ValueChanged, TDate.ValueChanged
        Call Ref()
    End Sub
End Class
