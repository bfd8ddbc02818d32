Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Drawing.Printing
Imports System.IO
Imports System.Math
Imports System.IO.Ports

Partial Public Class FrmQUABELIX1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    Private Sub Open_Pole()
        ' Any failure here (missing port, bad baud rate, port busy) is skipped silently. The
        ' second-screen step below still runs.
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim ss As String = ""
            With Pole
                .PortName = Users_ACC_T_ComPort
                ' Val returns 0 for non-numeric text, which SerialPort rejects as a baud rate.
                ' Under Resume Next the port then opens with its previous rate.
                .BaudRate = Val(Users_ACC_T_BaudRate)
                .Parity = Parity.None
                .DataBits = 8
                .StopBits = StopBits.One
                If Not .IsOpen Then .Open()

                '1 = LCD
                '0 = Text

                If Users_ACC_T_ScreenType = 0 Then
                    ' Centres the welcome text on a MaxChar-wide text display. For MaxChar 20 and
                    ' a 7-character text, Int(13 / 2) = 6, so PadLeft(14) adds 7 leading spaces.
                    ' Longer texts come back unchanged.
                    ss = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")

                    ' Pads the right side to the full width. In the example above that adds 6
                    ' spaces. The loop does not run when the text is already MaxChar or longer.
                    For a As Integer = 1 To (Users_ACC_T_MaxChar - Len(ss))
                        ss = ss & " "
                    Next
                    .Write(ss)
                    ' Sends a second full line of spaces, so anything left on that line is
                    ' overwritten.
                    .Write("".PadLeft(Users_ACC_T_MaxChar, " "))
                Else
                    ' LCD type: the welcome text is read as a number and sent as that one
                    ' character code. Non-numeric text gives Val = 0.
                    .Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                End If
            End With
        End If
        ' The second screen does not depend on a COM port being set. It needs only Pole = 1 and
        ' more than one monitor.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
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
        Dim btnox As System.Windows.Forms.Button
        Dim c3, red, common As Integer
        Dim size As Integer
        Dim upper, lower As Integer
        Dim item As Integer
        Dim Hh As Integer

        ' One row per distinct non-empty UserName. Max(Note) picks a single picture or colour note
        ' per main group.
        Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)


        ' Both group and item buttons are disposed, so changing main groups also empties the items
        ' panel.
        For item = 0 To GroupList.Count - 1
            GroupList(item).Dispose()
        Next item
        For item = 0 To ItemsList.Count - 1
            ItemsList(item).Dispose()
        Next item
        ItemsList.Clear()
        GroupList.Clear()
        upper = 2 ' التحديد الاعلى للزر
        red = 0

        ' حساب عدد الازرار في كل سطر

        size = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17 ' عدد الازرار في كل سطر

        ' For Panel2 width 827 and NumDoc17 100: size = 800 \ 100 = 8 and common = 100. NumDoc17
        ' must not exceed the usable width, or size is 0.
        common = (Panel2.Width - 27) / size  ' عرض زر 

        ' حساب عدد الاسطر
        If DS.Tables("Stock_W").Rows.Count Mod size = 0 Then
            ' Number of rows, rounded up. 17 groups at 8 per row gives 3 rows.
            lower = DS.Tables("Stock_W").Rows.Count \ size
        Else
            lower = DS.Tables("Stock_W").Rows.Count \ size + 1
        End If
        ' Several rows: Panel2 and GroupBox1 grow to Note17 per row. A single row uses a fixed
        ' 115-high button in a 123-high panel.
        If DS.Tables("Stock_W").Rows.Count > size Then
            Hh = GroupBox1.Height
            c3 = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * lower + 8
            GroupBox1.Height = Users_ACC_T_Note17 * lower + 25
            GroupBox4.Top = GroupBox1.Height + 6
            ' Hh is the old GroupBox1 height. GroupBox4 and Panel1 give up exactly what GroupBox1
            ' gained, so the total height stays the same.
            GroupBox4.Height = (GroupBox4.Height - GroupBox1.Height) + Hh
            Panel1.Height = (Panel1.Height - GroupBox1.Height) + Hh
        Else
            Hh = GroupBox1.Height
            c3 = 115
            Panel2.Height = 123
            GroupBox1.Height = 140
            GroupBox4.Height = (GroupBox4.Height) + Hh - 140
            Panel1.Height = (Panel1.Height) + Hh - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()
        End If
        ' With the heights set above, this always holds, so the 14-pixel margin is the one that
        ' takes effect.
        If lower * c3 + upper < Panel2.Height Then
            size = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17  ' عدد الازرار في كل سطر
            common = (Panel2.Width - 14) / size  ' عرض زر 
        End If
        For item = 0 To DS.Tables("Stock_W").Rows.Count - 1
            btnox = New Button ' عمل زر جديد
            btnox.Width = common ' تحديد عرض الزر 
            btnox.Height = c3 ' تحديد ارتفاع الزر
            btnox.Name = "btn_Main_Group" ' اعطاء الزر اسم
            ' x = 7 + column × width, y = current row top. For example, column 3 at width 100 sits
            ' at x 307.
            btnox.Location = New Point(7 + (red * common), upper) ' اعطاء موقع الزر
            ' دليل المجموعات
            btnox.Text = DS.Tables("Stock_W").Rows(item)("UserName").ToString()
            Panel2.Controls.Add(btnox) ' اضافة الزر الى القائمة الرئيسية
            GroupList.Add(btnox)  ' اضافة الزر للقائمة
            AddHandler btnox.Click, AddressOf MainGroups_Click

            GroupList(item).ForeColor = Color.Black

            '    إذا وجد صورة يتم وضعها في خلفية الزر
            If File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(item)("FNote").ToString) And DS.Tables("Stock_W").Rows(item)("FNote").ToString <> "" Then
                GroupList(item).BackColor = Color.White
                GroupList(item).TextAlign = ContentAlignment.BottomCenter
                GroupList(item).BackgroundImageLayout = ImageLayout.Zoom
                ' Image.FromFile keeps the picture file locked while the image is alive.
                GroupList(item).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(item)("FNote").ToString)


            Else
                ' A 13-character note such as "255; 128; 064" is read as red, green and blue from
                ' positions 0, 5 and 10. A value above 255 or a non-digit raises an error, which
                ' is skipped, so the default colour stays.
                If DS.Tables("Stock_W").Rows(item)("FNote").ToString.Length = 13 Then
                    ' A 13-character note without both ';' separators still gets the font but
                    ' keeps the default BackColor, not white.
                    If (DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(3, 1) = ";" _
                                And DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(8, 1) = ";") Then _
                                GroupList(item).BackColor = Color.FromArgb(CInt(DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(0, 3)), CInt(DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(5, 3)), CInt(DS.Tables("Stock_W").Rows(item)("FNote").ToString.Substring(10, 3)))
                    GroupList(item).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(item).TextAlign = ContentAlignment.MiddleCenter
                Else
                    GroupList(item).BackColor = Color.White
                    GroupList(item).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                    GroupList(item).TextAlign = ContentAlignment.MiddleCenter
                End If
            End If

            ' After size buttons the column resets and the row top moves down by one button
            ' height.
            If ((item + 1) Mod size) = 0 Then
                red = 0

                upper = upper + c3
            Else
                red = red + 1
            End If
            GroupList(item).Cursor = Cursors.Hand
            ' Tag stores the final BackColor, so it must be set after all colour choices above.
            GroupList(item).Tag = GroupList(item).BackColor
            ToolTip1.SetToolTip(GroupList(item), btnox.Text)
        Next
        ' The rows are no longer needed once the buttons are built.
        DS.Clear()
    End Sub
    Private Sub Read_Groups(ByVal MainGroup As String)

        On Error Resume Next
        Dim btnox As System.Windows.Forms.Button
        Dim c3, red, common As Integer
        Dim size As Integer
        Dim upper, lower As Integer
        Dim item As Integer
        Dim Hh As Integer


        ' Quotes are doubled so a group name containing ' stays inside the SQL literal.
        Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)

        ' A main group with only one subgroup skips the group screen and shows its items directly.
        ' The group buttons stay as they were.
        If DS.Tables("Stock_W").Rows.Count = 1 Then
            Read_Items(DS.Tables("Stock_W").Rows(0)("Name").ToString)


        Else
            For item = 0 To GroupList.Count - 1
                GroupList(item).Dispose()
            Next item
            For item = 0 To ItemsList.Count - 1
                ItemsList(item).Dispose()
            Next item
            ItemsList.Clear()
            GroupList.Clear()
            upper = 2 ' التحديد الاعلى للزر
            red = 0

            ' حساب عدد الازرار في كل سطر

            size = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17 ' عدد الازرار في كل سطر

            common = (Panel2.Width - 27) / size  ' عرض زر 

            ' حساب عدد الاسطر

            If (DS.Tables("Stock_W").Rows.Count + 1) Mod size = 0 Then
                ' The +1 counts the back button, which takes the first slot.
                lower = (DS.Tables("Stock_W").Rows.Count + 1) \ size
            Else
                lower = (DS.Tables("Stock_W").Rows.Count + 1) \ size + 1
            End If
            If (DS.Tables("Stock_W").Rows.Count + 1) > size Then
                Hh = GroupBox1.Height
                c3 = Users_ACC_T_Note17
                Panel2.Height = Users_ACC_T_Note17 * lower + 8
                GroupBox1.Height = Users_ACC_T_Note17 * lower + 25
                GroupBox4.Top = GroupBox1.Height + 6
                GroupBox4.Height = (GroupBox4.Height - GroupBox1.Height) + Hh
                Panel1.Height = (Panel1.Height - GroupBox1.Height) + Hh

            Else
                Hh = GroupBox1.Height
                c3 = 115
                Panel2.Height = 123
                GroupBox1.Height = 140
                GroupBox4.Height = (GroupBox4.Height) + Hh - 140
                Panel1.Height = (Panel1.Height) + Hh - 140
                GroupBox4.Top = GroupBox1.Height + 6
                Me.Refresh()
            End If

            If lower * c3 + upper < Panel2.Height Then
                size = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17  ' عدد الازرار في كل سطر
                common = (Panel2.Width - 14) / size  ' عرض زر 
            End If
            ' The loop runs to Rows.Count inclusive. Index 0 is the back button and row item - 1
            ' feeds the others, so GroupList(item) is always the button just added.
            For item = 0 To DS.Tables("Stock_W").Rows.Count
                btnox = New Button ' عمل زر جديد
                If item = 0 Then
                    btnox.Width = common ' تحديد عرض الزر 
                    btnox.Height = c3 ' تحديد ارتفاع الزر
                    btnox.Name = "btn_Return" ' اعطاء الزر اسم
                    btnox.Location = New Point(7 + (red * common), upper) ' اعطاء موقع الزر
                    ' دليل المجموعات
                    btnox.Text = "عودة إلى الخلف"
                    Panel2.Controls.Add(btnox) ' اضافة الزر الى القائمة الرئيسية
                    GroupList.Add(btnox)  ' اضافة الزر للقائمة
                    AddHandler btnox.Click, AddressOf Z_Return_Click

                    GroupList(item).ForeColor = Color.Black

                    GroupList(item).BackColor = Color.White
                    GroupList(item).TextAlign = ContentAlignment.BottomCenter

                    GroupList(item).BackgroundImageLayout = ImageLayout.Zoom
                    ' The back button reuses CmdReturn's picture.
                    GroupList(item).BackgroundImage = CmdReturn.BackgroundImage

                    ' The back button advances the column like any other button.
                    If ((item + 1) Mod size) = 0 Then
                        red = 0
                        upper = upper + c3
                    Else
                        red = red + 1
                    End If
                    GroupList(item).Cursor = Cursors.Hand
                    GroupList(item).Tag = GroupList(item).BackColor
                    ToolTip1.SetToolTip(GroupList(item), btnox.Text)
                Else

                    btnox.Width = common ' تحديد عرض الزر 
                    btnox.Height = c3 ' تحديد ارتفاع الزر
                    btnox.Name = "btn_Group" ' اعطاء الزر اسم
                    btnox.Location = New Point(7 + (red * common), upper) ' اعطاء موقع الزر
                    ' دليل المجموعات
                    btnox.Text = DS.Tables("Stock_W").Rows(item - 1)("Name").ToString
                    Panel2.Controls.Add(btnox) ' اضافة الزر الى القائمة الرئيسية
                    GroupList.Add(btnox)  ' اضافة الزر للقائمة
                    AddHandler btnox.Click, AddressOf Group_Click
                    GroupList(item).ForeColor = Color.Black
                    If File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(item - 1)("Note").ToString) And DS.Tables("Stock_W").Rows(item - 1)("Note").ToString <> "" Then

                        GroupList(item).BackColor = Color.White
                        GroupList(item).TextAlign = ContentAlignment.BottomCenter
                        GroupList(item).BackgroundImageLayout = ImageLayout.Zoom

                        GroupList(item).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(item - 1)("Note").ToString)
                    Else

                        If DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Length = 13 Then
                            If (DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(3, 1) = ";" _
                                        And DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(8, 1) = ";") Then _
                                    GroupList(item).BackColor = Color.FromArgb(CInt(DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(0, 3)), CInt(DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(5, 3)), CInt(DS.Tables("Stock_W").Rows(item - 1)("Note").ToString.Substring(10, 3)))
                            GroupList(item).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                            GroupList(item).TextAlign = ContentAlignment.MiddleCenter
                        Else
                            GroupList(item).BackColor = Color.White
                            GroupList(item).Font = New Font("Tahoma", Users_ACC_T_Num17, FontStyle.Bold)
                            GroupList(item).TextAlign = ContentAlignment.MiddleCenter
                        End If
                    End If

                    If ((item + 1) Mod size) = 0 Then
                        red = 0

                        upper = upper + c3
                    Else
                        red = red + 1
                    End If
                    GroupList(item).Cursor = Cursors.Hand
                    GroupList(item).Tag = GroupList(item).BackColor
                    ToolTip1.SetToolTip(GroupList(item), btnox.Text)
                End If
            Next
            DS.Clear()
        End If
    End Sub
    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next

        Dim btnox As System.Windows.Forms.Button
        Dim c3, red, common As Integer
        Dim size As Integer
        Dim upper, lower As Integer
        Dim item As Integer

        ' Only item buttons are cleared. The group buttons in Panel2 stay.
        For item = 0 To ItemsList.Count - 1
            ItemsList(item).Dispose()
        Next item
        ItemsList.Clear()
        upper = 2
        red = 0
        c3 = Users_ACC_T_Note18
        ' Only rows with an empty Style are shown, ordered by Maker and then Code.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)

        size = (Panel1.Width - 27) \ Users_ACC_T_NumDoc18 ' عدد الازرار في كل سطر
        common = (Panel1.Width - 27) / size  ' عرض زر

        If DS.Tables("Stock_A").Rows.Count Mod size = 0 Then
            lower = DS.Tables("Stock_A").Rows.Count \ size
        Else
            lower = DS.Tables("Stock_A").Rows.Count \ size + 1
        End If
        ' Unlike the group readers, Panel1's height is never changed here. Rows that do not fit
        ' are laid out below its visible area.
        If lower * c3 + upper < Panel1.Height Then
            size = (Panel1.Width - 14) \ Users_ACC_T_NumDoc18  ' عدد الازرار في كل سطر
            common = (Panel1.Width - 14) / size  ' عرض زر 
        End If
        For item = 0 To DS.Tables("Stock_A").Rows.Count - 1
            btnox = New Button ' عمل زر جديد
            btnox.Width = common ' تحديد عرض الزر 
            btnox.Height = c3 ' تحديد ارتفاع الزر
            btnox.Name = "btn_Item" ' اعطاء الزر اسم
            btnox.Location = New Point(7 + (red * common), upper) ' اعطاء موقع الزر
            btnox.Text = DS.Tables("Stock_A").Rows(item)("NameA").ToString
            ' TabIndex carries the stock Number. A non-numeric or negative Number raises an error,
            ' and the button keeps its default TabIndex.
            btnox.TabIndex = DS.Tables("Stock_A").Rows(item)("Number").ToString
            Panel1.Controls.Add(btnox) ' اضافة الزر الى القائمة الرئيسية
            ItemsList.Add(btnox)  ' اضافة الزر للقائمة
            AddHandler btnox.Click, AddressOf Button_Click
            ItemsList(item).ForeColor = Color.Black
            ItemsList(item).BackColor = Color.White
            ItemsList(item).Cursor = Cursors.Hand
            If File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(item)("FileName").ToString) And DS.Tables("Stock_A").Rows(item)("FileName").ToString <> "" Then
                ItemsList(item).TextAlign = ContentAlignment.BottomCenter
                ItemsList(item).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(item).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(item)("FileName").ToString)
            Else
                ItemsList(item).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(item).Font = New Font("Tahoma", Users_ACC_T_Num18, FontStyle.Bold)
            End If
            ' The Origin colour is applied after the picture choice, so it replaces white even on
            ' buttons with a picture.
            If DS.Tables("Stock_A").Rows(item)("Origin").ToString.Length = 13 Then
                If (DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(3, 1) = ";" _
                            And DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(8, 1) = ";") Then _
                            ItemsList(item).BackColor = Color.FromArgb(CInt(DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(0, 3)), CInt(DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(5, 3)), CInt(DS.Tables("Stock_A").Rows(item)("Origin").ToString.Substring(10, 3)))
            End If
            If ((item + 1) Mod size) = 0 Then
                red = 0

                upper = upper + c3
            Else
                red = red + 1
            End If
            ItemsList(item).Tag = ItemsList(item).BackColor
            ' Chr(13) puts NameA and NameE on separate tooltip lines.
            ToolTip1.SetToolTip(ItemsList(item), DS.Tables("Stock_A").Rows(item)("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(item)("NameE").ToString)
        Next
        DS.Clear()
    End Sub
    Private Sub Auto_Size()
        On Error Resume Next
        Dim t As Integer
        Dim w, hh As Integer
        Me.Top = 0
        Me.Left = 0
        ' w and hh hold the designer size. After resizing they become growth amounts. For a
        ' 1024×768 form on a 1366×768 monitor that is not topmost: w = 342 and t = -40.
        w = Me.Width
        hh = Me.Height
        TopMost = Users_EmpChk(96)
        ' The form always fills the primary monitor, whichever screen it started on.
        Me.Size = SystemInformation.PrimaryMonitorSize
        ' When the form is not topmost, 40 pixels are left for the taskbar.
        If Users_EmpChk(96) = False Then
            Me.Height = Me.Height - 40
        End If
        t = Me.Height - hh
        w = Me.Width - w
        ' Right-side controls move by w, bottom controls move by t, and wide controls grow by w. A
        ' control added to the form needs a line here.
        SP.Left = SP.Left + w
        SolNet.Left = SolNet.Left + w
        Label14.Left = Label14.Left + w
        GroupBox1.Width = GroupBox1.Width + w
        GroupBox2.Left = GroupBox2.Left + w
        GroupBox3.Left = GroupBox3.Left + w
        GroupBox4.Width = GroupBox4.Width + w
        GroupBox4.Height = GroupBox4.Height + t
        GroupBox5.Width = GroupBox5.Width + w
        GroupBox5.Top = GroupBox5.Top + t
        GroupBox7.Left = GroupBox7.Left + w
        GroupBox8.Width = GroupBox8.Width + w
        GroupBox8.Top = GroupBox8.Top + t
        Panel1.Width = Panel1.Width + w
        Panel2.Width = Panel2.Width + w
        Panel1.Height = Panel1.Height + t
        DG1.Left = DG1.Left + w
        DG1.Height = DG1.Height + t
        CmdRef.Top = CmdRef.Top + t
        CmdFind.Top = CmdFind.Top + t
        CmdDel.Top = CmdDel.Top + t
        CmdRight.Top = CmdRight.Top + t
        CmdLeft.Top = CmdLeft.Top + t
        CmdUp.Top = CmdUp.Top + t
        CmdDown.Top = CmdDown.Top + t
        Total.Top = Total.Top + t
        SumNum.Top = SumNum.Top + t
        SumLines.Top = SumLines.Top + t
        CmdRef.Left = CmdRef.Left + w
        CmdFind.Left = CmdFind.Left + w
        CmdDel.Left = CmdDel.Left + w
        CmdRight.Left = CmdRight.Left + w
        CmdLeft.Left = CmdLeft.Left + w
        CmdUp.Left = CmdUp.Left + w
        CmdDown.Left = CmdDown.Left + w
        Total.Left = Total.Left + w
        SumNum.Left = SumNum.Left + w
        SumLines.Left = SumLines.Left + w
        Label20.Left = Label20.Left + w
        SolH.Left = SolH.Left + w
        Label1.Left = Label1.Left + w
        MVAT.Left = MVAT.Left + w
        Label2.Left = Label2.Left + w
        SolOther.Left = SolOther.Left + w
        Label18.Left = Label18.Left + w
        SalesMan.Left = SalesMan.Left + w
        Label17.Left = Label17.Left + w
        Note.Width = Note.Width + w
        CmdExit.Left = CmdExit.Left + w
        CmdRound.Left = CmdRound.Left + w
        CmdCombine.Left = CmdCombine.Left + w
        CmdCashDrawer.Left = CmdCashDrawer.Left + w
        Label7.Left = Label7.Left + w
        BBarCode.Left = BBarCode.Left + w
        ' This must run after the panel widths change, because the button size per row comes from
        ' Panel2.Width.
        Read_Main_Groups()
    End Sub
    Private Sub DG_Size()
        On Error Resume Next

        With DG1
            ' Column indices are fixed. A grid with fewer than 16 columns stops at the first
            ' missing index, with the error skipped.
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
