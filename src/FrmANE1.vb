''' <summary>
''' A single account card in table ACC_A: it loads one row by its Number into text boxes, and lets
''' the user create a new record, save or leave. Fill_Card reads the row given by NumRec and then
''' calls Majed to set button and field access. S_Save runs Is_Older to check that the code is not
''' used by another row, creates an empty row when NumRec is 0, and writes every field. When the
''' code or name of an existing account changes, S_Save also rewrites them in related tables. The Ok
''' field carries the result of Is_Older and S_Save back to the New and Exit handlers.
''' </summary>
Public Class FrmANE1
    ''' <summary>
    ''' Shared success flag, set by Is_Older and S_Save and read by CmdNew_Click and CmdExit_Click
    ''' to decide whether to go on.
    ''' </summary>
    Dim Ok As Boolean
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the record shown; 0 means a new card that has no ACC_A row yet, so the first save
    ''' must create one.
    ''' </summary>
    Dim NumRec As Long = 0

    ''' <summary>
    ''' Code and name as last loaded or saved; S_Save compares them with the boxes to detect a
    ''' rename that must be copied to related tables.
    ''' </summary>
    Dim LCode As String
    Dim LName As String
    ''' <summary>
    ''' Every box is blanked first, so a card whose number has no row shows empty fields with zero
    ''' amounts instead of the previous record.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        Addr1.Text = ""
        Addr2.Text = ""
        Addr3.Text = ""
        Addr4.Text = ""

        Addr5.Text = ""
        Addr6.Text = ""
        EMail.Text = ""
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
        SRasedE.Text = ""

        ' With NumRec 0 the query matches nothing, so a new card falls through to the Else branch
        ' and gets a generated code.
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumRec, "ACC_A", DS)

        If DS.Tables("ACC_A").Rows.Count > 0 Then
            ' LCode and LName are set only when a row exists, so they stay empty for a new card
            ' and S_Save skips the rename step on its first save.
            LCode = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            LName = DS.Tables("ACC_A").Rows(0).Item("Name").ToString

            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            SCode.Text = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            Note.Text = DS.Tables("ACC_A").Rows(0).Item("Note").ToString

            Phone1.Text = DS.Tables("ACC_A").Rows(0).Item("Phone1").ToString
            Phone2.Text = DS.Tables("ACC_A").Rows(0).Item("Phone2").ToString
            Phone3.Text = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
            Fax.Text = DS.Tables("ACC_A").Rows(0).Item("Fax").ToString
            EMail.Text = DS.Tables("ACC_A").Rows(0).Item("EMail").ToString

            Addr1.Text = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
            Addr2.Text = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
            Addr3.Text = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
            Addr4.Text = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
            Addr5.Text = DS.Tables("ACC_A").Rows(0).Item("Addr5").ToString

            Addr6.Text = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString

            Maden.Text = DS.Tables("ACC_A").Rows(0).Item("Maden").ToString
            Daen.Text = DS.Tables("ACC_A").Rows(0).Item("Daen").ToString
            Rased.Text = DS.Tables("ACC_A").Rows(0).Item("Rased").ToString
            SRasedE.Text = DS.Tables("ACC_A").Rows(0).Item("SRasedE").ToString

            ' The title shows the user and last date stored on the row; under On Error Resume Next
            ' an empty or unparsable LastDate makes CDate fail and the title is left as it was.
            Me.Text = "Account Card / " & DS.Tables("ACC_A").Rows(0).Item("UserName").ToString & " - " & Format(CDate(DS.Tables("ACC_A").Rows(0).Item("LastDate").ToString), R_Date)
        Else
            SCode.Text = Read_SCode("", "", "", "", True, "ACC_A")
        End If
        ' Clearing the rows after reading keeps the Rows.Count test on the next call from seeing
        ' this record.
        DS.Clear()
        Majed()
    End Sub
    Private Sub Majed()
        ' Save follows the New_Edit(0) flag and New follows Users_CheckL(3); Maden, Daen, Rased
        ' and SRasedE all share the Users_CheckL(6) check, so they are shown or hidden together.
        CmdSave.Enabled = New_Edit(0)
        CmdNew.Enabled = Users_CheckL(3)

        Maden.Visible = Users_CheckL(6)
        Daen.Visible = Users_CheckL(6)
        Rased.Visible = Users_CheckL(6)
        SRasedE.Visible = Users_CheckL(6)
    End Sub
    ''' <summary>
    ''' Escapes text for a quoted SQL literal. "O'Neil" becomes "O''Neil"; for DatabaseType 2, "a\b"
    ''' also becomes "a\\b".
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If DatabaseType = 2 Then Value = Replace(Value, "\", "\\")
        Return Replace(Value, "'", "''")
    End Function
    ''' <summary>
    ''' Sets Ok to True when no ACC_A row has this code, or when the first matching row is the
    ''' record being edited. Each of the three database types runs the same test on its own command
    ''' and reader.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            Else
                ' Only the first row read is compared, so the test relies on at most one row
                ' holding a given code.
                If GDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf GDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            Else
                If AccessDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number From ACC_A Where Code = '" & SqlText(SCode.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            Else
                If MyDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
        End If
        ' Any error in the branches above, such as a failed query, is treated as a clash, so
        ' S_Save will not write.
        If Err.Number <> 0 Then Ok = False
    End Sub
    Private Sub S_Save()
        On Error Resume Next
        ' Open_Net and Close_Net bracket the save; every early exit jumps to label 10, so the
        ' connection is closed on every path.
        Open_Net()

        ' A blank code is filled with a generated one instead of being rejected; a blank name
        ' stops the save with Ok False.
        If SCode.Text.Trim = "" Then SCode.Text = Read_SCode("", "", "", "", True, "ACC_A")
        If SName.Text.Trim = "" Then
            MsgBox("Type account name !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
            SName.Focus()
            Ok = False
            GoTo 10
        End If

        Is_Older()
        If Ok = True Then
            ' Clears errors left from earlier steps so the test after Data_UpDate reflects only
            ' that update.
            Err.Clear()
            If NumRec = 0 Then
                ' A new card first gets an empty ACC_A row, and its returned number becomes
                ' NumRec, so the update below and any later save target that row.
                NumRec = Add_Rec_Empty(10, "ACC_A")
            End If
            ' [Mos] is always written as 4 and [LastDate] as today's date without time in S_Date
            ' format; the current user is stored in CodeR, NameR and UserName.
            Data_UpDate("ACC_A", "[Mos] = 4, [Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "', [CodeR] = '" & SqlText(Users_Code13) & "', [NameR] = '" & SqlText(Users_Name13) & "', [Note] = '" & SqlText(Note.Text) & "', [Phone1] = '" & SqlText(Phone1.Text) & "', [Phone2] = '" & SqlText(Phone2.Text) & "', [Phone3] = '" & SqlText(Phone3.Text) & "', [Fax] = '" & SqlText(Fax.Text) & "', [EMail] = '" & SqlText(EMail.Text) & "', [Addr1] = '" & SqlText(Addr1.Text) & "', [Addr2] = '" & SqlText(Addr2.Text) & "', [Addr3] = '" & SqlText(Addr3.Text) & "', [Addr4] = '" & SqlText(Addr4.Text) & "', [Addr5] = '" & SqlText(Addr5.Text) & "', [Addr6] = '" & SqlText(Addr6.Text) & "', [Tools] = " & Change_To_String(False) & ", [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            If Err.Number <> 0 Then Ok = False : MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : GoTo 10
            Is_Save(0) = True

            ' Runs only for a record that was loaded or saved before (LCode not empty) whose code
            ' or name changed. Related rows are matched by NumCode fields holding NumRec, except
            ' Stock_D, which stores only the code and is matched on the old code LCode.
            If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text) Then
                Data_UpDate("ACC_E", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                Data_UpDate("ACC_K", "[Code1] = '" & SqlText(SCode.Text) & "', [Name1] = '" & SqlText(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)
                Data_UpDate("ACC_K", "[Code2] = '" & SqlText(SCode.Text) & "', [Name2] = '" & SqlText(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)
                Data_UpDate("ACC_K", "[Code3] = '" & SqlText(SCode.Text) & "', [Name3] = '" & SqlText(SName.Text) & "'", " Where [Code3] <> '' And [NumCode3] = " & NumRec)
                Data_UpDate("Stock_D", "[CodeA] = '" & SqlText(SCode.Text) & "'", " Where [CodeA] = '" & SqlText(LCode) & "'")
                Data_UpDate("Stock_F", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                Data_UpDate("Stock_L", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
            End If

            SCode.Focus()
            ' Taking the saved values as the new baseline keeps the next save from repeating the
            ' rename updates.
            LCode = SCode.Text
            LName = SName.Text
            Majed()
        Else
            ' On a code clash nothing is written; a fresh code is put in the box, and Ok False
            ' makes New or Exit stop so the user can save again.
            MsgBox("Account code entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, STitle)
            SCode.Text = Read_SCode("", "", "", "", True, "ACC_A")
            SCode.Focus()
            Ok = False
        End If
10:    Close_Net()
    End Sub
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        ' OkCancel plus AbortRetryIgnore adds to the YesNoCancel style, so the result is Cancel
        ' (2), Yes (6) or No; it is stored in the shared T_NumRec.
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, STitle)
            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' Choosing No skips the save but Ok stays True, so the card is still cleared and
            ' unsaved edits are dropped.
            If T_NumRec = 6 Then S_Save()
        End If

        ' After a failed save Ok is False, so the current card stays on screen.
        If Ok = True Then
            New_Edit(0) = True
            NumRec = 0
            Fill_Card(False)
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
        ' Exit asks only when saving is allowed and Users_Check(3) holds; otherwise it closes at
        ' once without asking.
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, STitle)
            If T_NumRec = 2 Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save()
            Me.Cursor = Cursors.Default
            ' The form closes only if the save succeeded or the user chose No.
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmANE1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Shortcuts focus a button and send Enter to click it: Escape for Exit, F9 for New, F10
        ' for Save, the last two only while that button is enabled.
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
    Private Sub FrmANE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Text(Addr1, "ACC_A", "Addr1")
        Read_Text(Addr2, "ACC_A", "Addr2")
        Read_Text(Addr3, "ACC_A", "Addr3")
        Read_Text(Addr4, "ACC_A", "Addr4")
        ' The record number comes from the shared T_NumRec set before the form opens; 0 opens an
        ' empty new card.
        NumRec = T_NumRec
        Fill_Card(True)
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
        SName.KeyDown, SCode.KeyDown, Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, Fax.KeyDown, EMail.KeyDown, Addr1.KeyDown, Addr2.KeyDown, Addr3.KeyDown, Addr4.KeyDown, Addr5.KeyDown, Addr6.KeyDown
        ' Enter moves to the next control in tab order for the listed boxes; Note is not among
        ' them.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' Only Backspace (8), the hyphen (45) and the digits 0 to 9 (48 to 57) are accepted in the
        ' code box.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SName.KeyPress, Phone1.KeyPress, Phone2.KeyPress, Phone3.KeyPress, Fax.KeyPress, EMail.KeyPress, Note.KeyPress, Addr1.KeyPress, Addr2.KeyPress, Addr3.KeyPress, Addr4.KeyPress, Addr5.KeyPress, Addr6.KeyPress
        ' A typed apostrophe is dropped in these boxes; SqlText still escapes quotes that arrive
        ' in other ways.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Each label click opens FrmKey with the field's current text and copies the edited text back
    ''' only when that dialog returns OK; Cancel leaves the field as it was.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = SCode.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SCode.Text = F.Text1.Text
    End Sub
    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = SName.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SName.Text = F.Text1.Text
    End Sub
    Private Sub Label24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label24.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Note.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Note.Text = F.Text1.Text
    End Sub
    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Phone1.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Phone1.Text = F.Text1.Text
    End Sub
    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Phone2.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Phone2.Text = F.Text1.Text
    End Sub
    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label9.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Phone3.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Phone3.Text = F.Text1.Text
    End Sub
    Private Sub Label26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label26.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Fax.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Fax.Text = F.Text1.Text
    End Sub
    Private Sub Label10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label10.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = EMail.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then EMail.Text = F.Text1.Text
    End Sub
    ''' <summary>
    ''' Label16 and Labels 27 to 31 edit the six address boxes Addr1 to Addr6 in order, using the
    ''' same FrmKey round trip.
    ''' </summary>
    Private Sub Label16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label16.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Addr1.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr1.Text = F.Text1.Text
    End Sub
    Private Sub Label27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label27.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Addr2.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr2.Text = F.Text1.Text
    End Sub
    Private Sub Label28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label28.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Addr3.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr3.Text = F.Text1.Text
    End Sub
    Private Sub Label29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label29.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Addr4.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr4.Text = F.Text1.Text
    End Sub
    Private Sub Label30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label30.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Addr5.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr5.Text = F.Text1.Text
    End Sub
    ''' <summary>
    ''' Addr6 is filled from the ACC_A Addr6 column in Fill_Card and written back by S_Save like the
    ''' other address boxes.
    ''' </summary>
    Private Sub Label31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label31.Click
        On Error Resume Next
        Dim F As New FrmKey
        F.Text1.Text = Addr6.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr6.Text = F.Text1.Text
    End Sub
End Class
