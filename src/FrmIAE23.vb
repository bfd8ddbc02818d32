''' <summary>
''' Looks up a row in Stock_F by the chosen date and the number typed in NumInv, through whichever
''' of three database connections DatabaseType selects, and opens one of three forms based on that
''' row's CodeInv value. It first sets the shared values T_NumRec, tNoInv and New_Edit(18) from the
''' match. Users_Check(10) decides whether the form opens modeless or modal.
''' </summary>
Public Class FrmIAE23
    Private Sub FrmIAE23_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Now.Date drops the time of day, so the picker starts at today's date only.
        SDate.Value = Now.Date
    End Sub
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click

        ' A failing query jumps to the handler at the end, which closes the reader and shows the
        ' error; later steps are skipped rather than raised.
        On Error GoTo CmdOkError
        Dim Dt As New DataTable
        ' Each branch builds the same lookup in its provider's syntax. SQL Server uses brackets
        ' and a quoted date, Access uses # date delimiters, and MySQL uses bare names. Val turns
        ' non-numeric text into 0, so "abc" searches for PayTime 0.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("Select * From Stock_F WHERE [Date] = '" & Format(SDate.Value, R_Date) & "' And [PayTime] = " & Val(NumInv.Text), GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            Dt.Load(GDR)
            GDR.Close()

        ElseIf DatabaseType = 1 Then
                AccessCmd = New OleDb.OleDbCommand("Select * From Stock_F WHERE [Date] = #" & Format(SDate.Value, R_Date) & "# And [PayTime] = " & Val(NumInv.Text), AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                Dt.Load(AccessDR)
                AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select * From Stock_F WHERE Date = '" & Format(SDate.Value, R_Date) & "' And PayTime = " & Val(NumInv.Text), MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            Dt.Load(MyDR)
            MyDR.Close()
        End If
        ' From here on, errors are ignored instead of jumping to the handler.
        On Error Resume Next
        If Dt.Rows.Count > 0 Then
            T_NumRec = Dt.Rows(0)("Number").ToString
            tNoInv = "POS Cash"
            New_Edit(18) = False
            ' The string is converted to Double for the comparison, so "8" and "8.0" both match.
            ' Any code other than 8, 9 or 10 opens nothing and shows no message.
            If Dt.Rows(0)("CodeInv").ToString = 8.0# Then
                Dim F As New FrmSNE1
                If Users_Check(10) Then
                    F.Show(Me)
                Else
                    F.ShowDialog(Me)
                End If

            ElseIf Dt.Rows(0)("CodeInv").ToString = 9.0# Then
                Dim F As New FrmSNE2
                If Users_Check(10) Then
                    F.Show(Me)
                Else
                    F.ShowDialog(Me)
                End If
            ElseIf Dt.Rows(0)("CodeInv").ToString = 10.0# Then
                Dim F As New FrmSNE3
                If Users_Check(10) Then
                    F.Show(Me)
                Else
                    F.ShowDialog(Me)
                End If
            End If
        Else
            MsgBox("The Invoice Not Found", MsgBoxStyle.Information, STitle)
        End If
        Dt.Clear()
        Exit Sub
CmdOkError:
        ' The message is read before Resume, because Resume clears Err.
        Dim ErrMsg As String = Err.Description
        Resume CmdOkClose
CmdOkClose:
        On Error Resume Next
        ' Only the reader for the active database type is closed.
        If DatabaseType = 0 AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = 1 AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = 2 AndAlso MyDR IsNot Nothing Then MyDR.Close()
        MsgBox(ErrMsg, MsgBoxStyle.Critical, STitle)


    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
End Class
