Public Class FrmCNE3
    Dim NumRec As Long = 0 : Dim Ok As Boolean = False
    Dim LCode As String : Dim LName As String : Dim LUserName As String
    Dim FileName As String
    Private Sub Fill_Card()
        On Error Resume Next
        Cmd_Del.Enabled = False
        SCode.Text = "" : SName.Text = "" : UserName.Text = "" : LUserName = "" : LCode = "" : LName = "" : FileName = ""
        SCode.Text = Read_SCode_Stock("Stock_W")
        Picx1.ImageLocation = "" : Picx1.Refresh() : LColor.BackColor = Color.White
        Me.Text = "Category Card / New"
        If DatabaseType = 0 Then
            ' NumRec selects the record to show. When no row matches, the cleared fields and the
            ' proposed code set just above stay on the card, and the caption stays "New".
            GSQLCmd.CommandText = "SELECT * FROM Stock_W Where [Number] = " & NumRec : GDR = GSQLCmd.ExecuteReader() : GDR.Read()
            If GDR.HasRows Then
                ' LCode and LName keep the values as loaded. S_Save compares against them to
                ' decide whether to rename the category in other tables, and uses LName to find
                ' the rows to rename.
                LCode = GDR.Item("Code") : LName = GDR.Item("Name")
                ' The Note column holds one of two things: a picture file name relative to
                ' Users_Text04, or a colour string written by LColor_Click.
                SCode.Text = GDR.Item("Code") : SName.Text = GDR.Item("Name") : FileName = GDR.Item("Note") : LUserName = GDR.Item("UserName") : UserName.Text = GDR.Item("UserName")
                Me.Text = "Category Card / " & GDR.Item("LastDate")
                Picx1.Load(Users_Text04 & FileName)
            End If : GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM Stock_W Where [Number] = " & NumRec : AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
            If AccessDR.HasRows Then
                LCode = AccessDR.Item("Code") : LName = AccessDR.Item("Name")
                SCode.Text = AccessDR.Item("Code") : SName.Text = AccessDR.Item("Name") : FileName = AccessDR.Item("Note") : LUserName = AccessDR.Item("UserName") : UserName.Text = AccessDR.Item("UserName")
                Me.Text = "Category Card / " & AccessDR.Item("LastDate")
                Picx1.Load(Users_Text04 & FileName)
            End If : AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_W Where Number = " & NumRec : MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
            If MyDR.HasRows Then
                LCode = MyDR.Item("Code") : LName = MyDR.Item("Name")
                SCode.Text = MyDR.Item("Code") : SName.Text = MyDR.Item("Name") : FileName = MyDR.Item("Note") : LUserName = MyDR.Item("UserName") : UserName.Text = MyDR.Item("UserName")
                Me.Text = "Category Card / " & MyDR.Item("LastDate")
                Picx1.Load(Users_Text04 & FileName)
            End If : MyDR.Close()
        End If
        ' The delete button is enabled only when Note names a file that exists in Users_Text04.
        ' Any other non-empty Note is tested as a colour string below.
        If IO.File.Exists(Users_Text04 & FileName) And FileName <> "" Then
            Cmd_Del.Enabled = True
        Else
            ' The colour format is fixed-width. For example, R=255, G=128, B=64 is stored as "255;
            ' 128; 064", which is 13 characters long with ';' at positions 3 and 8. The
            ' three-digit fields are then read from offsets 0, 5 and 10.
            If FileName.Length = 13 Then
                If FileName.Substring(3, 1) = ";" And FileName.Substring(8, 1) = ";" Then
                    LColor.BackColor = Color.FromArgb(FileName.Substring(0, 3), FileName.Substring(5, 3), FileName.Substring(10, 3))
                End If
            End If
        End If : Majed()
    End Sub

    Private Sub Majed()
        ' Save availability follows the New_Edit(7) flag, and New availability follows
        ' Users_CheckL(137). This runs after every card fill.
        CmdSave.Enabled = New_Edit(7) : CmdNew.Enabled = Users_CheckL(137)
    End Sub

    ''' <summary>
    ''' Makes a value usable inside a single-quoted SQL literal by doubling each apostrophe, so
    ''' O'Neil becomes O''Neil. For DatabaseType 2 it also doubles backslashes first, so a\b becomes
    ''' a\\b. An empty value is returned as is.
    ''' </summary>
    Private Function Sql_Text(ByVal Value As String) As String
        If Value = "" Then Return Value
        If DatabaseType = 2 Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Sets Ok to True when no row has this code or name, or when every row returned is this
    ''' record. For a new card NumRec is 0, so any match sets Ok to False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] From [Stock_W] Where [Code] = '" & Sql_Text(SCode.Text) & "' Or [Name] = '" & Sql_Text(SName.Text) & "'"
            GDR = GSQLCmd.ExecuteReader() : GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                Ok = True
                Do
                    ' Every returned row is checked, and one row with a different Number is enough
                    ' to refuse. For example, editing record 5 whose name is also used by record 9
                    ' returns rows 5 and 9, so Ok ends False.
                    If GDR.Item("Number") <> NumRec Then Ok = False
                Loop While GDR.Read()
            End If : GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] From [Stock_W] Where [Code] = '" & Sql_Text(SCode.Text) & "' Or [Name] = '" & Sql_Text(SName.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            Else
                Ok = True
                Do
                    If AccessDR.Item("Number") <> NumRec Then Ok = False
                Loop While AccessDR.Read()
            End If : AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number From Stock_W Where Code = '" & Sql_Text(SCode.Text) & "' Or Name = '" & Sql_Text(SName.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            Else
                Ok = True
                Do
                    If MyDR.Item("Number") <> NumRec Then Ok = False
                Loop While MyDR.Read()
            End If : MyDR.Close()
        End If
    End Sub

    Private Sub S_Save()
        On Error Resume Next
        ' Each save opens the connection here and closes it on every exit path below.
        Open_Net()
        ' Code and name are checked in that order, and only the first empty one is reported. Ok is
        ' set False so the callers New and Exit stop.
        If SCode.Text.Trim = "" Then
            MsgBox("Type the category code !", MsgBoxStyle.Exclamation, STitle)
            SCode.Focus() : SCode.SelectAll() : Ok = False
        ElseIf SName.Text.Trim = "" Then
            MsgBox("Type the category name !", MsgBoxStyle.Exclamation, STitle)
            SName.Focus() : SName.SelectAll() : Ok = False
        Else
            Is_Older()
            If Ok = True Then
                ' Errors swallowed earlier, for example inside Is_Older, are cleared. That way the
                ' check after the update reports only the update's own failure.
                Err.Clear()
                ' A new card first gets an empty row and its Number. The same update below then
                ' fills that row, so NumRec is non-zero from here on, even if the update fails.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(17, "Stock_W")
                ' LastDate is written as today's date, formatted with S_Date.
                Data_UpDate("Stock_W", "[Code] = '" & Sql_Text(SCode.Text) & "', [Name] = '" & Sql_Text(SName.Text) & "', [Note] = '" & Sql_Text(FileName) & "', [UserName] = '" & Sql_Text(UserName.Text) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle) : Ok = False : Close_Net() : Exit Sub
                End If
                ' The rename reaches dependent tables only for a card that was loaded or already
                ' saved, which is when LCode is non-empty. It also needs the code, name or user
                ' name to have changed. Rows are matched by the old name.
                If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text Or LUserName <> UserName.Text) Then
                    ' In Stock_A the user name is copied into Place along with the new group name.
                    Data_UpDate("Stock_A", "[SGroup] = '" & Sql_Text(SName.Text) & "', [Place] = '" & Sql_Text(UserName.Text) & "'", " Where [SGroup] = '" & Sql_Text(LName) & "'")
                    Data_UpDate("Stock_G", "[SGroup] = '" & Sql_Text(SName.Text) & "'", " Where [SGroup] = '" & Sql_Text(LName) & "'")
                    Data_UpDate("Constants", "[SGroup] = '" & Sql_Text(SName.Text) & "'", " Where [SGroup] = '" & Sql_Text(LName) & "'")
                End If
                ' A failed rename leaves the old names as the baseline, so the next save tries it again.
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle) : Ok = False : Close_Net() : Exit Sub
                End If
                ' Keeps the current user's group name in step when their own category is renamed.
                If Users_Group = LName Then Users_Group = SName.Text
                ' The saved values become the new baseline, so saving again without edits triggers
                ' no further renames.
                LCode = SCode.Text : LName = SName.Text : LUserName = UserName.Text : Is_Save(7) = True : SCode.Focus()
            Else : MsgBox("Code or category name already exists", MsgBoxStyle.Exclamation, STitle) : SCode.Focus() : Ok = False
            End If
        End If : Close_Net()
    End Sub

    Private Sub CmdNew_Click(sender As System.Object, e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts True, so answering No, or having nothing to save, still clears the card.
        Dim result As Integer : Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' The two style flags add up to 3, which is the Yes/No/Cancel button set. That is why
            ' the result is compared with Yes and Cancel, and No falls through without saving.
            result = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            If result = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            If result = MsgBoxResult.Yes Then S_Save()
        End If
        ' New_Edit(7) is set before Fill_Card, so Majed enables Save on the blank card. NumRec 0
        ' marks the card as new for both loading and saving.
        If Ok = True Then New_Edit(7) = True : NumRec = 0 : Fill_Card() : SCode.Focus()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(sender As System.Object, e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor : S_Save() : Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(sender As System.Object, e As System.EventArgs) Handles CmdExit.Click
        Dim result As Integer
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            ' Same Yes/No/Cancel prompt as in CmdNew_Click. Yes saves first, No closes without
            ' saving.
            result = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            If result = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Ok = True : Me.Cursor = Cursors.WaitCursor
            If result = MsgBoxResult.Yes Then S_Save()
            Me.Cursor = Cursors.Default
            ' The form closes only if the save succeeded. After a failed save the user stays on
            ' the card.
            If Ok = True Then Me.Close()
        Else : Me.Close()
        End If
    End Sub

    Private Sub Cmd_Photo_Click(sender As System.Object, e As System.EventArgs) Handles Cmd_Photo.Click
        On Error Resume Next
        With FrmMain.OpenFileDialog1
            .Filter = "JPEG Files|*.jpg|Bitmap Files|*.bmp|GIF Files|*.GIF|PNG Files|*.PNG"
            .FileName = "" : .DefaultExt = "JPEG" : .Title = "Add a photo from file ..." : .ValidateNames = False : .InitialDirectory = Users_Text04 : .ShowDialog()
            ' Only the bare file name is kept. Both the preview and later card loads join it to
            ' Users_Text04, so the picture is resolved inside that folder.
            If .FileName <> "" Then FileName = .SafeFileName : Cmd_Del.Enabled = True : Picx1.Load(Users_Text04 & FileName)
        End With
    End Sub

    Private Sub Cmd_Del_Click(sender As System.Object, e As System.EventArgs) Handles Cmd_Del.Click
        ' Clearing FileName also clears any colour string, so the next save writes an empty Note.
        FileName = "" : Cmd_Del.Enabled = False : Picx1.ImageLocation = "" : Picx1.Refresh()
    End Sub
    Private Sub Picx1_DoubleClick(sender As Object, e As System.EventArgs) Handles Picx1.DoubleClick
        On Error Resume Next
        ' Opens the picture with the program the shell associates with its file type.
        If FileName <> "" Then Process.Start(Users_Text04 & FileName)
    End Sub

    Private Sub FrmCNE3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Shortcut keys work by focusing a button and sending Enter, so the same prompts and
            ' permission checks run as for a mouse click.
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmCNE3_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' T_NumRec chooses the record to open, and 0 gives a new card. The colour swatch is reset
        ' to white before the card is filled.
        Read_Text(UserName, "Stock_W", "UserName") : LColor.BackColor = Color.White : NumRec = T_NumRec : Fill_Card()
    End Sub

    Private Sub SCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown
        ' Enter moves focus to the next control in the code and name boxes.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub SCode_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, SName.KeyPress
        ' Typing an apostrophe is blocked in the code and name boxes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub LColor_Click(sender As Object, e As System.EventArgs) Handles LColor.Click
        If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The chosen colour is stored in FileName, so it is saved in Note in place of a
            ' picture. Its exact width and separators are what Fill_Card parses back.
            FileName = Format(ColorDialog1.Color.R, "000") & "; " & Format(ColorDialog1.Color.G, "000") & "; " & Format(ColorDialog1.Color.B, "000")
            LColor.BackColor = Color.FromArgb(ColorDialog1.Color.R, ColorDialog1.Color.G, Format(ColorDialog1.Color.B, ""))
        End If
    End Sub

End Class
