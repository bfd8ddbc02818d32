' Runs a delivery point-of-sale screen. Group and item buttons built from Stock_W and Stock_A feed
' lines into the DG1 grid, and SumNumbers turns those lines into totals, discount and tax. S_Save
' and SS_Save write the order to Stock_F (header), Stock_G (lines) and Stock_D (prices). Posting
' goes through Save, which opens a payment dialog chosen by PayE and then prints receipts with
' PrintPageHandler1 and 2 and section or source tickets with PrintPageHandler3 and 4, while a
' serial pole display and a second screen echo prices. Queries share the one DataSet DS, and
' methods also talk through form fields such as NumRec, Send, Ok and the dano flag that gates
' recalculation. On load, Auto_Size resizes the controls before Read_Main_Groups measures Panel2
' for the buttons, and Fill_Card then loads the order named by T_NumRec.
Imports System.Data
Imports System.Data.SqlClient
Imports POS.MdlConnection
Imports POS.MdlR
Imports POS.MdlL
Imports POS.Rec
Imports POS.MdlAccount
Imports System.IO
Imports System.IO.Ports
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing.Printing
Imports MySql.Data.MySqlClient
Imports Microsoft
Imports CrystalDecisions.Shared
Imports System.Windows.Forms.DataGridView

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmQUABELIX3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Single DataSet shared by every query in the form. Most methods fill a named table through
    ''' Read_To_DataSet and clear that table, or the whole set, before returning, so a table read by
    ''' one method is gone once the next one has run.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the VIP customer row in ACC_B picked by double-clicking GroupBox3, also saved to
    ''' Stock_F; 0 means no VIP customer and makes Read_Customer_VIP return at once.
    ''' </summary>
    Dim Pay As Integer = 0
    ''' <summary>
    ''' Copy counter loaded from Stock_F. For a saved order PrintPageHandler2 and PrintPageHandler5
    ''' add one and write it back, and the ticket handlers print it as the copy count.
    ''' </summary>
    Dim CPay As Integer = 0
    ''' <summary>
    ''' Last text searched with CmdFind; while it is not empty, F11 repeats the search from the cell
    ''' after the current one.
    ''' </summary>
    Dim SFind As String = ""
    Dim SCode As String
    Dim CCode As String
    Dim Section As String
    Dim Source As String
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' Payment mode, one of "Cash", "Credit" or "Debit" as set by the payment buttons. Save picks
    ''' the payment dialog by it, and the receipt handlers print a matching label.
    ''' </summary>
    Dim PayE As String = "Cash"
    ''' <summary>
    ''' True while the overlay editor Text1 or ACombo1 is open over a grid cell; a click on a DG1
    ''' cell then commits the pending text through PSetCellValue.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Currency of the order, starting from the user's default and replaced from Stock_F when an
    ''' order is loaded. It goes into Get_UPrice, the stock posting calls and the Stock_F and
    ''' Stock_D rows; RMoney below follows the same path into the RMoney column.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    Dim RMoney As String = Users_RmzMoney1
    ''' <summary>
    ''' Number of the Stock_F record being edited. 0 means a new order, for which SS_Save creates
    ''' the row with Add_Rec_Empty and stores the new number here before writing the lines.
    ''' </summary>
    Dim NumRec As Integer
    Dim NumCode As Integer
    Dim NCustomer As Integer
    ''' <summary>
    ''' Column and row the overlay editor was opened over, set by Activation_Item. The key handlers
    ''' commit to this cell even if DG1's current cell has changed in the meantime.
    ''' </summary>
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' Form-wide counter reused for unrelated jobs: loop index, dialog result, column scan and the
    ''' vertical print position in the page handlers. Each user assigns it before reading it, so no
    ''' method depends on the value another one left behind.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Row of the existing grid line that Add_To_DG1 found for the scanned item; its quantity is
    ''' then adjusted.
    ''' </summary>
    Dim j As Integer
    ''' <summary>
    ''' Sequence number of the order in Stock_F, read from the saved row or, for a new order,
    ''' fetched through Read_NumB_Stock_F or Read_Send_NumB_Stock_F, and shown in the form title.
    ''' </summary>
    Dim NumB As Integer
    ''' <summary>
    ''' Amounts stored in Stock_F's SolD and SolPay columns. Fill_Card derives the payment split
    ''' from them: PCash = SolD, PCredit = SolPay - SolD and PDebit = SolNet - SolPay.
    ''' </summary>
    Dim SolD As Double
    Dim SolPay As Double
    ''' <summary>
    ''' Cash, card and account parts of the payment. The payment buttons and the debit dialog in
    ''' Save fill them, and PrintPageHandler2 prints them on a "Debit" receipt.
    ''' </summary>
    Dim PCash As Double
    Dim PCredit As Double
    Dim PDebit As Double
    ''' <summary>
    ''' Buttons built at run time for groups (Panel2) and items (Panel1). The builders dispose and
    ''' clear them before each rebuild, so old buttons do not stay in the panels.
    ''' </summary>
    Dim GroupList As New List(Of Button)
    Dim ItemsList As New List(Of Button)
    ''' <summary>
    ''' Value stored in Stock_F's SolM column, started from the user setting and passed to
    ''' Get_UPrice and the stock posting calls.
    ''' </summary>
    Dim SolM As Double
    ''' <summary>
    ''' Order discount as a percentage, which SumNumbers turns into the SolH amount from the line
    ''' totals. It is set from the customer list, the VIP row's KindR or the Label20 dialog; zero
    ''' leaves SolH as typed.
    ''' </summary>
    Dim Discount As Double
    ''' <summary>
    ''' Rounding adjustment added to the net total. The round actions compute it as the rounded net
    ''' minus the unrounded net, and Fill_Card resets it to 0 for a new order.
    ''' </summary>
    Dim Payment As Double
    ''' <summary>
    ''' Shared success flag. Is_Older sets it to say whether the invoice number is free; S_Save sets
    ''' it False when validation fails and True when it saves; Save sets it False when the payment
    ''' dialog turns the order back into a draft. Callers check it before starting a new order or
    ''' closing.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' True when the order is posted rather than a draft. It decides the numbering call, whether
    ''' SS_Save keeps the payment amounts, the posted label in Stock_F and which buttons Garsarex
    ''' enables.
    ''' </summary>
    Dim Send As Boolean
    ''' <summary>
    ''' Gate for SumNumbers, which does nothing while this is False. SumNumbers sets it False itself
    ''' during the recalculation, so the TextChanged events it raises on SolH, MVAT and SolOther do
    ''' not start it again, and then sets it back to True.
    ''' </summary>
    Dim dano As Boolean
    ''' <summary>
    ''' Serial port of the customer pole display, configured and opened by Open_Pole and written to
    ''' by Sum_Qty.
    ''' </summary>
    Dim Pole As New System.IO.Ports.SerialPort

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Opens the pole display port from the user settings and shows the welcome text, then shows
    ''' the same text on the second monitor when there is one. Example for screen type 0 with
    ''' MaxChar 20 and welcome "HELLO": PadLeft(20 - Int(15 / 2)) = PadLeft(13) gives 8 spaces plus
    ''' HELLO, the loop adds 7 trailing spaces to reach 20, and a second line of 20 spaces follows.
    ''' </summary>
    Private Sub Open_Pole()
        ' Any failure, such as a port that does not exist, is passed over and the remaining steps
        ' still run, so a display that did not open simply shows nothing.
        On Error Resume Next
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim Text As String = ""

            ' Only the port name and baud rate come from the settings; the frame is fixed at 8
            ' data bits, no parity and one stop bit.
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = System.IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = System.IO.Ports.StopBits.One

            If Pole.IsOpen = False Then ''' check port open
                Pole.Open()
            End If

            If Users_ACC_T_ScreenType = 0 Then
                Text = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")
                For i = 1 To Users_ACC_T_MaxChar - Len(Text)
                    Text = Text & " "
                Next
                Pole.Write(Text)
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' For other screen types the welcome setting is a number, and only the one
                ' character with that code is sent.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If

        ' The second screen is used only when the pole option is on and Screen.AllScreens lists
        ' more than one screen. It is sized first, then given the welcome text, the title, the
        ' grid and the net total.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            My.Forms.Second_Screen.Set_Size(1)
            My.Forms.Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub
    ''' <summary>
    ''' Closes and disposes the port. Save calls it before each payment dialog and Open_Pole after,
    ''' and the form calls it on closing; errors such as closing a port that never opened are
    ''' ignored.
    ''' </summary>
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    ''' <summary>
    ''' Builds one button per distinct UserName in Stock_W inside Panel2, after disposing every
    ''' group and item button. The largest Note of each group is used as an image file name or a
    ''' colour code. Clicking a button goes through ButtonHandler to Read_Groups.
    ''' </summary>
    Private Sub Read_Main_Groups()

        On Error Resume Next
        ' Grouping by UserName yields one row per top-level group, and Max(Note) picks one Note
        ' among its rows to style the button.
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
        ' Both lists are emptied after their buttons are disposed, so the indexes used below
        ' (GroupList(C_Loop)) match the loop counter from 0.
        ItemsList.Clear()
        GroupList.Clear()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        R = 2
        C = 0
        ' Columns that fit: the panel width less a 27-pixel margin, divided by the configured
        ' button width. Example: Panel2.Width 827 and NumDoc17 100 give Xc = 800 \ 100 = 8 and
        ' R_Width = 800 / 8 = 100; 20 groups then need J = 20 \ 8 + 1 = 3 rows.
        Xc = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
        R_Width = (Panel2.Width - 27) / Xc
        If DS.Tables("Stock_W").Rows.Count Mod Xc = 0 Then
            J = DS.Tables("Stock_W").Rows.Count \ Xc
        Else
            J = DS.Tables("Stock_W").Rows.Count \ Xc + 1
        End If
        ' When there are more buttons than one row holds, the panel and GroupBox1 grow to J rows
        ' of Note17 height, and GroupBox4 and Panel1 give up the same height so the overall layout
        ' keeps its size. Example: Note17 60 and J 3 give Panel2.Height 188 and GroupBox1.Height
        ' 205.
        If DS.Tables("Stock_W").Rows.Count > Xc Then
            D_Height = GroupBox1.Height
            R_Height = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * J + 8
            GroupBox1.Height = Users_ACC_T_Note17 * J + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + D_Height
            Panel1.Height = Panel1.Height - GroupBox1.Height + D_Height
        Else
            ' One row or fewer: fixed heights are used (115-pixel buttons, a 123 panel and a 140
            ' box), and the difference from the old GroupBox1 height is handed back to GroupBox4
            ' and Panel1.
            Dim old_R_Height As Integer = GroupBox1.Height
            R_Height = 115
            Panel2.Height = 123
            GroupBox1.Height = 140
            GroupBox4.Height = GroupBox4.Height + old_R_Height - 140
            Panel1.Height = Panel1.Height + old_R_Height - 140
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()
        End If

        ' When all rows fit inside the panel, the narrower 14-pixel margin is used and the column
        ' count and width are worked out again, which can add a column or widen the buttons.
        If (J * R_Height) + R < Panel2.Height Then
            Xc = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
            R_Width = (Panel2.Width - 14) / Xc
        End If
        For C_Loop = 0 To DS.Tables("Stock_W").Rows.Count - 1
            btn = New Button()
            btn.Width = R_Width
            btn.Height = R_Height
            btn.Name = "btn_Main_Group"
            ' C is the column and R the top of the current row; each button sits 7 pixels in from
            ' the left plus C button widths.
            btn.Location = New Point(7 + C * R_Width, R)
            btn.Text = DS.Tables("Stock_W").Rows(C_Loop)("UserName").ToString
            Panel2.Controls.Add(btn)
            GroupList.Add(btn)
            ' All group buttons share ButtonHandler, which tells the kinds apart by the Name set
            ' just above.
            AddHandler GroupList(C_Loop).Click, AddressOf ButtonHandler
            GroupList(C_Loop).ForeColor = Color.Black
            ' Image first: a non-empty FNote naming an existing file under the Users_Text04 folder
            ' becomes a zoomed background with the caption at the bottom.
            If File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString) And DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString <> "" Then
                GroupList(C_Loop).BackColor = Color.White
                GroupList(C_Loop).TextAlign = ContentAlignment.BottomCenter
                GroupList(C_Loop).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(C_Loop).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(C_Loop)("FNote").ToString)
            Else
                ' Otherwise a 13-character note with ';' at positions 3 and 8 is read as three
                ' 3-digit colour parts. Example: "255; 128; 000" gives FromArgb(255, 128, 0) from
                ' Substring(0,3), Substring(5,3) and Substring(10,3); the characters at 4 and 9
                ' are not read.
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

            ' After every Xc buttons the column returns to 0 and the row moves down one button
            ' height. With Xc 8, buttons 0 to 7 fill the first row and button 8 starts the second.
            If (C_Loop + 1) Mod Xc = 0 Then
                C = 0
                R = R + R_Height
            Else
                C = C + 1
            End If
            GroupList(C_Loop).Cursor = Cursors.Hand
            ' Tag keeps the button's own colour, so ButtonHandler can undo the highlight on every
            ' button before marking the clicked one.
            GroupList(C_Loop).Tag = GroupList(C_Loop).BackColor
            ToolTip1.SetToolTip(GroupList(C_Loop), btn.Text)
        Next
        ' Clears every table of DS, including Stock_W, so later readers start empty.
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Shows the subgroups of one top-level group: the Stock_W rows whose UserName matches, ordered
    ''' by Code. A group with exactly one row skips this level and lists that row's items at once.
    ''' Otherwise Panel2 is rebuilt with a back button first and one button per row.
    ''' </summary>
    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
        ' Only the single-row case goes straight to Read_Items, which clears DS itself at the end.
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
            ' The layout counts one more button than there are rows, because of the back button.
            ' Example: 7 subgroups with Xc 8 give (7 + 1) Mod 8 = 0, so J = 1 row and the fixed
            ' one-row heights are used.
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
            ' The loop runs Count + 1 times. Index 0 is the back button, and data row C_Loop - 1
            ' feeds button C_Loop, which keeps GroupList indexes equal to C_Loop.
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
                    AddHandler GroupList(C_Loop).Click, AddressOf ButtonHandler
                    GroupList(C_Loop).ForeColor = Color.Black
                    GroupList(C_Loop).BackColor = Color.White
                    GroupList(C_Loop).TextAlign = ContentAlignment.BottomCenter
                    GroupList(C_Loop).BackgroundImageLayout = ImageLayout.Zoom
                    ' The back button reuses the image of the form's CmdReturn button; its name
                    ' btn_Return makes ButtonHandler rebuild the top-level groups.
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
                    ' Subgroup buttons show the Name column as their caption, and ButtonHandler
                    ' passes that caption to Read_Items as the SGroup to list.
                    btn.Text = DS.Tables("Stock_W").Rows(C_Loop - 1)("Name").ToString
                    Panel2.Controls.Add(btn)
                    GroupList.Add(btn)
                    AddHandler GroupList(C_Loop).Click, AddressOf ButtonHandler
                    GroupList(C_Loop).ForeColor = Color.Black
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
            ' DS is cleared only after all buttons are built, since every row is read from the
            ' Stock_W table during the loop.
            DS.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Fills Panel1 with one button per Stock_A item of the given SGroup that has an empty Style,
    ''' ordered by Maker then Code. Group buttons stay; only the item buttons are disposed first.
    ''' Row height is fixed by Note18, and unlike the group builders this method does not resize any
    ''' panel.
    ''' </summary>
    Private Sub Read_Items(ByVal SGroup As String)
        On Error Resume Next
        Dim btn As Button
        Dim I As Integer, R As Integer, J As Integer, C As Integer, C_Loop As Integer, Xc As Integer
        Dim R_Height As Integer, R_Width As Integer
        For I = 0 To ItemsList.Count - 1
            ItemsList(I).Dispose()
        Next
        ItemsList.Clear()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        R = 2
        C = 0
        R_Height = Users_ACC_T_Note18
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)
        ' The column count works as in Read_Main_Groups but uses Panel1 and NumDoc18. Example:
        ' Panel1.Width 627 and NumDoc18 120 give 600 \ 120 = 5 columns of 120 pixels.
        Xc = (Panel1.Width - 27) \ Users_ACC_T_NumDoc18
        R_Width = (Panel1.Width - 27) / Xc
        If DS.Tables("Stock_A").Rows.Count Mod Xc = 0 Then
            J = DS.Tables("Stock_A").Rows.Count \ Xc
        Else
            J = DS.Tables("Stock_A").Rows.Count \ Xc + 1
        End If
        ' If every row fits in Panel1, the 14-pixel margin is used instead, as for the groups.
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
            ' TabIndex carries the Stock_A Number of the item, and ButtonHandler reads it back to
            ' fetch the item row; the Number text becomes an Integer by implicit conversion.
            btn.TabIndex = DS.Tables("Stock_A").Rows(C_Loop)("Number").ToString
            Panel1.Controls.Add(btn)
            ItemsList.Add(btn)
            AddHandler ItemsList(C_Loop).Click, AddressOf ButtonHandler
            ItemsList(C_Loop).ForeColor = Color.Black
            ItemsList(C_Loop).BackColor = Color.White
            ItemsList(C_Loop).Cursor = Cursors.Hand

            ' An existing image file named by FileName becomes the background; otherwise the
            ' caption is centred in bold at the configured size.
            If File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(C_Loop)("FileName").ToString) And DS.Tables("Stock_A").Rows(C_Loop)("FileName").ToString <> "" Then
                ItemsList(C_Loop).TextAlign = ContentAlignment.BottomCenter
                ItemsList(C_Loop).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(C_Loop).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(C_Loop)("FileName").ToString)
            Else
                ItemsList(C_Loop).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(C_Loop).Font = New Font("Tahoma", Users_ACC_T_Num18, FontStyle.Bold)
            End If

            ' The Origin colour code, in the same 13-character form as group notes, is applied
            ' after the image choice. It therefore replaces the white background set above even
            ' when the item has an image.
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

            ' The Tag is taken after the colour is settled, so the highlight reset in
            ' ButtonHandler returns each button to its own colour.
            ItemsList(C_Loop).Tag = ItemsList(C_Loop).BackColor
            ' The tooltip shows both names on two lines, NameA then NameE.
            ToolTip1.SetToolTip(ItemsList(C_Loop), DS.Tables("Stock_A").Rows(C_Loop)("NameA").ToString & vbCr & DS.Tables("Stock_A").Rows(C_Loop)("NameE").ToString)
        Next
        ' Clears DS so the Stock_A table is empty for the next query.
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Moves the form to the top-left, sizes it to the primary monitor and then shifts or stretches
    ''' each control by the change in size, so the designed layout grows with the screen. Controls
    ''' on the right move by the width change, and the lists and grid grow by the height change.
    ''' Read_Main_Groups runs last because the button layout depends on Panel2's new width.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 0
        Me.Left = 0
        Dim aW As Integer
        ' Despite the names, Ah first holds the old width and aW the old height, and after the
        ' resize each becomes the change. Example: going from 1024 x 768 to a 1366 x 768 monitor
        ' with EmpChk(96) off gives Ah = 342 and aW = -40.
        Dim Ah As Integer = Me.Width
        aW = Me.Height
        ' EmpChk(96) keeps the form on top and also keeps the full monitor height; when it is off,
        ' the form is made 40 pixels shorter.
        TopMost = Users_EmpChk(96)
        Me.Size = SystemInformation.PrimaryMonitorSize
        If Users_EmpChk(96) = False Then Me.Height = Me.Height - 40
        aW = Me.Height - aW
        Ah = Me.Width - Ah
        ' Controls on the right edge move by Ah, while GroupBox1, GroupBox4, GroupBox5, GroupBox8,
        ' Panel1, Panel2 and Note grow by it instead.
        SP.Left = SP.Left + Ah
        SolNet.Left = SolNet.Left + Ah
        Label14.Left = Label14.Left + Ah
        GroupBox1.Width = GroupBox1.Width + Ah
        GroupBox2.Left = GroupBox2.Left + Ah
        GroupBox3.Left = GroupBox3.Left + Ah
        GroupBox4.Width = GroupBox4.Width + Ah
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
        ' The grid's command buttons and total boxes move down by aW while DG1 grows taller by the
        ' same amount, which keeps them under the grid.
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
    ''' <summary>
    ''' Sets fixed widths on a few DG1 columns and lets column 3, the item name, fill the remaining
    ''' width.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG1
            .Columns(5).Width = 20
            .Columns(8).Width = 60
            .Columns(12).Width = 80
            .Columns(13).Width = 80
            .Columns(15).Width = 160
            .Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        End With
    End Sub
    ''' <summary>
    ''' Reloads DG1 from the saved lines of order NumRec. Only Stock_G rows with an empty TypeE are
    ''' read, so the TypeE 'X' component rows that SS_Save writes for gathered items stay hidden.
    ''' Each row fills columns 0 to 15 and 17 from the record, and Read_NameE is given the code
    ''' together with cells 18 and 19.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim I As Integer
        Dim J As Integer
        Dim R As Integer = -1
        With DG1
            ' Removing index 0 RowCount times empties the grid, because the count is taken once at
            ' the start.
            For I = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            DG_Size()
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            ' R counts from 0 and serves both as the new grid row and as the DS row, so grid row R
            ' shows record R in Num order.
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
                ' Gather is stored as text and converted with CBool; the print handlers read this
                ' flag to decide whether to expand the item into its Stock_C components.
                .Item(17, R).Value = CBool(DS.Tables("Stock_G").Rows(R)("Gather").ToString)
                Read_NameE(.Item(2, R).Value, .Item(18, R).Value, .Item(19, R).Value)
                ' A negative quantity on any line switches on CheckBox1, the return mode in which
                ' Add_To_DG1 subtracts instead of adding.
                If Val(.Item(8, R).Value) < 0 Then CheckBox1.Checked = True
            Next
            ' Fifty empty rows are added after the loaded lines so there is room to type new ones.
            .RowCount = .RowCount + 50
            DS.Tables("Stock_G").Clear()
        End With
    End Sub


    ''' <summary>
    ''' Escapes text for a quoted SQL literal by doubling single quotes; for DatabaseType 2
    ''' backslashes are doubled first. Example: O'Ne\x becomes O''Ne\\x there and O''Ne\x elsewhere.
    ''' Calls with a String argument resolve to this overload, while grid cell values, typed Object,
    ''' resolve to the Object overload further down.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If DatabaseType = 2 Then Return Replace(Replace(Value, "\", "\\"), "'", "''")
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Handles a value typed into a cell. In column 3, on a row with no code yet, the text is
    ''' searched in Stock_A as part of either name or as an exact code. A single match fills the
    ''' whole line, while zero or several matches open the item picker with the text. Any other
    ''' column, or a row that already has a code, just takes the text.
    ''' </summary>
    Private Sub Check_Evdario(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & _
                SqlText(TextValue) & "%' Or [NameE] like '%" & SqlText(TextValue) & "%' Or [Code] = '" & _
                SqlText(TextValue) & "') And Style = ''", "Stock_A", DS)
                ' Exactly one match is required; two partial matches are treated like none and
                ' sent to the picker.
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' An empty store cell takes the user's default store.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString


                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' DefType is read as text and converted to Boolean: a true value picks the
                    ' Type1 unit, otherwise Type2.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    ' A line with no quantity starts at 1, so a typed name adds one unit; an
                    ' existing quantity is kept.
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' The unit price comes from Get_UPrice, given the item code, the account
                    ' SCode, the unit type, the sale type in TSale, SolM and the currency.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    ' Sum_Qty recalculates the line total and the order totals and updates the
                    ' pole display.
                    Sum_Qty(Col, Row)
                Else
                    ' DS is cleared before the picker, so the Stock_A table it reads afterwards
                    ' holds only the picker's results.
                    DS.Clear()
                    Activation_FrmBL1("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            Else
                ' The raw text is stored, including in column 3 when the row already has a code;
                ' this renames the line without changing its item.
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub

    ''' <summary>
    ''' Commits whichever overlay editor is open into cell (Col, Row) and closes it. Quantity, price
    ''' and total (columns 8, 12 and 13) are stored as numbers and recalculated. Other columns go
    ''' through Check_Evdario, which may look up an item.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Text1.Visible Then
                ' Val keeps the leading number of the text, so "2.5kg" stores 2.5 and an empty box
                ' stores 0.
                If Col = 8 Or Col = 12 Or Col = 13 Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    Check_Evdario(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            Else
                If ACombo1.Visible Then
                    Check_Evdario(ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If
            End If
            ' Editing ends here in every case, so a later click no longer commits anything.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' Opens an overlay editor over DG1's current cell: A = 1 shows the combo box ACombo1, and A =
    ''' 2 shows the text box Text1. It records the cell in LastCol and LastRow and sets bDoNotEdit,
    ''' which the key and click handlers use to commit the value back.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim Cell As DataGridViewCell = DG1.CurrentCell
            Dim Rect As Rectangle = DG1.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)
            ' Notes in column 15 allow 50 characters in the combo box.
            If LastCol = 15 Then ACombo1.MaxLength = 50
            ACombo1.Size = DG1.CurrentCell.Size
            ' The left edge is mirrored inside the grid: the cell's distance from the grid's left
            ' edge is measured from the right edge instead. Example: with DG1 at Left 10 and 600
            ' wide, and the cell at Left 100 and 80 wide, the result is 600 - 80 - 100 + 10 = 430.
            ACombo1.Left = DG1.Width - Rect.Width - Rect.Left + DG1.Left
            ACombo1.Top = Rect.Top + DG1.Top
            ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            Dim Cell As DataGridViewCell = DG1.CurrentCell
            Dim Rect As Rectangle = DG1.GetCellDisplayRectangle(Cell.ColumnIndex, Cell.RowIndex, True)
            ' Input length per column: code 20, name and note 50, barcode 30, and 12 characters
            ' for everything else, which are the number columns.
            If LastCol = 2 Then
                Text1.MaxLength = 20
            ElseIf LastCol = 3 Or LastCol = 15 Then
                Text1.MaxLength = 50
            ElseIf LastCol = 4 Then
                Text1.MaxLength = 30
            Else
                Text1.MaxLength = 12
            End If
            Text1.Size = DG1.CurrentCell.Size
            Text1.Left = DG1.Width - Rect.Width - Rect.Left + DG1.Left
            Text1.Top = Rect.Top + DG1.Top
            Text1.BackColor = DG1.CurrentCell.Style.BackColor
            Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens the item picker FrmBLA1, with code, name and group passed through tCode, tName and
    ''' tGroup, and copies the chosen items into DG1 from the current row down. A Yes result takes
    ''' every Stock_A row marked SSelect = 'X'. An OK result takes the rows selected in the picker's
    ''' grid, by their Number in column 0.
    ''' </summary>
    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Unless ELVIZA22 is set, a current row marked "P" or "PP" in column 5 cannot be
        ' refilled from the dialog. The check uses the current row, not the Row argument.
        If Not ELVIZA22 Then
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If
        ' Users_CheckL(11) must be on for the picker to open at all.
        If Users_CheckL(11) Then
            Dim Frm As New FrmBLA1
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' The dialog result is kept in the form field i, which the OK branch then reuses as a
            ' counter.
            i = Frm.ShowDialog(Me)
            If i = DialogResult.Yes Then
                ' Both branches take the current row rather than the Row argument, so callers
                ' passing 0 still fill the row under the cursor.
                Row = DG1.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                    DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString
                    DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString
                    DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString
                    DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Source").ToString
                    If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString Then
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString
                    Else
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString
                    End If
                    DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                    DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                    ' Unlike Check_Evdario, this path never touches the quantity in column 8.
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                    DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(n - 1).Item("Gather").ToString)
                    DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString
                    DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("GNum").ToString
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                    ' A new row is inserted below only while more items remain, so after the last
                    ' item the cursor stays on the last filled row. Example: three items fill the
                    ' current row and two inserted rows.
                    If n < DS.Tables("Stock_A").Rows.Count Then
                        Row += 1
                        DG1.Rows.Insert(Row)
                        DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets the grid repaint between items.
                    Application.DoEvents()
                Next
                DS.Clear()
            ElseIf i = DialogResult.OK Then
                i = 0
                Row = DG1.CurrentRow.Index
                For Each SelRow As DataGridViewRow In Frm.DG.SelectedRows
                    ' Each selected picker row is fetched on its own by Number, and DS is cleared
                    ' after it, so Rows(0) is that item.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & Frm.DG.Item(0, SelRow.Index).Value, "Stock_A", DS)
                    i += 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                        DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                        DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                        DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                        Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        ' i counts the processed picker rows, including ones with no Stock_A
                        ' match, and a row is inserted only while i is below the selection count.
                        If i < Frm.DG.SelectedRows.Count Then
                            Row += 1
                            DG1.Rows.Insert(Row)
                            DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    DS.Clear()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides whether a key press in DG1 may start editing the cell and, if so, opens the overlay
    ''' editor. Without ELVIZA22, lines marked P or PP in column 5 (already printed) lock the name
    ''' and column 5; price and total need EmpChk(91); and a printed line's quantity needs
    ''' Users_Check(17).
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Not ELVIZA22 Then
            If Col = 3 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If (Col = 12 Or Col = 13) And Not Users_EmpChk(91) Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "P" And Not Users_Check(17) Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "PP" And Not Users_Check(17) Then Exit Sub
        End If
        ' Enter (13) and Escape (27) never open an editor.
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' Code 113 is Keys.F2, which DG1_KeyDown passes as Chr(e.KeyCode); F2 opens the editor
            ' holding the cell's current value.
            If Asc(KeyCode) = 113 Then
                If Col = 15 Then
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG1.Item(Col, Row).Value
                End If
            Else
                If Col = 15 Then
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    ' Any other key opens an empty editor and replays the key with SendKeys, so
                    ' the typed character becomes the first character of the new value.
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    ' {End} puts the caret after the replayed character.
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets every order field to a new-order default and then, if Stock_F has a row for NumRec,
    ''' overwrites them from it. After the header it runs Garsarex, Ref and SumNumbers to load and
    ''' total the lines. It then shows the VIP name, derives the payment split, empties the held
    ''' lines in OldDG and opens the pole display.
    ''' </summary>
    Private Sub Fill_Card()
        On Error Resume Next
        CheckL16.Checked = Users_Check(16)
        dano = False
        SDate.Value = Now.Date
        ' Audit decides whether tax is added on top of the prices (checked) or already included in
        ' them (unchecked); new orders start with the inverse of EmpChk(95).
        Audit.Checked = Not Users_EmpChk(95)
        TSale.Text = "مبيع توصيل"
        Payment = 0
        Send = False
        NumB = 0
        NumInv.Text = ""
        Note.Text = ""
        Discount = 0
        SolH.Text = 0
        SalesMan.Text = Users_UserName
        CheckBox1.Checked = False
        ' Other charges start from the configured NumDoc6 value.
        SolOther.Text = Val(Users_ACC_T_NumDoc6)
        MVAT.Text = 0
        CPay = 0
        ' Before 06:00 the order is dated the previous day. Example: at 02:30 on the 10th the date
        ' becomes the 9th, while at 06:00 it stays the 10th.
        If Now.Hour <= 5 Then SDate.Value = DateAdd("D", -1, Now.Date)
        SolM = Users_SolM1
        PayE = "Cash"
        NumCode = Users_NumCode3
        NCustomer = 0
        CCode = ""
        Customer.Text = ""
        SMoney = Users_Money1
        RMoney = Users_RmzMoney1
        SCode = Users_Code3
        SName.Text = Users_Name3
        Pay = 0
        SolD = 0
        SolPay = 0
        PCash = 0
        PCredit = 0
        PDebit = 0
        ' The saved header, if any, replaces the defaults field by field; numeric fields take the
        ' text through implicit conversion.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            Pay = Val(DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0).Item("PayTime").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
            SCode = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
            NCustomer = DS.Tables("Stock_F").Rows(0).Item("NCustomer").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0).Item("Customer").ToString
            CCode = DS.Tables("Stock_F").Rows(0).Item("CCode").ToString
            SMoney = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
            RMoney = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString
            SolM = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString
            Discount = DS.Tables("Stock_F").Rows(0).Item("Discount").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            MVAT.Text = DS.Tables("Stock_F").Rows(0).Item("MVAT").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0).Item("SolH").ToString
            Payment = DS.Tables("Stock_F").Rows(0).Item("Payment").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0).Item("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            ' Send comes back as text and is converted to Boolean; further down it decides whether
            ' the order stays editable.
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            ' The title shows the saving user, the sequence number, the last update date and the
            ' NumOrder time stored by SS_Save.
            Me.Text = "نقاط البيع (توصيل) / " & _
            DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & _
            DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - آخر " & _
            "تحديث : " & Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & _
            DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString()
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
        Else
            ' For a new order, the VIP caption is reset, the payment terms come from the tTPay
            ' global, and a fresh sequence number and PayTime are fetched so the title can show
            ' them.
            GroupBox3.Text = " VIP "
            TPay.Text = tTPay
            SP.Checked = False
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "نقاط البيع (توصيل) / " & Users_UserName & " - جديد - " & NumB
        End If
        ' A draft is always made editable. A posted order keeps the New_Edit(18) value its caller
        ' set, which is CheckL(102) or ELVIZA22 when it is opened from the lists.
        If Not New_Edit(18) And Not Send Then New_Edit(18) = True
        DS.Clear()
        ' dano stays False for the whole load and becomes True only after Garsarex and before Ref
        ' and SumNumbers. Keep that order when moving these calls.
        Garsarex()
        dano = True
        Ref()
        SumNumbers()
        Read_Customer_VIP()
        ' Payment split from the saved amounts. Example: SolNet 100, SolPay 80 and SolD 50 give
        ' PCash 50, PCredit 30 and PDebit 20.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)
        ' Lines held for another order are dropped, so they are not carried into this one.
        For n As Integer = 0 To OldDG.RowCount - 1 : OldDG.Rows.RemoveAt(0) : Next
        CmdAddOrder.BackColor = Color.White
        BBarCode.Focus()
        ' The pole display is reopened last, once the totals it may show are ready.
        Open_Pole()
    End Sub

    ''' <summary>
    ''' Checks whether the typed invoice number NumInv is free among POS orders in Stock_F. Ok
    ''' becomes True when no row has it or the first row found is this order (Number = NumRec), and
    ''' False when it belongs to another order. The three branches run the same query for
    ''' DatabaseType 0, 1 and 2 through their own command objects.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            ' Only the first matching row is read.
            If Not GDR.HasRows Then
                Ok = True
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            ' Here NumInv goes in as a parameter, so no quote escaping is needed; the parameters
            ' are cleared before and after so the shared command is left empty.
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'نقاط البيع' And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            ElseIf MyDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf MyDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
    End Sub


    '********************************************************************
    Private Sub SS_Save()
        ' Writes the whole order: the header to Stock_F, one Stock_G row per line plus an extra
        ' 'X' row for gathered items, stock postings through Add_Items_Balance and
        ' Add_Items_Gather, and a Stock_D price row for each priced line. Errors are skipped
        ' statement by statement, so a failing insert does not stop the rest of the save.
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        Dim K, M, S1, S2 As String
        Dim Disc As Double
        Dim Solex, TRet As Double
        Dim i As Integer
        S1 = "" : S2 = ""
        K = "" : M = ""
        ' A draft carries no payment, so the received amounts are zeroed before the header is
        ' written.
        If Send = False Then
            SolD = 0
            SolPay = 0
            PCash = 0
            PCredit = 0
            PDebit = 0
        End If
        If NumRec > 0 Then
            ' The lines saved before are taken back from the stock balances first, so that saving an
            ' order again books it once.
            Remove_Invoice_Items(NumRec)
            ' The old lines and price rows of the order are then deleted; Stock_D rows are matched
            ' by NumInv together with a non-empty CodeB.
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        ' A new order gets its sequence number and PayTime first, posted orders through
        ' Read_Send_NumB_Stock_F, and then an empty Stock_F row whose Number becomes NumRec.
        If NumRec = 0 Then
            If Send = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, "")
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            ElseIf Send = True Then
                Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If


        TRet = 0
        ' NumP numbers the Stock_G rows from 1. A plain line uses one number, and a gathered line
        ' uses two, with its 'X' component row first. Example: plain, gathered and plain lines get
        ' 1, then 2 and 3, then 4.
        NumP = 1
        With OldDG


            ' Lines held by CmdAddOrder are inserted at the top of DG1 in their held order, and
            ' OldDG is then emptied, so they are saved together with the current lines.
            For i = 0 To .RowCount - 1
                DG1.Rows.Insert(i)


                DG1(0, i).Value = .Item(0, i).Value
                DG1(1, i).Value = .Item(1, i).Value
                DG1(2, i).Value = .Item(2, i).Value
                DG1(3, i).Value = .Item(3, i).Value
                DG1(4, i).Value = .Item(4, i).Value
                DG1(5, i).Value = .Item(5, i).Value
                DG1(6, i).Value = .Item(6, i).Value
                DG1(7, i).Value = .Item(7, i).Value
                DG1(8, i).Value = .Item(8, i).Value
                DG1(9, i).Value = .Item(9, i).Value
                DG1(10, i).Value = .Item(10, i).Value
                DG1(11, i).Value = .Item(11, i).Value
                DG1(12, i).Value = .Item(12, i).Value
                DG1(13, i).Value = .Item(13, i).Value
                DG1(14, i).Value = .Item(14, i).Value
                DG1(15, i).Value = .Item(15, i).Value

                DG1(17, i).Value = .Item(17, i).Value
                DG1(18, i).Value = .Item(18, i).Value
                DG1(19, i).Value = .Item(19, i).Value


            Next
            For i = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With
        ' Totals are recomputed after the merge, so Total and the Solex shares below include the
        ' held lines.
        Call SumNumbers()

        With DG1
            For i = 0 To .RowCount - 1
                ' Rows without a code, such as the blank typing rows, are skipped.
                If .Item(2, i).Value <> "" Then

                    ' The item row is re-read for each line; its Number is stored as NumCode, and
                    ' its Gather flag decides the extra steps.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, i).Value) & "'", "Stock_A", DS)
                    ' With Users_Check(36), each line note is added to the ACC_T note list (Number
                    ' 0, NumK 10) if it is not there yet; this is the list ACombo1 offers for
                    ' column 15.
                    If Users_Check(36) = True Then
                        Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & SqlText(.Item(15, i).Value) & "' And [Number] = 0 And [NumK] = 10", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Call Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 10, '', 0, '" & SqlText(.Item(15, i).Value) & "'")
                        End If
                        DS.Tables("ACC_T").Clear()
                    End If

                    S1 = Format(SDate.Value, S_Date)
                    S2 = Format(SDate.Value, S_Date)
                    ' Solex is the line's share of other charges less discount, in proportion to
                    ' its total. Example: a line of 30 with Total 100, SolOther 10 and SolH 4
                    ' gives 30 * 6 / 100 = 1.8; a zero Total gives 0.
                    If Val(Total.Text) <> 0 Then
                        Solex = Math.Round((Val(.Item(13, i).Value) * (Val(SolOther.Text) - Val(SolH.Text))) / Val(Total.Text), Users_Digits)
                    Else
                        Solex = 0
                    End If

                    ' The line name is replaced by the catalogue name before saving.
                    .Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' A gathered item posts its components through Add_Items_Gather twice, around
                    ' an 'X' row that Ref leaves out on reload. Disc comes back from the first
                    ' call and is turned into a per-unit amount.
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString = True Then
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, "", "", "", Val(.Item(8, i).Value), False, Disc, True, SDate.Value, .Item(5, i).Value)
                        ' Example: Disc 12 for quantity 3 becomes 4 per unit, and a zero quantity
                        ' gives 0. The 'X' row stores this as its price and quantity times Disc as
                        ' its total.
                        If Val(.Item(8, i).Value) <> 0 Then
                            Disc = Math.Round(Disc / Val(.Item(8, i).Value), Users_Digits)
                        Else
                            Disc = 0
                        End If
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, i).Value) & "', '" & SqlText(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, i).Value) & "', '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(5, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "', '" & SqlText(.Item(15, i).Value) & "', '" & SqlText(.Item(6, i).Value) & "', '" & SqlText(.Item(7, i).Value) & "', '" & S1 & "', '" & S2 & "', '" & SqlText(.Item(9, i).Value) & "', 'X', " & "0, 0, " & Val(.Item(8, i).Value) & ", " & Disc & ", " & Math.Round(Val(.Item(8, i).Value) * Disc, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), True, Disc, True, SDate.Value, .Item(5, i).Value)
                        NumP = NumP + 1
                    End If
                    ' Posts the line to the stock balances with its quantity, price, total, Solex
                    ' share and Disc.
                    Add_Items_Balance("نقاط البيع", SMoney, SolM, Solex, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), Val(.Item(12, i).Value), Val(.Item(13, i).Value), Disc, NumRec, SDate.Value)

                    ' TRet sums Disc over the lines and is saved as the order's SolRet.
                    TRet = Math.Round(TRet + Disc, Users_Digits)

                    ' The visible line row has an empty TypeE, so Ref reloads it. It stores
                    ' discount, tax, quantity, price, total and line tax from the grid, Disc as
                    ' SolRet, and the catalogue Gather flag.
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(.Item(0, i).Value) & "', '" & SqlText(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, i).Value) & "', '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(5, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "', '" & SqlText(.Item(15, i).Value) & "', '" & SqlText(.Item(6, i).Value) & "', '" & SqlText(.Item(7, i).Value) & "', '" & S1 & "', '" & S2 & "', '" & SqlText(.Item(9, i).Value) & "', " & "'', " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & ", " & Val(.Item(8, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", " & Val(.Item(14, i).Value) & ", " & Disc & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    ' Only priced lines add a Stock_D row, which records the price charged to the
                    ' account SCode on that date.
                    If Val(.Item(12, i).Value) <> 0 Then
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SqlText(SCode) & "', '" & SqlText(.Item(2, i).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, i).Value) & ", '" & SqlText(SMoney) & "', " & Val(SolM) & ", '" & SqlText(.Item(9, i).Value) & "'")
                    End If
                    ' Clearing Stock_A here makes the next line's query start from an empty table.
                    DS.Tables("Stock_A").Clear()

                    NumP = NumP + 1
                    ' PassGo being True after the posting calls triggers a warning that names the
                    ' line's code and name.
                    If PassGo = True Then
                        MsgBox("كمية المادة " & .Item(2, i).Value & " - " & .Item(3, i).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                    End If
                End If
            Next

        End With
        ' K is the posted or draft label written to SSend and, through To_English, to SSendE.
        If Send = True Then
            K = "مرحل"
        Else
            K = "غير مرحل"
        End If

        ' One UPDATE writes all header fields to row NumRec. NumOrder is stored as hour:minute
        ' without padding (09:05 becomes 9:5), SP is written as False, and LastDate is today.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 10, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & SqlText(NumInv.Text) & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & TRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SqlText(SMoney) & "', [RMoney] = '" & SqlText(RMoney) & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode) & "', [Name] = '" & SqlText(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & SqlText(CCode) & "', [Customer] = '" & SqlText(Customer.Text) & "', [TSale] = '" & SqlText(TSale.Text) & "', [TSaleE] = '" & SqlText(To_English(TSale.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPay] = '" & SqlText(TPay.Text) & "', [Pay] = '" & Pay & "', [TPayE] = '" & SqlText(To_English(TPay.Text)) & "', [Note] = '" & SqlText(Note.Text) & "', [SalesMan] = '" & SqlText(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SqlText(K) & "', [PayE] = '" & SqlText(PayE) & "', [SSendE] = '" & SqlText(To_English(K)) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        ' Garsarex runs again because a change to Send may change which buttons are allowed.
        Call Garsarex()

        Cursor = Cursors.Default
        Text = "نقاط البيع (توصيل) / " & Users_UserName & " - " & NumB
    End Sub

    ''' <summary>
    ''' Object overload, used for grid cell values. Convert.ToString turns Nothing into an empty
    ''' string, and only single quotes are doubled, with no backslash handling for any database
    ''' type.
    ''' </summary>
    Private Function SqlText(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function


    ''' <summary>
    ''' Validates and saves the order. It first refreshes NumCode and SName from the ACC_A account
    ''' SCode, then refuses to save without an account or with a zero Total (Ok = False). With Net
    ''' it opens the connection and draws a new sequence number when the invoice number is taken.
    ''' SS_Save then writes everything, Is_Save(18) is set and, with IsRef, the grid is reloaded
    ''' from the database.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
        Else
            ' An unknown account code leaves NumCode 0 and SName unchanged.
            NumCode = 0
        End If
        DS.Clear()

        If Net Then Open_Net()

        If SCode = "" Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الحساب", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        ElseIf CDbl(Val(Total.Text)) = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون قيمة للفاتورة", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        Else
            If Net Then
                ' A posted order with no invoice number calls Read_Send_NumB_Stock_F before the
                ' check, passing NumInv.Text.
                If Trim(NumInv.Text) = "" And Send Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                ' An empty number counts as free; otherwise Is_Older decides.
                If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()

                ' A taken number leads to a fresh sequence number and PayTime, through
                ' Read_NumB_Stock_F for drafts and Read_Send_NumB_Stock_F for posted orders.
                If Not Ok And Not Send Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Not Ok And Send Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If

            ' Ok is set True here whatever Is_Older found, since a conflict has already led to a
            ' new number above; callers see True after any save that passed validation.
            Ok = True
            SS_Save()
            Garsarex()
            Is_Save(18) = True
            BBarCode.Focus()
            ' With IsRef, Ref reloads DG1 from Stock_G and shows the lines as saved, with
            ' catalogue names and without the component rows.
            If IsRef Then Ref()
        End If
        ' Close_Net runs at the end whether or not this call opened the connection.
        Close_Net()
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Saves the order and, for a posted order, runs the payment step chosen by PayE. The pole
    ''' display is closed while the payment dialog is up and reopened after it. Dialog result 1
    ''' prints; 6 skips printing; 2 turns the order back into a draft by clearing Send in Stock_F
    ''' and setting Ok False, so the caller keeps the order open.
    ''' </summary>
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        S_Save(IsRef, True)

        ' Cash: FrmSEA2 gets the net total through tColor. Afterwards, tColor and tMensure carry
        ' the received amount and the change into PrintPageHandler1 and 2.
        If Ok And Send And PayE = "Cash" Then
            Dim Frm_Pay As New FrmSEA2

            tColor = SolNet.Text
            Close_Pole()

            i = Frm_Pay.ShowDialog(Me)
            If i = 1 Then

                ' Nothing prints when no printer is installed; the copy count CPrint comes from
                ' the dialog.
                If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Prt As New Printing.PrintDocument
                    tColor = Frm_Pay.SolD.Text
                    tMensure = Frm_Pay.Balance.Text
                    ' With Users_Check(35), the short slip of PrintPageHandler1 prints first,
                    ' CPrint times, followed by the full receipt of PrintPageHandler2 the same
                    ' number of times.
                    If Users_Check(35) Then
                        Dim t As Double
                        Prt.PrinterSettings.PrinterName = Users_Text01
                        For t = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                            ' The handler is attached for one Print and detached after it, so the
                            ' same PrintDocument can later print with a different handler without
                            ' running both.
                            AddHandler Prt.PrintPage, AddressOf PrintPageHandler1
                            Prt.Print()
                            RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    Dim l As Double
                    Prt.PrinterSettings.PrinterName = Users_Text01
                    For l = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                        AddHandler Prt.PrintPage, AddressOf PrintPageHandler2
                        Prt.Print()
                        RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler2
                    Next

                    ' With Users_Check(25), the section and source tickets follow the receipt.
                    If Users_Check(25) Then Print_Sections()
                End If

                ' With Users_Check(14), a non-zero change shows a message with the amount due, the
                ' amount received and the amount returned.
                If CDbl(Val(Frm_Pay.Balance.Text)) <> 0 And Users_Check(14) Then
                    MsgBox("المبلغ المطلوب : " & Val(Frm_Pay.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(Frm_Pay.SolD.Text) & vbCr & _
                           "المبلغ المرتجع : " & Val(Frm_Pay.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf i = 6 Then
                If CDbl(Val(Frm_Pay.Balance.Text)) <> 0 And Users_Check(14) Then
                    MsgBox("المبلغ المطلوب : " & Val(Frm_Pay.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(Frm_Pay.SolD.Text) & vbCr & _
                           "المبلغ المرتجع : " & Val(Frm_Pay.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf i = 2 Then
                Send = False
                Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If

            ' The pole display is reopened whatever the dialog returned.
            Open_Pole()

        ElseIf Ok And Send And PayE = "Credit" Then

            ' Card: FrmSEA1 gets the net in tColor with the change set to zero, and only results 1
            ' (print) and 2 (back to draft) lead to any action.
            Dim Frm_Pay As New FrmSEA1

            tColor = SolNet.Text
            Close_Pole()
            tMensure = 0
            i = Frm_Pay.ShowDialog(Me)
            If i = 1 Then

                If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim Prt As New Printing.PrintDocument
                    If Users_Check(35) Then
                        Dim t As Double
                        Prt.PrinterSettings.PrinterName = Users_Text01
                        For t = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                            AddHandler Prt.PrintPage, AddressOf PrintPageHandler1
                            Prt.Print()
                            RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    Dim l As Double
                    Prt.PrinterSettings.PrinterName = Users_Text01
                    For l = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                        AddHandler Prt.PrintPage, AddressOf PrintPageHandler2
                        Prt.Print()
                        RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler2
                    Next

                    If Users_Check(25) Then Print_Sections()
                End If

            ElseIf i = 2 Then
                Send = False
                Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        ElseIf Ok And Send And PayE = "Debit" Then

            ' Account (debit): FrmSEA3 receives the account, the customer and the current cash and
            ' card parts, and its three amounts decide how the order is finally saved.
            Dim Frm_Pay As New FrmSEA3

            tColor = SolNet.Text
            Close_Pole()
            Frm_Pay.SCode = SCode
            Frm_Pay.SolNet.Text = tColor
            Frm_Pay.Cash.Text = PCash
            Frm_Pay.Credit.Text = PCredit
            Frm_Pay.SName.Text = SName.Text

            Frm_Pay.Customer = Customer.Text
            tMensure = 0
            i = Frm_Pay.ShowDialog(Me)

            If i = 1 Or i = 6 Then

                ' Cash alone: the order is saved again as a plain cash order, with the whole net
                ' received.
                If Val(Frm_Pay.Cash.Text) <> 0 And Val(Frm_Pay.Credit.Text) = 0 And Val(Frm_Pay.Debit.Text) = 0 Then
                    tColor = Val(Frm_Pay.Cash.Text)
                    tMensure = Val(Frm_Pay.VChange.Text)
                    SolD = CDbl(SolNet.Text)
                    SolPay = CDbl(SolNet.Text)
                    PCash = SolD
                    PCredit = 0
                    PDebit = 0
                    PayE = "Cash"
                    S_Save(False, False)
                ElseIf Val(Frm_Pay.Cash.Text) = 0 And Val(Frm_Pay.Credit.Text) <> 0 And Val(Frm_Pay.Debit.Text) = 0 Then
                    ' Card alone: the order is saved again as a card order, with SolD 0 and SolPay
                    ' the whole net.
                    tColor = Val(Frm_Pay.Credit.Text)
                    tMensure = Val(Frm_Pay.VChange.Text)
                    SolD = 0
                    SolPay = CDbl(SolNet.Text)
                    PCash = 0
                    PCredit = SolPay
                    PDebit = 0
                    PayE = "Credit"
                    S_Save(False, False)
                Else

                    ' Mixed payment: account, name and customer come back from the dialog, and the
                    ' change is taken off the cash. Example: net 100, cash 60, account 50 and
                    ' change 10 give SolD 50, SolPay 50 and PCash 50 while saving; PCash then goes
                    ' back to 60 so the receipt shows the cash handed over.
                    SCode = Frm_Pay.SCode
                    SName.Text = Frm_Pay.SName.Text
                    Customer.Text = Frm_Pay.Customer
                    PCash = Val(Frm_Pay.Cash.Text)
                    PCredit = Val(Frm_Pay.Credit.Text)
                    PDebit = Val(Frm_Pay.Debit.Text)
                    tMensure = Val(Frm_Pay.VChange.Text)
                    tColor = Round(PCash + PCredit, Users_Digits)

                    SolD = Round(PCash - Val(tMensure), Users_Digits)
                    SolPay = Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Round(PCash - Val(tMensure), Users_Digits)
                    S_Save(False, False)

                    PCash = Val(Frm_Pay.Cash.Text)
                End If

                ' Only result 1 prints; result 6 saves without printing.
                If i = 1 Then
                    If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim Prt As New Printing.PrintDocument
                        If Users_Check(35) Then
                            Dim t As Double
                            Prt.PrinterSettings.PrinterName = Users_Text01
                            For t = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                                AddHandler Prt.PrintPage, AddressOf PrintPageHandler1
                                Prt.Print()
                                RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler1
                            Next
                        End If

                        Dim l As Double
                        Prt.PrinterSettings.PrinterName = Users_Text01
                        For l = 1 To CDbl(Val(Frm_Pay.CPrint.Text))
                            AddHandler Prt.PrintPage, AddressOf PrintPageHandler2
                            Prt.Print()
                            RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler2
                        Next

                        If Users_Check(25) Then Print_Sections()
                    End If
                End If
            ElseIf i = 2 Then
                Send = False
                Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Open_Pole()

        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Prints one ticket per section, then one per source, found in the lines. Fill_Sections and
    ''' Fill_Sources collect the names from DG1 into the Sections and Sources lists. Each name that
    ''' has an ACC_Z row (Ras = name) is printed on that row's printer, and names without one are
    ''' skipped.
    ''' </summary>
    Private Sub Print_Sections()
        Dim Prt As New Printing.PrintDocument
        Dim l As Integer

        Fill_Sections(Section, Sections, DG1, "")

        For l = 0 To Sections.Items.Count - 1
            ' Each name is looked up in ACC_Z on its own, and the table is cleared after each one.
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(l)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                ' Section is set before Print because PrintPageHandler3 selects the lines by it.
                Section = Sections.Items(l)
                Prt.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler Prt.PrintPage, AddressOf PrintPageHandler3
                Prt.Print()
                RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler3
            End If
            DS.Tables("ACC_Z").Clear()
        Next

        ' Sources run after the sections; PrintPageHandler4 reads Source and selects lines by
        ' column 4.
        Fill_Sources(Source, Sources, DG1, "")

        For l = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sources.Items(l)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(l)
                Prt.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler Prt.PrintPage, AddressOf PrintPageHandler4
                Prt.Print()
                RemoveHandler Prt.PrintPage, AddressOf PrintPageHandler4
            End If
            DS.Tables("ACC_Z").Clear()
        Next

    End Sub
    ''' <summary>
    ''' Shows the VIP customer's name in GroupBox3 and in Customer when Pay holds an ACC_B number.
    ''' </summary>
    Private Sub Read_Customer_VIP()
        On Error Resume Next

        If Pay = 0 Then Exit Sub

        Read_To_DataSet("SELECT * FROM [ACC_B] Where [Number] = " & Pay, "ACC_B", DS)

        If DS.Tables("ACC_B").Rows.Count > 0 Then
            GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
        End If
        DS.Tables("ACC_B").Clear()

    End Sub
    ''' <summary>
    ''' Sets which buttons are enabled or visible, based on the user's permissions and the order
    ''' state. A posted order locks the three payment buttons unless CheckL(0) is on; drafts, and
    ''' users with that right, get them from Users_Check(24).
    ''' </summary>
    Private Sub Garsarex()

        On Error Resume Next
        If Send And Not Users_CheckL(0) Then
            CmdCash.Enabled = False
            CmdCredit.Enabled = False
            CmdAccount.Enabled = False
        Else
            CmdCash.Enabled = Users_Check(24)
            CmdCredit.Enabled = Users_Check(24)
            CmdAccount.Enabled = Users_Check(24)
        End If

        CmdNew.Enabled = Users_CheckL(103)
        CmdCancel.Visible = Users_Check(20)
        CmdDraftSave.Enabled = New_Edit(18)
        CmdPrint1.Enabled = Users_Check(34)
        CmdPrint2.Enabled = Users_CheckL(105)
        CmdPrint3.Enabled = Users_CheckL(105)
        CmdPrint4.Enabled = Users_CheckL(105)
        CmdCashDrawer.Enabled = Users_Check(9)

        ' Draft save is turned off once the order is posted.
        If CmdDraftSave.Enabled Then CmdDraftSave.Enabled = Not Send
        ' An order that may not be edited cannot print the section tickets through CmdPrint2 or
        ' CmdPrint3 either.
        If Not New_Edit(18) Then
            CmdPrint2.Enabled = False
            CmdPrint3.Enabled = False
        End If

        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)
        ' CmdAddOrder and CmdCustomer are only narrowed here: once disabled, nothing in this
        ' method turns them on again.
        If CmdAddOrder.Enabled Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled Then CmdAccount.Enabled = Users_EmpChk(84)
        If CmdCustomer.Enabled Then CmdCustomer.Enabled = Users_EmpChk(85)
        CmdRound.Visible = Users_Check(23)

        Audit.Enabled = Users_CheckL(106)
        ' SP is shown only when ELVIZA22 is set.
        SP.Visible = ELVIZA22

    End Sub
    ''' <summary>
    ''' Recalculates one line after an edit, updates the order totals and echoes the price to the
    ''' pole display and the second screen. Rows without a code are left alone.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            Dim StrD As String
            Dim Arr() As String
            Dim l As Integer

            If .Item(2, Row).Value <> "" Then
                ' When the total (column 13) was edited, the unit price is worked back from it.
                ' Example: a total of 25 for quantity 2 gives a price of 12.5. With zero quantity
                ' this branch is skipped, and the total is recomputed from the price instead.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 Then
                    .Item(12, Row).Value = Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Otherwise the total is quantity times price, less the line discount percent
                    ' in column 10. Example: 3 × 10 = 30, and 10% off gives 27.
                    .Item(13, Row).Value = Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(13, Row).Value = Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                End If

                ' Add_Free_Item adds free items only when Users_Check(19) is on, the quantity
                ' column was the one edited, and the quantity is positive.
                If Users_Check(19) And Val(.Item(8, Row).Value) > 0 And Col = 8 Then Add_Free_Item(NumRec, DG1, SCode)
                SumNumbers()

                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    ' Price line for the pole: MaxChar - 10 spaces, then either two spaces or a
                    ' space and the currency, then the price right-aligned in 8 characters.
                    ' Example: MaxChar 20 with no currency gives 10 + 2 + "   12.50" = 20
                    ' characters.
                    StrD = ""
                    If Users_ACC_T_Currency = "" Then
                        StrD = StrD.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        StrD = StrD.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    StrD &= Format$(Val(.Item(12, Row).Value), "0.00").PadLeft(8)

                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(StrD)

                        ' Second line: the total caption, cut to MaxChar - 10 characters and
                        ' right-aligned, then the net total formatted the same way.
                        StrD = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                        If Users_ACC_T_Currency = "" Then
                            StrD = StrD.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            StrD = StrD.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If
                        StrD &= Format$(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(StrD)
                    Else
                        Dim Hex As String = ""

                        ' Other screen types get a raw sequence: the character coded by the
                        ' welcome setting, the character coded by MaxChar, the characters coded by
                        ' the comma-separated numbers in TotalText (empty entries skipped), and
                        ' then the number that Val reads from StrD.
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))

                        Arr = Split(Users_ACC_T_TotalText, ",")
                        For l = 0 To Arr.Length - 1
                            If Arr(l) <> "" Then Hex &= ChrW(Val(Arr(l)))
                        Next
                        Pole.Write(Convert.ToString(Hex))
                        Pole.Write(Format$(Val(StrD), "0.00"))
                    End If
                End If

                ' The second screen shows the item code and the currency with the price, along
                ' with the grid and the net total.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format$(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If

        End With

    End Sub


    ''' <summary>
    ''' Recomputes the line taxes and all order totals from DG1: Total, quantity sum, line count,
    ''' discount SolH, tax MVAT and net SolNet. Nothing happens while dano is False, which Fill_Card
    ''' and the list handlers use to hold the work off while fields are loading.
    ''' </summary>
    Private Sub SumNumbers()

        On Error Resume Next
        If dano = False Then Exit Sub
        Dim Desc As Double
        Desc = 0
        ' dano goes False for the duration, because writing SolH and MVAT below fires
        ' SolH_TextChanged, which would otherwise call this method again.
        dano = False

        ' The display totals start from 0 and are summed row by row through Val, so empty rows add
        ' nothing.
        Total.Text = 0
        SumNum.Text = 0
        SolNet.Text = 0
        MVAT.Text = 0
        SumLines.Text = 0
        If DG1.RowCount > 0 Then
            For i As Integer = 0 To DG1.RowCount - 1
                ' Line tax, column 14. With Audit checked, tax is added on top of the total;
                ' otherwise it is taken out of a total that already includes it. Example: a total
                ' of 115 at 15% gives 17.25 when checked and 115 - 115 / 1.15 = 15 when unchecked.
                If Audit.Checked = True Then
                    DG1(14, i).Value = Math.Round(Val(DG1(13, i).Value) * Val(DG1(11, i).Value) / 100, Users_Digits)
                Else
                    DG1(14, i).Value = Math.Round(Val(DG1(13, i).Value) - (Val(DG1(13, i).Value) / (1 + (Val(DG1(11, i).Value) / 100))), Users_Digits)
                End If
                MVAT.Text = Val(MVAT.Text) + Val(DG1(14, i).Value)
                Total.Text = Val(Total.Text) + Val(DG1(13, i).Value)
                SumNum.Text = Val(SumNum.Text) + Val(DG1(8, i).Value())
                ' The order discount percent applies to each line total except rows whose column
                ' 19 is -1. Example: lines of 50 and 30 with a 10% discount give Desc 8.
                If Discount <> 0 And Val(DG1(19, i).Value) <> -1 Then Desc = Desc + Val(DG1(13, i).Value) * Discount / 100
                ' Only rows with a code count as lines.
                If DG1(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                ' Row headers are renumbered 1, 2 and so on, so deleted or inserted rows leave no
                ' gaps.
                DG1.Rows(i).HeaderCell.Value = (i + 1).ToString
            Next

            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            ' A discount percent overrides SolH; with Discount 0 the typed SolH stays.
            If Discount <> 0 Then SolH.Text = Math.Round(Desc, Users_Digits)
            '---------------------------------------- الضريبة -------------------------------
            If Users_ACC_T_Note6 = "" Then
                ' With no extra tax set up (Note6 empty) and Users_Check(5) on, tax is a flat
                ' Amount6 percent of the discounted total. Otherwise the summed line tax is scaled
                ' down by the discount. Example: line tax 15, Total 100 and SolH 10 give 15 × 90 /
                ' 100 = 13.5.
                If Users_Check(5) = True Then
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount6)) / 100, Users_Digits)
                Else
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                    End If
                End If
            Else
                ' With extra taxes set up, the flat rate comes from Amount1 instead; otherwise the
                ' line tax is scaled the same way.
                If Users_Check(26) = True Then
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount1)) / 100, Users_Digits)
                Else
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                    End If
                End If
                ' When Num1 is 0, up to three extra charges are added to MVAT. Each NumDoc value
                ' is a fixed amount, or a percentage of the discounted total when it contains "%".
                ' Example: "5%" on Total 100 less SolH 10 adds 4.5, and "2" adds 2.
                If Users_ACC_T_Num1 = 0 Then
                    Dim ResP1 As Double = 0     '-     ضريبة المبيعات
                    Dim ResP2 As Double = 0     '-     ضريبة الاستهلاكية
                    Dim ResP3 As Double = 0     '-     ضريبة أخرى
                    If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                        If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                            ResP1 = Val(Users_ACC_T_NumDoc2)
                        Else
                            ResP1 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100, Users_Digits)
                        End If
                    End If
                    If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                        If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                            ResP2 = Val(Users_ACC_T_NumDoc3)
                        Else
                            ResP2 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100, Users_Digits)
                        End If
                    End If
                    If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                        If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                            ResP3 = Val(Users_ACC_T_NumDoc4)
                        Else
                            ResP3 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100, Users_Digits)
                        End If
                    End If
                    MVAT.Text = Math.Round(Val(MVAT.Text) + ResP1 + ResP2 + ResP3, Users_Digits)
                Else
                    MVAT.Text = 0
                End If
            End If
            ' Num6 = 1 removes tax from the order altogether.
            If Users_ACC_T_Num6 = 1 Then MVAT.Text = 0
            '---------------------------------------------------------------------------------
            If Audit.Checked <> True Then
                ' Net without Audit: prices already include tax, so MVAT is not added. Example:
                ' Total 100, SolH 10, Payment -0.5 and SolOther 5 give 94.5.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                ' Net with Audit: tax is added on top. The same example with MVAT 13.5 gives 108.
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' Re-armed at the end, even after an error, so later edits recalculate again.
        dano = True

    End Sub

    ''' <summary>
    ''' Moves one row down in the same column; on the last row nothing changes.
    ''' </summary>
    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Moves one row up in the same column; on the first row nothing changes.
    ''' </summary>
    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Moves to the next visible column with a higher index, skipping hidden ones; if there is
    ''' none, the cell does not change.
    ''' </summary>
    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            While i < DG1.ColumnCount - 1
                i = i + 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Same as CmdLeft, but towards lower column indexes.
    ''' </summary>
    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            While i > 0
                i = i - 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Deletes the current line. A line of a saved order that has already been printed (P or PP)
    ''' needs the password dialog unless the user has Users_Check(20); the dialog's answer arrives
    ''' in PassGo. For a saved order, the removed line is logged in Stock_M with Del_UserName before
    ''' the row is removed and the totals are recomputed.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click

        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub

        If Users_Check(20) <> True And NumRec <> 0 And (DG1(5, DG1.CurrentRow.Index).Value = "P" Or DG1(5, DG1.CurrentRow.Index).Value = "PP") Then
            PassGo = False
            LPass_Users_F = "Check20"
            LPass = True
            FrmPassA.ShowDialog(Me)
        Else
            PassGo = True
        End If

        If PassGo = True Then
            If NumRec <> 0 Then
                ' The date and time are appended to Del_UserName itself, which is then stored as
                ' the Stock_M note.
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", NumRec & ", 0, '" & Replace(DG1(3, DG1.CurrentRow.Index).Value & "", "'", "''") & "', " & Val(DG1(8, DG1.CurrentRow.Index).Value) & ", " & Val(DG1(12, DG1.CurrentRow.Index).Value) & ", " & Val(DG1(13, DG1.CurrentRow.Index).Value) & ", '" & Replace(Del_UserName, "'", "''") & "'")
            End If
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            SumNumbers()
            DG1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Finds SFind in the displayed text of the visible cells. The search starts at the column
    ''' after the current cell and goes row by row to the end of the grid, with later rows starting
    ''' from column 0. It stops at the last row without wrapping, and F11 repeats it.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub

        Dim Key1 As New FrmKey
        Dim RowIndex, ColumnIndex, maxRow, maxColumn As Integer
        Key1.Text1.Text = SFind
        If Key1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = Key1.Text1.Text
            If SFind <> "" Then
                ColumnIndex = DG1.CurrentCell.ColumnIndex + 1
                RowIndex = DG1.CurrentRow.Index
                maxRow = DG1.RowCount - 1
                Do While RowIndex <= maxRow
                    maxColumn = DG1.ColumnCount - 1
                    Do While ColumnIndex <= maxColumn
                        If DG1.Columns(ColumnIndex).Visible = False Then GoTo peachEnd
                        ' InStr returns a 1-based position or 0, and storing it in the Boolean Ok
                        ' turns any position into True.
                        Ok = InStr(DG1.Rows(RowIndex).Cells(ColumnIndex).FormattedValue, SFind)
                        If Ok = True Then
                            DG1.Rows(RowIndex).Cells(ColumnIndex).Selected = True
                            DG1.Focus()
                            Exit Sub
                        End If
peachEnd:
                        ColumnIndex = ColumnIndex + 1
                    Loop
                    ColumnIndex = 0
                    Application.DoEvents()
                    RowIndex = RowIndex + 1
                Loop
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click

        On Error Resume Next
        ' Ascending sort puts rows with an empty column 3 together (.NET first, Mono last), so
        ' the loop below removes them wherever they are.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        ' The loop runs from the bottom up, so removing a row does not shift the rows not yet
        ' checked.
        For i As Integer = DG1.RowCount - 1 To 0 Step -1
            If DG1(3, i).Value = "" Or DG1(3, i).Value Is Nothing Then
                DG1.Rows.RemoveAt(i)
            End If
        Next
        ' Fifty blank rows are added back for typing.
        DG1.RowCount = DG1.RowCount + 50
        SumNumbers()
    End Sub

    '                             طباعة أمر البيع
    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next
        Dim prtPrice1 As New System.Drawing.Printing.PrintDocument()
        ' Received and change are zeroed, so the receipt printed from here shows 0 for both.
        tColor = 0
        tMensure = 0
        prtPrice1.PrinterSettings.PrinterName = Users_Text01
        AddHandler prtPrice1.PrintPage, AddressOf PrintPageHandler2
        prtPrice1.Print()
        RemoveHandler prtPrice1.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub

    '                       طباعة فاتورة المبيعات بإسم ألمنطقة في الطابعة غير المحاسبية 
    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        ' Prints the section and source tickets for the lines on the printer Users_Text02, then
        ' saves. The connection is opened here and the invoice number checked, so a taken number
        ' is replaced before the tickets show it. The ticket handlers mark each printed line P or
        ' PP in column 5, and S_Save(True, False) stores those marks (column 5 goes to Serial) and
        ' reloads the grid; when nothing was printed, only the connection is closed.
        On Error Resume Next
        Dim prtPrice2 As New System.Drawing.Printing.PrintDocument()

        'السيرفر
        '-------------------------------------------------
        Open_Net()

        '-------------------------------------------------
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()

        '----------------------------------------------------------------------------------------------------------
        '-------------------------------------------- السيرفر --------
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        '-----------------------------------------
        tColor = 0
        tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text02)
        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            prtPrice2.PrinterSettings.PrinterName = Users_Text02
            AddHandler prtPrice2.PrintPage, AddressOf PrintPageHandler3
            prtPrice2.Print()
            RemoveHandler prtPrice2.PrintPage, AddressOf PrintPageHandler3
        Next
        '---------
        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            prtPrice2.PrinterSettings.PrinterName = Users_Text02
            AddHandler prtPrice2.PrintPage, AddressOf PrintPageHandler4
            prtPrice2.Print()
            RemoveHandler prtPrice2.PrintPage, AddressOf PrintPageHandler4
        Next
        '-------------------------------------------------
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        '-------------------------------------------------
        BBarCode.Focus()
    End Sub

    '                             طباعة فاتورة المبيعات بإسم ألمنطقة في الطابعة المحاسبية
    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        ' Same as CmdPrint2_Click, but for the printer Users_Text03.
        On Error Resume Next
        Dim prtPrice3 As New System.Drawing.Printing.PrintDocument()

        'السيرفر
        '-------------------------------------------------
        Open_Net()
        '-------------------------------------------------
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()

        '----------------------------------------------------------------------------------------------------------
        '-------------------------------------------- السيرفر --------
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        '-----------------------------------------
        tColor = 0
        tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For i As Integer = 0 To Sections.Items.Count - 1
            Section = Sections.Items(i)
            prtPrice3.PrinterSettings.PrinterName = Users_Text03
            AddHandler prtPrice3.PrintPage, AddressOf PrintPageHandler3
            prtPrice3.Print()
            RemoveHandler prtPrice3.PrintPage, AddressOf PrintPageHandler3
        Next
        '---------
        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For i As Integer = 0 To Sources.Items.Count - 1
            Source = Sources.Items(i)
            prtPrice3.PrinterSettings.PrinterName = Users_Text03
            AddHandler prtPrice3.PrintPage, AddressOf PrintPageHandler4
            prtPrice3.Print()
            RemoveHandler prtPrice3.PrintPage, AddressOf PrintPageHandler4
        Next
        '-------------------------------------------------
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        '-------------------------------------------------
        BBarCode.Focus()
    End Sub

    '                       طباعة فاتورة المبيعات بالأسعار 
    Private Sub CmdPrint4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint4.Click
        ' Prints the PrintPageHandler5 list (code, quantity and name of each line) on
        ' Users_Text01, with received and change zeroed.
        On Error Resume Next
        Dim prtPrice4 As New System.Drawing.Printing.PrintDocument()
        tColor = 0
        tMensure = 0
        prtPrice4.PrinterSettings.PrinterName = Users_Text01
        AddHandler prtPrice4.PrintPage, AddressOf PrintPageHandler5
        prtPrice4.Print()
        RemoveHandler prtPrice4.PrintPage, AddressOf PrintPageHandler5
        BBarCode.Focus()
    End Sub

    '-----------------

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ' Cancels a saved order. After confirmation it prints a cancel slip per section on that
        ' section's ACC_Z printer, deletes the order's Stock_D, Stock_F and Stock_G rows, and
        ' starts a new order. A new, unsaved order (NumRec 0) has nothing to cancel.
        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            Dim prtPrice9 As New System.Drawing.Printing.PrintDocument()
            Fill_Sections_For_Table(Section, Sections, DG1)
            For i As Integer = 0 To Sections.Items.Count - 1
                Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items(i) & "", "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items(i)
                    prtPrice9.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    AddHandler prtPrice9.PrintPage, AddressOf PrintPageHandler6
                    prtPrice9.Print()
                    RemoveHandler prtPrice9.PrintPage, AddressOf PrintPageHandler6
                End If
                DS.Tables("ACC_Z").Clear()
            Next
            Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            ' New_Edit(18) and NumRec are reset before Fill_Card, so it starts an editable new
            ' order.
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Edits the note of the current line (column 15) in the FrmKey box, up to 50 characters.
    ''' </summary>
    Private Sub CmdAddNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        Dim Key1 As New FrmKey
        DG1.Focus()
        Key1.Text1.MaxLength = 50
        Key1.Text1.Text = DG1(15, DG1.CurrentRow.Index).Value
        If Key1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then DG1(15, DG1.CurrentRow.Index).Value = Key1.Text1.Text
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Picks a customer from FrmALA5. Results 1 (OK) and 6 (Yes) copy the code, discount, number
    ''' and name from the chosen row, and SumNumbers then applies the new discount.
    ''' </summary>
    Private Sub CmdCustomer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        Dim AddCustomer As New FrmALA5
        tCode = ""
        tName = ""
        i = AddCustomer.ShowDialog(Me)

        If i = 1 Or i = 6 Then
            CCode = AddCustomer.DG.Item(1, AddCustomer.DG.CurrentRow.Index).Value
            Discount = AddCustomer.DG.Item(9, AddCustomer.DG.CurrentRow.Index).Value
            NCustomer = AddCustomer.DG.Item(0, AddCustomer.DG.CurrentRow.Index).Value
            Customer.Text = AddCustomer.DG.Item(2, AddCustomer.DG.CurrentRow.Index).Value
        End If

        SumNumbers()

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Saves the order as a draft. With Users_Check(25) it opens the connection, makes sure the
    ''' invoice number is free, prints the section and source tickets, and then saves without
    ''' opening the connection again. Otherwise it saves with Net, so S_Save opens the connection
    ''' itself.
    ''' </summary>
    Private Sub CmdDraftSaves()
        On Error Resume Next
        tColor = 0
        tMensure = 0
        If Users_Check(25) = True Then
            Open_Net()
            ' An empty number counts as free and skips Is_Older.
            If Trim(NumInv.Text) = "" Then Ok = True : GoTo 100

            Is_Older()
100:

            If Not Ok Then
                Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If

            ' The tickets are printed before the save, so the P and PP marks they set are stored
            ' with the lines.
            Print_Sections()

            Send = False
            S_Save(True, False)
        Else
            Send = False
            S_Save(True, True)
        End If
    End Sub

    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub

    ''' <summary>
    ''' Posts the order as paid in cash: it fixes the business date, applies rounding, sets the cash
    ''' amounts and calls Save, and a successful save starts a new order. F10 also runs it.
    ''' </summary>
    Private Sub CmdCashs()
        ' With EmpChk(97), the order date is forced to the business day (the previous day before
        ' 06:00), and PayTime is read again for that date.
        If Users_EmpChk(97) = True Then
            Dim Yesterday As Date = Now.Date
            If Now.Hour <= 5 Then Yesterday = DateAdd("D", -1, Now.Date)


            If SDate.Value <> Yesterday Then SDate.Value = Yesterday : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        ' With Users_Check(23), the net is rounded to a multiple of Num7 and the difference is
        ' kept in Payment. Example: Num7 0.25 and a net of 10.37 give 10.37 / 0.25 = 41.48, which
        ' rounds to 41, so the net becomes 10.25 and Payment -0.12. Math.Round rounds halves to
        ' even, so 41.5 becomes 42.
        If Users_Check(23) = True Then

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - Val(SolNet.Text), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If

        ' The whole net is recorded as received in cash.
        SolD = SolNet.Text
        SolPay = SolNet.Text

        PCash = SolD
        PCredit = 0
        PDebit = 0

        PayE = "Cash"
        Send = True
        Save(True)

        ' Ok False means validation failed or the payment dialog returned the order to draft, and
        ' the order then stays on screen.
        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        CmdCashs()

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Posts the order as paid by card, with the same date and rounding steps as CmdCashs, then
    ''' sets SolD to 0 and SolPay to the whole net.
    ''' </summary>
    Private Sub CmdCredit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCredit.Click

        If Users_EmpChk(97) = True Then
            Dim Yesterday As Date = Now.Date
            If Now.Hour <= 5 Then Yesterday = DateAdd("D", -1, Now.Date)


            If SDate.Value <> Yesterday Then SDate.Value = Yesterday : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        If Users_Check(23) = True Then

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - Val(SolNet.Text), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If

        SolD = 0
        SolPay = SolNet.Text

        PCash = 0
        PCredit = SolPay
        PDebit = 0

        PayE = "Credit"
        Send = True
        Save(True)

        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Posts the order on account, with the same date and rounding steps as for cash. Save then
    ''' opens FrmSEA3, whose amounts decide the split, so the payment fields are not preset here.
    ''' </summary>
    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        If Users_EmpChk(97) = True Then
            Dim Yesterday As Date = Now.Date
            If Now.Hour <= 5 Then Yesterday = DateAdd("D", -1, Now.Date)


            If SDate.Value <> Yesterday Then SDate.Value = Yesterday : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        If Users_Check(23) = True Then

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - Val(SolNet.Text), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If

        PayE = "Debit"
        Send = True
        Save(True)

        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If

        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Puts a calculator result into the current cell. Only columns 8 and beyond take it, under the
    ''' same permission checks as pEditGrid, and the result goes through Text1 and PSetCellValue
    ''' like a typed value.
    ''' </summary>
    Private Sub CmdCalc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim Calc As New Calculator
        If Calc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If DG1.Rows.Count > 0 And DG1.CurrentCell.ColumnIndex >= 8 Then
                If ELVIZA22 = False Then
                    If (DG1.CurrentCell.ColumnIndex = 12 Or DG1.CurrentCell.ColumnIndex = 13) And Users_EmpChk(91) = False Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                End If
                Text1.Text = Calc.LBlDisplay.Text
                Text1.Visible = True
                ' PSetCellValue takes the Text1 branch because Text1 was just made visible.
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Starts a new order. When the payment buttons are enabled and Users_Check(0) is on, the user
    ''' is first asked whether to save.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True

        If CmdCash.Enabled = True And Users_Check(0) = True Then
            ' The style is 2 + 32 + 1 = 35, a Yes/No/Cancel box with a question icon. The answer
            ' is kept in T_NumRec: 2 (Cancel) aborts, 6 (Yes) saves, and 7 (No) goes on without
            ' saving.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question + MsgBoxStyle.OkCancel, STitle)

            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' A failed save sets Ok False, which keeps the current order on screen.
            If T_NumRec = 6 Then S_Save(False, True)
        End If

        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Short slip: number and payment label, customer, then change, received and total in three
    ''' boxes, followed by the salesman and a timestamp.
    ''' </summary>
    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim Fnt As New System.Drawing.Font("Tahoma", 8)
        Dim FntB As New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)

        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        sf.Alignment = StringAlignment.Far

        e.Graphics.DrawString("الرقم : " & PayTime.Text, Fnt, Brushes.Black, 30, 10, sf)
        ' Each payment label jumps to 100, so at most one is drawn; the labels are placed at
        ' different x positions.
        If PayE = "Cash" Then e.Graphics.DrawString("(نقداً)", Fnt, Brushes.Black, 220, 10, sf) : GoTo 100
        If PayE = "Credit" Then e.Graphics.DrawString("(بطاقة إئتمان)", Fnt, Brushes.Black, 180, 10, sf) : GoTo 100
        If PayE = "Debit" Then e.Graphics.DrawString("(على الحساب)", Fnt, Brushes.Black, 175, 10, sf) : GoTo 100
100:
        sf.Alignment = StringAlignment.Near

        e.Graphics.DrawString("الزبون : " & Customer.Text, FntB, Brushes.Black, New RectangleF(5, 30, 260, 20), sf)

        ' tMensure and tColor hold the change and received amounts that Save set after the payment
        ' dialog.
        gStr = "باقي : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 65, 20))
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(5, 50, 65, 20), sf)

        gStr = "مقبوض : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(70, 50, 100, 20))
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(70, 50, 100, 20), sf)

        gStr = "مجموع : " & SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(170, 50, 100, 20))
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(170, 50, 100, 20), sf)

        sf.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then e.Graphics.DrawString("المضيف : " & SalesMan.Text, FntB, Brushes.Black, New RectangleF(5, 70, 265, 30), sf)

        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FntB, Brushes.Black, New RectangleF(5, 90, 265, 30), sf)

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Full receipt: logo or header, delivery banner, number and payment label, customer and
    ''' address, line table, totals with discount and taxes, net, payment detail, copy count,
    ''' timestamp, invoice number, note and footer. For a saved order it also raises CPay and stores
    ''' it, so each printed copy is counted.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, _
    ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim D, K, M, Gdiscunt As Double
        Dim g As Integer = 0
        Dim InvFont As Font = New Font("Tahoma", 8)
        Dim InvBFont As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim InvBHFont As Font = New Font("Tahoma", 14, FontStyle.Bold)
        Dim InvMMFont As Font = New Font("Tahoma", 10, FontStyle.Bold)
        Dim MK, MK2 As Integer
        Dim DR As System.Drawing.StringFormat = New StringFormat
        DR.Alignment = StringAlignment.Center
        DR.LineAlignment = StringAlignment.Center
        DR.Trimming = StringTrimming.EllipsisCharacter
        DR.FormatFlags = StringFormatFlags.DirectionRightToLeft
        ' With a Logo.Png next to the program, the logo fills the top and printing starts at 110;
        ' without it, the first header line is drawn instead.
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\Logo.Png") = True Then
            e.Graphics.DrawImage(Image.FromFile(System.Windows.Forms.Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        DR.Alignment = StringAlignment.Center

        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), InvBHFont, Brushes.Black, New RectangleF(5, i, 265, 20), DR)
            i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
            i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
            i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
            i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
            i += 15
        End If
        ' CheckL16, set from Users_Check(16), adds the delivery banner.
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** توصيل ***", InvBHFont, Brushes.Black, New RectangleF(5, i, 265, 30), DR)
            i += 30
        End If
        DR.Alignment = StringAlignment.Far
        i += 10
        ' The number printed is PayTime, not NumB.
        e.Graphics.DrawString("رقم : " & PayTime.Text, InvBHFont, Brushes.Black, 40, i, DR)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", InvFont, Brushes.Black, 220, i, DR)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", InvFont, Brushes.Black, 180, i, DR)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", InvFont, Brushes.Black, 175, i, DR)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        DR.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer.Text, InvBFont, Brushes.Black, New RectangleF(5, i + 20, 260, 30), DR)

        i = i + 50
        gStr = Note.Text
        ' With an empty order note, the receipt shows an address instead: for an account (Debit)
        ' order from the ACC_A account, otherwise from the ACC_B customer when one is chosen.
        ' Non-empty parts are joined with " / ". Example: Addr3 "A", Addr4 "", Addr6 "C" and
        ' Phone3 "5" give "A / C / 5".
        If PayE = "Debit" And gStr = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr6").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr6").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                End If
            End If
            DS.Clear()
        ElseIf NCustomer <> 0 And gStr = "" Then
            ' The customer address also includes Addr5, which the account address leaves out.
            Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_B").Rows(0)("Addr3").ToString
                If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0)("Addr4").ToString
                ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString <> "" Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr4").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0)("Addr5").ToString
                ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString <> "" Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr5").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0)("Addr6").ToString
                ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString <> "" Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr6").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0)("Phone3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString <> "" Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Phone3").ToString
                End If
            End If
            DS.Clear()
        End If

        If gStr <> "" Then
            DR.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, InvFont, Brushes.Black, New RectangleF(5, i, 265, 40), DR)
            i += 40
        End If

        ' EmpChk(93) draws a full grid of boxes; without it, only horizontal rules separate the
        ' rows.
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        DR.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", InvBFont, Brushes.Black, New RectangleF(5, i, 50, 20), DR)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, 20))
        DR.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", InvBFont, Brushes.Black, New RectangleF(55, i, 45, 20), DR)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, 20))
        DR.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", InvBFont, Brushes.Black, New RectangleF(100, i, 30, 20), DR)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, 20))
        DR.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", InvBFont, Brushes.Black, New RectangleF(130, i, 140, 20), DR)
        i += 20

        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG1
            For MK = 0 To .RowCount - 1
                If .Item(2, MK).Value <> "" Then
                    ' With Users_Check(20), the unit price is shown after the line discount, while
                    ' the total column shows the stored total. Example: a price of 10 with 10% off
                    ' shows 9.
                    If Users_Check(20) = True Then 'Value Discunt
                        M = Math.Round(Val(.Item(12, MK).Value) - (Val(.Item(12, MK).Value) * Val(.Item(10, MK).Value) / 100), Users_Digits)
                    Else
                        M = Math.Round(Val(.Item(12, MK).Value), Users_Digits)
                    End If
                    K = Math.Round(Val(.Item(13, MK).Value), Users_Digits)
                    ' Free items (discount -1 and price 0) are not printed; the jump still draws
                    ' the row rule at COC1.
                    If Val(.Item(10, MK).Value) = -1 And Val(.Item(12, MK).Value) = 0 Then
                        GoTo COC1
                    End If
                    ' Users_Check(27) uses two lines per item, the second for the English name in
                    ' column 18; the extra 20 here plus the 20 below make 40 points per item.
                    If Users_Check(27) = True Then ' Two Line
                        g = 40
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(K, InvFont, Brushes.Black, New RectangleF(5, i, 50, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(M, InvFont, Brushes.Black, New RectangleF(55, i, 45, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, g))
                        DR.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, MK).Value, InvBFont, Brushes.Black, New RectangleF(100, i, 30, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, MK).Value, InvFont, Brushes.Black, New RectangleF(130, i, 140, 20), DR)

                        If .Item(18, MK).Value <> "" Then
                            DR.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, MK).Value, InvFont, Brushes.Black, New RectangleF(130, i + 20, 140, 20), DR)
                        End If
                        i = i + 20
                    Else
                        g = 20
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(K, InvFont, Brushes.Black, New RectangleF(5, i, 50, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(M, InvFont, Brushes.Black, New RectangleF(55, i, 45, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, g))
                        DR.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, MK).Value, InvBFont, Brushes.Black, New RectangleF(100, i, 30, g), DR)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, g))
                        DR.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, MK).Value, InvFont, Brushes.Black, New RectangleF(130, i, 140, 20), DR)
                    End If
                    i = i + 20
                End If
COC1:
                ' Without boxes, a rule is drawn under every row, printed or skipped.
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With

        ' D, K and M are reused for the three extra charges, computed as in SumNumbers, so MVAT
        ' can be shown split into its parts.
        D = 0 : K = 0 : M = 0
        If Users_ACC_T_Note6 <> "" Then
            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    D = Val(Users_ACC_T_NumDoc2)
                Else
                    D = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    K = Val(Users_ACC_T_NumDoc3)
                Else
                    K = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    M = Val(Users_ACC_T_NumDoc4)
                Else
                    M = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
                End If
            End If
        End If

        DR.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المجموع", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
        e.Graphics.DrawString(Total.Text, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)

        ' Discount and rounding print together as one amount. Example: SolH 5 and Payment -0.12
        ' print "4.88-".
        Gdiscunt = Math.Round(Val(SolH.Text) + Payment, Users_Digits)
        If Gdiscunt <> 0 And Users_Check(32) = True Then
            i = i + 20
            e.Graphics.DrawString("الحسم", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
            e.Graphics.DrawString(Gdiscunt & "-", InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
        End If

        If Users_ACC_T_Note6 = "" Then
            If Val(MVAT.Text) <> 0 Then
                i = i + 20
                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount6 & "%", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                e.Graphics.DrawString(MVAT.Text, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
        Else
            ' The main tax line is MVAT less the extra charges. Example: MVAT 20 with extras of 3
            ' and 2 prints 15.
            If Val(MVAT.Text) - (D + K + M) <> 0 Then
                i = i + 20
                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount1 & "%", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                gStr = Val(MVAT.Text) - (D + K + M)
                e.Graphics.DrawString(gStr, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
            If D <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note2, InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                e.Graphics.DrawString(D, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
            If K <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note3, InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                e.Graphics.DrawString(K, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
            If M <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note4, InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
                e.Graphics.DrawString(M, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
            End If
        End If

        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            e.Graphics.DrawString("أجور توصيل", InvFont, Brushes.Black, New RectangleF(65, i, 205, 20), DR)
            e.Graphics.DrawString(SolOther.Text, InvFont, Brushes.Black, New RectangleF(5, i, 60, 20), DR)
        End If
        e.Graphics.DrawString("المجموع النهائي", InvMMFont, Brushes.Black, New RectangleF(65, i + 20, 205, 20), DR)
        DR.Alignment = StringAlignment.Center
        e.Graphics.DrawString(SolNet.Text, InvMMFont, Brushes.Black, New RectangleF(5, i + 20, 100, 20), DR)
        DR.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 100, 20))

        ' Debit receipts list the cash, card and account parts and the change; the other modes
        ' show received (tColor) and change (tMensure).
        If PayE = "Debit" Then
            e.Graphics.DrawString("المقبوض (نقداً)", InvBFont, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DR)
            e.Graphics.DrawString(PCash, InvBFont, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DR)

            i += 20

            e.Graphics.DrawString("المقبوض (بطاقة إئتمان)", InvBFont, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DR)
            e.Graphics.DrawString(PCredit, InvBFont, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DR)
            e.Graphics.DrawString("على الحساب", InvBFont, Brushes.Black, New RectangleF(65, i + 60, 205, 20), DR)
            e.Graphics.DrawString(PDebit, InvBFont, Brushes.Black, New RectangleF(5, i + 60, 60, 20), DR)
            e.Graphics.DrawString("الباقي", InvBFont, Brushes.Black, New RectangleF(65, i + 80, 205, 20), DR)
            e.Graphics.DrawString(tMensure, InvBFont, Brushes.Black, New RectangleF(5, i + 80, 60, 20), DR)

            i += 20
        Else
            e.Graphics.DrawString("المقبوض", InvBFont, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DR)
            e.Graphics.DrawString(tColor, InvBFont, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DR)

            e.Graphics.DrawString("الباقي", InvBFont, Brushes.Black, New RectangleF(65, i + 60, 205, 20), DR)
            e.Graphics.DrawString(tMensure, InvBFont, Brushes.Black, New RectangleF(5, i + 60, 60, 20), DR)
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))

        ' Each printed page of a saved order raises CPay by one and writes it to Stock_F straight
        ' away.
        If NumRec <> 0 Then
            CPay += 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' Drafts print the count with a leading word, while posted orders print the count alone.
        If Send = False Then
            DR.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", InvBFont, Brushes.Black, New RectangleF(5, i + 80, 265, 20), DR)
        Else
            DR.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", InvBFont, Brushes.Black, New RectangleF(5, i + 80, 265, 20), DR)
        End If

        DR.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, InvBFont, Brushes.Black, New RectangleF(5, i + 100, 265, 20), DR)
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, InvBFont, Brushes.Black, New RectangleF(5, i + 120, 265, 20), DR)

        ' The note and footer start 160 points below the last total line, past the copy, timestamp
        ' and invoice lines.
        i = i + 160
        If Trim(Note.Text) <> "" Then
            DR.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, InvFont, Brushes.Black, New RectangleF(5, i, 265, 40), DR)
            i += 40
        End If
        DR.Alignment = StringAlignment.Center
        For MK2 = 0 To 4
            If Users_ACC_T_Users_Footer(MK2) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(MK2), InvFont, Brushes.Black, New RectangleF(5, i, 265, 15), DR)
                i += 15
            End If
        Next

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Ticket for one section (the Section field). It lists the unprinted lines whose column 6
    ''' equals it, grouped by column 7, and marks them P so they are not printed again. Gathered
    ''' items are first expanded into temporary rows for their components in this section. Those
    ''' rows, flagged by a Z string in column 0, are removed again after printing, and column 16
    ''' restores the original row order.
    ''' </summary>
    Private Sub PrintPageHandler3(ByVal sender As Object, _
            ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point

        On Error Resume Next
        '********تعريف الخطوط***************
        Dim printFont As Font
        Dim printFont1 As Font
        Dim printFont2 As Font
        Dim printFont3 As Font
        Dim Total As Double = 0.0
        Dim SizeRow As Integer = 0
        Dim i1 As Integer
        Dim Group As String = "First"
        printFont = New Font("Tahoma", 8)
        printFont1 = New Font("Tahoma", 8, FontStyle.Bold)
        printFont2 = New Font("Tahoma", 14, FontStyle.Bold)
        printFont3 = New Font("Tahoma", 10, FontStyle.Bold)

        Dim printFormat As New StringFormat() '' مخصص لرسم النصوص
        printFormat.Alignment = StringAlignment.Center  '' توسيط النص افقيا في المنطقة المخصصة
        printFormat.LineAlignment = StringAlignment.Center '' توسيط النص عموديا
        printFormat.Trimming = StringTrimming.EllipsisCharacter '' مخصص للاختزال مع ايقونة ثلاث نقاط
        printFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft ' تحديد الاتجاه من اليمين الى اليسار
        printFormat.Alignment = StringAlignment.Center  'المحاذاة

        e.Graphics.DrawString(CStr(Users_ACC_T_Users_Header(0)), printFont2, Brushes.Black, New RectangleF(5, 60, 265, 20), printFormat)
        e.Graphics.DrawString(CStr(Users_ACC_T_Users_Header(2)), printFont, Brushes.Black, New RectangleF(5, 80, 265, 15), printFormat)

        If CheckL16.Checked Then
            e.Graphics.DrawString("*** توصيل ***", printFont2, Brushes.Black, New RectangleF(5, 95, 265, 30), printFormat)
        End If

        ' gStr1 adds a continuation suffix when any line of this section has been printed before
        ' (P or PP), so the ticket reads as a follow-up to an earlier one.
        gStr1 = ""

        For i1 = 0 To DG1.RowCount - 1
            If DG1.Item(6, i1).Value = Section And (DG1.Item(5, i1).Value = "P" Or DG1.Item(5, i1).Value = "PP") Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next i1

        printFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طلب رقم : " & PayTime.Text & gStr1, printFont2, Brushes.Black, 265, 130, printFormat)

        printFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", printFont1, Brushes.Black, New RectangleF(5, 140, 260, 20), printFormat) ''Section 

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        printFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم الزبون : " & Customer.Text, printFont1, Brushes.Black, New RectangleF(5, 160, 260, 30), printFormat) ''Customer Name :Customer 

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20))
        printFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", printFont1, Brushes.Black, New RectangleF(5, 190, 50, 20), printFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20))
        printFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", printFont1, Brushes.Black, New RectangleF(55, 190, 215, 20), printFormat)

        '''ترقيم عناصر الليست
        i = 210
        ' Column 16 gets each row's index, so the last sort can put the rows back in their
        ' original order.
        With DG1
            For i1 = 0 To .RowCount - 1
                .Item(16, i1).Value = i1
            Next i1

            ' The loop bound is fixed when the For starts, so component rows appended inside the
            ' loop are not themselves expanded.
            For i1 = 0 To .RowCount - 1
                If .Item(2, i1).Value <> "" And CBool(.Item(17, i1).Value) And .Item(5, i1).Value <> "P" And .Item(5, i1).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i1).Value), "'", "''") & "'", "Stock_A", DS)

                    ' Stock_C holds the components of the item, keyed by its Stock_A Number; those
                    ' whose Mensure names this section become temporary rows.
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables!Stock_A.Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For i2 = 0 To DS.Tables!Stock_C.Rows.Count - 1
                        If DS.Tables!Stock_C.Rows(i2).Item("Mensure").ToString = Section Then

                            .RowCount = .RowCount + 1
                            ' Column 4 of the parent counts the components sent here, starting
                            ' from Val of its text. When the count equals the number of
                            ' components, the parent is marked P and column 4 is set back to the
                            ' item's Source.
                            .Item(4, i1).Value = Val(.Item(4, i1).Value) + 1
                            ' The Z string in column 0 marks the row as temporary, so the
                            ' descending sort below brings it to the top for removal.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"

                            .Item(2, .RowCount - 1).Value = DS.Tables!Stock_C.Rows(i2).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables!Stock_C.Rows(i2).Item("Name").ToString & " *"

                            .Item(6, .RowCount - 1).Value = DS.Tables!Stock_C.Rows(i2).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables!Stock_C.Rows(i2).Item("Color").ToString
                            ' A component's quantity is its Stock_C quantity times the parent's
                            ' quantity. Example: 2 per item for 3 items gives 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables!Stock_C.Rows(i2).Item("Qty").ToString) * Val(.Item(8, i1).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, i1).Value
                        End If
                    Next

                    If Val(.Item(4, i1).Value) = DS.Tables!Stock_C.Rows.Count Then
                        .Item(5, i1).Value = "P"
                        .Item(4, i1).Value = DS.Tables!Stock_A.Rows(0).Item("Source").ToString
                    End If

                    DS.Tables!Stock_C.Clear()
                    DS.Tables!Stock_A.Clear()
                End If
            Next i1

            ' Sorting by column 7 keeps lines with the same column 7 value together, and a
            ' 10-point gap separates each new value.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For i1 = 0 To .RowCount - 1
                If .Item(2, i1).Value <> "" And .Item(6, i1).Value = Section And .Item(5, i1).Value <> "P" And .Item(5, i1).Value <> "PP" Then

                    If .Item(7, i1).Value <> Group Then
                        If Group <> "First" Then i += 10

                        Group = .Item(7, i1).Value
                    End If

                    ' Printed lines are marked P. The mark is saved with the order's lines, and
                    ' pEditGrid then locks those lines.
                    .Item(5, i1).Value = "P"
                    ' The total at the bottom sums the quantities of the lines printed on this
                    ' ticket, component rows included.
                    Total = Total + Val(.Item(8, i1).Value)

                    ' Row height: 30 points per text line, with an extra line for the note and,
                    ' with Users_Check(27), another for the English name.
                    If Users_Check(27) Then
                        If .Item(15, i1).Value <> "" Then
                            SizeRow = 90
                        Else
                            SizeRow = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, SizeRow))
                        printFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, i1).Value, printFont3, Brushes.Black, New RectangleF(5, i, 50, SizeRow), printFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, SizeRow))
                        printFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i, 215, 30), printFormat)

                        If .Item(18, i1).Value <> "" Then
                            printFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i + 30, 215, 30), printFormat)
                        End If

                        i = i + 30

                        If .Item(15, i1).Value <> "" Then
                            printFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i + 30, 215, 30), printFormat)
                            i = i + 30
                        End If

                    Else
                        If .Item(15, i1).Value <> "" Then
                            SizeRow = 60
                        Else
                            SizeRow = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, SizeRow))
                        printFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, i1).Value, printFont3, Brushes.Black, New RectangleF(5, i, 50, SizeRow), printFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, SizeRow))
                        printFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i, 215, 30), printFormat)

                        If .Item(15, i1).Value <> "" Then
                            printFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i1).Value, printFont3, Brushes.Black, New RectangleF(55, i + 30, 215, 30), printFormat)
                            i = i + 30
                        End If
                    End If

                    i = i + 30
                End If
            Next i1

            ' The descending sort on column 0 brings all Z rows to the top, and each pass removes
            ' row 0 while it is still a Z row.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For i1 = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next i1

            ' Sorting by column 16 restores the order from before the sorts.
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        printFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        ' The sum of the printed quantities goes in the box at the bottom.
        e.Graphics.DrawString(Total, printFont1, Brushes.Black, New RectangleF(5, i, 50, 20), printFormat)

        If Not Send Then
            printFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", printFont1, Brushes.Black, New RectangleF(5, i, 265, 20), printFormat)
        Else
            printFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", printFont1, Brushes.Black, New RectangleF(5, i, 265, 20), printFormat)
        End If

        printFormat.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, printFont1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), printFormat)

        If Note.Text.Trim <> "" Then
            printFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, printFont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), printFormat)

            i = i + 40
        End If

        gStr = ""
        ' The footer lists the order's other sections.
        For i1 = 0 To Sections.Items.Count - 1
            If Sections.Items(i1) <> Section Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sections.Items(i1)
                Else
                    gStr = gStr & " - " & Sections.Items(i1)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"

            printFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, printFont1, Brushes.Black, New RectangleF(5, i + 40, 265, 20), printFormat)
        End If

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Ticket for one source (the Source field), built like PrintPageHandler3 but selecting lines
    ''' by column 4 and marking them PP. A component belongs here when its own Stock_A row has this
    ''' Source.
    ''' </summary>
    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim F, F1, F1A, F2 As Font
        Dim PC As String
        Dim Back As Integer
        Dim Sum As Double = 0
        Back = 0
        PC = "First"

        F = New Font("Tahoma", 8)
        F1 = New Font("Tahoma", 8, FontStyle.Bold)
        F1A = New Font("Tahoma", 14, FontStyle.Bold)
        F2 = New Font("Tahoma", 10, FontStyle.Bold)
        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        SF.Trimming = StringTrimming.EllipsisCharacter
        SF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), F1A, Brushes.Black, New RectangleF(5, 60, 265, 20), SF)

        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), F, Brushes.Black, New RectangleF(5, 80, 265, 15), SF)
        If CheckL16.Checked Then
            e.Graphics.DrawString("*** توصيل ***", F1A, Brushes.Black, New RectangleF(5, 95, 265, 30), SF)
        End If

        gStr1 = ""
        ' The continuation suffix here looks only at PP marks on lines of this source.
        For Row As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(4, Row).Value = Source And _
             DG1.Item(5, Row).Value = "PP" Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next

        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طلب رقم : " & PayTime.Text & gStr1, F1A, Brushes.Black, 265, 130, SF)
        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Source & "*", F1, Brushes.Black, New RectangleF(5, 140, 260, 20), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم الزبون : " & Customer.Text, F1, Brushes.Black, New RectangleF(5, 160, 260, 30), SF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", F1, Brushes.Black, New RectangleF(5, 190, 50, 20), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", F1, Brushes.Black, New RectangleF(55, 190, 215, 20), SF)

        i = 210
        With DG1

            For j As Integer = 0 To .RowCount - 1
                .Item(16, j).Value = j
            Next

            ' Lines already marked P are still expanded and printed here; only a PP mark excludes
            ' them.
            For Row As Integer = 0 To .RowCount - 1
                If .Item(2, Row).Value <> "" And CBool(.Item(17, Row).Value) And _
                    .Item(5, Row).Value <> "PP" Then

                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0)("Number").ToString, "Stock_C", DS)
                    For Z1 As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        DS.Tables("Stock_A").Clear()
                        ' Each component's own Stock_A row is read to find its Source, replacing
                        ' the Stock_A table each time.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(Z1)("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows(0)("Source").ToString = Source Then
                            .RowCount = .RowCount + 1
                            .Item(4, Row).Value = Val(.Item(4, Row).Value) + 1
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(Z1)("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(Z1)("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(Z1)("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(Z1)("Color").ToString
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(Z1)("Qty").ToString) * Val(.Item(8, Row).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, Row).Value
                        End If
                    Next
                    ' When all components were sent here, the parent is marked PP and its Source
                    ' is read back from Stock_A, because column 4 held the counter.
                    If Val(.Item(4, Row).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, Row).Value = "PP"
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' The same grouping by column 7 applies, with a 10-point gap for each new value.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For Row As Integer = 0 To .RowCount - 1
                If .Item(2, Row).Value <> "" And .Item(4, Row).Value = Source And _
                        .Item(5, Row).Value <> "PP" Then
                    If Not .Item(7, Row).Value = PC Then
                        If Not PC = "First" Then i += 10
                        PC = .Item(7, Row).Value
                    End If
                    .Item(5, Row).Value = "PP"

                    Sum = Sum + Val(.Item(8, Row).Value)
                    If Users_Check(27) Then
                        If Not .Item(15, Row).Value = "" Then
                            Back = 90
                        Else
                            Back = 60
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, Back))
                        SF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, Row).Value, F2, Brushes.Black, _
                                        New RectangleF(5, i, 50, Back), SF)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, Back))
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Row).Value, F2, Brushes.Black, _
                                    New RectangleF(55, i, 215, 30), SF)

                        If Not .Item(18, Row).Value = "" Then
                            SF.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, Row).Value, F2, Brushes.Black, _
                                            New RectangleF(55, i + 30, 215, 30), SF)
                        End If
                        i += 30

                        If Not .Item(15, Row).Value = "" Then
                            SF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Row).Value, F2, Brushes.Black, _
                                            New RectangleF(55, i + 30, 215, 30), SF)
                            i += 30
                        End If
                    Else
                        If Not .Item(15, Row).Value = "" Then
                            Back = 60
                        Else
                            Back = 30
                        End If

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, Back))
                        SF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, Row).Value, F2, Brushes.Black, _
                                        New RectangleF(5, i, 50, Back), SF)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, Back))
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Row).Value, F2, Brushes.Black, _
                                    New RectangleF(55, i, 215, 30), SF)

                        If Not .Item(15, Row).Value = "" Then
                            SF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Row).Value, F2, Brushes.Black, _
                                            New RectangleF(55, i + 30, 215, 30), SF)
                            i += 30
                        End If
                    End If

                    i += 30

                End If
            Next

            ' Temporary rows are removed and the original order restored, as in PrintPageHandler3.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)

            For Row As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next

            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)

        End With

        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))

        e.Graphics.DrawString(Sum, F1, Brushes.Black, _
                              New RectangleF(5, i, 50, 20), SF)

        If Not Send Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", F1, Brushes.Black, _
                            New RectangleF(5, i, 265, 20), SF)

        Else
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", F1, Brushes.Black, _
                            New RectangleF(5, i, 265, 20), SF)
        End If

        SF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & _
        Users_UserName
        e.Graphics.DrawString(gStr, F1, Brushes.Black, _
                            New RectangleF(5, i + 20, 265, 20), SF)

        If Not Note.Text.Trim = "" Then
            SF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, F, Brushes.Black, _
                                              New RectangleF(5, i + 40, 265, 40), SF)
            i += 40
        End If
        gStr = ""
        ' The footer lists the order's other sources.
        For Row As Integer = 0 To Sources.Items.Count - 1
            If Not Sources.Items(Row) = Source Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sources.Items(Row)
                Else
                    gStr = gStr & " - " & Sources.Items(Row)
                End If
            End If

        Next
        If Not gStr = "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, F1, Brushes.Black, _
                                  New RectangleF(5, i + 40, 265, 20), SF)
        End If


        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Item list with code, quantity and name per line and no prices, after the same header,
    ''' number, customer and address as PrintPageHandler2. Free items are left out, Users_Check(27)
    ''' adds the English name read from Stock_A, and for a saved order CPay goes up by one.
    ''' </summary>
    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim FAt As Integer = 0
        Dim Font08 As New Font("Tahoma", 8)
        Dim Font08B As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Font14B As New Font("Tahoma", 14, FontStyle.Bold)
        Dim Font10B As New Font("Tahoma", 10, FontStyle.Bold)
        '-----------------
        Dim objformat As New StringFormat
        objformat.Alignment = StringAlignment.Center
        objformat.LineAlignment = StringAlignment.Center
        objformat.Trimming = StringTrimming.EllipsisCharacter
        objformat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        '-----------------


        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Bitmap.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If

        objformat.Alignment = StringAlignment.Center

        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Font14B, Brushes.Black, New RectangleF(5, i, 265, 20), objformat)
            i += 20
        End If

        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
            i += 15
        End If

        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
            i += 15
        End If

        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
            i += 15
        End If

        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
            i += 15
        End If

        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** طلب توصيل ***", Font14B, Brushes.Black, New RectangleF(5, i, 265, 30), objformat)
            i += 30
        End If

        '-----------------
        objformat.Alignment = StringAlignment.Far


        i += 10
        e.Graphics.DrawString("رقم : " & PayTime.Text, Font14B, Brushes.Black, 40, i, objformat)

        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", Font08, Brushes.Black, 220, i, objformat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", Font08, Brushes.Black, 180, i, objformat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", Font08, Brushes.Black, 175, i, objformat)
        End If


        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))

        objformat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer.Text, Font08B, Brushes.Black, New RectangleF(5, i + 20, 260, 30), objformat)
        i += 50

        gStr = Note.Text

        If PayE = "Debit" And gStr = "" Then
            '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
            Select Case DatabaseType
                ' The NoName filter is written as the text 'False' for DatabaseType 0 and as the
                ' literal False for the other types.
                Case 0
                    Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [NoName] = 'False'", "ACC_A", DS)
                Case 1, 2
                    Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [NoName] = False", "ACC_A", DS)
            End Select
            '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^

            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                End If
                '--------------
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                End If
                '--------------
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                End If

            End If
            '^^^^^^^^^^^^^^^^^^^
            DS.Clear()
            '^^^^^^^^^^^^^^^^^^^
        Else
            If NCustomer <> 0 And gStr = "" Then
                '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
                Select Case DatabaseType
                    Case 0
                        Call Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [NoName] = 'False'", "ACC_B", DS)
                    Case 1, 2
                        Call Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [NoName] = False", "ACC_B", DS)
                End Select
                '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^

                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_B").Rows(0).Item("Addr3").ToString
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    End If
                    '--------
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    End If
                    '--------
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    End If
                    '--------
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    End If

                End If

                '^^^^^^^^^^^^^^^^^^^
                DS.Clear()
                '^^^^^^^^^^^^^^^^^^^
            End If


        End If


        If gStr <> "" Then
            objformat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, Font08, Brushes.Black, New RectangleF(5, i, 265, 40), objformat)
            i += 40
        End If


        ' Column boxes are 55 points wide for the code, 30 for the quantity and 180 for the name.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, 20))
        objformat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكود", Font08B, Brushes.Black, New RectangleF(5, i, 55, 20), objformat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, 20))
        objformat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", Font08B, Brushes.Black, New RectangleF(60, i, 30, 20), objformat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, 20))
        objformat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", Font08B, Brushes.Black, New RectangleF(90, i, 180, 20), objformat)
        i += 20

        Dim Y As Integer
        With DG1
            For Y = 0 To .RowCount - 1
                If .Item(2, Y).Value <> "" Then

                    ' ^^^^^^^^^^^^^^^ لا تطبع الصنف المجانى ^^^^^^^^^^^^^^^^
                    If Val(.Item(10, Y).Value) = -1 And Val(.Item(12, Y).Value) = 0 Then
                    Else
                        ' ^^^^^^^^^^^^^^^ لا تطبع الصنف المجانى ^^^^^^^^^^^^^^^^

                        If Users_Check(27) = True Then
                            If .Item(15, Y).Value <> "" Then
                                FAt = 60
                            Else
                                FAt = 40
                            End If

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, FAt))
                            objformat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, Y).Value, Font08, Brushes.Black, New RectangleF(5, i, 55, FAt), objformat)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, FAt))
                            objformat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, Y).Value, Font08B, Brushes.Black, New RectangleF(60, i, 30, FAt), objformat)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, FAt))
                            objformat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, Y).Value, Font08, Brushes.Black, New RectangleF(90, i, 180, 20), objformat)
                            '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
                            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Y).Value), "'", "''") & "'", "Stock_A", DS)
                            '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                ' The English name is read from Stock_A here, not from column 18
                                ' as in PrintPageHandler2.
                                objformat.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, Font08, Brushes.Black, New RectangleF(90, i + 20, 180, 20), objformat)
                            End If
                            '^^^^^^^^^^^^^^^^^^^
                            DS.Clear()
                            '^^^^^^^^^^^^^^^^^^^
                            i += 20
                            If .Item(15, Y).Value <> "" Then
                                objformat.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, Y).Value, Font08, Brushes.Black, New RectangleF(90, i + 20, 180, 20), objformat)
                                i += 20
                            End If
                        Else

                            If .Item(15, Y).Value <> "" Then
                                FAt = 40
                            Else
                                FAt = 20
                            End If

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, FAt))
                            objformat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, Y).Value, Font08, Brushes.Black, New RectangleF(5, i, 55, FAt), objformat)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, FAt))
                            objformat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, Y).Value, Font08B, Brushes.Black, New RectangleF(60, i, 30, FAt), objformat)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, FAt))
                            objformat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, Y).Value, Font08, Brushes.Black, New RectangleF(90, i, 180, 20), objformat)

                            If .Item(15, Y).Value <> "" Then
                                objformat.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, Y).Value, Font08, Brushes.Black, New RectangleF(90, i + 20, 180, 20), objformat)
                                i += 20
                            End If
                        End If
                        i += 20

                    End If



                End If

            Next
        End With
        '-----------------
        If NumRec <> 0 Then
            ' التحقق من عدد نسخ ////////////////////////////////////////////////
            CPay = CPay + 1
            Call Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If

        '-----------------
        objformat.Alignment = StringAlignment.Near
        ' This list prints the copy line with the draft wording, whether or not the order is
        ' posted.
        e.Graphics.DrawString("طلب " & CPay & " نسخة", Font08B, Brushes.Black, New RectangleF(5, i, 265, 20), objformat)
        objformat.Alignment = StringAlignment.Center
        gStr = Microsoft.VisualBasic.Now.ToShortDateString & " " & Microsoft.VisualBasic.Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, Font08B, Brushes.Black, New RectangleF(5, i + 20, 265, 20), objformat)
        i += 40
        '-----------------
        If Me.Note.Text.Trim <> "" Then
            objformat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Me.Note.Text, Font08, Brushes.Black, New RectangleF(5, i, 265, 40), objformat)
            i += 40
        End If

        objformat.Alignment = StringAlignment.Center
        For Y = 0 To 4
            If Users_ACC_T_Users_Footer(Y) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(Y), Font08, Brushes.Black, New RectangleF(5, i, 265, 15), objformat)
                i += 15
            End If
        Next


        e.HasMorePages = False

    End Sub


    ''' <summary>
    ''' Cancel slip for one section: header, invoice number (or PayTime when there is none),
    ''' customer, section name, cancel caption and timestamp.
    ''' </summary>
    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim Front As New Font("Tahoma", 8)
        Dim FrontTitleM As New Font("Tahoma", 8, FontStyle.Bold)
        Dim FrontTitleM1 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        SF.Trimming = StringTrimming.EllipsisCharacter
        SF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        SF.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FrontTitleM1, Brushes.Black, New RectangleF(5, 60, 265, 20), SF)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Front, Brushes.Black, New RectangleF(5, 80, 265, 15), SF)

        SF.Alignment = StringAlignment.Near
        If NumInv.Text = "" Then
            e.Graphics.DrawString("فاتورة رقم : " & PayTime.Text, FrontTitleM1, Brushes.Black, 265, 100, SF)
        Else
            e.Graphics.DrawString("فاتورة رقم : " & NumInv.Text, FrontTitleM1, Brushes.Black, 265, 100, SF)
        End If
        e.Graphics.DrawString("الزبون : " & Customer.Text, FrontTitleM1, Brushes.Black, 265, 130, SF)

        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))

        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", FrontTitleM, Brushes.Black, New RectangleF(5, 160, 260, 30), SF)
        SF.Alignment = StringAlignment.Near
        ' The cancel caption shares the section's box, aligned to the opposite side.
        e.Graphics.DrawString("إلغاء الطلب", FrontTitleM, Brushes.Black, New RectangleF(5, 160, 260, 30), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))

        SF.Alignment = StringAlignment.Center
        gStr = Now().ToShortDateString & " " & Now().ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FrontTitleM, Brushes.Black, New RectangleF(5, 190, 265, 20), SF)

        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Holds the current lines. Each coded DG1 row is copied to OldDG, DG1 is emptied and refilled
    ''' with 50 blank rows, and the button turns yellow to show that lines are held. SS_Save puts
    ''' the held lines back at the top of DG1 when the order is saved, and Fill_Card discards them.
    ''' </summary>
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next
        Dim i As Integer, M As Integer
        With OldDG
            For i = 0 To DG1.RowCount - 1
                ' Column 16 is not copied, as it only serves as a sort key for the print handlers.
                If DG1.Item(2, i).Value <> "" Then
                    .RowCount += 1
                    CmdAddOrder.BackColor = Color.Yellow
                    .Item(0, .RowCount - 1).Value = DG1.Item(0, i).Value
                    .Item(1, .RowCount - 1).Value = DG1.Item(1, i).Value
                    .Item(2, .RowCount - 1).Value = DG1.Item(2, i).Value
                    .Item(3, .RowCount - 1).Value = DG1.Item(3, i).Value
                    .Item(4, .RowCount - 1).Value = DG1.Item(4, i).Value
                    .Item(5, .RowCount - 1).Value = DG1.Item(5, i).Value
                    .Item(6, .RowCount - 1).Value = DG1.Item(6, i).Value
                    .Item(7, .RowCount - 1).Value = DG1.Item(7, i).Value
                    .Item(8, .RowCount - 1).Value = DG1.Item(8, i).Value
                    .Item(9, .RowCount - 1).Value = DG1.Item(9, i).Value
                    .Item(10, .RowCount - 1).Value = DG1.Item(10, i).Value
                    .Item(11, .RowCount - 1).Value = DG1.Item(11, i).Value
                    .Item(12, .RowCount - 1).Value = DG1.Item(12, i).Value
                    .Item(13, .RowCount - 1).Value = DG1.Item(13, i).Value
                    .Item(14, .RowCount - 1).Value = DG1.Item(14, i).Value
                    .Item(15, .RowCount - 1).Value = DG1.Item(15, i).Value
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, i).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, i).Value
                    .Item(19, .RowCount - 1).Value = DG1.Item(19, i).Value
                End If
            Next
            ' The count is taken once, so removing row 0 that many times empties the grid.
            For M = 0 To DG1.RowCount - 1
                DG1.Rows.RemoveAt(0)
            Next
            DG1.RowCount += 50
            SumNumbers()
        End With
    End Sub

    ''' <summary>
    ''' Opens the draft list (CodeInv 10). The chosen record number arrives in T_NumRec and is
    ''' loaded with editing allowed by CheckL(102).
    ''' </summary>
    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim x As New FrmSMA1
        x.CodeInv = 10 : x.tFoFo = 0
        If x.ShowDialog(Me) = DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            ' Fill_Card expects dano to be False while it loads the fields.
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub

    ''' <summary>
    ''' Opens the invoice list; posted orders opened from it are editable only with ELVIZA22.
    ''' </summary>
    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim x As New FrmSMA2
        x.CodeInv = 10
        If x.ShowDialog(Me) = DialogResult.OK Then
            New_Edit(18) = ELVIZA22
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub

    ''' <summary>
    ''' Rounds the net to a multiple of Num7 and keeps the difference in Payment, as CmdCashs does;
    ''' Alt+S does the same.
    ''' </summary>
    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If

        Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)

        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Opens the cash drawer, either through OpenCashdrawer when NumDoc1 is "Printer" or by writing
    ''' "o" to the serial port named in NumDoc1. Port errors are swallowed.
    ''' </summary>
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Dim SP As New SerialPort
                SP.PortName = Users_ACC_T_NumDoc1
                SP.Open()
                SP.Write("o")
                SP.Close()
                SP.Dispose()
            Catch ex As Exception
            End Try
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Closes the form, saving first depending on the settings. With Users_Check(12), a saved order
    ''' is saved without asking and a new one is closed directly. Otherwise Users_Check(3) asks
    ''' Yes/No/Cancel (style 35): 2 cancels and 6 saves. A failed save keeps the form open.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then
            Ok = True
            S_Save(False, True)
            If Ok = True Then Close()
        ElseIf Users_Check(12) And NumRec = 0 Then
            Close()
        ElseIf CmdCash.Enabled And Users_Check(3) Then
            Dim Ask As Integer = MsgBox(LMessage(17), 35, STitle)
            If Ask = 2 Then Exit Sub
            Ok = True : Cursor = Cursors.WaitCursor
            If Ask = 6 Then S_Save(False, True)
            Cursor = Cursors.Default
            If Ok = True Then Close()
        Else
            Close()
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    ' sender is an Object so AddressOf ButtonHandler fits EventHandler as it is; converting to a Button
    ' parameter needs a lambda, which VB refuses in the On Error Resume Next subs that add it.
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispatch by the Name set by the builders. A main group opens its subgroups, btn_Return
        ' goes back to the main groups, a subgroup lists its items, and an item is added to the
        ' order only when New_Edit(18) allows editing. sender is late-bound, so its Name, Text and
        ' TabIndex are read by member name.
        If sender.Name = "btn_Main_Group" Then
            ' Every panel button first gets its own colour back from Tag, then the clicked one is
            ' highlighted. The loop casts each control in the panel to Button.
            For Each Ctl As Button In Panel2.Controls
                Ctl.BackColor = Ctl.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then
            For Each Ctl As Button In Panel2.Controls
                Ctl.BackColor = Ctl.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Main_Groups()
            GroupBox4.Text = " الأصناف "
        ElseIf sender.Name = "btn_Group" Then
            For Each Ctl As Button In Panel2.Controls
                Ctl.BackColor = Ctl.Tag
            Next
            sender.BackColor = Color.Cyan
            Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) = True Then
            For Each Ctl As Button In Panel1.Controls
                Ctl.BackColor = Ctl.Tag
            Next
            sender.BackColor = Color.Yellow
            ' The item is fetched by the Stock_A Number stored in TabIndex, and Is_Scale False
            ' lets Add_To_DG1 merge it with an existing line of the same item.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            Is_Scale = False
            Add_To_DG1()
            DS.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Keyboard shortcuts: F10 cash, Alt+Z draft, F9 new, Alt+C receipt, Alt+S round, Alt+X drawer,
    ''' Alt+D exit, F11 find next and F12 exit. F9 and F12 press their button through focus and a
    ''' sent Enter, so they follow that button's own rules.
    ''' </summary>
    Private Sub FrmQUABELIX3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 And CmdCash.Enabled Then
            CmdCashs()
        ElseIf e.KeyCode = Keys.Z And e.Alt And CmdDraftSave.Enabled Then
            CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.C And e.Alt And CmdPrint1.Enabled Then
            Dim Print As New Printing.PrintDocument
            tColor = 0 : tMensure = 0
            Print.PrinterSettings.PrinterName = Users_Text01
            AddHandler Print.PrintPage, AddressOf PrintPageHandler2
            Print.Print() : RemoveHandler Print.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.S And e.Alt And CmdRound.Visible And CmdRound.Enabled Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If

            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.X And e.Alt Then
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim SP As New SerialPort
                    SP.PortName = Users_ACC_T_NumDoc1
                    SP.Open()
                    SP.Write("o")
                    SP.Close()
                    SP.Dispose()
                Catch ex As Exception
                End Try
            End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.D And e.Alt Then
            If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then
                Ok = True
                S_Save(False, True)
                If Ok = True Then Close()
            ElseIf Users_Check(12) And NumRec = 0 Then
                Close()
            ElseIf CmdCash.Enabled And Users_Check(3) Then
                Dim Ask As Integer = MsgBox(LMessage(17), 35, STitle)
                If Ask = 2 Then Return
                Ok = True : Cursor = Cursors.WaitCursor
                If Ask = 6 Then S_Save(False, True)
                Cursor = Cursors.Default
                If Ok = True Then Close()
            Else
                Close()
            End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' Find next: from the column after the current cell to the end of the row, then whole
            ' rows down to the end of the grid, skipping hidden columns. It stops at the first
            ' cell whose displayed text contains SFind.
            Dim iCol As Integer = DG1.CurrentCell.ColumnIndex + 1
            For Row As Integer = DG1.CurrentRow.Index To DG1.RowCount - 1
                For Col As Integer = iCol To DG1.ColumnCount - 1
                    If DG1.Columns(Col).Visible = False Then Continue For
                    ' Here Ok is True for any non-zero InStr position.
                    Ok = InStr(DG1.Rows(Row).Cells(Col).FormattedValue, SFind) <> 0
                    If Ok Then
                        DG1.Rows(Row).Cells(Col).Selected = True
                        DG1.Focus() : Exit Sub
                    End If
                Next : iCol = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' Loads the order named by T_NumRec, which is 0 for a new one, after filling the salesman list
    ''' from Stock_F and laying out the form. dano starts False, so nothing recalculates before
    ''' Fill_Card turns it back on.
    ''' </summary>
    Private Sub FrmQUABELIX3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        NumRec = T_NumRec
        Read_Text(SalesMan, "Stock_F", "SalesMan") : SFind = ""
        ' Auto_Size runs first, so the buttons built inside it use the final panel sizes.
        Auto_Size() : Fill_Card()
    End Sub

    Private Sub FrmQUABELIX3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The second screen goes back to size 0 only under the same conditions that showed it.
        Close_Pole() : If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Size(0)
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub
    ''' <summary>
    ''' Typing in discount, tax or other charges recalculates the totals, unless SumNumbers itself
    ''' is writing them (dano False).
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, MVAT.TextChanged, SolOther.TextChanged
        If dano Then SumNumbers()
    End Sub

    ''' <summary>
    ''' Adds the item in DS's Stock_A table to DG1. A non-scale item that matches an unprinted line
    ''' with the same code and no note adds one to that line, or takes one off in return mode.
    ''' Otherwise a new line is written after the last coded row with quantity 1 or -1. Scale
    ''' barcodes adjust the quantity or price from BarCode_Kg or BarCode_Price.
    ''' </summary>
    Private Sub Add_To_DG1()
        On Error Resume Next
        Dim mI As Integer
        With DG1
            ' An empty grid gets one row, so there is a current row to start from.
            If .RowCount = 0 Then .Rows.Insert(0)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                .Focus()
                i = .CurrentRow.Index
                Ok = False
                If Not Is_Scale Then
                    For mI = 0 To .RowCount - 1
                        ' i ends on the last row that has a code, unless a match stops the scan
                        ' first, and new lines go just below it. Example: codes in rows 0 and 1
                        ' with the cursor on row 5 give a new line at row 2.
                        If .Item(2, mI).Value <> "" Then i = mI
                        ' A line qualifies for merging only if it is not printed, has the same
                        ' code and carries no note.
                        If .Item(5, mI).Value <> "P" And .Item(5, mI).Value <> "PP" And .Item(2, mI).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And .Item(15, mI).Value = "" Then
                            j = mI : Ok = True : Exit For
                        End If
                    Next
                End If
                If Ok Then
                    If CheckBox1.Checked Then
                        .Item(8, j).Value = Val(.Item(8, j).Value) - 1
                    Else
                        .Item(8, j).Value = Val(.Item(8, j).Value) + 1
                    End If
                    .CurrentCell = .Rows(j).Cells(8)
                    Call Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                    ' The cursor returns to row i after the merged row is recalculated.
                    .CurrentCell = .Rows(i).Cells(8) : i = j
                Else
                    ' A coded row i means the new line is inserted below it; an empty row i is
                    ' used as it is.
                    If .Item(2, i).Value <> "" Then
                        i = i + 1 : .Rows.Insert(i)
                    End If
                    .CurrentCell = .Rows(i).Cells(8)
                    If .Item(0, i).Value = "" Then .Item(0, i).Value = Users_Stock
                    .Item(1, i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    .Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, _
                                                    SCode, .Item(9, i).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    If CheckBox1.Checked Then
                        .Item(8, i).Value = -1
                    Else
                        .Item(8, i).Value = 1
                    End If
                    If Is_Scale Then
                        ' A zero price part means a weight barcode, so the quantity becomes
                        ' BarCode_Kg. Otherwise the barcode carries a price: an unpriced item
                        ' takes it as price and total, and a priced one turns it into a quantity.
                        ' Example: a barcode price of 7.5 for a unit price of 10 gives 0.75.
                        If Val(BarCode_Price) = 0 Then
                            .Item(8, i).Value = Val(.Item(8, i).Value) * Val(BarCode_Kg)
                        Else
                            If Val(.Item(12, i).Value) = 0 Then
                                .Item(12, i).Value = Val(BarCode_Price)
                                .Item(13, i).Value = Val(BarCode_Price)
                            Else
                                .Item(8, i).Value = Val(.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), 3)
                            End If
                        End If
                    End If
                    Call Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            End If
            BBarCode.Focus()
        End With
    End Sub

    ''' <summary>
    ''' Enter in the barcode box looks the text up in Stock_A as an exact Serial1, Serial2, Code or
    ''' either name, and adds the first row found; no match plays Beep.Wav. The box is emptied
    ''' either way.
    ''' </summary>
    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            ' Check_Scale_BarCode's result replaces the box content before the lookup.
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            Dim sBarCode As String = Replace(BBarCode.Text, "'", "''")
            Read_To_DataSet("SELECT * FROM [Stock_A] Where " & _
                            "[Serial1] = '" & sBarCode & "'" & _
                            " Or [Serial2] = '" & sBarCode & "'" & _
                            " Or [Code] = '" & sBarCode & "'" & _
                            " Or [NameA] = '" & sBarCode & "'" & _
                            " Or [NameE] = '" & sBarCode & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else : My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            DS.Clear() : BBarCode.Text = "" : BBarCode.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter moves on to the next field in tab order.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown, SDate.KeyDown, _
    SName.KeyDown, Customer.KeyDown, SolH.KeyDown, SolOther.KeyDown, SalesMan.KeyDown, MVAT.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    ''' <summary>
    ''' Key handling for the Text1 overlay: Enter commits and moves to the next visible column,
    ''' Escape discards, and Up or Down commit and move the grid cursor.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : Exit Do
                        End If
                    Loop
                    ' Reaching the last column index, visible or not, sends the cursor to column 3
                    ' of the next row; that row takes this row's store (column 0) if its own is
                    ' empty.
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then _
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    ' On the last column the cursor moves to column 3 of the next row, unless this
                    ' is the last row.
                    If Not DG1.CurrentRow.Index + 1 = DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then _
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case Keys.Escape : bDoNotEdit = False : Text1.Visible = False : DG1.Focus()
            Case Keys.Up
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus() : SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus() : SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' Same handling for the ACombo1 overlay, without the Up and Down keys.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : Exit Do
                        End If
                    Loop
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then _
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If Not DG1.CurrentRow.Index + 1 = DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then _
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case Keys.Escape : bDoNotEdit = False : ACombo1.Visible = False : DG1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Grid keys: F2 edits in place, Insert adds an empty row below, and F4 opens the item picker
    ''' on the name column or the note list on the note column. Enter moves to the next visible
    ''' column or row, as in the overlays.
    ''' </summary>
    Private Sub DG1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        With DG1
            If .RowCount > 0 Then
                If e.KeyCode = Keys.F2 Then
                    Call pEditGrid(Chr(e.KeyCode), .CurrentCell.ColumnIndex, .CurrentCell.RowIndex)
                ElseIf e.KeyCode = Keys.Insert Then
                    ' The new row goes below the current one and becomes current; SumNumbers then
                    ' renumbers the row headers.
                    .Rows.Insert(.CurrentRow.Index + 1)
                    .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(.CurrentCell.ColumnIndex)
                    Call SumNumbers()
                ElseIf e.KeyCode = Keys.F4 And .CurrentCell.ColumnIndex = 3 Then
                    ' F4 on the name passes the typed name and group to the picker, where the Row
                    ' argument 0 is replaced by the current row.
                    Call Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
                ElseIf e.KeyCode = Keys.F4 And .CurrentCell.ColumnIndex = 15 Then
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1) : ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
                ElseIf e.KeyCode = Keys.Enter Then
                    ' The key is suppressed so the grid's own Enter move does not also happen.
                    e.SuppressKeyPress = True
                    If .CurrentCell.ColumnIndex < .ColumnCount - 1 Then
                        i = .CurrentCell.ColumnIndex
                        Do While i < .ColumnCount - 1
                            i = i + 1
                            If .Columns(i).Visible Then
                                .CurrentCell = .Rows(.CurrentRow.Index).Cells(i) : Exit Do
                            End If
                        Loop
                        If i = .ColumnCount - 1 Then
                            gStr = .Item(0, .CurrentRow.Index).Value
                            .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(3)
                            If .Item(0, .CurrentRow.Index).Value = "" Then _
                            .Item(0, .CurrentRow.Index).Value = gStr
                        End If
                    Else
                        If Not .CurrentRow.Index + 1 = .RowCount Then
                            gStr = .Item(0, .CurrentRow.Index).Value
                            .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(3)
                            If .Item(0, .CurrentRow.Index).Value = "" Then _
                            .Item(0, .CurrentRow.Index).Value = gStr
                        End If
                    End If
                    Application.DoEvents()
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' A double-click does the same as F4 on the name and note columns.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        With DG1
            If .CurrentCell.ColumnIndex = 3 Then
                Call Activation_FrmBL1("", .Item(3, .CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf .CurrentCell.ColumnIndex = 15 Then
                If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                Activation_Item(1) : ACombo1.Text = .Item(15, .CurrentRow.Index).Value
            End If
        End With
    End Sub

    ''' <summary>
    ''' A click while an overlay is open commits it to the cell it was opened over.
    ''' </summary>
    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit Then Call PSetCellValue(LastCol, LastRow)
    End Sub

    ''' <summary>
    ''' Typed characters reach pEditGrid, which may open an overlay and replay the character into
    ''' it.
    ''' </summary>
    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        With DG1 : Call pEditGrid(e.KeyChar, .CurrentCell.ColumnIndex, .CurrentCell.RowIndex) : End With
    End Sub

    ''' <summary>
    ''' Sets the row colours on every formatting event: cyan for normal rows and white for
    ''' alternating ones.
    ''' </summary>
    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        With DG1
            .DefaultCellStyle.BackColor = Color.Cyan
            .AlternatingRowsDefaultCellStyle.BackColor = Color.White
        End With
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SName.KeyPress,
    Customer.KeyPress, Text1.KeyPress, Note.KeyPress, NumInv.KeyPress, SalesMan.KeyPress
        ' Apostrophes are refused in these boxes, which keeps them out of the text placed into the
        ' SQL strings.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress,
    SolOther.KeyPress, MVAT.KeyPress
        ' Only backspace (8), minus (45), point (46) and the digits 48 to 57 get through.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else : e.Handled = True
        End If
    End Sub

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim Key As New FrmKey
        Key.Text1.MaxLength = 50 : Key.Text1.Text = SalesMan.Text
        If Key.ShowDialog(Me) = DialogResult.OK Then SalesMan.Text = Key.Text1.Text
        BBarCode.Focus()
    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim Key As New FrmKey
        Key.Text1.MaxLength = 255 : Key.Text1.Text = Note.Text
        If Key.ShowDialog(Me) = DialogResult.OK Then Note.Text = Key.Text1.Text
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Sets the discount through FrmCalc, allowed only with EmpChk(90). An empty Label1 means an
    ''' amount, otherwise a percent, and Label2 "-" makes the value negative. Payment is reset
    ''' because the net changes.
    ''' </summary>
    Private Sub Label20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim C As New FrmCalc
        If Val(SolH.Text) < 0 Then C.Label2.Text = "-" Else C.Label2.Text = ""
        C.Label1.Text = "" : C.Text1.Text = SolH.Text
        If C.ShowDialog(Me) = DialogResult.OK Then
            Discount = 0 : Payment = 0
            ' An amount replaces SolH and zeroes Discount, so SumNumbers keeps it as typed.
            If C.Label1.Text = "" Then
                If C.Label2.Text = "" Then
                    SolH.Text = Val(C.Text1.Text)
                Else : SolH.Text = -Val(C.Text1.Text)
                End If
            Else
                If C.Label2.Text = "" Then
                    Discount = Val(C.Text1.Text)
                Else : Discount = -Val(C.Text1.Text)
                End If
                ' A percent is kept in Discount and converted now. Example: 10% of Total 200 sets
                ' SolH to 20, and SumNumbers recomputes it from the lines after later changes.
                If Not Discount = 0 Then
                    SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Sets the tax MVAT through FrmCalc with the same amount or percent and sign rules, a percent
    ''' being taken of Total. Setting the text fires the shared TextChanged handler, which reruns
    ''' SumNumbers when dano is True.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim C As New FrmCalc
        If Val(MVAT.Text) < 0 Then C.Label2.Text = "-" Else C.Label2.Text = ""
        C.Label1.Text = "" : C.Text1.Text = MVAT.Text
        If C.ShowDialog(Me) = DialogResult.OK Then
            Payment = 0
            If C.Label1.Text = "" Then
                If C.Label2.Text = "" Then
                    MVAT.Text = Val(C.Text1.Text)
                Else : MVAT.Text = -Val(C.Text1.Text)
                End If
            Else
                If C.Label2.Text = "" Then
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(C.Text1.Text) / 100, Users_Digits)
                Else : MVAT.Text = -Math.Round(Val(Total.Text) * Val(C.Text1.Text) / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Sets the other charges (SolOther) as an amount with a sign; the percent mode is not used
    ''' here.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim C As New FrmCalc
        If Val(SolOther.Text) < 0 Then C.Label2.Text = "-" Else C.Label2.Text = ""
        C.Label1.Text = "" : C.Text1.Text = SolOther.Text
        If C.ShowDialog(Me) = DialogResult.OK Then
            If C.Label2.Text = "" Then
                SolOther.Text = Val(C.Text1.Text)
            Else : SolOther.Text = -Val(C.Text1.Text)
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Lets the customer name be typed freely. NCustomer and CCode are cleared, so receipts do not
    ''' look up a customer address.
    ''' </summary>
    Private Sub Label8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim Key As New FrmKey
        Key.Text1.MaxLength = 255 : Key.Text1.Text = Customer.Text
        If Key.ShowDialog(Me) = DialogResult.OK Then
            NCustomer = 0 : CCode = "" : Customer.Text = Key.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Looks up a VIP customer in ACC_B by the Code or Identity typed in FrmKey, up to 25
    ''' characters. A match sets Pay, the discount from KindR and the name; no match clears them and
    ''' the discount amount. An empty entry changes nothing.
    ''' </summary>
    Private Sub GroupBox3_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim Ks As New FrmKey
        Ks.Text1.MaxLength = 25
        If Ks.ShowDialog(Me) = DialogResult.OK Then
            If Ks.Text1.Text = "" Then Exit Sub
            Dim sKey As String = Replace(Ks.Text1.Text, "'", "''")
            Read_To_DataSet("SELECT * FROM [ACC_B] Where " & _
                        "[Code] = '" & sKey & "'" & _
                        " Or [Identity] = '" & sKey & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                Pay = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                Discount = Val(DS.Tables("ACC_B").Rows(0).Item("KindR").ToString)
                GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
                Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Else
                Pay = 0 : Discount = 0 : SolH.Text = 0 : GroupBox3.Text = " VIP " : Customer.Text = ""
            End If
            ' SumNumbers applies the new discount.
            DS.Tables("ACC_B").Clear() : SumNumbers()
        End If
    End Sub

    ''' <summary>
    ''' After FrmZNA1 closes, the top-level group buttons are rebuilt from Stock_W.
    ''' </summary>
    Private Sub GroupBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim F As New FrmZNA1
        F.ShowDialog(Me)
        For k As Integer = 0 To GroupList.Count - 1
            GroupList(k).Dispose()
        Next
        GroupList.Clear() : Call Read_Main_Groups()
    End Sub

End Class
