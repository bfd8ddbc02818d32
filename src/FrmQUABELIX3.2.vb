Imports System.IO
Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On Error Resume Next means a missing or busy port skips each failing step and carries on, so
    ''' the welcome text and the second screen are still tried.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim Text As String = ""

            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = System.IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = System.IO.Ports.StopBits.One

            If Pole.IsOpen = False Then ''' check port open
                Pole.Open()
            End If

            If Users_ACC_T_ScreenType = 0 Then
                ' Centres the welcome text: with MaxChar 20 and a text of 8 characters, (20 - 8) /
                ' 2 = 6, so the text is padded left to 14 characters (6 spaces in front). If the
                ' text is longer than MaxChar, no padding is added.
                Text = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")
                ' Pads on the right up to MaxChar, so the first display line is always full width.
                ' This runs zero times when the text is already MaxChar or longer.
                For i = 1 To Users_ACC_T_MaxChar - Len(Text)
                    Text = Text & " "
                Next
                Pole.Write(Text)
                ' A full line of spaces blanks the second display line.
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' With another screen type, the welcome text is read as a number and only the one
                ' character with that code is sent.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If

        ' The second screen depends only on the pole flag and a second monitor, not on a COM port
        ' being set.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            My.Forms.Second_Screen.Set_Size(1)
            My.Forms.Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub
    Private Sub Close_Pole()
        On Error Resume Next
        ' With Resume Next, a port that was never opened still reaches Dispose.
        Pole.Close()
        Pole.Dispose()
    End Sub
    Private Sub Read_Main_Groups()

        On Error Resume Next
        ' Max([Note]) gives each main group a single note (the greatest among its rows), used
        ' below as its picture file or colour.
        Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim D_Height As Integer
        Dim btn As Button
        Dim I As Integer, R As Integer, J As Integer, C As Integer, C_Loop As Integer, Xc As Integer
        Dim R_Height As Integer, R_Width As Integer
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        For I = 0 To GroupList.Count - 1
            GroupList(I).Dispose()
        Next
        For I = 0 To ItemsList.Count - 1
            ItemsList(I).Dispose()
        Next
        ItemsList.Clear()
        GroupList.Clear()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        R = 2
        C = 0
        ' Columns = usable width \ wanted button width. With a width of 827 and NumDoc17 of 100:
        ' 800 \ 100 = 8 columns, each 100 wide. The "/" result is rounded when stored in an
        ' Integer.
        Xc = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
        R_Width = (Panel2.Width - 27) / Xc
        ' J is the number of rows, rounded up: 17 groups in 8 columns gives 3 rows.
        If DS.Tables("Stock_W").Rows.Count Mod Xc = 0 Then
            J = DS.Tables("Stock_W").Rows.Count \ Xc
        Else
            J = DS.Tables("Stock_W").Rows.Count \ Xc + 1
        End If
        ' With more than one row, the group area grows to J rows. GroupBox4 and Panel1 shrink by
        ' the same amount, so the form's total height is kept.
        If DS.Tables("Stock_W").Rows.Count > Xc Then
            D_Height = GroupBox1.Height
            R_Height = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * J + 8
            GroupBox1.Height = Users_ACC_T_Note17 * J + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + D_Height
            Panel1.Height = Panel1.Height - GroupBox1.Height + D_Height
        Else
            ' A single row goes back to the fixed 115-pixel button height. The old height is kept
            ' so the item area can take back the difference.
            Dim old_R_Height As Integer = GroupBox1.Height
            R_Height = 115
            Panel2.Height = 123
            GroupBox1.Height = 140
            GroupBox4.Height = GroupBox4.Height + old_R_Height - 140
            Panel1.Height = Panel1.Height + old_R_Height - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()
        End If

        ' Here this check always passes, because Panel2 was just sized to J rows plus 8, so the
        ' narrower 14-pixel margin is always used.
        If (J * R_Height) + R < Panel2.Height Then
            Xc = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
            R_Width = (Panel2.Width - 14) / Xc
        End If
        For C_Loop = 0 To DS.Tables("Stock_W").Rows.Count - 1
            btn = New Button()
            btn.Width = R_Width
            btn.Height = R_Height
            btn.Name = "btn_Main_Group"
            btn.Location = New Point(7 + C * R_Width, R)
            btn.Text = DS.Tables("Stock_W").Rows(C_Loop)("UserName").ToString
            Panel2.Controls.Add(btn)
            GroupList.Add(btn)
            AddHandler GroupList(C_Loop).Click, AddressOf GroupList_Click
            GroupList(C_Loop).ForeColor = Color.Black
            ' A picture is used only when the note names an existing file under Users_Text04.
            If File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString) And DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString <> "" Then
                GroupList(C_Loop).BackColor = Color.White
                GroupList(C_Loop).TextAlign = ContentAlignment.BottomCenter
                GroupList(C_Loop).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(C_Loop).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString)
            Else
                ' A 13-character note is read as a colour "RRR;xGGG;xBBB" (for example "255; 128;
                ' 000"). One character after each ";" is skipped. The font is set even when the
                ' separators do not match.
                If DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString.Length = 13 =
                    True Then
                    If DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString.Substring(3, 1) = ";" And
                        DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString.Substring(8, 1) = ";" Then
                        GroupList(C_Loop).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString.Substring(0, 3),
                       DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString.Substring(5, 3),
                       DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString.Substring(10, 3))
                    End If
                    GroupList(C_Loop).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(C_Loop).TextAlign = ContentAlignment.MiddleCenter
                Else
                    GroupList(C_Loop).BackColor = Color.White
                    GroupList(C_Loop).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(C_Loop).TextAlign = ContentAlignment.MiddleCenter
                End If
            End If

            ' After every Xc buttons, placing wraps to the first column of the next row.
            If (C_Loop + 1) Mod Xc = 0 Then
                C = 0
                R = R + R_Height
            Else
                C = C + 1
            End If
            GroupList(C_Loop).Cursor = Cursors.Hand
            ' Tag keeps the button's starting back colour.
            GroupList(C_Loop).Tag = GroupList(C_Loop).BackColor
            ToolTip1.SetToolTip(GroupList(C_Loop), btn.Text)
        Next
        ' Clears every table in DS, not only Stock_W.
        DS.Clear()
    End Sub
    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        ' Quotes in the group name are doubled so the name stays one SQL string literal.
        Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
        ' With only one subgroup, its items open at once and the current group buttons are left in
        ' place.
        If DS.Tables("Stock_W").Rows.Count = 1 Then
            Read_Items(DS.Tables("Stock_W").Rows(0)("Name").ToString)
        Else
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim D_Height As Integer
            Dim btn As Button
            Dim I As Integer, R As Integer, J As Integer, C As Integer, C_Loop As Integer, Xc As Integer
            Dim R_Height As Integer, R_Width As Integer
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            For I = 0 To GroupList.Count - 1
                GroupList(I).Dispose()
            Next
            For I = 0 To ItemsList.Count - 1
                ItemsList(I).Dispose()
            Next
            ItemsList.Clear()
            GroupList.Clear()
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            R = 2
            C = 0
            Xc = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
            R_Width = (Panel2.Width - 27) / Xc
            ' The +1 counts the return button, which takes slot 0. Subgroup rows are therefore
            ' read at C_Loop - 1.
            If (DS.Tables("Stock_W").Rows.Count + 1) Mod Xc = 0 Then
                J = (DS.Tables("Stock_W").Rows.Count + 1) \ Xc
            Else
                J = (DS.Tables("Stock_W").Rows.Count + 1) \ Xc + 1
            End If
            If (DS.Tables("Stock_W").Rows.Count + 1) > Xc Then
                D_Height = GroupBox1.Height
                R_Height = Users_ACC_T_Note17
                Panel2.Height = Users_ACC_T_Note17 * J + 8
                GroupBox1.Height = Users_ACC_T_Note17 * J + 25
                GroupBox4.Top = GroupBox1.Height + 6
                GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + D_Height
                Panel1.Height = Panel1.Height - GroupBox1.Height + D_Height
            Else
                Dim old_R_Height As Integer = GroupBox1.Height
                R_Height = 115
                Panel2.Height = 123
                GroupBox1.Height = 140
                GroupBox4.Height = GroupBox4.Height + old_R_Height - 140
                Panel1.Height = Panel1.Height + old_R_Height - 140
                GroupBox4.Top = GroupBox1.Height + 6
                Me.Refresh()
            End If

            If (J * R_Height) + R < Panel2.Height Then
                Xc = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
                R_Width = (Panel2.Width - 14) / Xc
            End If
            ' Runs Rows.Count + 1 times: one return button plus one button per subgroup.
            For C_Loop = 0 To DS.Tables("Stock_W").Rows.Count
                btn = New Button()
                If C_Loop = 0 Then
                    btn.Width = R_Width
                    btn.Height = R_Height
                    btn.Name = "btn_Return"
                    btn.Location = New Point(7 + C * R_Width, R)
                    btn.Text = "عودة إلى الخلف"
                    Panel2.Controls.Add(btn)
                    GroupList.Add(btn)
                    AddHandler GroupList(C_Loop).Click, AddressOf btn_Return_Click
                    GroupList(C_Loop).ForeColor = Color.Black
                    GroupList(C_Loop).BackColor = Color.White
                    GroupList(C_Loop).TextAlign = ContentAlignment.BottomCenter
                    GroupList(C_Loop).BackgroundImageLayout = ImageLayout.Zoom
                    ' The return button borrows CmdReturn's picture.
                    GroupList(C_Loop).BackgroundImage = CmdReturn.BackgroundImage
                    If (C_Loop + 1) Mod Xc = 0 Then
                        C = 0
                        R = R + R_Height
                    Else
                        C = C + 1
                    End If
                    GroupList(C_Loop).Cursor = Cursors.Hand
                    GroupList(C_Loop).Tag = GroupList(C_Loop).BackColor
                    ToolTip1.SetToolTip(GroupList(C_Loop), btn.Text)
                Else
                    btn.Width = R_Width
                    btn.Height = R_Height
                    btn.Name = "btn_Group"
                    btn.Location = New Point(7 + C * R_Width, R)
                    btn.Text = DS.Tables("Stock_W").Rows(C_Loop - 1)("Name").ToString
                    Panel2.Controls.Add(btn)
                    GroupList.Add(btn)
                    AddHandler GroupList(C_Loop).Click, AddressOf Group_Click
                    GroupList(C_Loop).ForeColor = Color.Black
                    ' Same picture, then "RRR;xGGG;xBBB" colour rules as the main groups, but read
                    ' from [Note].
                    If File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(C_Loop - 1)("Note").ToString) And DS.Tables("Stock_W").Rows(C_Loop - 1)("Note").ToString <> "" Then
                        GroupList(C_Loop).BackColor = Color.White
                        GroupList(C_Loop).TextAlign = ContentAlignment.BottomCenter
                        GroupList(C_Loop).BackgroundImageLayout = ImageLayout.Zoom
                        GroupList(C_Loop).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(C_Loop - 1)("Note").ToString)
                    Else
                        If DS.Tables("Stock_W").Rows(C_Loop - 1)("Note").ToString.Length = 13 = True Then
                            If DS.Tables("Stock_W").Rows(C_Loop - 1)("Note").ToString.Substring(3, 1) = ";" And
                                DS.Tables("Stock_W").Rows(C_Loop - 1)("Note").ToString.Substring(8, 1) = ";" Then
                                GroupList(C_Loop).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(C_Loop - 1)("Note").ToString.Substring(0, 3),
                           DS.Tables("Stock_W").Rows(C_Loop - 1)("Note").ToString.Substring(5, 3),
                           DS.Tables("Stock_W").Rows(C_Loop - 1)("Note").ToString.Substring(10, 3))
                            End If
                            GroupList(C_Loop).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                            GroupList(C_Loop).TextAlign = ContentAlignment.MiddleCenter
                        Else
                            GroupList(C_Loop).BackColor = Color.White
                            GroupList(C_Loop).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                            GroupList(C_Loop).TextAlign = ContentAlignment.MiddleCenter
                        End If
                    End If

                    If (C_Loop + 1) Mod Xc = 0 Then
                        C = 0
                        R = R + R_Height
                    Else
                        C = C + 1
                    End If
                    GroupList(C_Loop).Cursor = Cursors.Hand
                    GroupList(C_Loop).Tag = GroupList(C_Loop).BackColor
                    ToolTip1.SetToolTip(GroupList(C_Loop), btn.Text)
                End If
            Next
            DS.Clear()
        End If
    End Sub
    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next
        Dim btn As Button
        Dim I As Integer, R As Integer, J As Integer, C As Integer, C_Loop As Integer, Xc As Integer
        Dim R_Height As Integer, R_Width As Integer
        ' Only item buttons are replaced, so the group buttons stay on screen.
        For I = 0 To ItemsList.Count - 1
            ItemsList(I).Dispose()
        Next
        ItemsList.Clear()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        R = 2
        C = 0
        R_Height = Users_ACC_T_Note18
        ' Only items with an empty Style are shown, ordered by Maker and then Code.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)
        Xc = (Panel1.Width - 27) \ Users_ACC_T_NumDoc18
        R_Width = (Panel1.Width - 27) / Xc
        If DS.Tables("Stock_A").Rows.Count Mod Xc = 0 Then
            J = DS.Tables("Stock_A").Rows.Count \ Xc
        Else
            J = DS.Tables("Stock_A").Rows.Count \ Xc + 1
        End If
        ' Unlike the group levels, Panel1's height is not reset here. The narrower 14-pixel margin
        ' is used only when all item rows fit in the panel.
        If (J * R_Height) + R < Panel1.Height Then
            Xc = (Panel1.Width - 14) \ Users_ACC_T_NumDoc18
            R_Width = (Panel1.Width - 14) / Xc
        End If
        For C_Loop = 0 To DS.Tables("Stock_A").Rows.Count - 1
            btn = New Button()
            btn.Width = R_Width
            btn.Height = R_Height
            btn.Name = "btn_Item"
            btn.Location = New Point(7 + C * R_Width, R)
            btn.Text = DS.Tables("Stock_A").Rows(C_Loop)("NameA").ToString
            ' TabIndex carries the item's Number. A non-numeric Number cannot be stored and is
            ' skipped by Resume Next.
            btn.TabIndex = DS.Tables("Stock_A").Rows(C_Loop)("Number").ToString
            Panel1.Controls.Add(btn)
            ItemsList.Add(btn)
            AddHandler ItemsList(C_Loop).Click, AddressOf btnItem_Click
            ItemsList(C_Loop).ForeColor = Color.Black
            ItemsList(C_Loop).BackColor = Color.White
            ItemsList(C_Loop).Cursor = Cursors.Hand

            If File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(C_Loop)("FileName").ToString) And DS.Tables("Stock_A").Rows(C_Loop)("FileName").ToString <> "" Then
                ItemsList(C_Loop).TextAlign = ContentAlignment.BottomCenter
                ItemsList(C_Loop).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(C_Loop).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(C_Loop)("FileName").ToString)
            Else
                ItemsList(C_Loop).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(C_Loop).Font = New Font("Tahoma", Users_ACC_T_Num18, FontStyle.Bold)
            End If

            ' The colour from [Origin] is applied after the picture check, so it also tints
            ' buttons that have a picture.
            If DS.Tables("Stock_A").Rows(C_Loop)("Origin").ToString.Length = 13 = True Then
                If DS.Tables("Stock_A").Rows(C_Loop)("Origin").ToString.Substring(3, 1) = ";" And
                   DS.Tables("Stock_A").Rows(C_Loop)("Origin").ToString.Substring(8, 1) = ";" Then
                    ItemsList(C_Loop).BackColor = Color.FromArgb(DS.Tables("Stock_A").Rows(C_Loop)("Origin").ToString.Substring(0, 3),
                           DS.Tables("Stock_A").Rows(C_Loop)("Origin").ToString.Substring(5, 3),
                           DS.Tables("Stock_A").Rows(C_Loop)("Origin").ToString.Substring(10, 3))
                End If
            End If

            If (C_Loop + 1) Mod Xc = 0 Then
                C = 0
                R = R + R_Height
            Else
                C = C + 1
            End If

            ItemsList(C_Loop).Tag = ItemsList(C_Loop).BackColor
            ' The tooltip shows NameA and NameE on two lines.
            ToolTip1.SetToolTip(ItemsList(C_Loop), DS.Tables("Stock_A").Rows(C_Loop)("NameA").ToString & vbCr & DS.Tables("Stock_A").Rows(C_Loop)("NameE").ToString)
        Next
        DS.Clear()
    End Sub
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 0
        Me.Left = 0
        Dim aW As Integer
        ' Ah starts as the old width and aW as the old height. After the resize, each becomes the
        ' growth in its own direction.
        Dim Ah As Integer = Me.Width
        aW = Me.Height
        TopMost = Users_EmpChk(96)
        Me.Size = SystemInformation.PrimaryMonitorSize
        ' When the form is not TopMost, it is 40 pixels shorter than the primary monitor.
        If Users_EmpChk(96) = False Then Me.Height = Me.Height - 40
        aW = Me.Height - aW
        Ah = Me.Width - Ah
        ' Controls on the right move by the width growth. Wide controls stretch by it instead.
        SP.Left = SP.Left + Ah
        SolNet.Left = SolNet.Left + Ah
        Label14.Left = Label14.Left + Ah
        GroupBox1.Width = GroupBox1.Width + Ah
        GroupBox2.Left = GroupBox2.Left + Ah
        GroupBox3.Left = GroupBox3.Left + Ah
        GroupBox4.Width = GroupBox4.Width + Ah
        ' Bottom controls move down by the height growth, and tall ones stretch by it.
        GroupBox4.Height = GroupBox4.Height + aW
        GroupBox5.Width = GroupBox5.Width + Ah
        GroupBox5.Top = GroupBox5.Top + aW
        GroupBox7.Left = GroupBox7.Left + Ah
        GroupBox8.Width = GroupBox8.Width + Ah
        GroupBox8.Top = GroupBox8.Top + aW
        Panel1.Width = Panel1.Width + Ah
        Panel2.Width = Panel2.Width + Ah
        Panel1.Height = Panel1.Height + aW
        DG1.Left = DG1.Left + Ah
        DG1.Height = DG1.Height + aW
        CmdRef.Top = CmdRef.Top + aW
        CmdFind.Top = CmdFind.Top + aW
        CmdDel.Top = CmdDel.Top + aW
        CmdRight.Top = CmdRight.Top + aW
        CmdLeft.Top = CmdLeft.Top + aW
        CmdUp.Top = CmdUp.Top + aW
        CmdDown.Top = CmdDown.Top + aW
        Total.Top = Total.Top + aW
        SumNum.Top = SumNum.Top + aW
        SumLines.Top = SumLines.Top + aW
        CmdRef.Left = CmdRef.Left + Ah
        CmdFind.Left = CmdFind.Left + Ah
        CmdDel.Left = CmdDel.Left + Ah
        CmdRight.Left = CmdRight.Left + Ah
        CmdLeft.Left = CmdLeft.Left + Ah
        CmdUp.Left = CmdUp.Left + Ah
        CmdDown.Left = CmdDown.Left + Ah
        Total.Left = Total.Left + Ah
        SumNum.Left = SumNum.Left + Ah
        SumLines.Left = SumLines.Left + Ah
        Label20.Left = Label20.Left + Ah
        SolH.Left = SolH.Left + Ah
        Label1.Left = Label1.Left + Ah
        MVAT.Left = MVAT.Left + Ah
        Label2.Left = Label2.Left + Ah
        SolOther.Left = SolOther.Left + Ah
        Label18.Left = Label18.Left + Ah
        SalesMan.Left = SalesMan.Left + Ah
        Label17.Left = Label17.Left + Ah
        Note.Width = Note.Width + Ah
        CmdExit.Left = CmdExit.Left + Ah
        CmdRound.Left = CmdRound.Left + Ah
        CmdCashDrawer.Left = CmdCashDrawer.Left + Ah
        Label4.Left = Label4.Left + Ah
        BBarCode.Left = BBarCode.Left + Ah
        '''Menu Parts
        Read_Main_Groups()
    End Sub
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
    Private Sub Ref()
        On Error Resume Next
        Dim I As Integer
        Dim J As Integer
        Dim R As Integer = -1
        With DG1
            ' Removes row 0 once per row that existed at the start, emptying the grid before the
            ' reload.
            For I = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            DG_Size()
            ' Loads the lines of invoice NumRec with an empty TypeE, in [Num] order.
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            ' R is the row index, both in the grid and in the table. J only counts the rows.
            For J = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount = .RowCount + 1
                R = R + 1
                .Rows(R).HeaderCell.Value = (R + 1).ToString()
                .Item(0, R).Value = DS.Tables("Stock_G").Rows(R)("Stock").ToString
                .Item(1, R).Value = DS.Tables("Stock_G").Rows(R)("SGroup").ToString
                .Item(2, R).Value = DS.Tables("Stock_G").Rows(R)("Code").ToString
                .Item(3, R).Value = DS.Tables("Stock_G").Rows(R)("Name").ToString
                .Item(4, R).Value = DS.Tables("Stock_G").Rows(R)("BarCode").ToString
                .Item(5, R).Value = DS.Tables("Stock_G").Rows(R)("Serial").ToString
                .Item(6, R).Value = DS.Tables("Stock_G").Rows(R)("Mensure").ToString
                .Item(7, R).Value = DS.Tables("Stock_G").Rows(R)("Color").ToString
                .Item(8, R).Value = DS.Tables("Stock_G").Rows(R)("Qty").ToString
                .Item(9, R).Value = DS.Tables("Stock_G").Rows(R)("Type").ToString
                .Item(10, R).Value = DS.Tables("Stock_G").Rows(R)("Discount").ToString
                .Item(11, R).Value = DS.Tables("Stock_G").Rows(R)("VAT").ToString
                .Item(12, R).Value = DS.Tables("Stock_G").Rows(R)("UPrice").ToString
                .Item(13, R).Value = DS.Tables("Stock_G").Rows(R)("Total").ToString
                .Item(14, R).Value = DS.Tables("Stock_G").Rows(R)("TVAT").ToString
                .Item(15, R).Value = DS.Tables("Stock_G").Rows(R)("Note").ToString
                ' Gather must read as a Boolean text; otherwise the cell is left unset.
                .Item(17, R).Value = CBool(DS.Tables("Stock_G").Rows(R)("Gather").ToString)
                Read_NameE(.Item(2, R).Value, .Item(18, R).Value, .Item(19, R).Value)
                ' Any line with a negative quantity ticks CheckBox1.
                If Val(.Item(8, R).Value) < 0 Then CheckBox1.Checked = True
            Next
            ' Adds 50 blank rows after the loaded lines.
            .RowCount = .RowCount + 50
            DS.Tables("Stock_G").Clear()
        End With
    End Sub

End Class
