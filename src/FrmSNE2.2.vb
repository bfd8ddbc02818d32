Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Windows.Forms.VisualStyles
Imports MySql.Data.MySqlClient
Imports Microsoft.VisualBasic.Compatibility
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Management
Partial Public Class FrmSNE2
    Inherits Form

    Private Sub Open_Pole()
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim Word As String = ""
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            If Pole.IsOpen = False Then Pole.Open()
            If Users_ACC_T_ScreenType = 0 Then
                ' Centres the welcome text on a MaxChar-wide line. With MaxChar 20 and a
                ' 6-character text, (20 - 6) / 2 = 7, so padding to 13 puts 7 spaces on the left.
                ' Text longer than MaxChar is left unpadded.
                Word = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")
                ' Adds right-hand spaces so the line is exactly MaxChar long (7 more in the
                ' example above). The loop does not run when the text already fills or passes the
                ' width.
                For II As Integer = 1 To Users_ACC_T_MaxChar - Len(Word)
                    Word &= " "
                Next
                Pole.Write(Word)
                ' A second write of MaxChar blanks follows the welcome line.
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' For other screen types the welcome text holds a character code. Val gives 0 for
                ' non-numeric text, so a NUL character would be sent.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If
        ' The second screen depends only on the pole flag and a second monitor. It does not need a
        ' COM port, and it still runs if opening the port failed, because errors resume.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub

    Private Sub Close_Pole()
        On Error Resume Next
        ' Errors are swallowed, so this runs without raising even when the port was never opened.
        Pole.Close() : Pole.Dispose()
    End Sub

    Private Sub Read_Main_Groups()
        On Error Resume Next
        ' Makes one button per distinct non-empty UserName. FNote is the largest Note among that
        ' group's rows and supplies its image or colour.
        Call Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)

        ' Disposing a button also removes it from its panel. Both lists are emptied, so no stale
        ' group or item buttons remain.
        For N As Integer = 0 To GroupList.Count - 1
            GroupList(N).Dispose()
        Next

        For N As Integer = 0 To ItemsList.Count - 1
            ItemsList(N).Dispose()
        Next

        ItemsList.Clear()
        GroupList.Clear()

        Dim HH, X, Y, II, MM, FF As Integer, BtnList As Windows.Forms.Button

        X = 2

        Y = 0


        ' FF is the column count and II the button width. With a Panel2 width of 827 and NumDoc17
        ' of 200: FF = 800 \ 200 = 4 and II = 800 / 4 = 200.
        FF = CInt((Panel2.Width - 27) \ CLng(Users_ACC_T_NumDoc17))

        II = CInt((Panel2.Width - 27) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

        ' Rounds the row count up. For example, 9 groups in 4 columns need 3 rows.
        If DS.Tables("Stock_W").Rows.Count Mod FF = 0 Then
            MM = DS.Tables("Stock_W").Rows.Count \ FF
        Else
            MM = DS.Tables("Stock_W").Rows.Count \ FF + 1
        End If

        ' With more than one row, each row is Note17 high. GroupBox4 and Panel1 shrink by exactly
        ' what GroupBox1 grew, so their bottom edges stay put.
        If DS.Tables("Stock_W").Rows.Count > FF Then
            Dim Heights As Integer = GroupBox1.Height
            HH = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * MM + 8
            GroupBox1.Height = Users_ACC_T_Note17 * MM + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + Heights
            Panel1.Height = Panel1.Height - GroupBox1.Height + Heights
        Else

            Dim Heights As Integer = GroupBox1.Height
            ' A single row uses a fixed 115-pixel height. The 140 below equals the new GroupBox1
            ' height (115 + 25), so Heights - 140 is the old height minus the new one.
            HH = 115
            Panel2.Height = 115 + 8
            GroupBox1.Height = 115 + 25
            GroupBox4.Height = GroupBox4.Height + Heights - 140
            Panel1.Height = Panel1.Height + Heights - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()
        End If


        ' Panel2 was just sized to MM * HH + 8, so this test passes and only a 14-pixel margin is
        ' reserved.
        If MM * HH + X < Panel2.Height Then
            FF = (Panel2.Width - 14) \ CLng(Users_ACC_T_NumDoc17)

            II = CInt((Panel2.Width - 14) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

        End If

        For N As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1

            BtnList = New Windows.Forms.Button

            BtnList.Width = II
            BtnList.Height = HH
            BtnList.Name = "btn_Main_Group"
            ' Y is the column index and X the top pixel of the current row. Every FF buttons, Y
            ' returns to 0 and X moves down one row height.
            BtnList.Location = New Point(7 + Y * II, X)
            BtnList.Text = DS.Tables("Stock_W").Rows(N).Item("UserName").ToString
            Panel2.Controls.Add(BtnList)
            GroupList.Add(BtnList)

            AddHandler BtnList.Click, AddressOf Btn_Main_Group_Click

            GroupList(N).ForeColor = Color.Black

            ' An image is used only when the file exists under Users_Text04 and the name is not
            ' empty.
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(N).Item("FNote").ToString) And DS.Tables("Stock_W").Rows(N).Item("FNote").ToString <> "" Then
                GroupList(N).BackColor = Color.White
                GroupList(N).TextAlign = Drawing.ContentAlignment.BottomCenter
                GroupList(N).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(N).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(N).Item("FNote").ToString)
            Else
                ' A colour is a 13-character value with ';' at positions 3 and 8. Red comes from
                ' 0-2, green from 5-7 and blue from 10-12; characters 4 and 9 are not read. For
                ' example, "255; 128; 000" gives (255, 128, 0). A non-numeric part or one above
                ' 255 raises an error that is skipped, so the button keeps its default back
                ' colour.
                If DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Length = 13 Then
                    If DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(8, 1) = ";" Then
                        GroupList(N).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(N).Item("FNote").ToString.Substring(10, 3))
                    End If
                    GroupList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num17), FontStyle.Bold)
                    GroupList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                Else
                    GroupList(N).BackColor = Color.White
                    GroupList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num17), FontStyle.Bold)
                    GroupList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                End If
            End If



            If (N + 1) Mod FF = 0 Then
                Y = 0
                X += HH
            Else
                Y += 1
            End If
            GroupList(N).Cursor = Cursors.Hand
            GroupList(N).Tag = GroupList(N).BackColor
            ToolTip1.SetToolTip(GroupList(N), BtnList.Text)
        Next

        ' DS is shared by every reader on this form and is emptied after each use.
        DS.Clear()
    End Sub


    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        ' Doubling single quotes keeps the group name inside the SQL string literal.
        Call Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
        ' A main group with exactly one group goes straight to its items. The current group
        ' buttons stay in place.
        If DS.Tables("Stock_W").Rows.Count = 1 Then
            Call Read_Items(DS.Tables("Stock_W").Rows.Item(0).Item("Name").ToString)
        Else

            For N As Integer = 0 To GroupList.Count - 1
                GroupList(N).Dispose()
            Next

            For N As Integer = 0 To ItemsList.Count - 1
                ItemsList(N).Dispose()
            Next

            ItemsList.Clear()
            GroupList.Clear()

            Dim HH, X, Y, II, MM, FF As Integer, BtnList As Windows.Forms.Button

            X = 2

            Y = 0

            FF = CInt((Panel2.Width - 27) \ CLng(Users_ACC_T_NumDoc17))

            II = CInt((Panel2.Width - 27) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

            ' The count is one higher because position 0 holds the Return button.
            If (DS.Tables("Stock_W").Rows.Count + 1) Mod FF = 0 Then
                MM = (DS.Tables("Stock_W").Rows.Count + 1) \ FF
            Else
                MM = (DS.Tables("Stock_W").Rows.Count + 1) \ FF + 1
            End If


            If DS.Tables("Stock_W").Rows.Count + 1 > FF Then
                Dim Heights As Integer = GroupBox1.Height
                HH = Users_ACC_T_Note17
                Panel2.Height = Users_ACC_T_Note17 * MM + 8
                GroupBox1.Height = Users_ACC_T_Note17 * MM + 25
                GroupBox4.Top = GroupBox1.Height + 6
                GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + Heights
                Panel1.Height = Panel1.Height - GroupBox1.Height + Heights
            Else

                Dim Heights As Integer = GroupBox1.Height
                HH = 115
                Panel2.Height = 115 + 8
                GroupBox1.Height = 115 + 25
                GroupBox4.Height = GroupBox4.Height + Heights - 140
                Panel1.Height = Panel1.Height + Heights - 140
                GroupBox4.Top = GroupBox1.Height + 6
                Me.Refresh()
            End If




            If MM * HH + X < Panel2.Height Then
                FF = CInt((Panel2.Width - 14) \ CLng(Users_ACC_T_NumDoc17))

                II = CInt((Panel2.Width - 14) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

            End If

            ' The loop runs to Count inclusive: button N shows data row N - 1.
            For N As Integer = 0 To DS.Tables("Stock_W").Rows.Count

                BtnList = New Windows.Forms.Button
                If N = 0 Then
                    BtnList.Width = II
                    BtnList.Height = HH
                    BtnList.Name = "btn_Return"
                    BtnList.Location = New Point(7 + Y * II, X)
                    BtnList.Text = "Return To Back"
                    Panel2.Controls.Add(BtnList)
                    GroupList.Add(BtnList)

                    AddHandler BtnList.Click, AddressOf btn_Return_Click

                    GroupList(N).ForeColor = Color.Black
                    GroupList(N).BackColor = Color.White
                    GroupList(N).TextAlign = Drawing.ContentAlignment.BottomCenter
                    GroupList(N).BackgroundImageLayout = ImageLayout.Zoom
                    GroupList(N).BackgroundImage = CmdReturn.BackgroundImage
                    If (N + 1) Mod FF = 0 Then
                        Y = 0
                        X += HH
                    Else
                        Y += 1
                    End If
                    GroupList(N).Cursor = Cursors.Hand
                    GroupList(N).Tag = GroupList(N).BackColor
                    ToolTip1.SetToolTip(GroupList(N), BtnList.Text)
                Else
                    BtnList.Width = II
                    BtnList.Height = HH
                    BtnList.Name = "btn_Group"
                    BtnList.Location = New Point(7 + Y * II, X)
                    BtnList.Text = DS.Tables("Stock_W").Rows(N - 1).Item("Name").ToString
                    Panel2.Controls.Add(BtnList)
                    GroupList.Add(BtnList)

                    AddHandler BtnList.Click, AddressOf Btn_Group_Click

                    GroupList(N).ForeColor = Color.Black
                    If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString) And DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString <> "" Then
                        GroupList(N).BackColor = Color.White
                        GroupList(N).TextAlign = Drawing.ContentAlignment.BottomCenter
                        GroupList(N).BackgroundImageLayout = ImageLayout.Zoom
                        GroupList(N).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString)
                    Else
                        If DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Length = 13 Then
                            If DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(8, 1) = ";" Then
                                GroupList(N).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(5, 3), DS.Tables("Stock_W").Rows(N - 1).Item("Note").ToString.Substring(10, 3))
                            End If
                            GroupList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num17), FontStyle.Bold)
                            GroupList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                        Else
                            GroupList(N).BackColor = Color.White
                            GroupList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num17), FontStyle.Bold)
                            GroupList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                        End If
                    End If


                    If (N + 1) Mod FF = 0 Then
                        Y = 0
                        X += HH
                    Else
                        Y += 1
                    End If
                    GroupList(N).Cursor = Cursors.Hand
                    GroupList(N).Tag = GroupList(N).BackColor
                    ToolTip1.SetToolTip(GroupList(N), BtnList.Text)
                End If

            Next

            DS.Clear()
        End If

    End Sub

    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next

        Dim HH, X, Y, II, MM, FF As Integer, BtnList As Windows.Forms.Button

        ' Only item buttons are replaced here; group buttons in Panel2 are kept.
        For N As Integer = 0 To ItemsList.Count - 1
            ItemsList(N).Dispose()
        Next

        ItemsList.Clear()

        X = 2
        Y = 0

        HH = Users_ACC_T_Note18

        ' Only items with an empty Style are shown, ordered by Maker and then Code.
        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)

        FF = CInt((Panel1.Width - 27) \ CLng(Users_ACC_T_NumDoc18))

        II = CInt((Panel1.Width - 27) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة

        If DS.Tables("Stock_A").Rows.Count Mod FF = 0 Then
            MM = DS.Tables("Stock_A").Rows.Count \ FF
        Else
            MM = DS.Tables("Stock_A").Rows.Count \ FF + 1
        End If

        ' Panel1 is not resized here, so this test is real: the smaller 14-pixel margin applies
        ' only when all rows fit in the panel's height.
        If MM * HH + X < Panel1.Height Then
            FF = CInt((Panel1.Width - 14) \ CLng(Users_ACC_T_NumDoc18))

            II = CInt((Panel1.Width - 14) / FF) 'تنسق الاعمدة عدد الاعمدة المطلوبة
        End If

        For N As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1

            BtnList = New Windows.Forms.Button

            BtnList.Width = II
            BtnList.Height = HH
            BtnList.Name = "btn_Item"
            BtnList.Location = New Point(7 + Y * II, X)
            BtnList.Text = DS.Tables("Stock_A").Rows(N).Item("NameA").ToString
            ' The item Number is carried in TabIndex. A non-numeric value raises an error that is
            ' skipped, so TabIndex keeps its default.
            BtnList.TabIndex = DS.Tables("Stock_A").Rows(N).Item("Number").ToString
            Panel1.Controls.Add(BtnList)
            ItemsList.Add(BtnList)

            AddHandler BtnList.Click, AddressOf Btn_Item_Click

            ItemsList(N).ForeColor = Color.Black
            ItemsList(N).BackColor = Color.White


            ItemsList(N).Cursor = Cursors.Hand
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(N).Item("FileName").ToString) And DS.Tables("Stock_A").Rows(N).Item("FileName").ToString <> "" Then

                ItemsList(N).TextAlign = Drawing.ContentAlignment.BottomCenter
                ItemsList(N).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(N).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(N).Item("FileName").ToString)
            Else
                ItemsList(N).TextAlign = Drawing.ContentAlignment.MiddleCenter
                ItemsList(N).Font = New Font("Tahoma", CInt(Users_ACC_T_Num18), FontStyle.Bold)
            End If
            ' The Origin colour is applied after the image check, so it overrides White even on
            ' image buttons.
            If DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Length = 13 Then
                If DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(8, 1) = ";" Then ItemsList(N).BackColor = Color.FromArgb(DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(0, 3), DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(5, 3), DS.Tables("Stock_A").Rows(N).Item("Origin").ToString.Substring(10, 3))
            End If

            If (N + 1) Mod FF = 0 Then
                Y = 0
                X += HH
            Else
                Y += 1
            End If
            ItemsList(N).Tag = ItemsList(N).BackColor
            ' The tooltip shows NameA and NameE on two lines.
            ToolTip1.SetToolTip(ItemsList(N), DS.Tables("Stock_A").Rows(N).Item("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(N).Item("NameE").ToString)
        Next

        DS.Clear()

    End Sub

    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 0
        Me.Left = 0
        Dim Wid, HH As Integer
        ' The old size is kept so that the growth can be added to each control below.
        Wid = Me.Width
        HH = Me.Height


        TopMost = Users_EmpChk(96)  '' عم يعمل مشكلة لما يكون في شاشة للكتالوج

        ' For example, going from 1024x768 to a 1920x1080 monitor with EmpChk(96) off gives Wid
        ' 896 and HH 1040 - 768 = 272.
        Me.Size = SystemInformation.PrimaryMonitorSize
        If Users_EmpChk(96) = False Then Me.Height = Me.Height - 40

        HH = Me.Height - HH
        Wid = Me.Width - Wid

        ' Controls on the right move by Wid, while stretching controls grow by Wid. Controls at
        ' the bottom move down by HH, while tall controls grow by HH.
        SP.Left += Wid
        SolNet.Left += Wid

        Label14.Left += Wid
        GroupBox1.Width += Wid
        GroupBox2.Left += Wid
        GroupBox3.Left += Wid

        GroupBox4.Width += Wid
        GroupBox4.Height += HH

        GroupBox5.Width += Wid
        GroupBox5.Top += HH


        GroupBox7.Left += Wid
        GroupBox8.Width += Wid
        GroupBox8.Top += HH

        Panel1.Width += Wid
        Panel2.Width += Wid
        Panel1.Height += HH
        DG1.Left += Wid
        DG1.Height += HH

        CmdRef.Top += HH
        CmdFind.Top += HH
        CmdDel.Top += HH
        CmdRight.Top += HH
        CmdLeft.Top += HH
        CmdUp.Top += HH
        CmdDown.Top += HH
        Total.Top += HH
        SumNum.Top += HH
        SumLines.Top += HH

        SumNum.Left += Wid
        SumLines.Left += Wid

        CmdRef.Left += Wid
        CmdFind.Left += Wid
        CmdDel.Left += Wid
        CmdRight.Left += Wid
        CmdLeft.Left += Wid
        CmdUp.Left += Wid
        CmdDown.Left += Wid
        Total.Left += Wid


        Note.Width += Wid


        CmdPrint4.Left += Wid
        CmdAddOrder.Left += Wid
        CmdDraftList.Left += Wid
        CmdInvList.Left += Wid
        CmdNew.Left += Wid
        CmdCancel.Left += Wid

        ' Must come after the resizing, because the group column count is taken from Panel2.Width.
        Call Read_Main_Groups()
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
        Dim N As Integer, II As Integer, SN As Integer = -1
        With DG1
            For N = 0 To .RowCount - 1
                ' Removes the first row RowCount times, which empties the grid.
                .Rows.RemoveAt(0)
            Next
            Call DG_Size()
            ' NumRec is placed in the query without quotes, so it must be numeric. Only lines with
            ' an empty TypeE are loaded, ordered by Num.
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            For II = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                ' SN starts at -1, so it equals II - 1 and indexes both the grid row and the data
                ' row. The row header shows the line number starting at 1.
                SN += 1
                .Rows(SN).HeaderCell.Value = (SN + 1).ToString
                .Item(0, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Stock").ToString
                .Item(1, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("SGroup").ToString
                .Item(2, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Code").ToString
                .Item(3, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Name").ToString
                .Item(4, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("BarCode").ToString
                .Item(5, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Serial").ToString
                .Item(6, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Mensure").ToString
                .Item(7, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Color").ToString
                .Item(8, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Qty").ToString
                .Item(9, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Type").ToString
                .Item(10, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Discount").ToString
                .Item(11, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("VAT").ToString
                .Item(12, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("UPrice").ToString
                .Item(13, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Total").ToString
                .Item(14, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("TVAT").ToString
                .Item(15, SN).Value = DS.Tables("Stock_G").Rows(SN).Item("Note").ToString
                ' CBool accepts "True"/"False" or numeric text. Other text raises an error that is
                ' skipped.
                .Item(17, SN).Value = CBool(DS.Tables("Stock_G").Rows(SN).Item("Gather").ToString)
                Call Read_NameE(.Item(2, SN).Value, .Item(18, SN).Value, .Item(19, SN).Value)
                ' Any line with a negative quantity checks CheckBox1. Nothing here unchecks it.
                If Val(.Item(8, SN).Value) < 0 Then CheckBox1.Checked = True
            Next
            ' Adds 50 empty rows after the loaded lines.
            .RowCount += 50
            DS.Tables("Stock_G").Clear()
        End With
    End Sub
End Class
