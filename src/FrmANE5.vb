''' <summary>
''' A customer card form that loads one ACC_B record by its Number into text boxes, lets the user
''' edit it, and writes it back. Fill_Card clears the controls, reads the row selected by NumRec and
''' keeps the loaded code and name in LCode and LName. S_Save checks through Is_Older that the code
''' is not held by another record, then updates the row, creating an empty one first when NumRec is
''' 0. When an existing customer's code or name changes, it copies them into four linked tables. The
''' shared Ok flag carries each save's result back to the New and Exit handlers, which continue only
''' when it is True.
''' </summary>
Public Class FrmANE5
    ''' <summary>
    ''' Result of the last save or uniqueness check. Is_Older and S_Save set it, and CmdNew_Click
    ''' and CmdExit_Click read it after calling S_Save.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Reused for every read. Fill_Card clears it after copying the row out, so no row is left over
    ''' for the next load.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the record on the card. 0 means a new record that has not been inserted yet, and
    ''' S_Save replaces it with the number of the row it creates.
    ''' </summary>
    Dim NumRec As Long = 0
    ''' <summary>
    ''' Code and name as last loaded or saved. S_Save compares the edited values with them to decide
    ''' whether linked tables need updating, and an empty LCode marks a record that was never loaded
    ''' or saved.
    ''' </summary>
    Dim LCode, LName As String

    Private Sub Fill_Card()
        ' Every control is reset first, so a missing row or a failed read leaves a blank card and
        ' no values from the previous record.
        On Error Resume Next
        Addr1.Text = "" : Addr2.Text = "" : Addr3.Text = "" : Addr4.Text = ""
        Addr5.Text = "" : Addr6.Text = "" : KindR.Text = "0" : Fax.Text = ""
        SName.Text = "" : Phone1.Text = "" : Phone2.Text = "" : Phone3.Text = ""
        Note.Text = "" : SCode.Text = "" : LCode = "" : LName = "" : Maden.Text = 0
        Daen.Text = 0 : Rased.Text = 0 : SRasedE.Text = "" : Identity.Text = ""

        ' Reads by Number only, so at most one row is expected, and only Rows(0) is used.
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NumRec, "ACC_B", DS)

        If DS.Tables("ACC_B").Rows.Count > 0 Then
            LCode = DS.Tables("ACC_B").Rows(0).Item("Code").ToString
            LName = DS.Tables("ACC_B").Rows(0).Item("Name").ToString

            SName.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            SCode.Text = DS.Tables("ACC_B").Rows(0).Item("Code").ToString
            Note.Text = DS.Tables("ACC_B").Rows(0).Item("Note").ToString
            Phone1.Text = DS.Tables("ACC_B").Rows(0).Item("Phone1").ToString
            Phone2.Text = DS.Tables("ACC_B").Rows(0).Item("Phone2").ToString
            Phone3.Text = DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
            Fax.Text = DS.Tables("ACC_B").Rows(0).Item("Fax").ToString
            KindR.Text = DS.Tables("ACC_B").Rows(0).Item("KindR").ToString
            Addr1.Text = DS.Tables("ACC_B").Rows(0).Item("Addr1").ToString
            Addr2.Text = DS.Tables("ACC_B").Rows(0).Item("Addr2").ToString
            Addr3.Text = DS.Tables("ACC_B").Rows(0).Item("Addr3").ToString
            Addr4.Text = DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
            Addr5.Text = DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
            Addr6.Text = DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
            Maden.Text = DS.Tables("ACC_B").Rows(0).Item("Maden").ToString
            Daen.Text = DS.Tables("ACC_B").Rows(0).Item("Daen").ToString
            Rased.Text = DS.Tables("ACC_B").Rows(0).Item("Rased").ToString
            SRasedE.Text = DS.Tables("ACC_B").Rows(0).Item("SRasedE").ToString
            Identity.Text = DS.Tables("ACC_B").Rows(0).Item("Identity").ToString

            ' If LastDate cannot be converted, the error is passed over under On Error Resume Next
            ' and the caption keeps its earlier text.
            Me.Text = "Customer Card / " & DS.Tables("ACC_B").Rows(0).Item("UserName").ToString & " - " & Format(CDate(DS.Tables("ACC_B").Rows(0).Item("LastDate").ToString), R_Date)
        Else
            ' No row for NumRec (for example 0 on a new card): the card stays blank except for a
            ' code from Read_SCode, which S_Save also calls when the code box is empty.
            SCode.Text = Read_SCode("", "", "", "", True, "ACC_B")
        End If
        DS.Clear()
        ' Runs after every load, so button states and field visibility are set again for each
        ' record.
        Majed()
    End Sub
    Private Sub Majed()
        ' Save depends on New_Edit(1) and New on Users_CheckL(3). The four balance boxes, which
        ' S_Save never writes, are shown only when Users_CheckL(6) is True.
        CmdSave.Enabled = New_Edit(1) : CmdNew.Enabled = Users_CheckL(3) : Maden.Visible = Users_CheckL(6)
        Daen.Visible = Users_CheckL(6) : Rased.Visible = Users_CheckL(6) : SRasedE.Visible = Users_CheckL(6)
    End Sub
    ''' <summary>
    ''' Sets Ok to True when the code in SCode is free or belongs to this same record. For example,
    ''' with NumRec = 0 and the code already on record 7, Ok becomes False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        ' Each branch runs the same query through the command object for its database type. Any
        ' other DatabaseType leaves Ok as it was.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_B] Where [Code] = @Code"
            GSQLCmd.Parameters.Clear() : GSQLCmd.Parameters.AddWithValue("@Code", SCode.Text)
            ' Only the first matching row is read, so just one Number is compared with NumRec.
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close() : GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] From [ACC_B] Where [Code] = @Code"
            AccessCmd.Parameters.Clear() : AccessCmd.Parameters.AddWithValue("@Code", SCode.Text)
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close() : AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number From ACC_B Where Code = @Code"
            MySQLCmd.Parameters.Clear() : MySQLCmd.Parameters.AddWithValue("@Code", SCode.Text)
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            ElseIf MyDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf MyDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close() : MySQLCmd.Parameters.Clear()
        End If
        ' Any error raised during the check, including a failed connection or reader, is swallowed
        ' by Resume Next and counts as a failed check here.
        If Err.Number <> 0 Then Ok = False
    End Sub
    Private Sub S_Save()
        ' Open_Net and Close_Net bracket the whole save. Every path, including the error jump to
        ' SaveDone, ends at Close_Net.
        On Error Resume Next
        Open_Net()
        ' A blank code gets a generated one before validation, so only the name can block a save
        ' at this step.
        If SCode.Text.Trim = "" Then
            SCode.Text = Read_SCode("", "", "", "", True, "ACC_B")
        End If
        If SName.Text.Trim = "" Then
            MsgBox("Type customer name !", MsgBoxStyle.Exclamation, STitle)
            SName.Focus() : Ok = False
        Else
            Is_Older()
            If Ok Then
                ' Clears errors swallowed earlier, so the check after the update reflects only the
                ' insert and the update.
                Err.Clear()
                If NumRec = 0 Then
                    ' A new card gets a row from Add_Rec_Empty first, and the single UPDATE below
                    ' then fills it exactly as it would an existing record.
                    NumRec = Add_Rec_Empty(19, "ACC_B")
                End If
                ' Text fields go through Quote_Text. KindR goes through Val, so "3x" is stored as
                ' 3 and "abc" as 0. LastDate is today's date in S_Date format, and UserName, CodeR
                ' and NameR record the current user.
                Data_UpDate("ACC_B", "[Mos] = 2, [Code] = '" & Quote_Text(SCode.Text) & "', [Name] = '" & Quote_Text(SName.Text) & "', " + _
                            "[CodeR] = '" + Quote_Text(Users_Code13) + "', [NameR] = '" + Quote_Text(Users_Name13) + "', " + _
                            "[Note] = '" + Quote_Text(Note.Text) + "', [Phone1] = '" + Quote_Text(Phone1.Text) + "', " + _
                            "[Phone2] = '" + Quote_Text(Phone2.Text) + "', [Phone3] = '" + Quote_Text(Phone3.Text) + "', " + _
                            "[Fax] = '" + Quote_Text(Fax.Text) + "', [KindR] = '" + CStr(Val(KindR.Text)) + "', " + _
                            "[Identity] = '" + Quote_Text(Identity.Text) + "', [Addr1] = '" + Quote_Text(Addr1.Text) + "', " + _
                            "[Addr2] = '" + Quote_Text(Addr2.Text) + "', [Addr3] = '" + Quote_Text(Addr3.Text) + "', " + _
                            "[Addr4] = '" + Quote_Text(Addr4.Text) + "', [Addr5] = '" + Quote_Text(Addr5.Text) + "', " + _
                            "[Addr6] = '" + Quote_Text(Addr6.Text) + "', [SP] = " & Change_To_String(False) + ", " + _
                            "[UserName] = '" + Quote_Text(Users_UserName) + "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", _
                            " Where [Number] = " & NumRec)
                If Err.Number <> 0 Then Ok = False : MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : GoTo SaveDone

                Is_Save(1) = True

                ' Runs only for a record that had a code before, and only when the code or name
                ' changed. A brand-new record has an empty LCode and no linked rows to update yet.
                If LCode <> "" And (LCode <> SCode.Text Or LName <> SName.Text) Then
                    ' Each linked table is matched on NCustomer, the record number, so the new
                    ' code and name reach rows written under the old code. Rows with an empty
                    ' CCode are left as they are.
                    Data_UpDate("ACC_E", "[CCode] = '" & Quote_Text(SCode.Text) & "', [Customer] = '" & Quote_Text(SName.Text) & "'", _
                                " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                    Data_UpDate("ACC_K", "[CCode] = '" & Quote_Text(SCode.Text) & "', [Customer] = '" & Quote_Text(SName.Text) & "'", _
                                " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                    Data_UpDate("Stock_F", "[CCode] = '" & Quote_Text(SCode.Text) & "', [Customer] = '" & Quote_Text(SName.Text) & "'", _
                                " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                    Data_UpDate("Stock_L", "[CCode] = '" & Quote_Text(SCode.Text) & "', [Customer] = '" & Quote_Text(SName.Text) & "'", _
                                " Where [CCode] <> '' And [NCustomer] = " & NumRec)
                End If
                ' Later saves compare against the values just written, so a second save without
                ' edits does not update the linked tables again.
                SCode.Focus() : LCode = SCode.Text : LName = SName.Text
                Majed()
            Else
                MsgBox("Customer code entry already exists, will be changed automatically, save again !", _
                        MsgBoxStyle.Exclamation, STitle)
                ' A taken code is replaced with a fresh one, and Ok stays False, so the New or
                ' Exit action that called the save stops and the user can save again.
                SCode.Text = Read_SCode("", "", "", "", True, "ACC_B") : SCode.Focus() : Ok = False
            End If
        End If
SaveDone:
        Close_Net()
    End Sub
    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal. Nothing becomes "", and O'Brien becomes
    ''' O''Brien. For MySQL (DatabaseType 2) backslashes are doubled as well, so a\b becomes a\\b.
    ''' </summary>
    Private Function Quote_Text(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        If DatabaseType = 2 Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Set before the prompt, so choosing No, or having no save prompt at all, still lets the
        ' new card open.
        Ok = True
        If CmdSave.Enabled And Users_Check(0) = True Then
            ' T_NumRec holds the MsgBox result here. 2 is Cancel and 6 is Yes, and Cancel leaves
            ' before the wait cursor is set.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, STitle)
            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save()
        End If
        If Ok Then
            ' NumRec = 0 makes Fill_Card find no row and show a blank card with a generated code.
            New_Edit(1) = True : NumRec = 0 : Fill_Card() : SCode.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Asks about saving only when saving is allowed for this card and Users_Check(3) is True.
        ' Otherwise the form closes straight away.
        If CmdSave.Enabled And Users_Check(3) = True Then
            T_NumRec = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, STitle)
            If T_NumRec = 2 Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save()
            Me.Cursor = Cursors.Default
            ' A failed or rejected save keeps the form open, so the edits are not lost.
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmANE5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Each key focuses its button and sends Enter, so the same Click handler runs. F9 and
            ' F10 do nothing while their button is disabled.
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmANE5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the first four address boxes are passed to Read_Text_Where, each with its own
        ' column and the Allow = 0 filter.
        Read_Text_Where(Addr1, "ACC_B", "Addr1", " Where Allow = 0")
        Read_Text_Where(Addr2, "ACC_B", "Addr2", " Where Allow = 0")
        Read_Text_Where(Addr3, "ACC_B", "Addr3", " Where Allow = 0")
        Read_Text_Where(Addr4, "ACC_B", "Addr4", " Where Allow = 0")
        ' The caller puts the record number in T_NumRec before showing the form. 0 opens a blank
        ' card for a new customer.
        NumRec = T_NumRec
        Fill_Card()
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, KindR.KeyDown, Phone1.KeyDown, Phone2.KeyDown, Phone3.KeyDown, Fax.KeyDown, Addr1.KeyDown, Addr2.KeyDown, Addr3.KeyDown, Addr4.KeyDown, Addr5.KeyDown, Addr6.KeyDown, Identity.KeyDown
        ' Enter moves focus to the next control. Note is not in this list, so Enter there is not
        ' turned into Tab.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, SName.KeyPress, KindR.KeyPress, Phone1.KeyPress, Phone2.KeyPress, Phone3.KeyPress, Fax.KeyPress, Addr1.KeyPress, Addr2.KeyPress, Addr3.KeyPress, Addr4.KeyPress, Addr5.KeyPress, Addr6.KeyPress, Note.KeyPress, Identity.KeyPress
        ' Blocks typing an apostrophe in these boxes. Text that arrives another way is still
        ' escaped by Quote_Text when saving.
        If CStr(e.KeyChar) = "'" Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Clicking the label opens FrmKey with the code box's text and copies the edited text back
    ''' only when the dialog returns OK. Cancel leaves the field unchanged.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = SCode.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SCode.Text = KForm.Text1.Text
    End Sub
    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = SName.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SName.Text = KForm.Text1.Text
    End Sub
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = KindR.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then KindR.Text = KForm.Text1.Text
    End Sub
    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Identity.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Identity.Text = KForm.Text1.Text
    End Sub
    Private Sub Label24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label24.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Note.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Note.Text = KForm.Text1.Text
    End Sub
    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Phone1.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Phone1.Text = KForm.Text1.Text
    End Sub
    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Phone2.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Phone2.Text = KForm.Text1.Text
    End Sub
    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label9.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Phone3.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Phone3.Text = KForm.Text1.Text
    End Sub
    Private Sub Label26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label26.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Fax.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Fax.Text = KForm.Text1.Text
    End Sub
    ''' <summary>
    ''' Follows the same FrmKey pattern for the address boxes: Label16 through Label31 map to Addr1
    ''' through Addr6.
    ''' </summary>
    Private Sub Label16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label16.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Addr1.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr1.Text = KForm.Text1.Text
    End Sub
    Private Sub Label27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label27.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Addr2.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr2.Text = KForm.Text1.Text
    End Sub
    Private Sub Label28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label28.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Addr3.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr3.Text = KForm.Text1.Text
    End Sub
    Private Sub Label29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label29.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Addr4.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr4.Text = KForm.Text1.Text
    End Sub
    Private Sub Label30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label30.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Addr5.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr5.Text = KForm.Text1.Text
    End Sub
    ''' <summary>
    ''' Like every label handler here, it creates a new FrmKey for each click, so no text carries
    ''' over between fields.
    ''' </summary>
    Private Sub Label31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label31.Click
        On Error Resume Next
        Dim KForm As New FrmKey
        KForm.Text1.Text = Addr6.Text
        If KForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Addr6.Text = KForm.Text1.Text
    End Sub
End Class
