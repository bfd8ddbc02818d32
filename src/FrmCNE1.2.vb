Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Partial Public Class FrmCNE1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reloads both lists from the Users table of the active database. List_Id must already exist
    ''' before this runs.
    ''' </summary>
    Private Sub Read_Users()
        ' Both lists are cleared first so that calling this again replaces the entries instead of
        ' adding duplicates.
        Users_List.Items.Clear()
        List_Id.Items.Clear()

        ' Each database type has its own shared command and reader. Any DatabaseType other than 0,
        ' 1 or 2 leaves both lists empty.
        If DatabaseType = 0 Then

            GSQLCmd.CommandText = "SELECT * FROM Users"

            GDR = GSQLCmd.ExecuteReader

            ' Number and UserName are added together for each row, which keeps the two lists the
            ' same length and aligned by index. An empty table leaves both empty.
            While GDR.Read()
                List_Id.Items.Add(GDR("Number"))
                Users_List.Items.Add(GDR("UserName"))
            End While
            ' The reader is closed so the shared command and its connection can run the next
            ' query.
            GDR.Close()
        ElseIf DatabaseType = 1 Then

            AccessCmd.CommandText = "SELECT * FROM Users"

            AccessDR = AccessCmd.ExecuteReader

            While AccessDR.Read()
                List_Id.Items.Add(AccessDR("Number"))
                Users_List.Items.Add(AccessDR("UserName"))
            End While
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then

            MySQLCmd.CommandText = "SELECT * FROM Users"

            MyDR = MySQLCmd.ExecuteReader

            While MyDR.Read()
                List_Id.Items.Add(MyDR("Number"))
                Users_List.Items.Add(MyDR("UserName"))
            End While
            MyDR.Close()
        End If
    End Sub

End Class
