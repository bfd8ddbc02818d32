''' <summary>
''' Edits one ACC_B row chosen by NumRec. Fill_Card clears every box and reads the row into the
''' shared DataSet. It then copies the row's columns into the boxes, or asks Read_SCode for a fresh
''' code when no row matches. S_Save requires a name and rejects a code held by another row through
''' Is_Older. It inserts an empty row when NumRec is 0, writes every field back, and pushes a
''' changed code or name into four linked tables. The Ok field carries the outcome of Is_Older and
''' S_Save to the New and Exit handlers, which clear or close only while Ok stays True.
''' </summary>
Public Class FrmANA5
    Dim Ok As Boolean
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the row shown on the card; 0 means the row does not exist yet, and S_Save replaces
    ''' it with the number Add_Rec_Empty returns.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Code and name as last loaded or saved; S_Save compares them with the boxes to decide whether
    ''' linked tables need the new values, and an empty LCode skips that step.
    ''' </summary>
    Dim LCode As String
    Dim LName As String
    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal, e.g. ab'c becomes
    ''' ab''c.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function
    Private Sub Fill_Card()
        ' With On Error Resume Next a failed read or conversion skips only the failing statement,
        ' so boxes keep the blank defaults set below.
        On Error Resume Next

        Addr1.Text = ""
        Addr2.Text = ""
        Addr3.Text = ""
        Addr4.Text = ""
        Addr5.Text = ""
        Addr6.Text = ""
        KindR.Text = "0"
        Fax.Text = ""

        SName.Text = ""

        Phone1.Text = ""
        Phone2.Text = ""
        Phone3.Text = ""

        Note.Text = ""

        SCode.Text = ""
        LCode = ""
        LName = ""

        Maden.Text = 0
        Daen.Text = 0
        Rased.Text = 0
        SRased.Text = ""

        Identity.Text = ""

        ' When no row matches, the Else branch fills SCode with a generated code and the other
        ' boxes stay at their blank defaults.
        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & NumRec, "ACC_B", DS)
        If DS.Tables("ACC_B").Rows.Count > 0 Then
            LCode = DS.Tables("ACC_B").Rows(0)("Code").ToString
            LName = DS.Tables("ACC_B").Rows(0)("Name").ToString

            SName.Text = DS.Tables("ACC_B").Rows(0)("Name").ToString
            SCode.Text = DS.Tables("ACC_B").Rows(0)("Code").ToString

            Note.Text = DS.Tables("ACC_B").Rows(0)("Note").ToString

            Phone1.Text = DS.Tables("ACC_B").Rows(0)("Phone1").ToString
            Phone2.Text = DS.Tables("ACC_B").Rows(0)("Phone2").ToString
            Phone3.Text = DS.Tables("ACC_B").Rows(0)("Phone3").ToString
            Fax.Text = DS.Tables("ACC_B").Rows(0)("Fax").ToString

            KindR.Text = DS.Tables("ACC_B").Rows(0)("KindR").ToString

            Addr1.Text = DS.Tables("ACC_B").Rows(0)("Addr1").ToString
            Addr2.Text = DS.Tables("ACC_B").Rows(0)("Addr2").ToString
            Addr3.Text = DS.Tables("ACC_B").Rows(0)("Addr3").ToString
            Addr4.Text = DS.Tables("ACC_B").Rows(0)("Addr4").ToString
            Addr5.Text = DS.Tables("ACC_B").Rows(0)("Addr5").ToString
            Addr6.Text = DS.Tables("ACC_B").Rows(0)("Addr6").ToString

            Maden.Text = DS.Tables("ACC_B").Rows(0)("Maden").ToString
            Daen.Text = DS.Tables("ACC_B").Rows(0)("Daen").ToString
            Rased.Text = DS.Tables("ACC_B").Rows(0)("Rased").ToString
            SRased.Text = DS.Tables("ACC_B").Rows(0)("SRased").ToString

            Identity.Text = DS.Tables("ACC_B").Rows(0)("Identity").ToString

            ' The caption joins UserName and LastDate formatted with R_Date; if CDate cannot
            ' convert LastDate, the error skips this whole statement and the caption keeps its
            ' previous text.
            Me.Text = "بطاقة زبون / " & DS.Tables("ACC_B").Rows(0)("UserName").ToString & " - " & CStr(Format(CDate(DS.Tables("ACC_B").Rows(0)("LastDate").ToString), R_Date))
        Else
            SCode.Text = Read_SCode("", "", "", "", True, "ACC_B")
        End If
        ' DS is a form field reused by every call, so its rows are cleared here and the next call
        ' starts from an empty ACC_B table.
        DS.Clear()
        Majed()
    End Sub
    ''' <summary>
    ''' Called at the end of Fill_Card and after each successful save, so the buttons and the four
    ''' balance boxes always reflect the current New_Edit and Users_CheckL results; Users_CheckL(6)
    ''' shows or hides all four together.
    ''' </summary>
    Private Sub Majed()
        CmdSave.Enabled = New_Edit(1)
        CmdNew.Enabled = Users_CheckL(3)

        Maden.Visible = Users_CheckL(6)
        Daen.Visible = Users_CheckL(6)
        Rased.Visible = Users_CheckL(6)
        SRased.Visible = Users_CheckL(6)
    End Sub
    ''' <summary>
    ''' Sets Ok to True when no customer has this code or when the one that has it is this record.
    ''' Sets it to False when another record has it. Only the first matching row is read. On an
    ''' error, Ok is False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' The same lookup is written once for each DatabaseType 0, 1 and 2, each with its own
        ' shared command and reader; any other value leaves Ok unchanged unless an error occurred.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_B] Where [Code] = '" & SqlText(SCode.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            ' Each branch closes its reader before leaving, since the reader is held in a shared
            ' field that later calls reuse.
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] From [ACC_B] Where [Code] = '" & SqlText(SCode.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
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
            MySQLCmd.CommandText = "Select Number From ACC_B Where Code = '" & SqlText(SCode.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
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
        If Err.Number <> 0 Then Ok = False
    End Sub
    Private Sub S_Save()
        ' Open_Net here is matched by Close_Net on every exit: the early exit after a failed
        ' update calls it itself, and all other paths reach the final line.
        On Error Resume Next

        Open_Net()
        ' A blank code is replaced before the checks, so a save with an empty code box still gets
        ' a code.
        If SCode.Text.Trim = "" Then
            SCode.Text = Read_SCode("", "", "", "", True, "ACC_B")
        End If
        ' Setting Ok to False here tells CmdNew_Click and CmdExit_Click not to clear or close the
        ' card.
        If SName.Text.Trim = "" Then
            MsgBox("أدخل إسم الزبون أولاً", MsgBoxStyle.Exclamation, STitle)
            SName.Focus()
            Ok = False
        Else
            Is_Older()
            If Ok Then
                ' Errors left by earlier steps under On Error Resume Next would still be in Err;
                ' clearing it makes the test after the update reflect only Add_Rec_Empty and
                ' Data_UpDate.
                Err.Clear()
                ' For a new card the row is created first and NumRec takes its number, so the
                ' update below and any later save target that row.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(19, "ACC_B")
                ' All boxes are written in one update keyed on NumRec. Text passes through
                ' SqlText, while KindR goes through Val, so 12x is stored as 12 and non-numeric
                ' text as 0. Mos, SP, CodeR, NameR, UserName and LastDate come from fixed values,
                ' Users_Code13, Users_Name13, Users_UserName and today's date in S_Date format,
                ' not from the boxes.
                Data_UpDate("ACC_B", "[Mos] = 2, " & _
                "[Code] = '" & SqlText(SCode.Text) & "', " & _
                "[Name] = '" & SqlText(SName.Text) & "', " & _
                "[CodeR] = '" & Users_Code13 & "', " & _
                "[NameR] = '" & Users_Name13 & "', " & _
                "[Note] = '" & SqlText(Note.Text) & "', " & _
                "[Phone1] = '" & SqlText(Phone1.Text) & "', " & _
                "[Phone2] = '" & SqlText(Phone2.Text) & "', " & _
                "[Phone3] = '" & SqlText(Phone3.Text) & "', " & _
                "[Fax] = '" & SqlText(Fax.Text) & "', " & _
                "[KindR] = '" & Val(KindR.Text) & "', " & _
                "[Identity] = '" & SqlText(Identity.Text) & "', " & _
                "[Addr1] = '" & SqlText(Addr1.Text) & "', " & _
                "[Addr2] = '" & SqlText(Addr2.Text) & "', " & _
                "[Addr3] = '" & SqlText(Addr3.Text) & "', " & _
                "[Addr4] = '" & SqlText(Addr4.Text) & "', " & _
                "[Addr5] = '" & SqlText(Addr5.Text) & "', " & _
                "[Addr6] = '" & SqlText(Addr6.Text) & "', " & _
                "[SP] = " & Change_To_String(False) & ", " & _
                "[UserName] = '" & Users_UserName & "', " & _
                "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                ' On failure the error text is shown and the method leaves before LCode and LName
                ' move; Ok is False, so callers keep the card open.
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                    Ok = False
                    Close_Net()
                    Exit Sub
                End If
                Is_Save(1) = True
                ' Linked rows in ACC_E, ACC_K, Stock_F and Stock_L are rewritten only when the
                ' card had a loaded code and the code or name now differs. For example, LCode C1
                ' with SCode C2 triggers it, while saving unchanged values does not. Only rows
                ' with a non-empty CCode and NCustomer equal to NumRec change.
                If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text) Then
                    Data_UpDate("ACC_E", "[CCode] = '" & SqlText(SCode.Text) & "', " & _
                    "[Customer] = '" & SqlText(SName.Text) & "'", " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                    Data_UpDate("ACC_K", "[CCode] = '" & SqlText(SCode.Text) & "', " & _
                    "[Customer] = '" & SqlText(SName.Text) & "'", " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                    Data_UpDate("Stock_F", "[CCode] = '" & SqlText(SCode.Text) & "', " & _
                    "[Customer] = '" & SqlText(SName.Text) & "'", " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                    Data_UpDate("Stock_L", "[CCode] = '" & SqlText(SCode.Text) & "', " & _
                    "[Customer] = '" & SqlText(SName.Text) & "'", " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                End If
                SCode.Focus()
                ' The saved values become the new baseline, so a second save without edits skips
                ' the linked-table updates.
                LCode = SCode.Text
                LName = SName.Text
                Majed()
            Else
                ' Is_Older found the code on another row: nothing is written, a new code is
                ' generated, and the user must save again.
                MsgBox("رمز الزبون المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                SCode.Text = Read_SCode("", "", "", "", True, "ACC_B")
                SCode.Focus()
                Ok = False
            End If
        End If
        Close_Net()
    End Sub
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts True, so when no prompt appears or the user answers No, the card is cleared.
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            ' OkCancel (1) plus AbortRetryIgnore (2) gives style 3, a Yes/No/Cancel box; T_NumRec
            ' holds the answer: 2 is Cancel, 6 is Yes and saves, 7 is No and discards the edits.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.OkCancel + MsgBoxStyle.ApplicationModal + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, STitle)
            ' Cancel leaves before the wait cursor is set, so nothing else changes.
            If T_NumRec = 2 Then
                Exit Sub
            Else
                Me.Cursor = Cursors.WaitCursor
                If T_NumRec = 6 Then
                    S_Save()
                End If
            End If
        End If
        ' A failed or refused save leaves Ok False and keeps the current card; otherwise NumRec 0
        ' makes Fill_Card show a blank card with a generated code.
        If Ok Then
            New_Edit(1) = True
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
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Without save rights the form closes at once; otherwise the same Yes/No/Cancel choice as
        ' in CmdNew_Click decides, and a failed save keeps the form open.
        If CmdSave.Enabled And Users_Check(3) Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.OkCancel + MsgBoxStyle.ApplicationModal + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, STitle)
            If T_NumRec = 2 Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If T_NumRec = 6 Then
                    S_Save()
                End If
                Me.Cursor = Cursors.Default
                If Ok = True Then Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Escape, F9 and F10 press Exit, New and Save by focusing the button and sending Enter; F9 and
    ''' F10 do nothing while their button is disabled.
    ''' </summary>
    Private Sub FrmANA5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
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

    ''' <summary>
    ''' NumRec is taken from the shared T_NumRec before Fill_Card runs; Read_Text_Where is called
    ''' only for the first four address boxes.
    ''' </summary>
    Private Sub FrmANA5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Read_Text_Where(Addr1, "ACC_B", "Addr1", " Where Allow = 0")
        Read_Text_Where(Addr2, "ACC_B", "Addr2", " Where Allow = 0")
        Read_Text_Where(Addr3, "ACC_B", "Addr3", " Where Allow = 0")
        Read_Text_Where(Addr4, "ACC_B", "Addr4", " Where Allow = 0")
        NumRec = T_NumRec
        Fill_Card()
    End Sub
    ''' <summary>
    ''' Enter moves focus to the next control; Note is not in the list, so Enter there is left to
    ''' that box.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, Identity.KeyDown, KindR.KeyDown, Addr1.KeyDown, Addr2.KeyDown, Addr3.KeyDown, Addr4.KeyDown, Addr5.KeyDown, Addr6.KeyDown, Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, Fax.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' A typed apostrophe is discarded in every listed box, Note included.
    ''' </summary>
    Private Sub SName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SName.KeyPress, SCode.KeyPress, Identity.KeyPress, KindR.KeyPress, Note.KeyPress, Addr1.KeyPress, Addr2.KeyPress, Addr3.KeyPress, Addr4.KeyPress, Addr5.KeyPress, Addr6.KeyPress, Phone1.KeyPress, Phone2.KeyPress, Phone3.KeyPress, Fax.KeyPress
        If e.KeyChar = "'" Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Each label click opens FrmKey holding the field's text and copies the edited text back only
    ''' when the dialog returns OK; the same pattern repeats for every label below.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = SCode.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SCode.Text = KBD.Text1.Text
    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = SName.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SName.Text = KBD.Text1.Text
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = KindR.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then KindR.Text = KBD.Text1.Text
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Identity.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Identity.Text = KBD.Text1.Text
    End Sub

    Private Sub Label24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label24.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Note.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Note.Text = KBD.Text1.Text
    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Phone1.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Phone1.Text = KBD.Text1.Text
    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Phone2.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Phone2.Text = KBD.Text1.Text
    End Sub

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label9.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Phone3.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Phone3.Text = KBD.Text1.Text
    End Sub

    Private Sub Label26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label26.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Fax.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Fax.Text = KBD.Text1.Text
    End Sub

    ''' <summary>
    ''' Labels 16 and 27 to 31 map to Addr1 through Addr6 in that order.
    ''' </summary>
    Private Sub Label16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label16.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Addr1.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr1.Text = KBD.Text1.Text
    End Sub

    Private Sub Label27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label27.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Addr2.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr2.Text = KBD.Text1.Text
    End Sub

    Private Sub Label28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label28.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Addr3.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr3.Text = KBD.Text1.Text
    End Sub

    Private Sub Label29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label29.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Addr4.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr4.Text = KBD.Text1.Text
    End Sub

    Private Sub Label30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label30.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Addr5.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr5.Text = KBD.Text1.Text
    End Sub

    Private Sub Label31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label31.Click
        On Error Resume Next
        Dim KBD As New FrmKey
        KBD.Text1.Text = Addr6.Text
        If KBD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr6.Text = KBD.Text1.Text
    End Sub
End Class
