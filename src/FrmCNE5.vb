''' <summary>
''' Edits a single ACC_X row, holding a table name in UserName and a Note, chosen by its Number. On
''' load the number comes from T_NumRec, and Fill_Card reads the row through the command and reader
''' pair that DatabaseType selects. Garsarex then sets the Save and New buttons. S_Save inserts an
''' empty row when there is no number yet, then writes both fields and today's date. CmdNew_Click
''' and CmdExit_Click set Ok to True before an optional save and read it afterwards to decide
''' whether to go on.
''' </summary>
Public Class FrmCNE5
    ''' <summary>
    ''' 0 means an unsaved card; after the first save it holds the inserted row's number, so later
    ''' saves update that same row.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' S_Save only ever sets this to False, so callers that preset it to True can tell whether the
    ''' save went through.
    ''' </summary>
    Dim Ok As Boolean = False

    Private Sub Fill_Card()
        On Error Resume Next
        ' Fields and title are cleared first, so if no row matches (as with NumRec = 0) the card
        ' stays blank and titled "New".
        UserName.Text = ""
        Note.Text = ""
        Me.Text = "Table Card / New"

        '----------------------------------------------------------------------------
        If DatabaseType = 0 Then

            GSQLCmd.CommandText = "SELECT * FROM ACC_X " & "Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            ' Only the first row read is shown; HasRows guards the field reads when the query
            ' matched nothing.
            GDR.Read()

            If GDR.HasRows = True Then

                Note.Text = GDR("Note")

                UserName.Text = GDR("UserName")

                Me.Text = "Table Card / " & GDR("LastDate")

            End If

            GDR.Close()
            '-----------------------------------------------------------------------

        ElseIf DatabaseType = 1 Then

            AccessCmd.CommandText = "SELECT * FROM ACC_X " & "Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()

            If AccessDR.HasRows = True Then

                Note.Text = AccessDR("Note")

                UserName.Text = AccessDR("UserName")

                Me.Text = "Table Card / " & AccessDR("LastDate")

            End If

            AccessDR.Close()
            '-----------------------------------------------------------------------

        ElseIf DatabaseType = 2 Then

            ' Same query as the other branches but without square brackets around the column name.
            MySQLCmd.CommandText = "SELECT * FROM ACC_X " & "Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()

            If MyDR.HasRows = True Then

                Note.Text = MyDR("Note")

                UserName.Text = MyDR("UserName")

                Me.Text = "Table Card / " & MyDR("LastDate")

            End If

            MyDR.Close()
            '-----------------------------------------------------------------------

        End If
        '----------------------------------------------------------------------------
        Garsarex()

    End Sub

    ''' <summary>
    ''' Runs at the end of every fill, so button state follows the New_Edit and Users_CheckL values
    ''' at that moment.
    ''' </summary>
    Private Sub Garsarex()
        CmdSave.Enabled = New_Edit(6)
        CmdNew.Enabled = Users_CheckL(149)
    End Sub
    '**************************************************************
    Private Sub S_Save()
        ' Open_Net and Close_Net bracket all database work here, and Resume Next lets execution
        ' reach Close_Net even after a failure.
        On Error Resume Next
        Open_Net()
        '-------------------------------------------------------------
        If UserName.Text.Trim = "" Then
            MsgBox("Type the table !", MsgBoxStyle.Exclamation, STitle)
            UserName.Focus()
            UserName.SelectAll()
            Ok = False
        Else
            '-------------------------------------------------------------
            Err.Clear()
            ' Err was just cleared, so Err.Number reflects only this insert and the update after
            ' it; a failed insert skips the update. Single quotes are doubled for every database
            ' type, so O'Neil is sent as O''Neil, while backslashes are doubled only when
            ' DatabaseType is 2.
            If NumRec = 0 Then NumRec = Add_Rec_Empty(18, "ACC_X")
            '-------
            If Err.Number = 0 Then Data_UpDate("ACC_X", "[Note] = '" & If(DatabaseType = 2, Note.Text.Replace("\", "\\"), Note.Text).Replace("'", "''") & "'" & ", [UserName] = '" & If(DatabaseType = 2, UserName.Text.Replace("\", "\\"), UserName.Text).Replace("'", "''") & "'" & ", [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            '-------
            If Err.Number <> 0 Then
                ' Clearing Ok here stops a pending New or Exit.
                MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                Ok = False
            Else
                Is_Save(6) = True
            End If
            UserName.Focus()
        End If

        Close_Net()

    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True

        ' The prompt appears only when Save is enabled and Users_Check(0) is True; otherwise the
        ' card is cleared straight away.
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' The button flags add up as OKCancel (1) plus AbortRetryIgnore (2), giving 3, which
            ' is the Yes/No/Cancel set, so the code tests for Yes. No skips the save but still
            ' clears the card.
            Dim X As Integer = MsgBox(LMessage(18), MsgBoxStyle.Question + vbOKCancel + vbAbortRetryIgnore, STitle)
            If X = vbCancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If X = vbYes Then S_Save()
        End If

        If Ok = True Then
            ' Set before Fill_Card so Garsarex enables Save for the new card.
            New_Edit(6) = True
            NumRec = 0
            Fill_Card()
            UserName.Focus()
        End If
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            Dim X As Integer = MsgBox(LMessage(17), MsgBoxStyle.Question + vbOKCancel + vbAbortRetryIgnore, STitle)
            If X = vbCancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If X = vbYes Then S_Save()
            Me.Cursor = Cursors.Default

            ' When the save failed, Ok is False and the form stays open.
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    '****************************************************************
    Private Sub FrmCNE5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Each shortcut focuses its button and sends Enter, so the same click handler, prompts and
        ' checks run as for a mouse click; F9 and F10 act only while their button is enabled.
        If e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmCNE5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A value of 0 opens a blank card.
        NumRec = T_NumRec
        Fill_Card()
    End Sub


    Private Sub UserName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UserName.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub Note_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Note.KeyPress, UserName.KeyPress

        ' Typed apostrophes are dropped in both fields.
        If e.KeyChar = "'" Then e.Handled = True

    End Sub

End Class
