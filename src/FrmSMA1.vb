' Shows draft Stock_F records for the current CodeInv, dated within the FDate to TDate range, as a
' grid of buttons in Panel1. Picking one returns its record Number through T_NumRec with an OK
' result, and Escape returns Cancel. Load fills the date pickers while Dano is false, so their
' ValueChanged events skip the query, then sets Dano and builds the grid once. Ref reads from
' whichever backend DatabaseType selects into DT, lays out the buttons, then empties DT.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmSMA1
    Private Dano As Boolean
    Private SS As String = ""
    Private DT As New DataTable
    Public CodeInv As Byte
    Public tFoFo As Integer
    Private ItemsList As New List(Of Button)
    Private BtnFont As New Font("Tahoma", 10, FontStyle.Bold)
    Private Sub Ref()
        On Error Resume Next
        ' Dano is false only during Load's date setup, so the ValueChanged events it fires do no
        ' database work.
        If Dano Then
            Dim tt As Integer = 2
            ' The previous grid's buttons are disposed before the new query, so a failed query
            ' leaves the panel empty.
            For i = 0 To ItemsList.Count - 1
                ItemsList(i).Dispose()
            Next i
            ItemsList.Clear()
            DT.Clear()
            Err.Clear()
            ' A nonzero tFoFo adds a customer filter; when it is zero, SS keeps its earlier value.
            If tFoFo Then SS = " And NCustomer = " & tFoFo
            If DatabaseType = 0 Then
                GSQLCmd = New SqlCommand("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "' And [CodeInv] = " & CodeInv & " And [SSendE] = 'Draft'" & SS & " Order By [Date], [NumB]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = 1 Then
                AccessCmd = New OleDbCommand("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "# And [CodeInv] = " & CodeInv & " And [SSendE] = 'Draft'" & SS & " Order By [Date], [NumB]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = 2 Then
                MySQLCmd = New MySqlCommand("SELECT * FROM Stock_F Where Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "' And CodeInv = " & CodeInv & " And SSendE = 'Draft'" & SS & " Order By Date, NumB", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT.Load(MyDR)
                MyDR.Close()
            End If
            If Err.Number <> 0 Then MsgBox(Err.Description) : Exit Sub
            ' This assumes a vertical scrollbar and reserves 27 pixels. For example, a width of
            ' 600 gives 573 \ 115 = 4 columns, each 143 pixels wide after rounding.
            Dim Col As Integer = (Panel1.Width - 27) \ 115
            Dim Wi As Integer = (Panel1.Width - 27) / Col
            Dim Row As Integer

            ' Row is the ceiling of records divided by Col, so 10 records in 4 columns need 3
            ' rows.
            If DT.Rows.Count Mod Col = 0 Then
                Row = DT.Rows.Count \ Col
            Else
                Row = (DT.Rows.Count \ Col) + 1
            End If
            ' If every row fits without scrolling, only 14 pixels are reserved. A width of 600
            ' then gives 5 columns of 117 pixels.
            If ((Row * 115) + tt) < Panel1.Height Then
                Col = (Panel1.Width - 14) \ 115
                Wi = (Panel1.Width - 14) / Col
            End If
            tt = 2
            Dim M As Integer = 0
            Dim ButA As Button
            For i = 0 To DT.Rows.Count - 1
                ButA = New Button
                ButA.Width = Wi
                ButA.Height = 115
                ButA.Name = "btn_Item"
                ButA.Location = New Point((7 + (M * Wi)), tt)
                ' Chr(13) breaks the caption into separate lines.
                ButA.Text = "No." & DT.Rows(i)("PayTime").ToString & Chr(13) & CDate(DT.Rows(i)("Date").ToString) & Chr(13) & DT.Rows(i)("SolNet").ToString & " " & DT.Rows(i)("RMoney").ToString & Chr(13) & DT.Rows(i)("TPay").ToString
                If CodeInv = 8 Then
                    ButA.Text = ButA.Text & Chr(13) & "ط : " & DT.Rows(i)("Customer").ToString
                ElseIf DT.Rows(i)("Customer").ToString <> "" Then
                    ButA.Text = ButA.Text & Chr(13) & DT.Rows(i)("Customer").ToString
                End If
                ' TabIndex carries the record Number so that ButtonHandler can read it back from
                ' the clicked button.
                ButA.TabIndex = DT.Rows(i)("Number").ToString
                Panel1.Controls.Add(ButA)
                ItemsList.Add(ButA)
                AddHandler ItemsList(i).Click, AddressOf ButtonHandler
                ItemsList(i).ForeColor = Color.Black
                ItemsList(i).BackColor = Color.White
                ItemsList(i).Cursor = Cursors.Hand
                ItemsList(i).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(i).Font = BtnFont

                ' After every Col-th button, placement wraps to the first column, 115 pixels
                ' lower.
                If (i + 1) Mod Col = 0 Then
                    M = 0
                    tt = tt + 115
                Else
                    M = M + 1
                End If
            Next
            DT.Clear()
        End If
    End Sub
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As EventArgs)

        ' The late-bound TabIndex read hands the chosen Number to the caller through T_NumRec.
        T_NumRec = sender.TabIndex
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FrmSMA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub FrmSMA1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DialogResult = DialogResult.None
        Dano = 0
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Dano = 1
        Ref()
    End Sub

    Private Sub FDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FDate.ValueChanged, TDate.ValueChanged
        Ref()
    End Sub

End Class
