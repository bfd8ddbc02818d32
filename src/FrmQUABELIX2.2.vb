Imports System.IO.Ports
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.IO

Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Text.RegularExpressions
Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every failure in here, from a missing port to a failed write, is skipped silently, so the
    ''' second-screen step below still runs.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next
        ' The pole is only driven when it is switched on and a port name is set; the baud rate
        ' comes through Val, so a non-numeric setting becomes 0.
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim InputLine As String = ""
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = Parity.None
            Pole.DataBits = 8
            Pole.StopBits = StopBits.One
            If Pole.IsOpen = False Then
                Pole.Open()
            End If

            If Users_ACC_T_ScreenType = 0 Then
                ' Centres the welcome text in MaxChar columns. For MaxChar 20 and "WELCOME" (7),
                ' Int(13 / 2) = 6, so the text is padded to 14 with 7 leading blanks.
                InputLine = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")
                ' Adds trailing blanks up to MaxChar (6 in the example). Text longer than MaxChar
                ' gets no padding and is sent whole, because PadLeft never shortens and this loop
                ' then runs zero times.
                For i As Integer = 1 To Users_ACC_T_MaxChar - Len(InputLine)
                    InputLine = InputLine & " "
                Next i
                Pole.Write(InputLine)
                ' A second MaxChar-wide run of blanks always follows the centred line.
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' For other screen types the welcome text is read as a number and sent as the one
                ' character with that code; text that does not start with a number sends character
                ' 0.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If
        ' This does not depend on the COM port setting, only on the pole flag and on more than one
        ' monitor being present.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub

    Private Sub Close_Pole()
        ' Errors are ignored, so calling this when the port was never opened does nothing harmful.
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub

    ''' <summary>
    ''' Builds one button per main group (UserName). Max(Note) picks a single Note per group to give
    ''' its picture or colour.
    ''' </summary>
    Private Sub Read_Main_Groups()
        On Error Resume Next
        Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)
        Dim X As Integer
        Dim BTN As Button
        Dim IJ, II, BTLoc, BTTop, BTHei, BTWid, BTFors As Integer

        ' Disposing removes the old buttons from their panels; item buttons go too, because the
        ' item area is emptied when the main groups are shown.
        For IJ = 0 To GroupList.Count - 1
            GroupList(IJ).Dispose()
        Next IJ
        For II = 0 To ItemsList.Count - 1
            ItemsList(II).Dispose()
        Next II

        ItemsList.Clear()
        GroupList.Clear()
        BTTop = 2
        BTLoc = 0
        ' BTWid is the number of buttons per row and BTFors is the width of each. For a panel 827
        ' wide and NumDoc17 200: 800 \ 200 = 4 per row, 800 / 4 = 200 wide.
        BTWid = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
        BTFors = (Panel2.Width - 27) / BTWid
        ' Rounds the row count up. For example, 9 groups at 4 per row gives 3 rows.
        If DS.Tables("Stock_W").Rows.Count Mod BTWid = 0 Then
            IJ = DS.Tables("Stock_W").Rows.Count \ BTWid
        Else
            IJ = DS.Tables("Stock_W").Rows.Count \ BTWid + 1
        End If
        ' When the groups need more than one row, GroupBox1 grows by the extra height, and
        ' GroupBox4 and Panel1 lose the same amount. II holds the old height, so it must be read
        ' before GroupBox1 changes.
        If DS.Tables("Stock_W").Rows.Count > BTWid Then
            II = GroupBox1.Height
            BTHei = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * IJ + 8
            GroupBox1.Height = Users_ACC_T_Note17 * IJ + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + II
            Panel1.Height = Panel1.Height - GroupBox1.Height + II
        Else
            ' With one row or fewer, the layout returns to a fixed 115-pixel row inside a
            ' 140-pixel box, and GroupBox4 and Panel1 take back the difference.
            X = GroupBox1.Height
            BTHei = 115
            Panel2.Height = 115 + 8
            GroupBox1.Height = 140
            GroupBox4.Height = GroupBox4.Height + X - 140
            Panel1.Height = Panel1.Height + X - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()
        End If

        ' When all rows fit inside the panel, the narrower 14-pixel margin is used. IJ is not
        ' recomputed, even though the number of buttons per row may now grow.
        If IJ * BTHei + BTTop < Panel2.Height Then
            BTWid = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
            BTFors = (Panel2.Width - 14) / BTWid
        End If


        For II = 0 To DS.Tables("Stock_W").Rows.Count - 1
            BTN = New Button
            BTN.Width = BTFors
            BTN.Height = BTHei
            BTN.Name = "btn_Main_Group"
            BTN.Location = New Point(7 + BTLoc * BTFors, BTTop)
            BTN.Text = DS.Tables("Stock_W").Rows(II)("UserName").ToString
            Panel2.Controls.Add(BTN)
            GroupList.Add(BTN)
            AddHandler BTN.Click, AddressOf Button_Main_Group_Click

            GroupList(II).ForeColor = Color.Black
            ' Note holds either a picture file name relative to Users_Text04 or a colour. An empty
            ' Note would only name the folder, so it is excluded explicitly.
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(II)("FNote").ToString) And DS.Tables("Stock_W").Rows(II)("FNote").ToString <> "" Then
                GroupList(II).BackColor = Color.White
                GroupList(II).TextAlign = ContentAlignment.BottomCenter
                GroupList(II).BackgroundImageLayout = ImageLayout.Zoom
                ' Image.FromFile keeps the picture file locked while the button uses the image.
                GroupList(II).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(II)("FNote").ToString)
            Else
                ' A colour is 13 characters with red, green and blue at positions 0, 5 and 10 and
                ' ';' at 3 and 8, for example "255; 128; 064". A value outside 0-255 raises an
                ' error that is skipped, and the button keeps its default colour.
                If DS.Tables("Stock_W").Rows(II)("FNote").ToString.Length = 13 Then
                    If (DS.Tables("Stock_W").Rows(II)("FNote").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(II)("FNote").ToString.Substring(8, 1) = ";") Then
                        GroupList(II).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(II)("FNote").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(II)("FNote").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(II)("FNote").ToString.Substring(10, 3))
                    End If
                    GroupList(II).Font = New Drawing.Font("Tahoma", Users_ACC_T_Num17, System.Drawing.FontStyle.Bold)
                    GroupList(II).TextAlign = ContentAlignment.MiddleCenter
                Else
                    GroupList(II).BackColor = Color.White
                    GroupList(II).Font = New Drawing.Font("Tahoma", Users_ACC_T_Num17, System.Drawing.FontStyle.Bold)
                    GroupList(II).TextAlign = ContentAlignment.MiddleCenter
                End If
            End If

            ' Moves to a new row after every BTWid buttons.
            If (II + 1) Mod BTWid = 0 Then
                BTLoc = 0
                BTTop = BTTop + BTHei
            Else
                BTLoc = BTLoc + 1
            End If
            GroupList(II).Cursor = Cursors.Hand
            ' Tag keeps the colour chosen here alongside the button.
            GroupList(II).Tag = GroupList(II).BackColor
            ToolTip1.SetToolTip(GroupList(II), BTN.Text)
        Next II
        DS.Clear()
    End Sub

    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        ' Quotes are doubled so the group name stays inside the SQL literal.
        Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
        ' A main group with exactly one sub-group goes straight to its items, and the main group
        ' buttons stay on screen.
        If DS.Tables("Stock_W").Rows.Count = 1 Then
            Read_Items(DS.Tables("Stock_W").Rows(0)("Name").ToString)
            Return
        End If
        Dim X As Integer
        Dim BTN As Button
        Dim IJ, II, BTLoc, BTTop, BTHei, BTWid, BTFors As Integer

        For IJ = 0 To GroupList.Count - 1
            GroupList(IJ).Dispose()
        Next IJ
        For II = 0 To ItemsList.Count - 1
            ItemsList(II).Dispose()
        Next II

        ItemsList.Clear()
        GroupList.Clear()
        BTTop = 2
        BTLoc = 0
        BTWid = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
        BTFors = (Panel2.Width - 27) / BTWid
        ' The +1 counts the back button, which takes slot 0 in the grid of buttons.
        If (DS.Tables("Stock_W").Rows.Count + 1) Mod BTWid = 0 Then
            IJ = (DS.Tables("Stock_W").Rows.Count + 1) \ BTWid
        Else
            IJ = (DS.Tables("Stock_W").Rows.Count + 1) \ BTWid + 1
        End If
        If (DS.Tables("Stock_W").Rows.Count + 1) > BTWid Then
            II = GroupBox1.Height
            BTHei = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * IJ + 8
            GroupBox1.Height = Users_ACC_T_Note17 * IJ + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + II
            Panel1.Height = Panel1.Height - GroupBox1.Height + II
        Else
            X = GroupBox1.Height
            BTHei = 115
            Panel2.Height = 115 + 8
            GroupBox1.Height = 140
            GroupBox4.Height = GroupBox4.Height + X - 140
            Panel1.Height = Panel1.Height + X - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()
        End If

        If IJ * BTHei + BTTop < Panel2.Height Then
            BTWid = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
            BTFors = (Panel2.Width - 14) / BTWid
        End If


        ' The loop runs to Count inclusive because slot 0 is the back button; table rows are read
        ' at II - 1. With no sub-groups only the back button is shown.
        For II = 0 To DS.Tables("Stock_W").Rows.Count
            BTN = New Button
            If II = 0 Then
                BTN.Width = BTFors
                BTN.Height = BTHei
                BTN.Name = "btn_Return"
                BTN.Location = New Point(7 + BTLoc * BTFors, BTTop)
                BTN.Text = "عودة إلى الخلف"
                Panel2.Controls.Add(BTN)
                GroupList.Add(BTN)
                AddHandler BTN.Click, AddressOf Button_Return_Click

                GroupList(II).ForeColor = Color.Black
                GroupList(II).BackColor = Color.White
                GroupList(II).TextAlign = ContentAlignment.BottomCenter
                GroupList(II).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(II).BackgroundImage = CmdReturn.BackgroundImage

                If (II + 1) Mod BTWid = 0 Then
                    BTLoc = 0
                    BTTop = BTTop + BTHei
                Else
                    BTLoc = BTLoc + 1
                End If
                GroupList(II).Cursor = Cursors.Hand
                GroupList(II).Tag = GroupList(II).BackColor
                ToolTip1.SetToolTip(GroupList(II), BTN.Text)
            Else

                BTN.Width = BTFors
                BTN.Height = BTHei
                BTN.Name = "btn_Group"
                BTN.Location = New Point(7 + BTLoc * BTFors, BTTop)
                BTN.Text = DS.Tables("Stock_W").Rows(II - 1)("Name").ToString
                Panel2.Controls.Add(BTN)
                GroupList.Add(BTN)
                AddHandler BTN.Click, AddressOf Button_Group_Click

                GroupList(II).ForeColor = Color.Black
                If (IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(II - 1)("Note").ToString) And DS.Tables("Stock_W").Rows(II - 1)("Note").ToString <> "") Then
                    GroupList(II).BackColor = Color.White
                    GroupList(II).TextAlign = ContentAlignment.BottomCenter
                    GroupList(II).BackgroundImageLayout = ImageLayout.Zoom
                    GroupList(II).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(II - 1)("Note").ToString)
                Else

                    If DS.Tables("Stock_W").Rows(II - 1)("Note").ToString.Length = 13 Then
                        If (DS.Tables("Stock_W").Rows(II - 1)("Note").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(II - 1)("Note").ToString.Substring(8, 1) = ";") Then
                            GroupList(II).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(II - 1)("Note").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(II - 1)("Note").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(II - 1)("Note").ToString.Substring(10, 3))
                        End If
                        GroupList(II).Font = New Drawing.Font("Tahoma", Users_ACC_T_Num17, System.Drawing.FontStyle.Bold)
                        GroupList(II).TextAlign = ContentAlignment.MiddleCenter
                    Else
                        GroupList(II).BackColor = Color.White
                        GroupList(II).Font = New Drawing.Font("Tahoma", Users_ACC_T_Num17, System.Drawing.FontStyle.Bold)
                        GroupList(II).TextAlign = ContentAlignment.MiddleCenter
                    End If

                End If

                If (II + 1) Mod BTWid = 0 Then
                    BTLoc = 0
                    BTTop = BTTop + BTHei
                Else
                    BTLoc = BTLoc + 1
                End If
                GroupList(II).Cursor = Cursors.Hand
                GroupList(II).Tag = GroupList(II).BackColor
                ToolTip1.SetToolTip(GroupList(II), BTN.Text)
            End If
        Next II
        DS.Clear()
    End Sub

    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next
        Dim BTN As Button
        Dim IJ, II, BTLoc, BTTop, BTHei, BTWid, BTFors As Integer


        For II = 0 To ItemsList.Count - 1
            ItemsList(II).Dispose()
        Next II

        ItemsList.Clear()

        BTTop = 2
        BTLoc = 0
        ' Item rows have a fixed height and, unlike groups, do not resize the surrounding boxes.
        BTHei = Users_ACC_T_Note18

        ' Only items with an empty Style are listed, ordered by Maker and then Code.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)

        BTWid = (Panel1.Width - 27) \ Users_ACC_T_NumDoc18
        BTFors = (Panel1.Width - 27) / BTWid
        If DS.Tables("Stock_A").Rows.Count Mod BTWid = 0 Then
            IJ = DS.Tables("Stock_A").Rows.Count \ BTWid
        Else
            IJ = DS.Tables("Stock_A").Rows.Count \ BTWid + 1
        End If

        If IJ * BTHei + BTTop < Panel1.Height Then
            BTWid = (Panel1.Width - 14) \ Users_ACC_T_NumDoc18
            BTFors = (Panel1.Width - 14) / BTWid
        End If

        For II = 0 To DS.Tables("Stock_A").Rows.Count - 1
            BTN = New Button
            BTN.Width = BTFors
            BTN.Height = BTHei
            BTN.Name = "btn_Item"
            BTN.Location = New Point(7 + BTLoc * BTFors, BTTop)
            BTN.Text = DS.Tables("Stock_A").Rows(II)("NameA").ToString
            ' The item Number is carried in TabIndex. A non-numeric Number fails to convert and is
            ' skipped, leaving the default TabIndex.
            BTN.TabIndex = DS.Tables("Stock_A").Rows(II)("Number").ToString
            Panel1.Controls.Add(BTN)
            ItemsList.Add(BTN)
            AddHandler BTN.Click, AddressOf Button_Item_Click


            ItemsList(II).ForeColor = Color.Black
            ItemsList(II).BackColor = Color.White
            ItemsList(II).Cursor = Cursors.Hand

            If (IO.File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(II)("FileName").ToString) And DS.Tables("Stock_A").Rows(II)("FileName").ToString <> "") Then
                ItemsList(II).TextAlign = ContentAlignment.BottomCenter
                ItemsList(II).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(II).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(II)("FileName").ToString)
            Else
                ItemsList(II).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(II).Font = New Drawing.Font("Tahoma", Users_ACC_T_Num18, System.Drawing.FontStyle.Bold)
            End If
            ' A valid Origin colour overrides the white background even when the item has a
            ' picture.
            If DS.Tables("Stock_A").Rows(II)("Origin").ToString.Length = 13 Then
                If (DS.Tables("Stock_A").Rows(II)("Origin").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_A").Rows(II)("Origin").ToString.Substring(8, 1) = ";") Then
                    ItemsList(II).BackColor = Color.FromArgb(DS.Tables("Stock_A").Rows(II)("Origin").ToString.Substring(0, 3), DS.Tables("Stock_A").Rows(II)("Origin").ToString.Substring(5, 3), DS.Tables("Stock_A").Rows(II)("Origin").ToString.Substring(10, 3))
                End If
            End If

            If (II + 1) Mod BTWid = 0 Then
                BTLoc = 0
                BTTop = BTTop + BTHei
            Else
                BTLoc = BTLoc + 1
            End If
            ItemsList(II).Tag = ItemsList(II).BackColor
            ' The tooltip shows NameA and NameE on two lines.
            ToolTip1.SetToolTip(ItemsList(II), DS.Tables("Stock_A").Rows(II)("NameA").ToString & vbCr & DS.Tables("Stock_A").Rows(II)("NameE").ToString)
        Next II
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Stretches the form to the primary monitor and shifts or widens every control by the size
    ''' change.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Dim I_Wid, I_Hei As Integer
        Top = 0
        Left = 0
        ' The old size must be captured before Size is changed, because the deltas below are
        ' measured from it.
        I_Wid = Width
        I_Hei = Height

        TopMost = Users_EmpChk(96)

        Size = SystemInformation.PrimaryMonitorSize

        ' When the form is not TopMost, 40 pixels at the bottom of the screen are left uncovered.
        If Users_EmpChk(96) = False Then
            Height = Height - 40
        End If

        I_Hei = Height - I_Hei
        I_Wid = Width - I_Wid
        SP.Left = SP.Left + I_Wid
        SolNet.Left = SolNet.Left + I_Wid
        Label14.Left = Label14.Left + I_Wid
        GroupBox1.Width = GroupBox1.Width + I_Wid
        GroupBox2.Left = GroupBox2.Left + I_Wid
        GroupBox3.Left = GroupBox3.Left + I_Wid
        GroupBox4.Width = GroupBox4.Width + I_Wid
        GroupBox4.Height = GroupBox4.Height + I_Hei
        GroupBox5.Width = GroupBox5.Width + I_Wid
        GroupBox5.Top = GroupBox5.Top + I_Hei
        GroupBox7.Left = GroupBox7.Left + I_Wid
        GroupBox8.Width = GroupBox8.Width + I_Wid
        GroupBox8.Top = GroupBox8.Top + I_Hei
        Panel1.Width = Panel1.Width + I_Wid
        Panel2.Width = Panel2.Width + I_Wid
        Panel1.Height = Panel1.Height + I_Hei
        DG1.Left = DG1.Left + I_Wid
        DG1.Height = DG1.Height + I_Hei
        CmdRef.Top = CmdRef.Top + I_Hei
        CmdFind.Top = CmdFind.Top + I_Hei
        CmdDel.Top = CmdDel.Top + I_Hei
        CmdRight.Top = CmdRight.Top + I_Hei
        CmdLeft.Top = CmdLeft.Top + I_Hei
        CmdUp.Top = CmdUp.Top + I_Hei
        CmdDown.Top = CmdDown.Top + I_Hei
        Total.Top = Total.Top + I_Hei
        SumNum.Top = SumNum.Top + I_Hei
        SumLines.Top = SumLines.Top + I_Hei
        CmdRef.Left = CmdRef.Left + I_Wid
        CmdFind.Left = CmdFind.Left + I_Wid
        CmdDel.Left = CmdDel.Left + I_Wid
        CmdRight.Left = CmdRight.Left + I_Wid
        CmdLeft.Left = CmdLeft.Left + I_Wid
        CmdUp.Left = CmdUp.Left + I_Wid
        CmdDown.Left = CmdDown.Left + I_Wid
        Total.Left = Total.Left + I_Wid
        SumNum.Left = SumNum.Left + I_Wid
        SumLines.Left = SumLines.Left + I_Wid
        Label20.Left = Label20.Left + I_Wid
        SolH.Left = SolH.Left + I_Wid
        Label1.Left = Label1.Left + I_Wid
        MVAT.Left = MVAT.Left + I_Wid
        Label2.Left = Label2.Left + I_Wid
        SolOther.Left = SolOther.Left + I_Wid
        Label18.Left = Label18.Left + I_Wid
        SalesMan.Left = SalesMan.Left + I_Wid
        Label17.Left = Label17.Left + I_Wid
        Note.Width = Note.Width + I_Wid
        CmdExit.Left = CmdExit.Left + I_Wid
        CmdRound.Left = CmdRound.Left + I_Wid
        CmdCashDrawer.Left = CmdCashDrawer.Left + I_Wid
        Label4.Left = Label4.Left + I_Wid
        BBarCode.Left = BBarCode.Left + I_Wid

        ' Group buttons take their width from Panel2, so they are rebuilt only after the panels
        ' are resized.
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
        Dim i, j As Integer
        i = -1
        With DG1
            ' The count is fixed at the start and row 0 is removed each time, which empties the
            ' grid.
            For j = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            Call DG_Size()
            ' Loads only the lines of invoice NumRec with an empty TypeE, in Num order. Grid row i
            ' matches table row i because the grid was emptied first.
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            For j = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                i = i + 1
                .Rows(i).HeaderCell.Value = (i + 1).ToString
                .Item(0, i).Value = DS.Tables("Stock_G").Rows(i)("Stock").ToString
                .Item(1, i).Value = DS.Tables("Stock_G").Rows(i)("SGroup").ToString
                .Item(2, i).Value = DS.Tables("Stock_G").Rows(i)("Code").ToString
                .Item(3, i).Value = DS.Tables("Stock_G").Rows(i)("Name").ToString
                .Item(4, i).Value = DS.Tables("Stock_G").Rows(i)("BarCode").ToString
                .Item(5, i).Value = DS.Tables("Stock_G").Rows(i)("Serial").ToString
                .Item(6, i).Value = DS.Tables("Stock_G").Rows(i)("Mensure").ToString
                .Item(7, i).Value = DS.Tables("Stock_G").Rows(i)("Color").ToString
                .Item(8, i).Value = DS.Tables("Stock_G").Rows(i)("Qty").ToString
                .Item(9, i).Value = DS.Tables("Stock_G").Rows(i)("Type").ToString
                .Item(10, i).Value = DS.Tables("Stock_G").Rows(i)("Discount").ToString
                .Item(11, i).Value = DS.Tables("Stock_G").Rows(i)("VAT").ToString
                .Item(12, i).Value = DS.Tables("Stock_G").Rows(i)("UPrice").ToString
                .Item(13, i).Value = DS.Tables("Stock_G").Rows(i)("Total").ToString
                .Item(14, i).Value = DS.Tables("Stock_G").Rows(i)("TVAT").ToString
                .Item(15, i).Value = DS.Tables("Stock_G").Rows(i)("Note").ToString
                ' An empty or non-boolean Gather value fails to convert and is skipped, leaving
                ' the cell unset.
                .Item(17, i).Value = CBool(DS.Tables("Stock_G").Rows(i)("Gather").ToString)
                Call Read_NameE(.Item(2, i).Value, .Item(18, i).Value, .Item(19, i).Value)
                ' This only ever sets the box. A box already checked stays checked when no line
                ' has a negative quantity.
                If Val(.Item(8, i).Value) < 0 Then CheckBox1.Checked = True
            Next
            ' Fifty blank rows are left after the loaded lines.
            .RowCount += 50
            ' The table is emptied so rows from this invoice are not left in DS for later reads.
            DS.Tables("Stock_G").Clear()
        End With
    End Sub

End Class
