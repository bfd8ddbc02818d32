Imports System.Data
Imports System.Data.OleDb
Imports MySql.Data
Imports System.IO.File
Imports System.Data.SqlClient
Imports Analog
Imports System.Management
Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    Private Sub GroupBox3_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim Ak As New FrmKey
        Ak.Text1.MaxLength = 25
        If Ak.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' An empty entry leaves the current customer, discount and totals unchanged.
            If Ak.Text1.Text = "" Then Exit Sub
            ' Doubling each single quote keeps it inside the SQL string literal.
            Dim KeyText As String = Replace(Ak.Text1.Text, "'", "''")
            ' The key matches either the customer code or the identity, and only the first row
            ' returned is used.
            Call Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & KeyText & "' Or [Identity] = '" & KeyText & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                Pay = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                ' Val gives 0 for a blank or non-numeric KindR, so such a customer gets no
                ' discount.
                Discount = Val(DS.Tables("ACC_B").Rows(0).Item("KindR").ToString)
                GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Else
                Pay = 0
                Discount = 0
                SolH.Text = 0
                GroupBox3.Text = " VIP "
            End If
            ' Emptying the table means the next lookup starts from no rows.
            DS.Tables("ACC_B").Clear()
            Call SumNumbers()
        End If
    End Sub

    Private Sub GroupBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim t As New FrmZNE1
        t.ShowDialog(Me)
        ' The rebuild runs whatever the editor dialog returns. Old buttons are disposed before the
        ' list is cleared.
        For I = 0 To GroupList.Count - 1
            GroupList.Item(I).Dispose()
        Next
        GroupList.Clear()
        Call Read_Main_Groups()
    End Sub
End Class
