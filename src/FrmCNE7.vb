''' <summary>
''' A single-record editor for the ACC_Z table, where each row holds a section name with the user
''' and date of its last change. On load, Fill_Card reads the row chosen by T_NumRec through
''' whichever of three command and reader pairs DatabaseType selects. S_Save writes it back and
''' creates the row first if needed. When an existing name changes, S_Save also rewrites matching
''' Mensure values in Stock_A and Stock_G. The new and exit handlers can offer a save first and go
''' on only if the shared Ok flag is still True afterwards.
''' </summary>
Public Class FrmCNE7
    ''' <summary>
    ''' Record key of the shown row; 0 means no ACC_Z row exists yet, so the next save creates one.
    ''' </summary>
    Dim NumRec As Long = 0
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Section name as last loaded or saved; S_Save compares it with the typed name to detect a
    ''' rename.
    ''' </summary>
    Dim LRas As String = ""
    Private Sub Fill_Card()
        On Error Resume Next
        '*******************
        Ras.Text = ""
        LRas = ""
        Me.Text = "Section Card / New"
        ' DatabaseType 0, 1 and 2 pick the command and reader globals; each branch runs the same
        ' query and fills the same fields.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "SELECT * FROM ACC_Z Where [Number] = " & NumRec
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            ' With no matching row, for example NumRec = 0, Ras and LRas stay blank and the title
            ' keeps "New".
            If GDR.HasRows Then
                UserName.Text = GDR("UserName")
                LRas = GDR("Ras")
                Ras.Text = GDR("Ras")
                Me.Text = "Section Card / " & GDR("LastDate")
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "SELECT * FROM ACC_Z Where [Number] = " & NumRec
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                UserName.Text = AccessDR("UserName")
                Ras.Text = AccessDR("Ras")
                LRas = AccessDR("Ras")
                Me.Text = "Section Card / " & AccessDR("LastDate")
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "SELECT * FROM ACC_Z Where Number = " & NumRec
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                UserName.Text = MyDR("UserName")
                Ras.Text = MyDR("Ras")
                LRas = MyDR("Ras")
                Me.Text = "Section Card / " & MyDR("LastDate")
            End If
            MyDR.Close()
        End If
        Majed()
    End Sub
    Private Sub Majed()
        CmdSave.Enabled = New_Edit(4)
        CmdNew.Enabled = Users_CheckL(145)
    End Sub
    Private Sub S_Save()
        On Error Resume Next
        ' /////////////////////////////////////// '
        Open_Net()
        ' /////////////////////////////////////// '
        If Ras.Text.Trim = "" Then
            MsgBox("Type the section name !", MsgBoxStyle.Exclamation, STitle)
            Ras.Focus()
            Ras.SelectAll()
            ' Clearing Ok stops CmdNew_Click and CmdExit_Click from discarding the card after this
            ' failed save.
            Ok = False
        Else
            ' The row is created only on the first save, so later saves of the same card update
            ' that row.
            If NumRec = 0 Then NumRec = Add_Rec_Empty(9, "ACC_Z")
            ' Single quotes are doubled to stay inside the SQL literals, so "O'Neil" is sent as
            ' 'O''Neil'.
            Data_UpDate("ACC_Z", "[Ras] = '" & Ras.Text.Replace("'", "''") & "', " & _
                                "[UserName] = '" & UserName.Text.Replace("'", "''") & "', " & _
                                "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            ' Renaming "Box" to "Carton" turns every Mensure 'Box' into 'Carton'; a blank LRas
            ' means the card was new, so nothing is renamed.
            If LRas <> "" And LRas <> Ras.Text Then
                Data_UpDate("Stock_A", "[Mensure] = '" & Ras.Text.Replace("'", "''") & "'", " Where [Mensure] = '" & LRas.Replace("'", "''") & "'")
                Data_UpDate("Stock_G", "[Mensure] = '" & Ras.Text.Replace("'", "''") & "'", " Where [Mensure] = '" & LRas.Replace("'", "''") & "'")
            End If
            Is_Save(4) = True
            Ras.Focus()
            ' Updating LRas keeps a repeated save from renaming the stock rows again.
            LRas = Ras.Text
        End If
        ' /////////////////////////////////////// '
        Close_Net()
        ' /////////////////////////////////////// '
    End Sub
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' AbortRetryIgnore plus OkCancel adds up to the Yes/No/Cancel buttons: 2 is Cancel and
            ' stops here, 6 is Yes and saves first, 7 is No and goes on without saving.
            Dim Lmsg As Integer = MsgBox(LMessage(18), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.Question, STitle)
            If Lmsg = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If Lmsg = 6 Then S_Save()
        End If
        ' Ok is still True unless S_Save rejected an empty name.
        If Ok = True Then
            New_Edit(4) = True
            NumRec = 0
            Call Fill_Card()
            Me.Ras.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        Call S_Save()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            Dim Lmsg As Integer = MsgBox(LMessage(17), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.Question, STitle)
            If Lmsg = 2 Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If Lmsg = 6 Then S_Save()
            Me.Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmCNE7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Each shortcut focuses a button and sends Enter, which clicks that button.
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
    Private Sub FrmCNE7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Read_Printer(UserName)
        ' T_NumRec selects the record to open; 0 opens a blank card.
        NumRec = T_NumRec
        Call Fill_Card()
    End Sub
    Private Sub Ras_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Ras.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub Ras_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Ras.KeyPress
        ' Blocking typed apostrophes keeps most quotes out of the name, though S_Save still
        ' escapes any that get in.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
End Class
