Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

#Region "Second Screen"
    Private Sub Open_Pole()
        ' Any failure, such as a missing or busy port, is skipped line by line, so the
        ' second-monitor part below still runs.
        On Error Resume Next

        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim StrDis As String = ""

            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One

            If Pole.IsOpen = False Then Pole.Open()

            If Users_ACC_T_ScreenType = 0 Then
                ' Centres the text in MaxChar columns; with MaxChar 20 and an 8-character text,
                ' Int((20 - 8) / 2) = 6, so it is padded on the left to 14 characters.
                StrDis = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")

                ' Pads on the right up to MaxChar, so the 8-character example becomes exactly 20
                ' characters.
                For I As Integer = 1 To Users_ACC_T_MaxChar - Len(StrDis)
                    StrDis = StrDis + " "
                Next I
                Pole.Write(StrDis)
                ' A full run of blanks follows, so the display receives 2 x MaxChar characters in
                ' all, e.g. 40 for MaxChar 20.
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' Other screen types read the welcome text as a character code and send that
                ' single character; a non-numeric text gives Val 0 and sends character 0.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If

        ' The second monitor depends only on the pole flag and a second screen, not on a COM port
        ' being set.
        If Users_ACC_T_Pole = 1 And System.Windows.Forms.Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
#End Region

#Region "Routing"
    Private Sub Read_Main_Groups()
        On Error Resume Next
        ' One button per distinct non-empty main group. FNote is the largest Note of its rows and
        ' names either an image file or a colour.
        Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)
        ' Disposing removes the old buttons from their panel. Item buttons go too, since they
        ' belong to the previous choice.
        For I As Integer = 0 To GroupList.Count - 1
            GroupList(I).Dispose()
        Next I
        For I As Integer = 0 To ItemsList.Count - 1
            ItemsList(I).Dispose()
        Next I
        ItemsList.Clear()
        GroupList.Clear()

        Dim PosY As Integer = 2 + 0
        Dim NumX As Integer = 0
        Dim Cot As Integer = 0
        Dim SizeWidth As Integer = 0
        Dim SizeHeig As Integer = Users_ACC_T_Note17

        ' Columns are the panel width less 27 px, divided by the button width setting. With width
        ' 827 and setting 100, that gives 8 columns of 100 px.
        Cot = (Panel2.Width - ((27))) \ Users_ACC_T_NumDoc17
        SizeWidth = (Panel2.Width - ((27))) / Cot

        Dim NumRows As Integer = 0
        ' Rounds the row count up, so 17 buttons in 8 columns take 3 rows.
        If DS.Tables("Stock_W").Rows.Count Mod Cot = 0 Then
            NumRows = DS.Tables("Stock_W").Rows.Count \ Cot
        Else
            NumRows = DS.Tables("Stock_W").Rows.Count \ Cot + 1
        End If

        Dim StrHeig As Integer
        Dim BtnHeig As Integer

        If DS.Tables("Stock_W").Rows.Count > Cot Then
            ' BtnHeig must hold the old height before GroupBox1 is resized. The next lines shrink
            ' GroupBox4 and Panel1 by exactly the amount GroupBox1 grows.
            BtnHeig = GroupBox1.Height

            SizeHeig = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * NumRows + 6 + 2
            GroupBox1.Height = Users_ACC_T_Note17 * NumRows + ((6 + 19))
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + BtnHeig
            Panel1.Height = Panel1.Height - GroupBox1.Height + BtnHeig
        Else
            ' When one row is enough, the group area goes back to a fixed 140 px box with 115 px
            ' buttons, and the space it frees goes back to GroupBox4 and Panel1.
            StrHeig = GroupBox1.Height

            SizeHeig = 97 + 10 + 8
            Panel2.Height = 111 + 12
            GroupBox1.Height = 128 + 12
            GroupBox4.Height = GroupBox4.Height + StrHeig - 128 - 12
            Panel1.Height = Panel1.Height + StrHeig - 128 - 12
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()

        End If

        ' If every row fits inside the panel, the columns are recomputed with only a 14 px margin.
        ' With width 827 and setting 100 that is 813 \ 100 = 8 columns of 101 px.
        If (SizeHeig * NumRows + PosY < Panel2.Height) Then
            Cot = (Panel2.Width - (14)) \ Users_ACC_T_NumDoc17
            SizeWidth = (Panel2.Width - (14)) / Cot
        End If

        Dim Btn1 As Button

        For I As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1
            Btn1 = New Button
            Btn1.Width = SizeWidth
            Btn1.Height = SizeHeig
            Btn1.Name = "btn_Main_Group"
            Btn1.Location = New Point(7 + NumX * SizeWidth, PosY)
            Btn1.Text = DS.Tables("Stock_W").Rows(I)("UserName").ToString
            Panel2.Controls.Add(Btn1)
            GroupList.Add(Btn1)
            AddHandler GroupList(I).Click, AddressOf GroupBtn_Click
            GroupList(I).ForeColor = Color.Black
            ' Both checks run, because VB And does not short-circuit; an empty note never loads an
            ' image.
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(I)("FNote").ToString) = True And DS.Tables("Stock_W").Rows(I)("FNote").ToString <> "" Then
                GroupList(I).BackColor = Color.White
                GroupList(I).TextAlign = ContentAlignment.BottomCenter
                GroupList(I).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(I).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(I)("FNote").ToString)
            Else
                ' A 13-character note is read as three 3-digit colour parts at positions 0, 5 and
                ' 10, with ';' at 3 and 8, e.g. "255; 128; 064". A part above 255 makes FromArgb
                ' fail; the error is skipped and the colour set before stays.
                If DS.Tables("Stock_W").Rows(I)("FNote").ToString.Length = 13 Then
                    If DS.Tables("Stock_W").Rows(I)("FNote").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(I)("FNote").ToString.Substring(8, 1) = ";" Then
                        GroupList(I).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(I)("FNote").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(I)("FNote").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(I)("FNote").ToString.Substring(10, 3))
                    End If
                    GroupList(I).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(I).TextAlign = ContentAlignment.MiddleCenter
                Else
                    GroupList(I).BackColor = Color.White
                    GroupList(I).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(I).TextAlign = ContentAlignment.MiddleCenter
                End If
            End If
            ' Wraps to a new row after every Cot buttons.
            If (I + 1) Mod Cot = 0 Then
                NumX = 0
                PosY = PosY + SizeHeig
            Else
                NumX += 1
            End If

            GroupList(I).Cursor = Cursors.Hand
            ' Tag records the final back colour: white, image white, or the parsed colour.
            GroupList(I).Tag = GroupList(I).BackColor

            ToolTip1.SetToolTip(GroupList(I), Btn1.Text)
        Next I
        ' Every table in the shared DS is emptied once the buttons are built.
        DS.Clear()
    End Sub
    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        ' Single quotes are doubled so the name stays inside the SQL literal.
        Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
        ' A main group with exactly one sub-group skips the sub-group buttons and shows its items
        ' at once. In that case the current group buttons are left as they are.
        If DS.Tables("Stock_W").Rows.Count = 1 Then
            Read_Items(DS.Tables("Stock_W").Rows(0)("Name").ToString)
            Exit Sub
        End If
        For I As Integer = 0 To GroupList.Count - 1
            GroupList(I).Dispose()
        Next I
        For I As Integer = 0 To ItemsList.Count - 1
            ItemsList(I).Dispose()
        Next I
        ItemsList.Clear()
        GroupList.Clear()

        Dim PosY As Integer = 2 + 0
        Dim NumX As Integer = 0
        Dim Cot As Integer = 0
        Dim SizeWidth As Integer = 0
        Dim SizeHeig As Integer = Users_ACC_T_Note17

        Cot = (Panel2.Width - ((27))) \ Users_ACC_T_NumDoc17
        SizeWidth = (Panel2.Width - ((27))) / Cot

        Dim NumRows As Integer = 0

        ' The +1 counts the Return button that takes the first cell.
        If (DS.Tables("Stock_W").Rows.Count + 1) Mod Cot = 0 Then
            NumRows = (DS.Tables("Stock_W").Rows.Count + 1) \ Cot
        Else
            NumRows = (DS.Tables("Stock_W").Rows.Count + 1) \ Cot + 1
        End If

        Dim StrHeig As Integer
        Dim BtnHeig As Integer
        If (DS.Tables("Stock_W").Rows.Count + 1) > Cot Then

            BtnHeig = GroupBox1.Height

            SizeHeig = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * NumRows + 6 + 2
            GroupBox1.Height = Users_ACC_T_Note17 * NumRows + ((6 + 19))
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + BtnHeig
            Panel1.Height = Panel1.Height - GroupBox1.Height + BtnHeig
        Else
            StrHeig = GroupBox1.Height
            SizeHeig = 97 + 10 + 8
            Panel2.Height = 111 + 12
            GroupBox1.Height = 128 + 12

            GroupBox4.Height = GroupBox4.Height + StrHeig - 128 - 12
            Panel1.Height = Panel1.Height + StrHeig - 128 - 12
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()
        End If

        If (SizeHeig * NumRows + PosY < Panel2.Height) Then
            Cot = (Panel2.Width - (14)) \ Users_ACC_T_NumDoc17
            SizeWidth = (Panel2.Width - (14)) / Cot
        End If

        Dim Btn1 As Button

        For I As Integer = 0 To DS.Tables("Stock_W").Rows.Count
            Btn1 = New Button
            If I = 0 Then
                Btn1.Width = SizeWidth
                Btn1.Height = SizeHeig
                Btn1.Name = "btn_Return"
                Btn1.Location = New Point(7 + NumX * SizeWidth, PosY)
                Btn1.Text = "Return To " + "Back"
                Panel2.Controls.Add(Btn1)
                GroupList.Add(Btn1)
                AddHandler GroupList(I).Click, AddressOf btn_Return_Click
                GroupList(I).ForeColor = Color.Black
                GroupList(I).BackColor = Color.White
                GroupList(I).TextAlign = ContentAlignment.BottomCenter
                GroupList(I).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(I).BackgroundImage = CmdReturn.BackgroundImage
                If (I + 1) Mod Cot = 0 Then
                    NumX = 0
                    PosY = PosY + SizeHeig
                Else
                    NumX += 1
                End If
                GroupList(I).Cursor = Cursors.Hand
                GroupList(I).Tag = GroupList(I).BackColor
                ToolTip1.SetToolTip(GroupList(I), Btn1.Text)
            Else
                Btn1.Width = SizeWidth
                Btn1.Height = SizeHeig
                Btn1.Name = "btn_Group"
                Btn1.Location = New Point(7 + NumX * SizeWidth, PosY)
                Btn1.Text = DS.Tables("Stock_W").Rows(I - 1)("Name").ToString
                Panel2.Controls.Add(Btn1)
                GroupList.Add(Btn1)
                AddHandler GroupList(I).Click, AddressOf SGroupBtn_Click
                GroupList(I).ForeColor = Color.Black
                If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(I - 1)("Note").ToString) = True And DS.Tables("Stock_W").Rows(I - 1)("Note").ToString <> "" Then
                    GroupList(I).BackColor = Color.White
                    GroupList(I).TextAlign = ContentAlignment.BottomCenter
                    GroupList(I).BackgroundImageLayout = ImageLayout.Zoom
                    GroupList(I).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(I - 1)("Note").ToString)
                Else
                    If DS.Tables("Stock_W").Rows(I - 1)("Note").ToString.Length = 13 Then
                        If DS.Tables("Stock_W").Rows(I - 1)("Note").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(I - 1)("Note").ToString.Substring(8, 1) = ";" Then
                            GroupList(I).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(I - 1)("Note").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(I - 1)("Note").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(I - 1)("Note").ToString.Substring(10, 3))
                        End If
                        GroupList(I).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                        GroupList(I).TextAlign = ContentAlignment.MiddleCenter
                    Else
                        GroupList(I).BackColor = Color.White
                        GroupList(I).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                        GroupList(I).TextAlign = ContentAlignment.MiddleCenter
                    End If
                End If
                If (I + 1) Mod Cot = 0 Then
                    NumX = 0
                    PosY = PosY + SizeHeig
                Else
                    NumX += 1
                End If

                GroupList(I).Cursor = Cursors.Hand
                GroupList(I).Tag = GroupList(I).BackColor

                ToolTip1.SetToolTip(GroupList(I), Btn1.Text)
            End If
        Next I
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Only the item buttons in Panel1 are rebuilt; group buttons and panel heights are left
    ''' unchanged.
    ''' </summary>
    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next
        For I As Integer = 0 To ItemsList.Count - 1
            ItemsList(I).Dispose()
        Next I
        ItemsList.Clear()

        Dim PosY As Integer = 2 + 0
        Dim NumX As Integer = 0
        Dim Cot As Integer = 0
        Dim SizeWidth As Integer = 0
        Dim SizeHeig As Integer = Users_ACC_T_Note18

        ' Only rows with an empty Style are listed, ordered by Maker and then Code.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)

        Cot = (Panel1.Width - ((27))) \ Users_ACC_T_NumDoc18
        SizeWidth = (Panel1.Width - ((27))) / Cot

        Dim NumRows As Integer = 0

        If DS.Tables("Stock_A").Rows.Count Mod Cot = 0 Then
            NumRows = DS.Tables("Stock_A").Rows.Count \ Cot
        Else
            NumRows = DS.Tables("Stock_A").Rows.Count \ Cot + 1
        End If

        If (SizeHeig * NumRows + PosY < Panel1.Height) Then
            Cot = (Panel1.Width - (14)) \ Users_ACC_T_NumDoc18
            SizeWidth = (Panel1.Width - (14)) / Cot
        End If

        Dim Btn1 As Button

        For I As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1
            Btn1 = New Button
            Btn1.Width = SizeWidth
            Btn1.Height = SizeHeig
            Btn1.Name = "btn_Item"
            Btn1.Location = New Point(7 + NumX * SizeWidth, PosY)
            Btn1.Text = DS.Tables("Stock_A").Rows(I)("NameA").ToString
            ' The row's Number is stored in TabIndex, converted from its text.
            Btn1.TabIndex = DS.Tables("Stock_A").Rows(I)("Number").ToString
            Panel1.Controls.Add(Btn1)
            ItemsList.Add(Btn1)
            AddHandler ItemsList(I).Click, AddressOf ItemBtn_Click
            ItemsList(I).ForeColor = Color.Black
            ItemsList(I).BackColor = Color.White
            ItemsList(I).Cursor = Cursors.Hand
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(I)("FileName").ToString) = True And DS.Tables("Stock_A").Rows(I)("FileName").ToString <> "" Then
                ItemsList(I).TextAlign = ContentAlignment.BottomCenter
                ItemsList(I).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(I).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(I)("FileName").ToString)
            Else
                ItemsList(I).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(I).Font = New Font("Tahoma", Users_ACC_T_Num18, FontStyle.Bold)
            End If

            ' This runs after the image branch, so a valid Origin colour overrides the white
            ' background even on picture buttons.
            If DS.Tables("Stock_A").Rows(I)("Origin").ToString.Length = 13 Then
                If DS.Tables("Stock_A").Rows(I)("Origin").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_A").Rows(I)("Origin").ToString.Substring(8, 1) = ";" Then
                    ItemsList(I).BackColor = Color.FromArgb(DS.Tables("Stock_A").Rows(I)("Origin").ToString.Substring(0, 3), DS.Tables("Stock_A").Rows(I)("Origin").ToString.Substring(5, 3), DS.Tables("Stock_A").Rows(I)("Origin").ToString.Substring(10, 3))
                End If
            End If

            If (I + 1) Mod Cot = 0 Then
                NumX = 0
                PosY = PosY + SizeHeig
            Else
                NumX += 1
            End If

            ItemsList(I).Tag = ItemsList(I).BackColor

            ToolTip1.SetToolTip(ItemsList(I), DS.Tables("Stock_A").Rows(I)("NameA").ToString & vbCr & DS.Tables("Stock_A").Rows(I)("NameE").ToString)
        Next I
        DS.Clear()
    End Sub
#End Region

    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 0
        Me.Left = 0
        ' The size before resizing is kept so every control can move or stretch by the difference.
        Dim WidthMain As Integer = Me.Width
        Dim HeightMain As Integer = Me.Height

        TopMost = Users_EmpChk(96)

        Me.Size = SystemInformation.PrimaryMonitorSize

        ' Without TopMost, the bottom 40 px of the monitor are left uncovered.
        If Users_EmpChk(96) = False Then Me.Height = Me.Height - 40

        Dim Height As Integer = Me.Height - HeightMain
        Dim Width As Integer = Me.Width - WidthMain


        SP.Left += Width
        SolNet.Left += Width
        Label14.Left += Width

        GroupBox1.Width += Width

        GroupBox2.Left += Width
        GroupBox3.Left += Width
        GroupBox4.Width += Width
        GroupBox4.Height += Height
        GroupBox5.Width += Width
        GroupBox5.Top += Height
        GroupBox7.Left += Width
        GroupBox8.Width += Width
        GroupBox8.Top += Height

        Panel1.Width += Width
        Panel2.Width += Width
        Panel1.Height += Height
        DG1.Left += Width
        DG1.Height += Height

        CmdRef.Top += Height
        CmdFind.Top += Height
        CmdDel.Top += Height
        CmdRight.Top += Height
        CmdLeft.Top += Height
        CmdUp.Top += Height
        CmdDown.Top += Height
        Total.Top += Height
        SumNum.Top += Height
        SumLines.Top += Height

        CmdRef.Left += Width
        CmdFind.Left += Width
        CmdDel.Left += Width
        CmdRight.Left += Width
        CmdLeft.Left += Width
        CmdUp.Left += Width
        CmdDown.Left += Width
        Total.Left += Width
        SumNum.Left += Width
        SumLines.Left += Width
        Note.Width += Width
        CmdPrint4.Left += Width
        CmdAddOrder.Left += Width
        CmdDraftList.Left += Width
        CmdInvList.Left += Width
        CmdNew.Left += Width
        CmdCancel.Left += Width

        ' The buttons are rebuilt after Panel2 is widened, because the column count depends on its
        ' width.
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
        Dim index As Integer = -1

        With DG1
            ' RowCount is read once, so removing row 0 that many times empties the grid.
            For I As Integer = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next I
            DG_Size()
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            ' Index runs from 0 and keeps the grid row and the data row in step.
            For I As Integer = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                index += 1
                ' The row header shows a 1-based line number.
                .Rows(index).HeaderCell.Value = ((index + 1)).ToString
                .Item(0, index).Value = DS.Tables("Stock_G").Rows(index)("Stock").ToString
                .Item(1, index).Value = DS.Tables("Stock_G").Rows(index)("SGroup").ToString
                .Item(2, index).Value = DS.Tables("Stock_G").Rows(index)("Code").ToString
                .Item(3, index).Value = DS.Tables("Stock_G").Rows(index)("Name").ToString
                .Item(4, index).Value = DS.Tables("Stock_G").Rows(index)("BarCode").ToString
                .Item(5, index).Value = DS.Tables("Stock_G").Rows(index)("Serial").ToString
                .Item(6, index).Value = DS.Tables("Stock_G").Rows(index)("Mensure").ToString
                .Item(7, index).Value = DS.Tables("Stock_G").Rows(index)("Color").ToString
                .Item(8, index).Value = DS.Tables("Stock_G").Rows(index)("Qty").ToString
                .Item(9, index).Value = DS.Tables("Stock_G").Rows(index)("Type").ToString
                .Item(10, index).Value = DS.Tables("Stock_G").Rows(index)("Discount").ToString
                .Item(11, index).Value = DS.Tables("Stock_G").Rows(index)("VAT").ToString
                .Item(12, index).Value = DS.Tables("Stock_G").Rows(index)("UPrice").ToString
                .Item(13, index).Value = DS.Tables("Stock_G").Rows(index)("Total").ToString
                .Item(14, index).Value = DS.Tables("Stock_G").Rows(index)("TVAT").ToString
                .Item(15, index).Value = DS.Tables("Stock_G").Rows(index)("Note").ToString
                .Item(17, index).Value = CBool(DS.Tables("Stock_G").Rows(index)("Gather").ToString)
                Call Read_NameE(.Item(2, index).Value, .Item(18, index).Value, .Item(19, index).Value)
                ' Any negative quantity ticks CheckBox1; it is never unticked here.
                If Val(.Item(8, index).Value) < 0 Then CheckBox1.Checked = True
            Next I

            ' 50 blank rows are added after the loaded lines.
            .RowCount += 50
            ' Only Stock_G is cleared, not the whole DataSet.
            DS.Tables("Stock_G").Clear()
        End With
    End Sub
End Class
