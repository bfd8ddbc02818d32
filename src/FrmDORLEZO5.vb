''' <summary>
''' Shows and edits one ACC_X record, a table card with a name and a note, identified by NumRec.
''' Load takes the record number from T_NumRec, Fill_Card reads that row through whichever provider
''' DatabaseType selects, and Majed then sets which buttons work. S_Save creates the row on the
''' first save when NumRec is 0 and updates it afterwards. The Ok field carries S_Save's outcome
''' back to the New and Exit handlers, which only go on while it stays True.
''' </summary>
Public Class FrmDORLEZO5
    Private NumRec As Long = 0
    Private Ok As Boolean = False


    Private Sub Fill_Card()
        On Error Resume Next
        ' The fields and caption are reset first, so when no row matches NumRec the card stays
        ' empty with the new-card caption; a found row fills them and puts its LastDate in the
        ' caption.
        UserName.Text = ""
        Note.Text = ""
        Me.Text = "بطاقة الطاولة / جديد"

        If DatabaseType = 0 Then

            GSQLCmd.CommandText = "SELECT * FROM ACC_X Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows Then
                Note.Text = GDR.Item("Note")
                UserName.Text = GDR.Item("UserName")
                Me.Text = "بطاقة الطاولة / " & GDR.Item("LastDate")
            End If
            GDR.Close()

        ElseIf DatabaseType = 1 Then

            AccessCmd.CommandText = "SELECT * FROM ACC_X Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                Note.Text = AccessDR.Item("Note")
                UserName.Text = AccessDR.Item("UserName")
                Me.Text = "بطاقة الطاولة / " & AccessDR.Item("LastDate")
            End If
            AccessDR.Close()

        ElseIf DatabaseType = 2 Then

            ' Unlike the other two branches, the MySQL query leaves Number without brackets.
            MySQLCmd.CommandText = "SELECT * FROM ACC_X Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                Note.Text = MyDR.Item("Note")
                UserName.Text = MyDR.Item("UserName")
                Me.Text = "بطاقة الطاولة / " & MyDR.Item("LastDate")
            End If
            MyDR.Close()

        End If

        Call Majed()

    End Sub

    Private Sub Majed()

        ' Save follows New_Edit(6), which CmdNew_Click sets True before loading a blank card.
        CmdSave.Enabled = New_Edit(6)
        CmdNew.Enabled = Users_CheckL(149)

    End Sub

    Private Sub S_Save()
        On Error Resume Next

        Call Open_Net()

        ' A name made only of spaces counts as empty; Ok goes False so a pending New or Exit
        ' stops.
        If UserName.Text.Trim = "" Then
            MsgBox("! أدخل الطاولة أولاً", vbExclamation, STitle)
            UserName.Focus()
            UserName.SelectAll()
            Ok = False
            GoTo _Err
        End If

        ' Clearing here means only errors raised by the insert or update below are reported.
        Err.Clear()
        ' The returned number is kept in NumRec, so a second save updates this row instead of
        ' adding another.
        If NumRec = 0 Then NumRec = Add_Rec_Empty(18, "ACC_X")

        ' Quotes are doubled because typing them is blocked but pasted text can still hold them.
        ' MySQL also reads a backslash as an escape, so it is doubled there.
        Data_UpDate("ACC_X", "[Note] = '" & Replace(If(DatabaseType = 2, Note.Text.Replace("\", "\\"), Note.Text), "'", "''") & "', [UserName] = '" & Replace(If(DatabaseType = 2, UserName.Text.Replace("\", "\\"), UserName.Text), "'", "''") & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        If Err.Number <> 0 Then
            MsgBox(Err.Description, vbCritical, STitle)
            Ok = False
            GoTo _Err
        End If

        ' Set only after the update raised no error.
        Is_Save(6) = True

        UserName.Focus()
_Err:

        Call Close_Net()

    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click

        Dim RetVal As Integer

        ' Set before the prompt, so answering No, or getting no prompt, still opens a blank card;
        ' only a failed S_Save turns it False.
        Ok = True

        If CmdSave.Enabled And Users_Check(0) Then
            RetVal = MsgBox(LMessage(18), vbQuestion + vbYesNoCancel, STitle)
            ' MsgBox returns 2 for Cancel and 6 for Yes.
            If RetVal = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If RetVal = 6 Then Call S_Save()
        End If

        If Ok = True Then
            New_Edit(6) = True 'Add
            NumRec = 0
            Call Fill_Card()
            UserName.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        Call S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click

        Dim RetVal As Integer

        If CmdSave.Enabled And Users_Check(3) Then
            RetVal = MsgBox(LMessage(17), vbQuestion + vbYesNoCancel, STitle)
            If RetVal = 2 Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If RetVal = 6 Then Call S_Save()
            Me.Cursor = Cursors.Default
            ' Closing waits on S_Save leaving Ok True, as in CmdNew_Click.
            If Ok = True Then
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmDORLEZO5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Each key focuses its button and sends Enter to press it, so F9 and F10 do nothing while
        ' their button is disabled.
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If

    End Sub

    Private Sub FrmDORLEZO5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A T_NumRec of 0 opens the card as new.
        NumRec = T_NumRec

        Call Fill_Card()

    End Sub

    Private Sub UserName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UserName.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub Note_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UserName.KeyPress, Note.KeyPress
        ' This handler serves both UserName and Note.
        If e.KeyChar = Chr(39) Then e.Handled = True
    End Sub

End Class
