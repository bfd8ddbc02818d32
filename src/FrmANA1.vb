' Shows and edits a single account card stored in the ACC_A table, including its code, name,
' contacts, addresses, note and read-only balance boxes. Load takes the record number from the
' shared T_NumRec and calls Fill_Card to fill the controls, or to start a new card with a
' generated code when no row matches. S_Save checks that the code is not used by another record,
' creates the row if needed, and writes it back. On a rename, S_Save also copies the new code and
' name into the linked tables. The form-level Ok flag passes the outcome of S_Save and Is_Older
' back to the New and Exit handlers, which proceed only when Ok is True.
Imports System.Data
Imports MySql.Data.MySqlClient
Public Class FrmANA1
    ''' <summary>
    ''' Result flag set by Is_Older and S_Save and read by the button handlers; False stops a
    ''' pending New or Exit.
    ''' </summary>
    Dim Ok As Boolean
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the record shown; 0 means the card has not been saved yet, and S_Save creates the
    ''' row on first save.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Code and name as last loaded or saved; S_Save compares them with the text boxes to detect a
    ''' rename, and an empty LCode means the card was never stored.
    ''' </summary>
    Dim LCode, LName As String
    '---------------------------------------------------------
    Private Sub Fill_Card()
        ' Errors are skipped, so a bad field value, such as an empty LastDate that CDate cannot
        ' parse, leaves that control or the title as it was instead of stopping the load.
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
        ' The three numeric balance boxes reset to 0 rather than to an empty string.
        Maden.Text = 0
        Daen.Text = 0
        Rased.Text = 0
        SRased.Text = ""
        Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Number] = " & NumRec, "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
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
            ' The balance fields are only displayed here; S_Save does not write Maden, Daen, Rased
            ' or SRased.
            Maden.Text = DS.Tables("ACC_A").Rows(0).Item("Maden").ToString
            Daen.Text = DS.Tables("ACC_A").Rows(0).Item("Daen").ToString
            Rased.Text = DS.Tables("ACC_A").Rows(0).Item("Rased").ToString
            SRased.Text = DS.Tables("ACC_A").Rows(0).Item("SRased").ToString
            Me.Text = "بطاقة حساب / " & DS.Tables("ACC_A").Rows(0).Item("UserName").ToString & " - " & Format(CDate(DS.Tables("ACC_A").Rows(0).Item("LastDate").ToString), R_Date)
        Else
            ' No row for NumRec means a new card, so only a fresh code is proposed and LCode stays
            ' empty.
            SCode.Text = Read_SCode("", "", "", "", True, "ACC_A")
        End If
        ' Empties the dataset's rows so nothing from this record stays in DS between loads.
        DS.Clear()
        ' Button states and balance visibility are recomputed after every load.
        Call Majed()
    End Sub
    '---------------------------------------------------------
    Private Sub Majed()
        ' Save is available only while the shared New_Edit(0) flag is True; CmdNew_Click sets it
        ' before loading a blank card.
        CmdSave.Enabled = New_Edit(0)
        CmdNew.Enabled = Users_CheckL(3)
        ' All four balance boxes share the single permission check Users_CheckL(6).
        Maden.Visible = Users_CheckL(6)
        Daen.Visible = Users_CheckL(6)
        Rased.Visible = Users_CheckL(6)
        SRased.Visible = Users_CheckL(6)
    End Sub
    '---------------------------------------------------------
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        If DatabaseType = 2 Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function
    '---------------------------------------------------------
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            ' Only the first matching row is checked. With NumRec = 5, a code found on record 5
            ' gives True, and found on record 7 gives False. When there are no rows, the Else
            ' branches are not evaluated, so the missing Number is never read.
            If Not GDR.HasRows Then Ok = True Else If GDR("Number") = NumRec Then Ok = True Else If GDR("Number") <> NumRec Then Ok = False
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] From [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then Ok = True Else If AccessDR("Number") = NumRec Then Ok = True Else If AccessDR("Number") <> NumRec Then Ok = False
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number From ACC_A Where Code = '" & SqlText(SCode.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then Ok = True Else If MyDR("Number") = NumRec Then Ok = True Else If MyDR("Number") <> NumRec Then Ok = False
            MyDR.Close()
        End If
        ' Any error during the lookup forces Ok to False, so S_Save then takes the duplicate-code
        ' branch.
        If Err.Number <> 0 Then Ok = False
    End Sub
    '---------------------------------------------------------
    Private Sub S_Save()
        On Error Resume Next
        Call Open_Net()
        ' A blank code is replaced by a generated one before the duplicate check, so the check
        ' always has a value.
        If SCode.Text.Trim = "" Then SCode.Text = Read_SCode("", "", "", "", True, "ACC_A")
        If SName.Text.Trim = "" Then
            MsgBox("أدخل إسم الحساب أولاً", MsgBoxStyle.Exclamation, STitle)
            SName.Focus()
            ' Ok False stops the calling New or Exit handler from going on with an unnamed card.
            Ok = False
        Else
            Call Is_Older()
            If Ok = True Then
                ' Clears errors left from Is_Older so the check after the update reflects only the
                ' insert and update.
                Err.Clear()
                ' A new card gets an empty row first; the returned number becomes NumRec so the
                ' update below targets that row.
                If NumRec = 0 Then NumRec = Add_Rec_Empty(10, "ACC_A")
                ' Writes every editable field plus the fixed Mos and Tools values, the current
                ' user's identifiers, and today's date formatted with S_Date.
                Call Data_UpDate("ACC_A", "[Mos] = 4, [Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "', [CodeR] = '" & Users_Code13 & "', [NameR] = '" & Users_Name13 & "', [Note] = '" & SqlText(Note.Text) & "', [Phone1] = '" & SqlText(Phone1.Text) & "', [Phone2] = '" & SqlText(Phone2.Text) & "', [Phone3] = '" & SqlText(Phone3.Text) & "', [Fax] = '" & SqlText(Fax.Text) & "', [EMail] = '" & SqlText(EMail.Text) & "', [Addr1] = '" & SqlText(Addr1.Text) & "', [Addr2] = '" & SqlText(Addr2.Text) & "', [Addr3] = '" & SqlText(Addr3.Text) & "', [Addr4] = '" & SqlText(Addr4.Text) & "', [Addr5] = '" & SqlText(Addr5.Text) & "', [Addr6] = '" & SqlText(Addr6.Text) & "', [Tools] = " & Change_To_String(False) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                    Ok = False
                    Call Close_Net()
                    ' This early exit closes the connection itself because it skips the Close_Net
                    ' at the end.
                    Exit Sub
                End If
                Is_Save(0) = True
                ' The cascade runs only for a card that was already stored and whose code or name
                ' changed. Example: LCode 101 renamed to 102 updates the linked rows, while a
                ' first save (LCode empty) skips it.
                If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text) Then
                    ' Most linked tables are matched by the record number in NumCode-style columns
                    ' and non-empty codes; ACC_K holds three separate code/name slots, each
                    ' updated on its own.
                    Call Data_UpDate("ACC_E", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                    Call Data_UpDate("ACC_K", "[Code1] = '" & SqlText(SCode.Text) & "', [Name1] = '" & SqlText(SName.Text) & "'", " Where [Code1] <> '' And [NumCode1] = " & NumRec)
                    Call Data_UpDate("ACC_K", "[Code2] = '" & SqlText(SCode.Text) & "', [Name2] = '" & SqlText(SName.Text) & "'", " Where [Code2] <> '' And [NumCode2] = " & NumRec)
                    Call Data_UpDate("ACC_K", "[Code3] = '" & SqlText(SCode.Text) & "', [Name3] = '" & SqlText(SName.Text) & "'", " Where [Code3] <> '' And [NumCode3] = " & NumRec)
                    ' Stock_D is matched by the old code instead of the number, so LCode must
                    ' still hold the old value here; it is refreshed only afterwards.
                    Call Data_UpDate("Stock_D", "[CodeA] = '" & SqlText(SCode.Text) & "'", " Where [CodeA] = '" & SqlText(LCode) & "'")
                    Call Data_UpDate("Stock_F", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                    Call Data_UpDate("Stock_L", "[Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "'", " Where [Code] <> '' And [NumCode] = " & NumRec)
                End If
                SCode.Focus()
                ' Refreshing the baseline stops the next save from repeating the cascade for the
                ' same change.
                LCode = SCode.Text
                LName = SName.Text
                Call Majed()
            Else
                ' On a code clash a new code is generated and Ok is set False, so the user must
                ' save again and a pending New or Exit does not proceed.
                MsgBox("رمز الحساب المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                SCode.Text = Read_SCode("", "", "", "", True, "ACC_A")
                SCode.Focus()
                Ok = False
            End If
        End If
        ' Balances the Open_Net at the start on every path except the early error exit.
        Call Close_Net()
    End Sub
    '---------------------------------------------------------
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok defaults to True, so answering No, or having nothing to save, still moves on to a
        ' blank card.
        Ok = True
        If CmdSave.Enabled And Users_Check(0) = True Then
            ' The shared T_NumRec briefly holds the dialog answer here; Cancel leaves the current
            ' card untouched.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then S_Save()
        End If
        ' Reached with Ok False only when the chosen save failed, which keeps the unsaved card on
        ' screen.
        If Ok = True Then
            ' Setting New_Edit(0) before Fill_Card lets Majed enable Save for the blank card.
            New_Edit(0) = True
            NumRec = 0
            Call Fill_Card()
            SCode.Focus()
        End If
        ' Reset on every path, including when the wait cursor was never set.
        Me.Cursor = Cursors.Default
    End Sub
    '---------------------------------------------------------
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        Call S_Save()
        Me.Cursor = Cursors.Default
    End Sub
    '---------------------------------------------------------
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Asks about saving only if Save is enabled and Users_Check(3) passes; otherwise the form
        ' closes directly.
        If CmdSave.Enabled And Users_Check(3) = True Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then S_Save()
            Me.Cursor = Cursors.Default
            ' A failed save leaves Ok False, so the form stays open.
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub FrmANA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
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
    '---------------------------------------------------------
    Private Sub FrmANA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only Addr1 to Addr4 are set up through Read_Text; Addr5 and Addr6 are not.
        Call Read_Text(Addr1, "ACC_A", "Addr1")
        Call Read_Text(Addr2, "ACC_A", "Addr2")
        Call Read_Text(Addr3, "ACC_A", "Addr3")
        Call Read_Text(Addr4, "ACC_A", "Addr4")
        ' Callers must put the record number in T_NumRec before the form loads.
        NumRec = T_NumRec
        Call Fill_Card()
    End Sub
    '---------------------------------------------------------
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, EMail.KeyDown, Phone3.KeyDown, Phone2.KeyDown, Phone1.KeyDown, Fax.KeyDown, Addr6.KeyDown, Addr5.KeyDown, Addr4.KeyDown, Addr3.KeyDown, Addr2.KeyDown, Addr1.KeyDown
        ' Enter moves to the next control; Note is not in this list, so Enter behaves normally
        ' there.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    '---------------------------------------------------------
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' The code box accepts only backspace (8), hyphen (45) and digits (48 to 57); for example,
        ' the letter a (97) is rejected.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
    '---------------------------------------------------------
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SName.KeyPress, Phone3.KeyPress, Phone2.KeyPress, Phone1.KeyPress, Note.KeyPress, Fax.KeyPress, EMail.KeyPress, Addr6.KeyPress, Addr5.KeyPress, Addr4.KeyPress, Addr3.KeyPress, Addr2.KeyPress, Addr1.KeyPress
        ' Typing a single quote is blocked in the free-text boxes; SqlText still escapes any quote
        ' that reaches S_Save.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    '---------------------------------------------------------
    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        ' Clicking a label opens FrmKey with the field's current text and copies the result back
        ' only when the dialog returns OK.
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = SCode.Text
        ' Any other dialog result leaves the field unchanged.
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SCode.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = SName.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SName.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label24.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        ' The note box edited here is not covered by the Enter-to-Tab handler.
        Ky.Text1.Text = Note.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Note.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = Phone1.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Phone1.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = Phone2.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Phone2.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label9.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = Phone3.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Phone3.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label26.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = Fax.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Fax.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label10.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = EMail.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            EMail.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label16_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label16.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        ' Same copy-in, copy-back pattern for the first address line, which also gets Read_Text
        ' setup on load.
        Ky.Text1.Text = Addr1.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Addr1.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label27_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label27.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = Addr2.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Addr2.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label28_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label28.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = Addr3.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Addr3.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label29_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label29.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = Addr4.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Addr4.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label30_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label30.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        ' Addr5 and Addr6 use the same dialog but get no Read_Text setup on load.
        Ky.Text1.Text = Addr5.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Addr5.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
    Private Sub Label31_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label31.Click
        On Error Resume Next
        Dim Ky As FrmKey = New FrmKey
        Ky.Text1.Text = Addr6.Text
        If Ky.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Addr6.Text = Ky.Text1.Text
        End If
    End Sub
    '---------------------------------------------------------
End Class
