''' <summary>
''' Edits one record of the ACC_Z table: a name held in Ras plus UserName and LastDate, keyed by the
''' Number held in NumRec, where 0 means a record not yet stored. Load takes the number from
''' T_NumRec and Fill_Card reads the row through the reader that matches DatabaseType. S_Save writes
''' the row and, when the name has changed, carries the new name into the Mensure column of Stock_A
''' and Stock_G. The New and Exit handlers offer to save first and go on only while Ok stays True,
''' which S_Save clears when the name is empty.
''' </summary>
Public Class FrmDORLEZO7

    Dim NumRec As Long = 0
    ''' <summary>
    ''' Set True by the New and Exit handlers before they call S_Save; S_Save sets it False only
    ''' when validation fails.
    ''' </summary>
    Dim Ok As Boolean = False
    ''' <summary>
    ''' The name as last loaded or saved, so S_Save can tell a rename from an unchanged name.
    ''' </summary>
    Dim LRas As String = ""

    Private Sub Fill_Card()

        ' With Resume Next, a failed query or a missing row still leaves the form cleared and
        ' reaches Majed.
        On Error Resume Next

        Ras.Text = ""
        LRas = ""
        Me.Text = "بطاقة القسم / جديد"

        ' The three branches run the same query, each through its own command and reader; the
        ' MySQL branch writes Number without brackets.
        If DatabaseType = 0 Then

            GSQLCmd.CommandText = "SELECT * FROM ACC_Z Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = True Then
                UserName.Text = GDR.Item("UserName")
                LRas = GDR.Item("Ras")
                Ras.Text = GDR.Item("Ras")
                Me.Text = "بطاقة القسم / " & GDR.Item("LastDate")
            End If
            GDR.Close()

        ElseIf DatabaseType = 1 Then

            AccessCmd.CommandText = "SELECT * FROM ACC_Z Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = True Then
                UserName.Text = AccessDR.Item("UserName")
                Ras.Text = AccessDR.Item("Ras")
                LRas = AccessDR.Item("Ras")
                Me.Text = "بطاقة القسم / " & AccessDR.Item("LastDate")
            End If
            AccessDR.Close()

        ElseIf DatabaseType = 2 Then

            MySQLCmd.CommandText = "SELECT * FROM ACC_Z Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = True Then
                UserName.Text = MyDR.Item("UserName")
                Ras.Text = MyDR.Item("Ras")
                LRas = MyDR.Item("Ras")
                Me.Text = "بطاقة القسم / " & MyDR.Item("LastDate")
            End If
            MyDR.Close()

        End If

        ' Runs after every load so the button states match the current record.
        Majed()

    End Sub

    Private Sub Majed()

        CmdSave.Enabled = New_Edit(4)
        CmdNew.Enabled = Users_CheckL(145)

    End Sub

    Private Sub S_Save()

        ' An error skips to the next statement, so Close_Net is still reached after a failed
        ' update.
        On Error Resume Next

        Open_Net()

        If Ras.Text.Trim = "" Then
            MsgBox("! أدخل إسم القسم أولاً", MsgBoxStyle.Exclamation, STitle)
            Ras.Focus()
            Ras.SelectAll()
            Ok = False

        Else

            If NumRec = 0 Then
                ' A new record first gets an empty row from Add_Rec_Empty, and the update below
                ' then fills it by its returned number.
                NumRec = Add_Rec_Empty(9, "ACC_Z")
            End If

            Data_UpDate("ACC_Z", "[Ras] = '" & Sql_Text(Ras.Text) & "', [UserName] = '" & Sql_Text(UserName.Text) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

            ' New records have an empty LRas and so skip this. Example: renaming "A" to "B"
            ' changes every Stock_A and Stock_G row whose Mensure is 'A' into 'B'.
            If LRas <> "" And LRas <> Ras.Text Then
                Data_UpDate("Stock_A", "[Mensure] = '" & Sql_Text(Ras.Text) & "'", " Where [Mensure] = '" & Sql_Text(LRas) & "'")
                Data_UpDate("Stock_G", "[Mensure] = '" & Sql_Text(Ras.Text) & "'", " Where [Mensure] = '" & Sql_Text(LRas) & "'")
            End If

            Is_Save(4) = True
            Ras.Focus()
            ' Keeps a second save of the same name from repeating the rename.
            LRas = Ras.Text

        End If

        Close_Net()

    End Sub

    Private Function Sql_Text(ByVal Value As String) As String

        If Value Is Nothing Then Return ""
        ' For MySQL, backslashes are doubled before the quotes are doubled.
        If DatabaseType = 2 Then Value = Replace(Value, "\", "\\")
        Return Replace(Value, "'", "''")

    End Function

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click

        Ok = True

        Dim msgbtn As Integer

        ' No saves nothing and still starts a new record. Cancel returns before anything is
        ' changed.
        If (CmdSave.Enabled And Users_Check(0)) Then
            msgbtn = MsgBox(LMessage(18), MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, STitle)

            If msgbtn = MsgBoxResult.Cancel Then
                Exit Sub

            ElseIf msgbtn = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                S_Save()
            End If
        End If

        If Ok = True Then
            ' Setting NumRec to 0 makes Fill_Card find no row, so the card comes up blank and the
            ' next save inserts.
            New_Edit(4) = True
            NumRec = 0
            Fill_Card()
            Ras.Focus()
        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click

        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click

        Dim msgbtn As Integer

        If CmdSave.Enabled = True And Users_Check(3) Then
            msgbtn = MsgBox(LMessage(17), MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, STitle)

            If msgbtn = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                ' Any answer but Cancel allows closing, unless the save below fails validation and
                ' clears Ok.
                Ok = True
            End If

            If msgbtn = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                S_Save()
                Me.Cursor = Cursors.Default
            End If

            If Ok = True Then
                Me.Close()
            End If

        Else
            Me.Close()
        End If

    End Sub

    Private Sub FrmDORLEZO7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Escape, F9 and F10 (key codes 27, 120, 121) focus a button and send Enter to it, so each
        ' key acts like that button's click.
        If e.KeyCode = 27 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")

        ElseIf e.KeyCode = 120 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")

        ElseIf e.KeyCode = 121 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")

        End If

    End Sub

    Private Sub FrmDORLEZO7_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Read_Printer(UserName)

        ' T_NumRec must be set before the form loads; 0 opens a new record.
        NumRec = T_NumRec
        Fill_Card()

    End Sub

    Private Sub Ras_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Ras.KeyDown

        ' Enter moves to the next control.
        If e.KeyCode = 13 Then SendKeys.Send("{TAB}")

    End Sub

    Private Sub Ras_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Ras.KeyPress

        ' Blocks only typed apostrophes; Sql_Text still doubles any that arrive by other means.
        If e.KeyChar = "'" Then e.Handled = True

    End Sub

End Class
