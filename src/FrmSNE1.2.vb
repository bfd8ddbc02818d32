Partial Public Class FrmSNE1
    Inherits System.Windows.Forms.Form

    Private Sub Open_Pole()
        ' Every failure here, such as a missing or busy port, is skipped silently. The
        ' second-screen part below still runs.
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim Msg As String = ""
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = System.IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = System.IO.Ports.StopBits.One
            If Pole.IsOpen = False Then Pole.Open()
            If Users_ACC_T_ScreenType = 0 Then
                ' Centres the welcome text on a line of Users_ACC_T_MaxChar characters. For
                ' example, with MaxChar 20 and an 8-character text, (20 - 8) / 2 = 6, so
                ' PadLeft(14) puts 6 spaces in front. The loop below then fills the right side up
                ' to 20. A text longer than MaxChar is left unpadded and the loop does not run.
                Msg = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")
                For i As Integer = 1 To Users_ACC_T_MaxChar - Len(Msg)
                    Msg = Msg & " "
                Next
                Pole.Write(Msg)
                ' Writes a full line of spaces, which blanks the next line of the pole display.
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' For any other screen type, the welcome text is read as a number and sent as the
                ' single character with that code. Val of non-numeric text gives 0.
                Pole.Write(System.Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If
        ' This depends only on the pole flag and the monitor count, not on a COM port being set.
        If Users_ACC_T_Pole = 1 And My.Computer.Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    Private Sub Read_Main_Groups()
        On Error Resume Next
        ' Max([Note]) gives each main group a single picture or colour: the largest Note among its
        ' sub-groups.
        Call Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)
        For i As Integer = 0 To GroupList.Count - 1
            GroupList(i).Dispose()
        Next
        For i As Integer = 0 To ItemsList.Count - 1
            ItemsList(i).Dispose()
        Next
        ItemsList.Clear()
        GroupList.Clear()

        Dim y As Integer = 2
        Dim x As Integer = 0
        Dim Number As Integer
        Dim H As Integer
        Dim y1 As Integer
        Dim x1 As Integer
        ' Number is the count of buttons per row, using integer division. Users_ACC_T_NumDoc17
        ' must not exceed Panel2.Width - 27, or Number becomes 0 and the divisions and Mod below
        ' fail. Example: (627 - 27) \ 150 = 4 buttons, each 150 wide.
        Number = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
        x1 = (Panel2.Width - 27) / Number
        ' Rounds the row count up. For example, 9 groups at 4 per row need 3 rows.
        If DS.Tables("Stock_W").Rows.Count Mod Number = 0 Then
            y1 = DS.Tables("Stock_W").Rows.Count \ Number
        Else
            y1 = (DS.Tables("Stock_W").Rows.Count \ Number) + 1
        End If
        Dim J As Integer
        ' More groups than one row holds, so the group area grows to y1 rows. J keeps the old
        ' GroupBox1 height, so it must be read before GroupBox1.Height is changed. GroupBox4 and
        ' Panel1 then shrink by exactly the growth, which keeps the form's total height the same.
        If DS.Tables("Stock_W").Rows.Count > Number Then
            J = GroupBox1.Height
            H = Users_ACC_T_Note17
            Panel2.Height = (Users_ACC_T_Note17 * y1) + 8
            GroupBox1.Height = (Users_ACC_T_Note17 * y1) + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + J
            Panel1.Height = Panel1.Height - GroupBox1.Height + J
        Else
            ' One row only: the group area goes back to its fixed 140 height, and the difference
            ' is handed back to GroupBox4 and Panel1.
            H = 115
            Dim JJ As Integer = GroupBox1.Height
            Panel2.Height = 123
            GroupBox1.Height = 140
            GroupBox4.Height = GroupBox4.Height + JJ - 140
            Panel1.Height = Panel1.Height + JJ - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Refresh()
        End If
        ' When all rows fit inside the panel, the side margin drops from 27 to 14 and the column
        ' count and widths are worked out again.
        If (y1 * H) + y < Panel2.Height Then
            Number = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
            x1 = (Panel2.Width - 14) / Number
        End If

        Dim Btn As Button
        For i As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1
            Btn = New Button()
            Btn.Width = x1
            Btn.Height = H
            Btn.Name = "btn_Main_Group"
            Btn.Location = New Point(7 + x * x1, y)
            Btn.Text = DS.Tables("Stock_W").Rows(i).Item("UserName").ToString
            Me.Panel2.Controls.Add(Btn)
            GroupList.Add(Btn)
            AddHandler Btn.Click, AddressOf CmdGroup_Click
            ' GroupList(i) is Btn, because both lists were cleared before the loop and one button
            ' is added per row.
            GroupList(i).ForeColor = Color.Black
            ' Note is first tried as an image file name under Users_Text04. Otherwise, a
            ' 13-character value shaped like "255; 128; 000" is read as red, green and blue.
            ' Characters 4 and 9 are skipped, and the semicolons must sit at 3 and 8.
            If System.IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(i).Item("FNote").ToString) And DS.Tables("Stock_W").Rows(i).Item("FNote").ToString <> "" Then
                GroupList(i).BackColor = Color.White
                GroupList(i).TextAlign = ContentAlignment.BottomCenter
                GroupList(i).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(i).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(i).Item("FNote").ToString)
            Else
                If DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Length = 13 Then
                    If DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(3, 1) = ";"c And DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(8, 1) = ";"c Then
                        ' The substrings convert implicitly to Integer. A part over 255 or not
                        ' numeric raises an error that is skipped, and the colour stays unchanged.
                        GroupList(i).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(i).Item("FNote").ToString.Substring(10, 3))
                    End If
                    ' A 13-character value sets the bold font even when it is not a valid colour.
                    GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                Else
                    GroupList(i).BackColor = Color.White
                    GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                End If
            End If
            ' Moves to the next column, or wraps to a new row after every Number buttons.
            If (i + 1) Mod Number = 0 Then
                x = 0
                y = y + H
            Else
                x = x + 1
            End If
            GroupList(i).Cursor = Cursors.Hand
            ' Tag records the final back colour of the button, whether it has a picture or not.
            GroupList(i).Tag = GroupList(i).BackColor
            ToolTip1.SetToolTip(GroupList(i), Btn.Text)
        Next
        ' Empties the rows of every table in DS once the buttons have taken their text.
        DS.Clear()

    End Sub

    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        ' Single quotes are doubled so the group name stays inside the SQL string literal.
        Call Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
        ' A main group with one sub-group goes straight to its items. The current group buttons
        ' are kept as they are.
        If DS.Tables("Stock_W").Rows.Count = 1 Then
            Call Read_Items(DS.Tables("Stock_W").Rows(0).Item("Name").ToString)
            Exit Sub
        End If
        For i As Integer = 0 To GroupList.Count - 1
            GroupList(i).Dispose()
        Next
        For i As Integer = 0 To ItemsList.Count - 1
            ItemsList(i).Dispose()
        Next
        ItemsList.Clear()
        GroupList.Clear()

        Dim y As Integer = 2
        Dim x As Integer = 0
        Dim Number As Integer
        Dim H As Integer
        Dim y1 As Integer
        Dim x1 As Integer
        Number = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
        x1 = (Panel2.Width - 27) / Number
        ' The count is one higher than the rows because slot 0 holds the return button.
        If (DS.Tables("Stock_W").Rows.Count + 1) Mod Number = 0 Then
            y1 = (DS.Tables("Stock_W").Rows.Count + 1) \ Number
        Else
            y1 = ((DS.Tables("Stock_W").Rows.Count + 1) \ Number) + 1
        End If
        Dim J As Integer
        If (DS.Tables("Stock_W").Rows.Count + 1) > Number Then
            J = GroupBox1.Height
            H = Users_ACC_T_Note17
            Panel2.Height = (Users_ACC_T_Note17 * y1) + 8
            GroupBox1.Height = (Users_ACC_T_Note17 * y1) + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + J
            Panel1.Height = Panel1.Height - GroupBox1.Height + J
        Else
            H = 115
            Dim JJ As Integer = GroupBox1.Height
            Panel2.Height = 123
            GroupBox1.Height = 140
            GroupBox4.Height = GroupBox4.Height + JJ - 140
            Panel1.Height = Panel1.Height + JJ - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Refresh()
        End If
        If (y1 * H) + y < Panel2.Height Then
            Number = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
            x1 = (Panel2.Width - 14) / Number
        End If

        Dim Btn As Button
        ' The loop runs to Rows.Count inclusive. Slot 0 is the return button, and slot i shows row
        ' i - 1.
        For i As Integer = 0 To DS.Tables("Stock_W").Rows.Count
            Btn = New Button()
            If i = 0 Then
                Btn.Width = x1
                Btn.Height = H
                Btn.Name = "btn_Return"
                Btn.Location = New Point(7 + x * x1, y)
                Btn.Text = "Return To Back"
                Me.Panel2.Controls.Add(Btn)
                GroupList.Add(Btn)
                AddHandler Btn.Click, AddressOf CmdReturn_Click
                GroupList(i).ForeColor = Color.Black
                GroupList(i).BackColor = Color.White
                GroupList(i).TextAlign = ContentAlignment.BottomCenter
                GroupList(i).BackgroundImageLayout = ImageLayout.Zoom
                ' Reuses the picture of the CmdReturn button on the form.
                GroupList(i).BackgroundImage = CmdReturn.BackgroundImage
                If (i + 1) Mod Number = 0 Then
                    x = 0
                    y = y + H
                Else
                    x = x + 1
                End If
                GroupList(i).Cursor = Cursors.Hand
                GroupList(i).Tag = GroupList(i).BackColor
                ToolTip1.SetToolTip(GroupList(i), Btn.Text)
            Else
                Btn.Width = x1
                Btn.Height = H
                Btn.Name = "btn_Group"
                Btn.Location = New Point(7 + x * x1, y)
                Btn.Text = DS.Tables("Stock_W").Rows(i - 1).Item("Name").ToString
                Me.Panel2.Controls.Add(Btn)
                GroupList.Add(Btn)
                AddHandler Btn.Click, AddressOf CmdGroup1_Click
                GroupList(i).ForeColor = Color.Black
                If System.IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString) And DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString <> "" Then
                    GroupList(i).BackColor = Color.White
                    GroupList(i).TextAlign = ContentAlignment.BottomCenter
                    GroupList(i).BackgroundImageLayout = ImageLayout.Zoom
                    GroupList(i).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString)
                Else
                    If DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Length = 13 Then
                        If DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(3, 1) = ";"c And DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(8, 1) = ";"c Then
                            GroupList(i).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(i - 1).Item("Note").ToString.Substring(10, 3))
                        End If
                        GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                        GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                    Else
                        GroupList(i).BackColor = Color.White
                        GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                        GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                    End If
                End If
                If (i + 1) Mod Number = 0 Then
                    x = 0
                    y = y + H
                Else
                    x = x + 1
                End If
                GroupList(i).Cursor = Cursors.Hand
                GroupList(i).Tag = GroupList(i).BackColor
                ToolTip1.SetToolTip(GroupList(i), Btn.Text)
            End If
        Next
        DS.Clear()


    End Sub
    ''' <summary>
    ''' Only the item buttons are rebuilt. The group buttons and the height of Panel1 are left as
    ''' they are.
    ''' </summary>
    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next
        For i As Integer = 0 To ItemsList.Count - 1
            ItemsList(i).Dispose()
        Next
        ItemsList.Clear()

        Dim y As Integer = 2
        Dim x As Integer = 0
        Dim Number As Integer
        Dim H As Integer = Users_ACC_T_Note18
        Dim y1 As Integer
        Dim x1 As Integer
        ' Only rows with an empty Style are shown, ordered by Maker and then Code.
        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)
        ' Uses the same row and column sizing as the group area, but with the item settings and
        ' Panel1.
        Number = (Panel1.Width - 27) \ Users_ACC_T_NumDoc18
        x1 = (Panel1.Width - 27) / Number
        If DS.Tables("Stock_A").Rows.Count Mod Number = 0 Then
            y1 = DS.Tables("Stock_A").Rows.Count \ Number
        Else
            y1 = (DS.Tables("Stock_A").Rows.Count \ Number) + 1
        End If

        If (y1 * H) + y < Panel1.Height Then
            Number = (Panel1.Width - 14) \ Users_ACC_T_NumDoc18
            x1 = (Panel1.Width - 14) / Number
        End If

        For i As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1
            Dim Btn As Button = New Button()
            Btn.Width = x1
            Btn.Height = H
            Btn.Name = "btn_Item"
            Btn.Location = New Point(7 + x * x1, y)
            Btn.Text = DS.Tables("Stock_A").Rows(i).Item("NameA").ToString
            ' TabIndex carries the row's Number, so that value must convert to Integer.
            Btn.TabIndex = DS.Tables("Stock_A").Rows(i).Item("Number").ToString
            Me.Panel1.Controls.Add(Btn)
            ItemsList.Add(Btn)
            AddHandler Btn.Click, AddressOf cmdItem_Click
            ItemsList(i).ForeColor = Color.Black
            ItemsList(i).BackColor = Color.White
            ItemsList(i).Cursor = Cursors.Hand

            If System.IO.File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(i).Item("FileName").ToString) And DS.Tables("Stock_A").Rows(i).Item("FileName").ToString <> "" Then
                ItemsList(i).TextAlign = ContentAlignment.BottomCenter
                ItemsList(i).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(i).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(i).Item("FileName").ToString)
            Else
                ItemsList(i).TextAlign = ContentAlignment.MiddleCenter
                ' The bold font is set only for buttons without a picture.
                ItemsList(i).Font = New Font("Tahoma", Users_ACC_T_Num18, FontStyle.Bold)
            End If
            ' This runs after the picture check, so a valid Origin colour also replaces the white
            ' background behind a picture.
            If DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Length = 13 Then
                If DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(3, 1) = ";"c And DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(8, 1) = ";"c Then
                    ItemsList(i).BackColor = Color.FromArgb(DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(0, 3), DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(5, 3), DS.Tables("Stock_A").Rows(i).Item("Origin").ToString.Substring(10, 3))
                End If
            End If

            If (i + 1) Mod Number = 0 Then
                x = 0
                y = y + H
            Else
                x = x + 1
            End If
            ItemsList(i).Tag = ItemsList(i).BackColor
            ' Chr(13) puts NameA and NameE on separate lines of the tooltip.
            ToolTip1.SetToolTip(ItemsList(i), DS.Tables("Stock_A").Rows(i).Item("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(i).Item("NameE").ToString)
        Next
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Stretches the form to the primary monitor and moves every right-side or lower control by the
    ''' change in size.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 0
        Me.Left = 0
        Dim H As Integer
        Dim W As Integer
        ' The old size must be read before Me.Size changes, because W and H become the deltas.
        W = Me.Width
        H = Me.Height
        Me.TopMost = Users_EmpChk(96)
        Me.Size = SystemInformation.PrimaryMonitorSize()
        ' Unless the form is TopMost, it is left 40 pixels shorter than the monitor.
        If Users_EmpChk(96) = False Then Me.Height = Me.Height - 40
        H = Me.Height - H
        W = Me.Width - W

        ' Controls on the right move by W, and controls along the bottom move by H. Panels and
        ' boxes that span the form grow instead.
        SP.Left = SP.Left + W
        SolNet.Left = SolNet.Left + W
        Label14.Left = Label14.Left + W


        GroupBox1.Width = GroupBox1.Width + W
        GroupBox2.Left = GroupBox2.Left + W
        GroupBox3.Left = GroupBox3.Left + W
        GroupBox4.Width = GroupBox4.Width + W
        GroupBox4.Height = GroupBox4.Height + H
        GroupBox5.Width = GroupBox5.Width + W
        GroupBox5.Top = GroupBox5.Top + H
        GroupBox7.Left = GroupBox7.Left + W
        GroupBox8.Width = GroupBox8.Width + W
        GroupBox8.Top = GroupBox8.Top + H

        Panel1.Width = Panel1.Width + W
        Panel2.Width = Panel2.Width + W
        Panel1.Height = Panel1.Height + H

        DG1.Left = DG1.Left + W
        DG1.Height = DG1.Height + H
        CmdRef.Top = CmdRef.Top + H
        CmdFind.Top = CmdFind.Top + H
        CmdDel.Top = CmdDel.Top + H
        CmdRight.Top = CmdRight.Top + H
        CmdLeft.Top = CmdLeft.Top + H
        CmdUp.Top = CmdUp.Top + H
        CmdDown.Top = CmdDown.Top + H
        Total.Top = Total.Top + H
        SumNum.Top = SumNum.Top + H
        SumLines.Top = SumLines.Top + H
        CmdRef.Left = CmdRef.Left + W
        CmdFind.Left = CmdFind.Left + W
        CmdDel.Left = CmdDel.Left + W
        CmdRight.Left = CmdRight.Left + W
        CmdLeft.Left = CmdLeft.Left + W
        CmdUp.Left = CmdUp.Left + W
        CmdDown.Left = CmdDown.Left + W
        Total.Left = Total.Left + W
        SumNum.Left = SumNum.Left + W
        SumLines.Left = SumLines.Left + W

        Note.Width = Note.Width + W
        CmdAddOrder.Left = CmdAddOrder.Left + W
        CmdDraftList.Left = CmdDraftList.Left + W
        CmdInvList.Left = CmdInvList.Left + W
        CmdTransfer.Left = CmdTransfer.Left + W
        CmdCancel.Left = CmdCancel.Left + W
        CmdNew.Left = CmdNew.Left + W

        ' This must come after the width change, because the number of buttons per row depends on
        ' Panel2.Width.
        Read_Main_Groups()
    End Sub

    ''' <summary>
    ''' Needs at least 16 columns. A missing index raises an error that is skipped, and the
    ''' following lines still run.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG1
            .Columns(5).Width = 20
            .Columns(8).Width = 60
            .Columns(12).Width = 80
            .Columns(13).Width = 80
            .Columns(15).Width = 160
            ' Column 3 takes whatever width the fixed columns leave.
            .Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        End With
    End Sub

End Class
