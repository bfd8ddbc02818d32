' Edits one stock group row of table Stock_W in a card form, with the same logic in three reader
' branches chosen by DatabaseType 0, 1 and 2. Load copies T_NumRec into NumRec and calls
' Fill_Card, which reads the row and keeps its code, name and user name as the baseline for the
' next save. S_Save checks the fields and calls Is_Older, which sets the shared Ok flag. It then
' writes the row and, when a loaded group has changed, carries the new name into Stock_A, Stock_G
' and Constants. The Note column holds either a picture file name or an RGB colour string, and
' both live in FileName.
Imports System.IO

Public Class FrmDORLEZO3
    ''' <summary>
    ''' Number of the row being edited; 0 until S_Save gets a new number for an unsaved card.
    ''' </summary>
    Private NumRec As Long = 0
    ''' <summary>
    ''' Result flag written by Is_Older and S_Save. CmdNew and CmdExit read it to decide whether to
    ''' go on after an offered save.
    ''' </summary>
    Private Ok As Boolean = False
    ''' <summary>
    ''' LCode, LName and LUserName hold the values last read or saved. An empty LCode means no
    ''' stored group is loaded, so no rename is carried into other tables.
    ''' </summary>
    Private LCode As String
    Private LName As String
    Private LUserName As String
    ''' <summary>
    ''' Either a picture file name relative to Users_Text04 or a colour string such as "012; 200;
    ''' 007"; it is saved into the Note column.
    ''' </summary>
    Private FileName As String

    ''' <summary>
    ''' Resets the card to a blank new group and then overwrites it from the row whose Number equals
    ''' NumRec. If no row matches, the blank state stays. Errors, such as loading a colour string as
    ''' a picture, are skipped.
    ''' </summary>
    Private Sub Fill_Card()
        On Error Resume Next
        '=========================================
        Cmd_Del.Enabled = False
        SCode.Text = ""
        SName.Text = ""
        UserName.Text = ""
        LUserName = ""
        LCode = ""
        LName = ""
        FileName = ""
        SCode.Text = Read_SCode_Stock("Stock_W")
        Picx1.ImageLocation = ""
        Picx1.Refresh()
        LColor.BackColor = Color.White
        Me.Text = "بطاقة المجموعة / جديد"
        '=========================================
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM Stock_W Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows Then
                LCode = GDR("Code")
                LName = GDR("Name")
                SCode.Text = GDR("Code")
                SName.Text = GDR("Name")
                FileName = GDR("Note")
                LUserName = GDR("UserName")
                UserName.Text = GDR("UserName")
                Me.Text = "بطاقة المجموعة / " & GDR("LastDate")
                Picx1.Load(Users_Text04 & FileName)
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM Stock_W Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                LCode = AccessDR("Code")
                LName = AccessDR("Name")
                SCode.Text = AccessDR("Code")
                SName.Text = AccessDR("Name")
                FileName = AccessDR("Note")
                LUserName = AccessDR("UserName")
                UserName.Text = AccessDR("UserName")
                Me.Text = "بطاقة المجموعة / " & AccessDR("LastDate")
                Picx1.Load(Users_Text04 & FileName)
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_W Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                LCode = MyDR("Code")
                LName = MyDR("Name")
                SCode.Text = MyDR("Code")
                SName.Text = MyDR("Name")
                FileName = MyDR("Note")
                LUserName = MyDR("UserName")
                UserName.Text = MyDR("UserName")
                Me.Text = "بطاقة المجموعة / " & MyDR("LastDate")
                Picx1.Load(Users_Text04 & FileName)
            End If
            MyDR.Close()
        End If
        '=========================================
        If File.Exists(Users_Text04 & FileName) And FileName <> "" Then
            Cmd_Del.Enabled = True
        Else
            If FileName.Length = 13 Then
                If FileName.Substring(3, 1) = ";" And FileName.Substring(8, 1) = ";" Then
                    LColor.BackColor = Color.FromArgb(FileName.Substring(0, 3), FileName.Substring(5, 3), FileName.Substring(10, 3))
                End If
            End If
        End If
        '=========================================
        Majed()
    End Sub
    ''' <summary>
    ''' Enables Save from New_Edit(7) and New from Users_CheckL(137). Every fill of the card runs
    ''' it.
    ''' </summary>
    Private Sub Majed()
        CmdSave.Enabled = New_Edit(7)
        CmdNew.Enabled = Users_CheckL(137)
    End Sub

    ''' <summary>
    ''' Doubles single quotes so that text can sit inside the quoted SQL literals built below.
    ''' </summary>
    Private Function SqlStr(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Sets Ok to True when no group has this code or name, or when every row found is the one being
    ''' edited. Saving an unchanged group again is therefore not treated as a duplicate.
    ''' </summary>
    Private Sub Is_Older()
        ' Every matching row must have Number equal to NumRec. For a new card (NumRec 0), any
        ' match clears Ok. When editing row 5, a code match on row 5 and a name match on row 9
        ' also clear Ok.
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] From [Stock_W] Where [Code] = '" & SqlStr(SCode.Text) & "' Or [Name] = '" & SqlStr(SName.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            Else
                Ok = True
                Do
                    If GDR("Number") <> NumRec Then Ok = False
                Loop While GDR.Read()
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] From [Stock_W] Where [Code] = '" & SqlStr(SCode.Text) & "' Or [Name] = '" & SqlStr(SName.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            Else
                Ok = True
                Do
                    If AccessDR("Number") <> NumRec Then Ok = False
                Loop While AccessDR.Read()
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number From Stock_W Where Code = '" & SqlStr(SCode.Text) & "' Or Name = '" & SqlStr(SName.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            Else
                Ok = True
                Do
                    If MyDR("Number") <> NumRec Then Ok = False
                Loop While MyDR.Read()
            End If
            MyDR.Close()
        End If
    End Sub

    ''' <summary>
    ''' Open_Net runs first and Close_Net runs on every exit path, including both error exits. Ok
    ''' ends True only when the row was written and the rename step raised no error.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        Open_Net()
        '===========================================================
        If SCode.Text.Trim = "" Then
            MsgBox("! أدخل رمز المجموعة أولاً", MsgBoxStyle.Exclamation, STitle)
            SCode.Focus()
            SCode.SelectAll()
            Ok = False
        ElseIf SName.Text.Trim = "" Then
            MsgBox("! أدخل إسم المجموعة أولاً", MsgBoxStyle.Exclamation, STitle)
            SName.Focus()
            SName.SelectAll()
            Ok = False
        Else
            ' Both fields are non-empty here, so the duplicate check compares real values.
            Is_Older()
            If Ok = True Then
                ' Clears any error left behind by Is_Older under Resume Next, so the check below
                ' reports only the update.
                Err.Clear()
                ' A new card gets its row number before the update, and later saves of the same
                ' card update that row instead of adding another.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(17, "Stock_W")
                Data_UpDate("Stock_W", "[Code] = '" & SqlStr(SCode.Text) & "', [Name] = '" & SqlStr(SName.Text) & "', [Note] = '" & SqlStr(FileName) & "', [UserName] = '" & SqlStr(UserName.Text) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle) : Ok = False : Close_Net() : Exit Sub
                End If
                '=============================================================
                If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text Or LUserName <> UserName.Text) Then
                    Data_UpDate("Stock_A", "[SGroup] = '" & SqlStr(SName.Text) & "', [Place] = '" & SqlStr(UserName.Text) & "'", " Where [SGroup] = '" & SqlStr(LName) & "'")
                    Data_UpDate("Stock_G", "[SGroup] = '" & SqlStr(SName.Text) & "'", " Where [SGroup] = '" & SqlStr(LName) & "'")
                    Data_UpDate("Constants", "[SGroup] = '" & SqlStr(SName.Text) & "'", " Where [SGroup] = '" & SqlStr(LName) & "'")
                End If
                ' A failed rename leaves the old names as the baseline, so the next save tries it again.
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle) : Ok = False : Close_Net() : Exit Sub
                End If
                '=============================================================
                If Users_Group = LName Then Users_Group = SName.Text
                LCode = SCode.Text
                LName = SName.Text
                LUserName = UserName.Text
                Is_Save(7) = True
                SCode.Focus()
            Else
                MsgBox("رمز أو إسم المجموعة موجود مسبقاً", MsgBoxStyle.Exclamation, STitle)
                SCode.Focus()
                Ok = False
            End If
        End If
        Close_Net()
    End Sub

#Region "Form Buttons"
    ''' <summary>
    ''' Ok starts True so the card is cleared when no save is offered. When the user answers Yes, a
    ''' failed or refused save leaves Ok False and the current card stays.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        Dim Msg As Integer
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            Msg = MsgBox(LMessage(18), MsgBoxStyle.Question + vbYesNoCancel, STitle)
            If Msg = vbCancel Then
                Exit Sub
            Else
                Me.Cursor = Cursors.WaitCursor
                If Msg = vbYes Then S_Save()
            End If
        End If
        If Ok = True Then
            New_Edit(7) = True
            NumRec = 0
            Fill_Card()
            SCode.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The form closes without asking when Save is disabled or Users_Check(3) is False. After a
    ''' Yes, it closes only if the save succeeded.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Msg As Integer
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            Msg = MsgBox(LMessage(17), MsgBoxStyle.Question + vbYesNoCancel, STitle)
            If Msg = vbCancel Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If Msg = vbYes Then S_Save()
                Me.Cursor = Cursors.Default
                If Ok = True Then Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub
#End Region

#Region "Form Controls"

    ''' <summary>
    ''' Only the bare file name is kept, and the picture is always loaded from the Users_Text04
    ''' folder. A cancelled dialog returns an empty name, so nothing changes.
    ''' </summary>
    Private Sub Cmd_Photo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Photo.Click
        On Error Resume Next
        FrmMain.OpenFileDialog1.Filter = "JPEG Files|*.jpg|Bitmap Files|*.bmp|GIF Files|*.GIF|PNG Files|*.PNG"
        FrmMain.OpenFileDialog1.FileName = ""
        FrmMain.OpenFileDialog1.DefaultExt = "JPEG"
        FrmMain.OpenFileDialog1.Title = "Add a photo from file ..."
        FrmMain.OpenFileDialog1.ValidateNames = False
        FrmMain.OpenFileDialog1.InitialDirectory = Users_Text04
        FrmMain.OpenFileDialog1.ShowDialog()
        If FrmMain.OpenFileDialog1.FileName <> "" Then
            FileName = FrmMain.OpenFileDialog1.SafeFileName
            Cmd_Del.Enabled = True
            Picx1.Load(Users_Text04 & FileName)
        End If
    End Sub

    ''' <summary>
    ''' Clearing FileName means the next save writes an empty Note for this group.
    ''' </summary>
    Private Sub Cmd_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Del.Click
        FileName = ""
        Cmd_Del.Enabled = False
        Picx1.ImageLocation = ""
        Picx1.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the file with its associated program. A colour string in FileName is not a file, and
    ''' the error is ignored.
    ''' </summary>
    Private Sub Picx1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Picx1.DoubleClick
        On Error Resume Next
        If FileName <> "" Then Process.Start(Users_Text04 & FileName)
    End Sub

    ''' <summary>
    ''' Each shortcut focuses its button and sends Enter to it, so the button's own Click handler
    ''' and its checks run.
    ''' </summary>
    Private Sub FrmDORLEZO3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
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

    ''' <summary>
    ''' UserName is filled before Fill_Card so that the stored user name can be shown in it.
    ''' </summary>
    Private Sub FrmDORLEZO3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Text(UserName, "Stock_W", "UserName")
        LColor.BackColor = Color.White
        NumRec = T_NumRec
        Fill_Card()
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>
    ''' Blocks typed apostrophes in the code and name boxes. SqlStr still doubles any that arrive
    ''' another way.
    ''' </summary>
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, SName.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Choosing a colour replaces any picture name in FileName, so a group carries a picture or a
    ''' colour, not both. Each part is padded to three digits to form the 13-character pattern that
    ''' Fill_Card parses.
    ''' </summary>
    Private Sub LColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LColor.Click
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            FileName = Format(ColorDialog1.Color.R, "000") & "; " & Format(ColorDialog1.Color.G, "000") & "; " & Format(ColorDialog1.Color.B, "000")
            LColor.BackColor = Color.FromArgb(ColorDialog1.Color.R, ColorDialog1.Color.G, Format(ColorDialog1.Color.B, ""))
        End If
    End Sub

#End Region

End Class
