''' <summary>
''' Looks up one Stock_F row by the chosen date and the number typed in NumInv, using whichever of
''' three database connections DatabaseType selects. When a row is found, it stores the row's Number
''' and related shared values, then opens one of three forms chosen by the row's CodeInv. If no row
''' matches, it shows a message, and a failed query is reported through the QueryFailed handler.
''' </summary>
Public Class FrmIAA23
    Private Sub FrmIAA23_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The date picker starts at today's date, with the time part dropped.
        SDate.Value = Now.Date
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click

        ' A failing query is reported and ends the click; later steps are skipped rather than raised.
        On Error GoTo QueryFailed
        Dim DTable As New DataTable
        ' DatabaseType 0 uses SqlClient, 1 uses OleDb and 2 uses MySQL. Each branch builds the
        ' same filter, but OleDb wraps the date in # while the others use quotes. Val turns "12a"
        ' into 12 and "abc" into 0.
        If DatabaseType = 0 Then
            GSQLCmd = New SqlClient.SqlCommand("Select * From Stock_F WHERE [Date] = '" & Format(SDate.Value, R_Date) & "' And [PayTime] = " & Val(NumInv.Text), GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DTable.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd = New OleDb.OleDbCommand("Select * From Stock_F WHERE [Date] = #" & Format(SDate.Value, R_Date) & "# And [PayTime] = " & Val(NumInv.Text), AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DTable.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select * From Stock_F WHERE Date = '" & Format(SDate.Value, R_Date) & "' And PayTime = " & Val(NumInv.Text), MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DTable.Load(MyDR)
            MyDR.Close()
        End If
        ' From here on, errors are skipped rather than sent to QueryFailed.
        On Error Resume Next

        If DTable.Rows.Count > 0 Then
            ' Only the first matching row is used. These shared values are set before any form is
            ' created.
            T_NumRec = DTable.Rows(0)("Number").ToString
            tNoInv = "نقاط البيع"
            New_Edit(18) = False
            ' A CodeInv other than 8, 9 or 10 opens no form and shows no message.
            Select Case DTable.Rows(0)("CodeInv").ToString
                Case 8
                    Dim FrmObj As New FrmQUABELIX1
                    ' When Users_Check(10) is True the form opens modeless; otherwise this click
                    ' waits until it closes.
                    If Users_Check(10) = True Then
                        FrmObj.Show(Me)
                    Else
                        FrmObj.ShowDialog(Me)
                    End If
                Case 9
                    Dim FrmObj As New FrmQUABELIX2
                    If Users_Check(10) = True Then
                        FrmObj.Show(Me)
                    Else
                        FrmObj.ShowDialog(Me)
                    End If
                Case 10
                    Dim FrmObj As New FrmQUABELIX3
                    If Users_Check(10) = True Then
                        FrmObj.Show(Me)
                    Else
                        FrmObj.ShowDialog(Me)
                    End If
            End Select

        Else
            MsgBox("الفاتورة غير موجودة", 64, STitle)
        End If
        DTable.Clear()
        Exit Sub
QueryFailed:
        ' Resume leaves the handler first, so a failing Close below cannot escape the click.
        Dim ErrMsg As String = Err.Description
        ' Err.Description was saved first because Resume clears Err.
        Resume QueryClose
QueryClose:
        On Error Resume Next
        ' Only the reader of the active backend is closed, and only if it exists.
        If DatabaseType = 0 AndAlso GDR IsNot Nothing Then GDR.Close()
        If DatabaseType = 1 AndAlso AccessDR IsNot Nothing Then AccessDR.Close()
        If DatabaseType = 2 AndAlso MyDR IsNot Nothing Then MyDR.Close()
        MsgBox(ErrMsg, MsgBoxStyle.Critical, STitle)
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
End Class
