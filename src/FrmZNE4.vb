''' <summary>
''' Edits one row of the Phones table through a card of text boxes, chosen by the record number in
''' NumRec. Fill_Card blanks the fields and copies the row in. S_Save rejects a blank first name,
''' has Is_Older look for another row with the same first name, last name, father and code, then
''' writes all fields in one update. The Ok flag carries the result of Is_Older and S_Save back to
''' the New and Exit handlers, which clear or close the card only when it is True.
''' </summary>
Public Class FrmZNE4
    ''' <summary>
    ''' Reused for every load; Fill_Card clears it afterwards so the next read starts from an empty
    ''' Phones table.
    ''' </summary>
    Private DS As New DataSet
    ''' <summary>
    ''' Row shown on the card. 0 means the card is not stored yet, so S_Save first creates a row and
    ''' keeps its number here.
    ''' </summary>
    Private NumRec As Long = 0
    ''' <summary>
    ''' Outcome flag written by Is_Older and S_Save. The New and Exit handlers set it to True before
    ''' they may call S_Save.
    ''' </summary>
    Private Ok As Boolean = False
    ''' <summary>
    ''' Lets a value sit inside single quotes in the SQL built here by doubling each quote, e.g.
    ''' O'Neil becomes O''Neil. When DatabaseType is 2, backslashes are doubled first (a\b becomes
    ''' a\\b), since MySQL reads a backslash in a string literal as an escape.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Dim Result As String = Value
        If DatabaseType = 2 Then Result = Result.Replace("\", "\\")
        Return Result.Replace("'", "''")
    End Function
    Private Sub Fill_Card()
        ' A failing statement, such as CDate on an empty LastDate, is skipped and the next one
        ' runs, so Majed still runs.
        On Error Resume Next
        ' Blanking first means a query that finds no row leaves an empty card instead of the
        ' previous record.
        FirstName.Text = "" : LastName.Text = "" : Father.Text = "" : Palce.Text = "" : Birthday.Text = "" : Nationality.Text = "" : SCode.Text = ""
        DateBegin.Text = "" : DateEnd.Text = "" : Job.Text = "" : Mark.Text = "" : Mother.Text = "" : ByName.Text = "" : Phone1.Text = "" : Phone2.Text = ""
        Phone3.Text = "" : Fax.Text = "" : EMail.Text = "" : Web.Text = "" : Addr1.Text = "" : Addr2.Text = "" : Addr3.Text = "" : Addr4.Text = ""
        Addr5.Text = "" : Addr6.Text = ""
        Note.Text = "" : UserName.Checked = False
        Read_To_DataSet("SELECT * FROM Phones Where [Number] = " & NumRec, "Phones", DS)
        If DS.Tables("Phones").Rows.Count > 0 Then
            SCode.Text = DS.Tables("Phones").Rows(0)("Code").ToString
            FirstName.Text = DS.Tables("Phones").Rows(0)("FirstName").ToString
            LastName.Text = DS.Tables("Phones").Rows(0)("LastName").ToString
            Father.Text = DS.Tables("Phones").Rows(0)("Father").ToString
            Mother.Text = DS.Tables("Phones").Rows(0)("Mother").ToString
            Palce.Text = DS.Tables("Phones").Rows(0)("Palce").ToString
            Birthday.Text = DS.Tables("Phones").Rows(0)("Birthday").ToString
            DateBegin.Text = DS.Tables("Phones").Rows(0)("DateBegin").ToString
            DateEnd.Text = DS.Tables("Phones").Rows(0)("DateEnd").ToString
            Nationality.Text = DS.Tables("Phones").Rows(0)("Nationality").ToString
            Phone1.Text = DS.Tables("Phones").Rows(0)("Phone1").ToString
            Phone2.Text = DS.Tables("Phones").Rows(0)("Phone2").ToString
            Phone3.Text = DS.Tables("Phones").Rows(0)("Phone3").ToString
            Fax.Text = DS.Tables("Phones").Rows(0)("Fax").ToString
            EMail.Text = DS.Tables("Phones").Rows(0)("EMail").ToString
            Web.Text = DS.Tables("Phones").Rows(0)("Web").ToString
            Addr1.Text = DS.Tables("Phones").Rows(0)("Addr1").ToString
            Addr2.Text = DS.Tables("Phones").Rows(0)("Addr2").ToString
            Addr3.Text = DS.Tables("Phones").Rows(0)("Addr3").ToString
            Addr4.Text = DS.Tables("Phones").Rows(0)("Addr4").ToString
            Addr5.Text = DS.Tables("Phones").Rows(0)("Addr5").ToString
            Addr6.Text = DS.Tables("Phones").Rows(0)("Addr6").ToString
            Job.Text = DS.Tables("Phones").Rows(0)("Job").ToString
            Mark.Text = DS.Tables("Phones").Rows(0)("Mark").ToString
            ByName.Text = DS.Tables("Phones").Rows(0)("ByName").ToString
            Note.Text = DS.Tables("Phones").Rows(0)("Note").ToString
            ' Any non-empty UserName value ticks the box; S_Save writes it back through
            ' Change_To_Char.
            If DS.Tables("Phones").Rows(0)("UserName").ToString <> "" Then
                UserName.Checked = True
            Else
                UserName.Checked = False
            End If
            ' LastDate is saved in the S_Date format and shown here in R_Date; if CDate fails, the
            ' title stays as it was.
            Me.Text = "Telephone Book / " & Format(CDate(DS.Tables("Phones").Rows(0)("LastDate").ToString), R_Date)
        End If
        DS.Clear() : Majed()
    End Sub
    Private Sub Majed()
        ' Runs after every load, so Save follows New_Edit(22), which CmdNew_Click sets before
        ' showing an empty card.
        CmdSave.Enabled = New_Edit(22)
    End Sub
    Private Sub Is_Older()
        ' With no handler here, a database error leaves this procedure and lands in the SaveFailed
        ' handler of S_Save.
        On Error GoTo 0
        ' The branches differ only in command and reader objects and, for DatabaseType 2,
        ' unbracketed names. Each reads only the first matching row.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] From [Phones] Where [FirstName] = '" & SqlText(FirstName.Text) & "' And [LastName] = '" & SqlText(LastName.Text) & "' And " & "[Father] = '" & SqlText(Father.Text) & "' And [Code] = '" & SqlText(SCode.Text) & "'"
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            Else
                ' A match on the card's own row, e.g. NumRec 15 matching Number 15, counts as
                ' free, so an edit does not clash with itself. Any other number sets Ok to False.
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] From [Phones] Where [FirstName] = '" & SqlText(FirstName.Text) & "' And [LastName] = '" & SqlText(LastName.Text) & "' And " & "[Father] = '" & SqlText(Father.Text) & "' And [Code] = '" & SqlText(SCode.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number From Phones Where FirstName = '" & SqlText(FirstName.Text) & "' And LastName = '" & SqlText(LastName.Text) & "' And " & "Father = '" & SqlText(Father.Text) & "' And Code = '" & SqlText(SCode.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            Else
                If MyDR("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
        End If
    End Sub
    ''' <summary>
    ''' Ok ends False when the first name is blank, the name is a duplicate or the save fails. Callers test it to
    ''' decide whether to clear or close the card.
    ''' </summary>
    Private Sub S_Save()
        ' Any runtime error here or in Is_Older jumps to SaveFailed, which shows Err.Description,
        ' closes the connection and sets Ok to False.
        On Error GoTo SaveFailed
        ' Checked before Open_Net, so a blank name never opens the connection. A name made only of
        ' spaces counts as blank.
        If FirstName.Text.Trim = "" Then
            MsgBox("Type The First Name !", MsgBoxStyle.Exclamation, STitle)
            FirstName.Focus() : Ok = False
            Exit Sub
        End If
        ' Is_Older opens nothing itself, so Open_Net must come first.
        Call Open_Net()
        Call Is_Older()
        If Ok = True Then
            ' A new card gets its row from Add_Rec_Empty. The returned number stays in NumRec, so
            ' this update and later saves target that row.
            If NumRec = 0 Then NumRec = Add_Rec_Empty(8, "Phones")
            ' One update keyed by NumRec. Text passes through SqlText, and LastDate becomes
            ' today's date in S_Date.
            Data_UpDate("Phones", "[Code] = '" & SqlText(SCode.Text) & "', " & _
                                  "[FirstName] = '" & SqlText(FirstName.Text) & "', " & _
                                  "[LastName] = '" & SqlText(LastName.Text) & "', " & _
                                  "[Father] = '" & SqlText(Father.Text) & "', " & _
                                  "[Mother] = '" & SqlText(Mother.Text) & "', " & _
                                  "[Palce] = '" & SqlText(Palce.Text) & "', " & _
                                  "[Birthday] = '" & SqlText(Birthday.Text) & "', " & _
                                  "[DateBegin] = '" & SqlText(DateBegin.Text) & "', " & _
                                  "[DateEnd] = '" & SqlText(DateEnd.Text) & "', " & _
                                  "[Nationality] = '" & SqlText(Nationality.Text) & "', " & _
                                  "[Phone1] = '" & SqlText(Phone1.Text) & "', " & _
                                  "[Phone2] = '" & SqlText(Phone2.Text) & "', " & _
                                  "[Phone3] = '" & SqlText(Phone3.Text) & "', " & _
                                  "[Fax] = '" & SqlText(Fax.Text) & "', " & _
                                  "[EMail] = '" & SqlText(EMail.Text) & "', " & _
                                  "[Web] = '" & SqlText(Web.Text) & "', " & _
                                  "[Addr1] = '" & SqlText(Addr1.Text) & "', " & _
                                  "[Addr2] = '" & SqlText(Addr2.Text) & "', " & _
                                  "[Addr3] = '" & SqlText(Addr3.Text) & "', " & _
                                  "[Addr4] = '" & SqlText(Addr4.Text) & "', " & _
                                  "[Addr5] = '" & SqlText(Addr5.Text) & "', " & _
                                  "[Addr6] = '" & SqlText(Addr6.Text) & "', " & _
                                  "[Job] = '" & SqlText(Job.Text) & "', " & _
                                  "[Mark] = '" & SqlText(Mark.Text) & "', " & _
                                  "[ByName] = '" & SqlText(ByName.Text) & "', " & _
                                  "[Note] = '" & SqlText(Note.Text) & "', " & _
                                  "[UserName] = '" & Change_To_Char(UserName.Checked) & "', " & _
                                  "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            Is_Save(22) = True : Call Close_Net()
            FirstName.Focus() : Majed()
        Else
            Call Close_Net()
            MsgBox("Name entry already exists", MsgBoxStyle.Exclamation, STitle)
            FirstName.Focus() : Ok = False
        End If
        Exit Sub
SaveFailed:
        Ok = False
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        Call Close_Net()
    End Sub
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Starting True means the card is cleared when no prompt appears or the user answers No.
        ' Only a failed Yes save leaves it False.
        Ok = True
        ' T_NumRec holds the message box answer here, which replaces the record number Load read
        ' from it.
        If CmdSave.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = vbCancel Then
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then Call S_Save()
        End If
        ' New_Edit(22) is set before Fill_Card so that Majed enables Save for the blank card.
        If Ok = True Then New_Edit(22) = True : NumRec = 0 : Call Fill_Card() : FirstName.Focus()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor : Call S_Save() : Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Without an enabled Save button or Users_Check(3), the form closes with no prompt.
        ' Otherwise Cancel keeps it open, No closes it, and Yes closes it only if S_Save leaves Ok
        ' True.
        If CmdSave.Enabled And Users_Check(3) Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = vbCancel Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If T_NumRec = vbYes Then S_Save()
                Me.Cursor = Cursors.Default
                If Ok = True Then Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmZNE4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Each shortcut focuses its button and sends Enter, so it runs through the same click
        ' handler. F9 and F10 act only while their buttons are enabled.
        If e.KeyCode = Keys.Escape Then CmdExit.Focus() : SendKeys.Send("{Enter}")
        If e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then CmdNew.Focus() : SendKeys.Send("{Enter}")
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then CmdSave.Focus() : SendKeys.Send("{Enter}")
    End Sub
    Private Sub FrmZNE4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Read_Text(Job, "Phones", "Job") : Read_Text(Mark, "Phones", "Mark")
        Read_Text(Addr1, "Phones", "Addr1") : Read_Text(Addr2, "Phones", "Addr2")
        Read_Text(Addr3, "Phones", "Addr3") : Read_Text(Addr4, "Phones", "Addr4")
        Read_Text(Nationality, "Phones", "Nationality")
        ' The opener must set T_NumRec before the form loads; a value of 0 makes S_Save create a
        ' new row.
        NumRec = T_NumRec : Call Fill_Card()
    End Sub
    Private Sub FirstName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles FirstName.KeyDown, LastName.KeyDown, Mother.KeyDown, Father.KeyDown, SCode.KeyDown, ByName.KeyDown, _
                                                                                                     Palce.KeyDown, Birthday.KeyDown, DateEnd.KeyDown, DateBegin.KeyDown, Nationality.KeyDown, _
                                                                                                     Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, Fax.KeyDown, EMail.KeyDown, _
                                                                                                     Web.KeyDown, Addr5.KeyDown, Addr6.KeyDown, Job.KeyDown, Mark.KeyDown, _
                                                                                                     Addr1.KeyDown, Addr2.KeyDown, Addr3.KeyDown, Addr4.KeyDown
        ' Enter acts as Tab in these boxes; Note is not listed, so Enter there reaches Note
        ' itself.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles SCode.KeyPress
        ' Only backspace (8), hyphen (45) and digits (48 to 57) reach the code box. Every other
        ' key is dropped.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub FirstName_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles FirstName.KeyPress, LastName.KeyPress, Mother.KeyPress, Father.KeyPress, ByName.KeyPress, _
                                                                                                 Palce.KeyPress, Birthday.KeyPress, DateEnd.KeyPress, DateBegin.KeyPress, Nationality.KeyPress, _
                                                                                                 Phone1.KeyPress, Phone2.KeyPress, Phone3.KeyPress, Fax.KeyPress, EMail.KeyPress, _
                                                                                                 Web.KeyPress, Addr5.KeyPress, Addr6.KeyPress, Job.KeyPress, Mark.KeyPress, _
                                                                                                 Addr1.KeyPress, Addr2.KeyPress, Addr3.KeyPress, Addr4.KeyPress
        ' A typed apostrophe, Chr(39), is dropped in these boxes. SCode is not listed because its
        ' own filter already blocks it.
        If e.KeyChar = Chr(39) Then e.Handled = True
    End Sub
End Class
