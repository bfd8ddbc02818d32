''' <summary>
''' Edits one currency row of ACC_Y, with Arabic titles and messages. Load copies the row number
''' from T_NumRec, Fill_Card fills the text boxes from that row, and S_Save stores them again.
''' S_Save first rejects a name already held by another row, adds an empty row when the card is new,
''' updates it, and spreads a changed name or symbol to Stock_A, ACC_A, ACC_B, Constants and the
''' user's currency settings. The methods share NumRec, Ok, LMoney and LRMoney. Ok reports the save
''' outcome to CmdNew_Click and CmdExit_Click, which ask about saving before they clear the card or
''' close the form.
''' </summary>
Public Class FrmDORLEZO4
    ''' <summary>
    ''' Row number shown on the card; stays 0 for a new card until S_Save assigns the number of a
    ''' newly added row.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Outcome of Is_Older and S_Save; the New and Exit handlers test it before clearing or
    ''' closing.
    ''' </summary>
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Name and symbol as last loaded or saved. Other tables name the currency by text, so a
    ''' change of either is carried to them on save.
    ''' </summary>
    Dim LMoney As String = ""
    Dim LRMoney As String = ""

    ''' <summary>
    ''' Hands back the shared command of the open database with this text and no parameters left
    ''' over. Values go in as parameters, added in the order they appear in the text.
    ''' </summary>
    Private Function Get_Cmd(ByVal Sql As String) As Object
        ' A DatabaseType of 0 or 1 uses the SQL Server or Access command as is; every other value
        ' takes the MySQL command, whose text is first passed through Replace_MySql.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = Sql
            GSQLCmd.Parameters.Clear()
            Return GSQLCmd
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = Sql
            AccessCmd.Parameters.Clear()
            Return AccessCmd
        Else
            MySQLCmd.CommandText = Replace_MySql(Sql)
            MySQLCmd.Parameters.Clear()
            Return MySQLCmd
        End If
    End Function

    ''' <summary>
    ''' Puts new-card defaults in place (1 for SolM and SolN, Users_Digits for SolO), then replaces
    ''' them from the row NumRec selects. Emptying LMoney and LRMoney first keeps a new card from
    ''' starting the rename step on save.
    ''' </summary>
    Private Sub Fill_Card()
        On Error Resume Next
        Money.Text = ""
        RMoney.Text = ""
        PMoney.Text = ""
        SolM.Text = "1"
        SolN.Text = "1"
        SolO.Text = Users_Digits
        LMoney = ""
        LRMoney = ""
        Me.Text = "بطاقة العملة / جديد"

        Dim DT As New DataTable
        Dim Cmd As Object = Get_Cmd("SELECT * FROM [ACC_Y] Where [Number] = @Number")
        Cmd.Parameters.AddWithValue("@Number", NumRec)
        ' Under On Error Resume Next, a read that fails leaves DT empty, so the defaults stay and
        ' Majed still runs.
        Dim DR As Object = Cmd.ExecuteReader()
        DT.Load(DR)
        DR.Close()
        Cmd.Parameters.Clear()

        ' NumRec 0 matches no row, leaving the new-card defaults.
        If DT.Rows.Count > 0 Then
            Money.Text = DT.Rows(0).Item("Money").ToString
            RMoney.Text = DT.Rows(0).Item("RMoney").ToString
            PMoney.Text = DT.Rows(0).Item("PMoney").ToString
            SolM.Text = DT.Rows(0).Item("SolM").ToString
            SolN.Text = DT.Rows(0).Item("SolN").ToString
            SolO.Text = DT.Rows(0).Item("SolO").ToString
            LMoney = Money.Text
            LRMoney = RMoney.Text
            ' The title adds the user who last saved the row and its LastDate, formatted with
            ' R_Date.
            Me.Text = "بطاقة العملة / " & DT.Rows(0).Item("UserName").ToString & " - " & Format(CDate(DT.Rows(0).Item("LastDate").ToString), R_Date)
        End If
        Majed()
    End Sub

    ''' <summary>
    ''' CmdSave mirrors New_Edit(5) and CmdNew mirrors Users_CheckL(141); the F9 and F10 shortcuts
    ''' check these Enabled flags.
    ''' </summary>
    Private Sub Majed()
        CmdSave.Enabled = New_Edit(5)
        CmdNew.Enabled = Users_CheckL(141)
    End Sub

    ''' <summary>
    ''' Ok is True when no currency has this name, or the one found is this record.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        Dim DT As New DataTable
        Dim Cmd As Object = Get_Cmd("SELECT [Number] FROM [ACC_Y] Where [Money] = @Money")
        Cmd.Parameters.AddWithValue("@Money", Money.Text)
        Dim DR As Object = Cmd.ExecuteReader()
        DT.Load(DR)
        DR.Close()
        Cmd.Parameters.Clear()
        If DT.Rows.Count = 0 Then
            Ok = True
        ElseIf DT.Rows(0).Item("Number") = NumRec Then
            Ok = True
        Else
            Ok = False
        End If
    End Sub

    Private Sub S_Save()
        On Error Resume Next
        Dim Cmd As Object
        ' Every path, including the empty-name and duplicate cases, reaches Close_Net at the end.
        Open_Net()
        If Money.Text.Trim = "" Then
            MsgBox("! أدخل العملة أولاً", MsgBoxStyle.Exclamation, STitle)
            Money.Focus()
            Money.SelectAll()
            Ok = False
        Else
            ' Checking the name before Add_Rec_Empty means a duplicate never creates an empty row.
            Is_Older()
            If Ok = True Then
                ' Once assigned, NumRec keeps this number, so a further save updates the same row.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(3, "ACC_Y")
                Cmd = Get_Cmd("UPDATE [ACC_Y] SET [Money] = @Money, [RMoney] = @RMoney, [PMoney] = @PMoney, [SolM] = @SolM, [SolN] = @SolN, [SolO] = @SolO, [UserName] = @UserName, [LastDate] = @LastDate Where [Number] = @Number")
                Cmd.Parameters.AddWithValue("@Money", Money.Text)
                Cmd.Parameters.AddWithValue("@RMoney", RMoney.Text)
                Cmd.Parameters.AddWithValue("@PMoney", PMoney.Text)
                Cmd.Parameters.AddWithValue("@SolM", Val(SolM.Text))
                Cmd.Parameters.AddWithValue("@SolN", Val(SolN.Text))
                ' Val yields 0 for text without a leading number; CInt then rounds SolO, so 1.7
                ' becomes 2.
                Cmd.Parameters.AddWithValue("@SolO", CInt(Val(SolO.Text)))
                Cmd.Parameters.AddWithValue("@UserName", Users_UserName)
                Cmd.Parameters.AddWithValue("@LastDate", Now.Date)
                Cmd.Parameters.AddWithValue("@Number", NumRec)
                Cmd.ExecuteNonQuery()
                Cmd.Parameters.Clear()

                ' Products, accounts and customers join the currency by its name (the stock views
                ' drop an item whose Money has no ACC_Y row), so a renamed currency is renamed there
                ' too, with the user settings that hold it as a default.
                If LMoney <> "" And (LMoney <> Money.Text Or LRMoney <> RMoney.Text) Then
                    For Each T As String In New String() {"Stock_A", "ACC_A", "ACC_B"}
                        Cmd = Get_Cmd("UPDATE [" & T & "] SET [Money] = @Money, [RMoney] = @RMoney Where [Money] = @LMoney")
                        Cmd.Parameters.AddWithValue("@Money", Money.Text)
                        Cmd.Parameters.AddWithValue("@RMoney", RMoney.Text)
                        Cmd.Parameters.AddWithValue("@LMoney", LMoney)
                        Cmd.ExecuteNonQuery()
                        Cmd.Parameters.Clear()
                    Next
                    For Each T As String In New String() {"Money", "SalePriceE"}
                        ' Constants stores names only, in Money and SalePriceE, so each column is
                        ' matched on the old name on its own and gets no symbol.
                        Cmd = Get_Cmd("UPDATE [Constants] SET [" & T & "] = @Money Where [" & T & "] = @LMoney")
                        Cmd.Parameters.AddWithValue("@Money", Money.Text)
                        Cmd.Parameters.AddWithValue("@LMoney", LMoney)
                        Cmd.ExecuteNonQuery()
                        Cmd.Parameters.Clear()
                    Next
                    If Users_Money1 = LMoney Then Users_Money1 = Money.Text
                End If
                ' This check runs on each save, so the session's symbol and SolM track the card
                ' whenever it is the user's currency.
                If Users_Money1 = Money.Text Then
                    Users_RmzMoney1 = RMoney.Text
                    Users_SolM1 = Val(SolM.Text)
                End If

                ' The saved name and symbol become the baseline, so an unchanged second save skips
                ' the rename step.
                LMoney = Money.Text
                LRMoney = RMoney.Text
                Is_Save(5) = True
                Money.Focus()
            Else
                MsgBox("! هذه العملة موجودة مسبقاً", MsgBoxStyle.Exclamation, STitle)
                Money.Focus()
                Money.SelectAll()
                Ok = False
            End If
        End If
        Close_Net()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Set before the prompt; a failed save sets it False and keeps the card.
        Ok = True

        ' No prompt unless saving is allowed and Users_Check(0) is True; in that case the card
        ' clears directly. Choosing No keeps Ok True and discards the edits.
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            Dim X As Integer = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If X = vbCancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If X = vbYes Then S_Save()
        End If

        If Ok = True Then
            ' Setting New_Edit(5) before Fill_Card lets Majed enable CmdSave for the blank card.
            New_Edit(5) = True
            NumRec = 0
            Fill_Card()
            Money.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Cancel stays on the form, No closes without saving, and Yes closes only when S_Save
        ' leaves Ok True.
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            Dim X As Integer = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If X = vbCancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If X = vbYes Then S_Save()
            Me.Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmDORLEZO4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape, F9 and F10 trigger Exit, New and Save by focusing the button and sending Enter;
        ' F9 and F10 are ignored while their button is disabled.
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

    Private Sub FrmDORLEZO4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A T_NumRec of 0 opens a blank card.
        NumRec = T_NumRec
        Fill_Card()
    End Sub

    Private Sub Money_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Money.KeyDown, RMoney.KeyDown, PMoney.KeyDown, SolM.KeyDown, SolN.KeyDown
        ' Pressing Enter in these boxes moves the focus to the next control in tab order.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

End Class
