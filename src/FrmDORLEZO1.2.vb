Partial Public Class FrmDORLEZO1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reloads both user lists from the Users table of the active database. Both are cleared first,
    ''' so calling this again replaces the entries rather than adding duplicates.
    ''' </summary>
    Private Sub Read_Users()
        Users_List.Items.Clear()
        List_Id.Items.Clear()

        ' DatabaseType selects the command and reader set: 0 the GSQLCmd objects, 1 the Access
        ' ones, 2 the MySQL ones. Any other value leaves both lists empty.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM Users"
            GDR = GSQLCmd.ExecuteReader
            While GDR.Read
                ' Number and UserName are added from the same row one after the other, so index n
                ' in both lists describes the same user.
                List_Id.Items.Add(GDR("Number"))
                Users_List.Items.Add(GDR("UserName"))
            End While
            ' The reader is shared, so it must be closed before the shared command or connection
            ' runs another query.
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM Users"
            AccessDR = AccessCmd.ExecuteReader
            While AccessDR.Read
                List_Id.Items.Add(AccessDR("Number"))
                Users_List.Items.Add(AccessDR("UserName"))
            End While
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Users"
            MyDR = MySQLCmd.ExecuteReader
            While MyDR.Read
                List_Id.Items.Add(MyDR("Number"))
                Users_List.Items.Add(MyDR("UserName"))
            End While
            MyDR.Close()
        End If
    End Sub

End Class
