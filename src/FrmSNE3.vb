' Runs a touch point-of-sale screen for delivery orders. Group and item buttons built from Stock_W
' and Stock_A add order lines to the grid DG1, and SumNumbers turns those lines into totals,
' discounts, VAT and a net amount. The save path writes the order to Stock_F, Stock_G and Stock_D,
' then runs a payment dialog and prints receipts or kitchen tickets. The grid, button and print
' code read the database into one shared DataSet, DS, and clear it once the rows are used; NumRec
' ties the screen to one Stock_F record, and 0 means a new order. Load must size the form before
' Fill_Card loads the record, and Fill_Card must set dano before calling Ref and SumNumbers,
' because SumNumbers returns at once while dano is False. A serial pole display and an optional
' second screen show the welcome text, each added price and the running net.
Imports System.IO.Ports
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports System.Data.SQLite

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' MyBase.Dispose sits in Finally, so the form's own resources are released even when
            ' disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Varibales"
    ''' <summary>
    ''' DS is shared by the whole form: a method reads a table into it by name, uses the rows, then
    ''' clears DS or that table, so rows must be used before calling anything that clears DS again.
    ''' Pay holds the ACC_B Number of the VIP customer found through GroupBox3, with 0 for none.
    ''' CPay counts printed copies and is stored in Stock_F. SFind keeps the last search text so F11
    ''' can repeat the search.
    ''' </summary>
    Dim DS As New DataSet, Pay As Integer = 0, CPay As Integer = 0, SFind As String = ""
    ''' <summary>
    ''' SCode is the ACC_A account code the sale is booked to, and CCode is the ACC_B code of a
    ''' picked customer. Section and Source hold the value being printed; they are set just before
    ''' each print job so that PrintPageHandler3, 4 and 6 can filter the grid by it.
    ''' </summary>
    Dim SCode, CCode, Section, Source As String
    ''' <summary>
    ''' These list boxes are not added to the form here; they serve as lists that Fill_Sections and
    ''' Fill_Sources fill from the grid and that the print loops walk by index.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' PayE picks the payment dialog in Save and the payment label printed on receipts: Cash,
    ''' Credit or Debit. SolM is the currency rate passed to pricing and booking. Discount is a
    ''' percentage that SumNumbers applies to the lines. Payment is the rounding adjustment that the
    ''' round commands compute and SumNumbers adds into the net.
    ''' </summary>
    Dim PayE As String = "Cash", SolM, Discount, Payment As Double
    ''' <summary>
    ''' Ok carries success between methods: Is_Older, S_Save and the payment dialogs set it, and
    ''' callers test it afterwards. Send is True for a posted order and False for a draft. dano
    ''' gates SumNumbers, which returns at once while it is False.
    ''' </summary>
    Dim Ok, Send, dano As Boolean
    ''' <summary>
    ''' True while Text1 or ACombo1 floats over a cell for editing; DG1_CellClick tests it to commit
    ''' the pending edit before a click moves the selection.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Taken from the user's defaults when the form is created. Fill_Card resets both values and
    ''' then overwrites them from a saved record, so these initial values matter only before the
    ''' first Fill_Card.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    Dim RMoney As String = Users_RmzMoney1
    ''' <summary>
    ''' Number of the Stock_F record on screen. 0 means an unsaved order, and SS_Save replaces it
    ''' with the number that Add_Rec_Empty returns on the first save.
    ''' </summary>
    Dim NumRec As Integer
    ''' <summary>
    ''' ACC_A Number that matches SCode; S_Save refreshes it before each save, and it is 0 when the
    ''' code is not found.
    ''' </summary>
    Dim NumCode As Integer
    ''' <summary>
    ''' ACC_B Number of a customer picked in FrmALE5. Receipts look up that customer's address only
    ''' while it is nonzero, and Label8 resets it to 0.
    ''' </summary>
    Dim NCustomer As Integer
    ''' <summary>
    ''' Cell being edited, recorded by Activation_Item when the overlay opens. The key and click
    ''' handlers commit to this cell because DG1.CurrentCell can move before the commit happens.
    ''' </summary>
    Dim LastCol As Integer
    Dim LastRow As Integer
    ''' <summary>
    ''' Shared counter with several uses: dialog results, column scans, the row index in Add_To_DG1
    ''' and the vertical print position in the receipt handlers. A method that calls another can
    ''' find i changed on return.
    ''' </summary>
    Dim i As Integer
    Dim j As Integer
    ''' <summary>
    ''' Sequence number of the order. It is read from Stock_F or from Read_NumB_Stock_F or
    ''' Read_Send_NumB_Stock_F, and it is shown in the title.
    ''' </summary>
    Dim NumB As Integer
    ''' <summary>
    ''' Payment split. SolD is the cash kept after change and SolPay the amount paid now. PCash,
    ''' PCredit and PDebit are the cash, card and on-account parts printed on Debit receipts.
    ''' Fill_Card rebuilds the three parts from SolD, SolPay and the net.
    ''' </summary>
    Dim SolD, SolPay, PCash, PCredit, PDebit As Double
    Private GroupList As New List(Of Button)
    Private ItemsList As New List(Of Button)
    ''' <summary>
    ''' Serial port for the customer pole display. Open_Pole configures and opens it, Sum_Qty writes
    ''' prices to it, and Close_Pole releases it around payment dialogs and when the form closes.
    ''' </summary>
    Dim Pole As New System.IO.Ports.SerialPort
#End Region

#Region "Second Screen"
    ''' <summary>
    ''' Sends the welcome text to the pole display when Users_ACC_T_Pole is 1 and a port name is
    ''' set, and shows it on the second screen when more than one monitor is present. On Error
    ''' Resume Next means a port that fails to open doesn't stop the sale screen.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next

        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim StrDis As String = ""

            Pole.PortName = Users_ACC_T_ComPort
            ' Val reads the leading number of the configured text, so "9600" gives 9600.
            Pole.BaudRate = Val(Users_ACC_T_BaudRate)
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One

            ' Opening only when the port is closed lets Open_Pole run again after a payment dialog
            ' without reopening a port that is already open.
            If Pole.IsOpen = False Then Pole.Open()

            If Users_ACC_T_ScreenType = 0 Then
                ' Centres the text on a line of Users_ACC_T_MaxChar characters. With MaxChar 20
                ' and a 5-character text, Int((20 - 5) / 2) is 7, PadLeft(20 - 7) gives 8 spaces
                ' plus the text (13 characters), and the loop below pads to 20. A text longer than
                ' MaxChar gives a width below its length, so PadLeft leaves it unchanged.
                StrDis = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")

                ' Pads on the right with spaces to exactly MaxChar. The loop bound uses
                ' Len(StrDis) as it was when the loop started, so the count is fixed before the
                ' padding begins.
                For I As Integer = 1 To Users_ACC_T_MaxChar - Len(StrDis)
                    StrDis = StrDis + " "
                Next I
                Pole.Write(StrDis)
                ' Follows the welcome line with MaxChar spaces, which blank the next MaxChar
                ' positions of the display.
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' For the other screen type, the welcome setting is read as a number and sent as
                ' the single character with that code.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If

        ' The second screen is used when pole output is on and more than one screen exists;
        ' Set_Size(1) here and Set_Size(0) in FormClosing bracket its use.
        If Users_ACC_T_Pole = 1 And System.Windows.Forms.Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub
    ''' <summary>
    ''' Closes and disposes the pole port. Save calls it before a payment dialog and Open_Pole after
    ''' it, and FormClosing calls it last. Errors from a port that was never opened are ignored.
    ''' </summary>
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
#End Region

#Region "Routing"
    ''' <summary>
    ''' Rebuilds Panel2 with one button per distinct Stock_W UserName, the top-level groups.
    ''' GroupBox1 is sized to the number of button rows, and GroupBox4 and Panel1 give or take the
    ''' height difference. Max(Note) picks one Note per group to act as its picture file or colour.
    ''' Item buttons are disposed as well, because no group is selected any more.
    ''' </summary>
    Private Sub Read_Main_Groups()
        On Error Resume Next
        ' Rows with an empty UserName are left out, and ordering by name fixes the button order.
        Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)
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

        ' Users_ACC_T_NumDoc17 acts as the target button width. With Panel2 827 wide and NumDoc17
        ' 100, (827 - 27) \ 100 gives 8 columns, and 800 / 8 gives buttons 100 wide. A width of
        ' 850 gives 823 \ 100 = 8 columns of 823 / 8 = 102.875, which the Integer stores as 103.
        Cot = (Panel2.Width - ((27))) \ Users_ACC_T_NumDoc17
        SizeWidth = (Panel2.Width - ((27))) / Cot

        Dim NumRows As Integer = 0
        ' Ceiling division: 17 groups in 8 columns give 17 \ 8 + 1 = 3 rows, and 16 groups give
        ' exactly 2.
        If DS.Tables("Stock_W").Rows.Count Mod Cot = 0 Then
            NumRows = DS.Tables("Stock_W").Rows.Count \ Cot
        Else
            NumRows = DS.Tables("Stock_W").Rows.Count \ Cot + 1
        End If

        Dim StrHeig As Integer
        Dim BtnHeig As Integer

        ' When the groups need more than one row, GroupBox1 grows to NumRows button heights.
        ' GroupBox4 and Panel1 shrink by the new height minus the old height kept in BtnHeig, so
        ' the form's total height stays the same. Example: Note17 60 and 3 rows make GroupBox1 60
        ' x 3 + 25 = 205 high; if it was 140, GroupBox4 loses 65.
        If DS.Tables("Stock_W").Rows.Count > Cot Then
            BtnHeig = GroupBox1.Height

            SizeHeig = Users_ACC_T_Note17
            Panel2.Height = Users_ACC_T_Note17 * NumRows + 6 + 2
            GroupBox1.Height = Users_ACC_T_Note17 * NumRows + ((6 + 19))
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + BtnHeig
            Panel1.Height = Panel1.Height - GroupBox1.Height + BtnHeig
        Else
            ' A single row uses fixed sizes: 115-pixel buttons in a 123-high panel and a 140-high
            ' GroupBox1. GroupBox4 and Panel1 take back the height GroupBox1 gave up. Refresh
            ' repaints the form so the resize shows before the buttons are added.
            StrHeig = GroupBox1.Height

            SizeHeig = 97 + 10 + 8
            Panel2.Height = 111 + 12
            GroupBox1.Height = 128 + 12
            GroupBox4.Height = GroupBox4.Height + StrHeig - 128 - 12
            Panel1.Height = Panel1.Height + StrHeig - 128 - 12
            GroupBox4.Top = GroupBox1.Height + 6
            Me.Refresh()

        End If

        ' With the heights set above, this test holds in both branches, because Note17 x NumRows +
        ' 2 is below Note17 x NumRows + 8, and 115 + 2 is below 123. The final layout therefore
        ' uses the narrower 14-pixel margin.
        If (SizeHeig * NumRows + PosY < Panel2.Height) Then
            Cot = (Panel2.Width - (14)) \ Users_ACC_T_NumDoc17
            SizeWidth = (Panel2.Width - (14)) / Cot
        End If

        Dim Btn1 As Button

        ' One button per group row, placed left to right. NumX is the column and PosY the top of
        ' the current row; both advance at the end of the loop body.
        For I As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1
            Btn1 = New Button
            Btn1.Width = SizeWidth
            Btn1.Height = SizeHeig
            ' ButtonHandler reads this Name to decide what a click does.
            Btn1.Name = "btn_Main_Group"
            Btn1.Location = New Point(7 + NumX * SizeWidth, PosY)
            Btn1.Text = DS.Tables("Stock_W").Rows(I)("UserName").ToString
            Panel2.Controls.Add(Btn1)
            GroupList.Add(Btn1)
            ' GroupList(I) is the button just added, because the list was cleared and one button
            ' is appended per pass.
            AddHandler GroupList(I).Click, AddressOf ButtonHandler
            GroupList(I).ForeColor = Color.Black
            ' FNote is treated as a file name under Users_Text04. When that file exists, the
            ' button shows it as a zoomed background with the caption at the bottom.
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(I)("FNote").ToString) = True And DS.Tables("Stock_W").Rows(I)("FNote").ToString <> "" Then
                GroupList(I).BackColor = Color.White
                GroupList(I).TextAlign = ContentAlignment.BottomCenter
                GroupList(I).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(I).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(I)("FNote").ToString)
            Else
                ' Otherwise a 13-character FNote with ';' at positions 3 and 8 is read as a colour
                ' from characters 0-2, 5-7 and 10-12, so "255; 128; 000" gives red 255, green 128
                ' and blue 0. A 13-character text without that pattern keeps the default button
                ' colour; other lengths get white.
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
            ' After Cot buttons the next one starts a new row. With Cot 8, button index 7 ends the
            ' first row because (7 + 1) Mod 8 = 0.
            If (I + 1) Mod Cot = 0 Then
                NumX = 0
                PosY = PosY + SizeHeig
            Else
                NumX += 1
            End If

            GroupList(I).Cursor = Cursors.Hand
            ' The Tag keeps the button's own colour so ButtonHandler can undo the cyan highlight
            ' of the previously clicked button.
            GroupList(I).Tag = GroupList(I).BackColor

            ToolTip1.SetToolTip(GroupList(I), Btn1.Text)
        Next I
        ' Empties the DataSet so the next Read_To_DataSet call starts with no leftover Stock_W
        ' rows.
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Shows the Stock_W groups of one main group, with a Return button first that leads back to
    ''' Read_Main_Groups. A main group that holds a single group skips this screen and goes straight
    ''' to that group's items.
    ''' </summary>
    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        ' Quotes in the group name are doubled so the name can sit inside the SQL string literal.
        Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
        ' The early exit comes before the old buttons are disposed, so the main-group buttons stay
        ' on screen while Read_Items fills Panel1.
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

        ' The Return button counts as one more button, so 7 groups with Cot 8 fill exactly one
        ' row: (7 + 1) Mod 8 = 0 and NumRows is 1.
        If (DS.Tables("Stock_W").Rows.Count + 1) Mod Cot = 0 Then
            NumRows = (DS.Tables("Stock_W").Rows.Count + 1) \ Cot
        Else
            NumRows = (DS.Tables("Stock_W").Rows.Count + 1) \ Cot + 1
        End If

        Dim StrHeig As Integer
        Dim BtnHeig As Integer
        ' Same height redistribution as Read_Main_Groups, with the Return button included in the
        ' count.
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
                AddHandler GroupList(I).Click, AddressOf ButtonHandler
                GroupList(I).ForeColor = Color.Black
                GroupList(I).BackColor = Color.White
                GroupList(I).TextAlign = ContentAlignment.BottomCenter
                GroupList(I).BackgroundImageLayout = ImageLayout.Zoom
                ' The Return button takes its picture from the CmdReturn control, not from a file.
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
                AddHandler GroupList(I).Click, AddressOf ButtonHandler
                GroupList(I).ForeColor = Color.Black
                ' Group buttons use the Note column the way main groups use FNote: an existing
                ' file under Users_Text04 becomes the picture, and otherwise a 13-character colour
                ' text sets the background colour.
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
    ''' Fills Panel1 with one button per Stock_A item of the given group whose Style is empty,
    ''' ordered by Maker and then Code. Only the item buttons are replaced, so the group buttons
    ''' stay. Each button keeps the item's Stock_A Number in TabIndex, and ButtonHandler uses it to
    ''' reload the item when the button is clicked.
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

        ' Style = '' keeps only items with an empty Style; items with a Style are not offered as
        ' buttons.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)

        ' Item layout uses the Note18, NumDoc18 and Num18 settings instead of the group ones.
        ' Panel1's height is not changed here, so unlike the group screens the margin test below
        ' can go either way.
        Cot = (Panel1.Width - ((27))) \ Users_ACC_T_NumDoc18
        SizeWidth = (Panel1.Width - ((27))) / Cot

        Dim NumRows As Integer = 0

        If DS.Tables("Stock_A").Rows.Count Mod Cot = 0 Then
            NumRows = DS.Tables("Stock_A").Rows.Count \ Cot
        Else
            NumRows = DS.Tables("Stock_A").Rows.Count \ Cot + 1
        End If

        ' If all rows fit in Panel1's current height, the buttons get the extra 13 pixels. With
        ' Panel1 627 wide and NumDoc18 100, 6 columns of 100 become (627 - 14) \ 100 = 6 columns
        ' of 613 / 6, stored as 102.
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
            ' TabIndex is used to store the Stock_A Number; the string is converted to Integer on
            ' assignment.
            Btn1.TabIndex = DS.Tables("Stock_A").Rows(I)("Number").ToString
            Panel1.Controls.Add(Btn1)
            ItemsList.Add(Btn1)
            AddHandler ItemsList(I).Click, AddressOf ButtonHandler
            ItemsList(I).ForeColor = Color.Black
            ItemsList(I).BackColor = Color.White
            ItemsList(I).Cursor = Cursors.Hand
            ' An item's picture is the file named in FileName under Users_Text04. Items without
            ' one show their name centred in bold.
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(I)("FileName").ToString) = True And DS.Tables("Stock_A").Rows(I)("FileName").ToString <> "" Then
                ItemsList(I).TextAlign = ContentAlignment.BottomCenter
                ItemsList(I).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(I).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(I)("FileName").ToString)
            Else
                ItemsList(I).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(I).Font = New Font("Tahoma", Users_ACC_T_Num18, FontStyle.Bold)
            End If

            ' The Origin colour is applied after the picture test, so an item with a picture can
            ' still get a coloured background.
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

            ' Saved after the Origin colour, so ButtonHandler restores the item's own colour
            ' rather than plain white.
            ItemsList(I).Tag = ItemsList(I).BackColor

            ' The tooltip shows both names on two lines, NameA and then NameE.
            ToolTip1.SetToolTip(ItemsList(I), DS.Tables("Stock_A").Rows(I)("NameA").ToString & vbCr & DS.Tables("Stock_A").Rows(I)("NameE").ToString)
        Next I
        DS.Clear()
    End Sub
#End Region

    ''' <summary>
    ''' Stretches the form to the primary monitor, moves or grows the controls by the size gained,
    ''' and then builds the main-group buttons. The button layout reads Panel2's width, so
    ''' Read_Main_Groups must run after the panels are widened here. Example: a 1024x768 design on a
    ''' 1366x768 monitor without EmpChk(96) ends at 1366x728, so right-hand controls move 342 to the
    ''' right and bottom controls move 40 up.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 0
        Me.Left = 0
        Dim WidthMain As Integer = Me.Width
        Dim HeightMain As Integer = Me.Height

        ' TopMost follows EmpChk(96). When the form is not top-most, 40 pixels of screen height
        ' are left free at the bottom.
        TopMost = Users_EmpChk(96)

        Me.Size = SystemInformation.PrimaryMonitorSize

        If Users_EmpChk(96) = False Then Me.Height = Me.Height - 40

        ' Differences between the new size and the designer size. They are negative on a smaller
        ' monitor, which shrinks and moves the controls the other way.
        Dim Height As Integer = Me.Height - HeightMain
        Dim Width As Integer = Me.Width - WidthMain


        ' Controls on the right edge move by the width difference, while GroupBox1, 4, 5 and 8,
        ' the panels and Note widen by it instead.
        SP.Left += Width
        SolNet.Left += Width
        Label14.Left += Width

        GroupBox1.Width += Width

        GroupBox2.Left += Width
        GroupBox3.Left += Width
        GroupBox4.Width += Width
        GroupBox4.Height += Height
        GroupBox5.Width += Width
        ' GroupBox5 and GroupBox8 sit at the bottom, so they move down by the height difference
        ' while GroupBox4, Panel1 and the grid grow taller.
        GroupBox5.Top += Height
        GroupBox7.Left += Width
        GroupBox8.Width += Width
        GroupBox8.Top += Height

        Panel1.Width += Width
        Panel2.Width += Width
        Panel1.Height += Height
        DG1.Left += Width
        DG1.Height += Height

        ' The grid's navigation buttons and total fields follow the form's bottom-right corner.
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

        ' Built last, once Panel2 has its final width.
        Read_Main_Groups()

    End Sub
    ''' <summary>
    ''' Fixes the widths of columns 5, 8, 12, 13 and 15, and lets the name column 3 take the
    ''' remaining width.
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
    ''' Reloads the lines of order NumRec from Stock_G into DG1 and adds 50 empty rows for new
    ''' entries. Rows saved with TypeE 'X' are left out. SS_Save writes those extra rows for
    ''' gathered items, so leaving them out keeps one grid row per sold line.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim index As Integer = -1

        With DG1
            ' RemoveAt(0), repeated RowCount times, empties the grid. The loop bound is read once,
            ' before the rows start disappearing.
            For I As Integer = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next I
            DG_Size()
            ' Rows come back in the Num order SS_Save gave them, so the grid shows the lines in
            ' their saved order.
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            ' The loop counter runs from 1 to Count while index tracks the zero-based row; the
            ' grid grows by one row per record.
            For I As Integer = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                index += 1
                ' Row headers show line numbers starting at 1. SumNumbers renumbers them after
                ' later inserts and deletes.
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
                ' Gather is stored as text and converted with CBool, so column 17 holds a Boolean
                ' that marks an item made of components.
                .Item(17, index).Value = CBool(DS.Tables("Stock_G").Rows(index)("Gather").ToString)
                ' Columns 18 and 19 are passed to Read_NameE together with the item code from
                ' column 2, not read from Stock_G.
                Call Read_NameE(.Item(2, index).Value, .Item(18, index).Value, .Item(19, index).Value)
                ' A saved line with a negative quantity turns CheckBox1 on, so items added
                ' afterwards also get negative quantities (see Add_To_DG1).
                If Val(.Item(8, index).Value) < 0 Then CheckBox1.Checked = True
            Next I

            ' Fifty blank rows give room to type new lines; CmdRef and CmdAddOrder add the same
            ' margin.
            .RowCount += 50
            ' Only the Stock_G table is cleared here; other tables in DS keep their rows.
            DS.Tables("Stock_G").Clear()
        End With
    End Sub


    ''' <summary>
    ''' Stores the text typed in an overlay editor into its cell. A name typed into column 3 of a
    ''' row with no item code is treated as a search. One match in Stock_A fills the whole row,
    ''' while no match or several matches open the FrmBLE1 picker with the text as the name filter.
    ''' </summary>
    Private Sub Check_Evdario(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Matches part of either name or the exact code, limited to items with an empty
                ' Style. Typing "cola" finds "Cola Zero" and "Diet Cola"; that is two rows, so the
                ' picker opens.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlText(TextValue) & "%' Or [NameE] like '%" & SqlText(TextValue) & "%' Or [Code] = '" & SqlText(TextValue) & "') And Style = ''", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' An empty stock column takes the user's default stock, Users_Stock; a stock
                    ' chosen earlier is kept.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    ' DefType is stored as text and used as a Boolean to choose between Type1 and
                    ' Type2 as the line's unit type.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    ' A line with no quantity gets 1; a quantity already typed is kept.
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    ' NH goes to column 10, which Sum_Qty uses as the line discount percentage.
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    ' The unit price comes from Get_UPrice, given the code, the account, the unit
                    ' type, the price-list text in TSale, the currency rate and the currency.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                    ' Recomputes the line and order totals. Col is 3 here, so Sum_Qty takes its
                    ' quantity-times-price branch.
                    Sum_Qty(Col, Row)
                Else
                    ' DS is cleared before the picker opens because Activation_FrmBL1 reads its
                    ' own Stock_A rows into the same DataSet.
                    DS.Clear()
                    Activation_FrmBL1("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            Else
                ' Any other column, or a name typed on a row that already has a code, is stored as
                ' typed.
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub

    ''' <summary>
    ''' Prepares text for a single-quoted SQL literal by doubling quotes; for DatabaseType 2 it
    ''' first doubles backslashes as well. Example on type 2: O'Neil\A becomes O''Neil\\A. Nothing
    ''' returns an empty string.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        If DatabaseType = 2 Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Commits whichever overlay editor is visible into the cell at Col, Row, then hides it. The
    ''' quantity, price and total columns are stored as numbers and recomputed through Sum_Qty.
    ''' Other columns go through Check_Evdario, which can turn a typed name into a full line.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            If Text1.Visible = True Then
                If Col = 8 Or Col = 12 Or Col = 13 Then
                    ' Val keeps the leading number, so "12abc" stores 12 and text with no number
                    ' stores 0.
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    Check_Evdario(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            Else
                If ACombo1.Visible = True Then
                    Check_Evdario(ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If
            End If
            ' Cleared even when no editor was visible, so a later cell click doesn't commit a
            ' second time.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' Opens an overlay editor over the current cell: A = 1 shows the combo ACombo1, used for the
    ''' note column, and A = 2 shows the text box Text1. bDoNotEdit and the recorded LastRow and
    ''' LastCol tell the other handlers which cell the editor belongs to.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex

        If A = 1 Then           'ACombo1 Visible
            With DG1.CurrentCell
                ' The cell rectangle is relative to DG1, so the grid's Left and Top are added to
                ' place the editor in the coordinates of the grid's container.
                Dim Rec As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 15 Then ACombo1.MaxLength = 50
                ACombo1.Size = DG1.CurrentCell.Size
                ACombo1.Left = Rec.Left + DG1.Left
                ACombo1.Top = Rec.Top + DG1.Top
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then        'Text1 Visible
            With DG1.CurrentCell
                Dim Rec As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' The length limit follows the column: 20 for the code, 50 for the name and the
                ' note, 30 for column 4, and 12 for everything else.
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
                Text1.Left = Rec.Left + DG1.Left
                Text1.Top = Rec.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Opens the FrmBLE1 item picker and copies the chosen items into the grid. It starts at the
    ''' current row and inserts one new row below it for each further item. The Row argument is
    ''' replaced by the current row before filling. tCode, tName and tGroup receive the arguments
    ''' before the dialog is shown.
    ''' </summary>
    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Unless ELVIZA22 is set, lines whose column 5 is P or PP are never replaced. The check
        ' uses the current row, not the Row argument.
        If ELVIZA22 = False Then
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Then Return
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" Then Return
        End If

        ' The picker opens only for users with Users_CheckL(11).
        If Users_CheckL(11) Then
            Dim FrmBLE1 As New FrmBLE1

            tCode = ttCode
            tName = ttName
            tGroup = ttGroup

            ' The result is compared as a number: 6 is DialogResult.Yes and 1 is DialogResult.OK,
            ' and each takes its items from a different source.
            i = FrmBLE1.ShowDialog(Me)
            If i = 6 Then
                Row = DG1.CurrentRow.Index

                ' On Yes, the items are the Stock_A rows whose SSelect is 'X', taken in code
                ' order.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)
                For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    If DG1.Item(0, Row).Value = "" Then
                        DG1.Item(0, Row).Value = Users_Stock
                    End If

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
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                    DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    DG1.Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(n - 1).Item("Gather").ToString)
                    DG1.Item(18, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString
                    DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("GNum").ToString
                    ' Sum_Qty receives the current column index, not a fixed column. When that
                    ' index is 13, Sum_Qty divides the existing total by the quantity instead of
                    ' recomputing the total.
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)

                    ' A new row is inserted only when another item follows. Three picked items
                    ' fill the current row and insert 2 rows below it, and the current cell moves
                    ' down to the newest one.
                    If n < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG1.Rows.Insert(Row)
                        DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    End If

                    ' DoEvents lets the grid repaint between items.
                    Application.DoEvents()
                Next
                DS.Clear()
            ElseIf i = 1 Then
                i = 0
                Row = DG1.CurrentRow.Index

                ' i counts the selected rows handled so far and decides whether another row must
                ' be inserted. A Number not found in Stock_A is still counted but fills nothing.
                For Each R As DataGridViewRow In FrmBLE1.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmBLE1.DG(0, R.Index).Value, "Stock_A", DS)
                    i = i + 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG1.Item(0, Row).Value = "" Then
                            DG1.Item(0, Row).Value = Users_Stock
                        End If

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

                        If i < FrmBLE1.DG.SelectedRows.Count Then
                            Row = Row + 1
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
    ''' Opens an editor for a key pressed on a grid cell. Unless ELVIZA22 is set, P and PP lines
    ''' lock the name (3) and column 5, and their quantity (8) needs Users_Check(17). Prices (12,
    ''' 13) need Users_EmpChk(91).
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If ELVIZA22 = False Then
            If Col = 3 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If (Col = 12 Or Col = 13) And Users_EmpChk(91) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "P" And Users_Check(17) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "PP" And Users_Check(17) = False Then Exit Sub
        End If

        ' Enter (13) and Escape (27) open no editor; DG1_KeyDown handles Enter itself.
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' F2 reaches here from DG1_KeyDown as Chr(Keys.F2), whose code is 113, and edits the
            ' current value instead of replacing it.
            If Asc(KeyCode) = 113 Then                       'Code F2
                If Col = 15 Then
                    ' For the note column, Users_Check(36) loads the saved notes from ACC_T
                    ' (Number 0, NumK 10) into the combo list; SS_Save adds new notes to that
                    ' list.
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1)
                    ACombo1.Text = DG1.Item(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG1.Item(Col, Row).Value
                End If
            Else                                            'NOT KeyCode F2
                If Col = 15 Then
                    If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                    Activation_Item(1)
                    ACombo1.Text = ""
                    ' Any other key starts a fresh value. The editor is emptied and focused, then
                    ' SendKeys replays the key into it so the first typed character is not lost.
                    SendKeys.Send(KeyCode)
                Else
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(KeyCode)
                    ' {End} moves the caret past the replayed character.
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the order screen, then loads the Stock_F header of NumRec, or prepares numbering for
    ''' a new order when no such row exists. dano stays False while the fields are set, so their
    ''' TextChanged events don't recalculate anything. It becomes True just before Ref reloads the
    ''' lines and SumNumbers recalculates. The pole display is reopened at the end.
    ''' </summary>
    Private Sub Fill_Card()
        On Error Resume Next
        CheckL16.Checked = Users_Check(16)
        ' False keeps SumNumbers idle while the text boxes below are set.
        dano = False
        SDate.Value = Now.Date
        ' Audit checked means VAT is added on top of line totals, so EmpChk(95) makes
        ' VAT-inclusive prices the default.
        Audit.Checked = Not Users_EmpChk(95)
        TSale.Text = "Delivery Price"
        Payment = 0
        Send = False
        NumB = 0
        NumInv.Text = ""
        Note.Text = ""
        Discount = 0
        SolH.Text = 0
        SalesMan.Text = Users_UserName
        CheckBox1.Checked = False
        SolOther.Text = Val(Users_ACC_T_NumDoc6)
        MVAT.Text = 0
        CPay = 0
        ' Before 6 a.m. a new order is dated the previous day: at 02:30 SDate moves one day back,
        ' and at 06:00 it stays on today.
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

        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        ' An existing record overrides the defaults field by field; its string columns are
        ' converted by assignment to the numeric and Boolean fields.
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
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            ' tTPay and tNoInv take the stored English payment and invoice-kind texts; TPay shows
            ' TPayE as well.
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            ' The title shows the user who last saved the record, its NumB, the last update and
            ' the NumOrder time text.
            Me.Text = "Point of Sale (Delivery) / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & " - Last Update : " & Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPayE").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
        Else
            GroupBox3.Text = " VIP "
            TPay.Text = tTPay
            SP.Checked = False
            ' A new order gets its next NumB and PayTime from Read_NumB_Stock_F and
            ' Read_PayTime_Stock_F, called with the same fixed NoInv text that SS_Save writes.
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "Point of Sale (Delivery) / " & Users_UserName & " - New - " & NumB
        End If
        ' An order that is not posted is made editable through New_Edit(18). A posted one keeps
        ' the value set by whoever opened it; the list forms set it from Users_CheckL(102) or
        ' ELVIZA22.
        If New_Edit(18) = False Then
            If Send = False Then
                New_Edit(18) = True
            End If
        End If
        DS.Clear()

        ' Garsarex runs once Send is known, so the payment buttons match the loaded order.
        Garsarex()
        dano = True
        Ref()
        SumNumbers()
        Read_Customer_VIP()
        ' Rebuilds the payment split from the saved figures. With a net of 100, SolPay 70 and SolD
        ' 50, PCash is 50, PCredit 20 and PDebit 30.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)

        Dim i As Integer
        ' Lines held by CmdAddOrder belonged to the previous order and are dropped.
        For i = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next
        CmdAddOrder.BackColor = Color.White
        BBarCode.Focus()
        Open_Pole()
    End Sub

    ''' <summary>
    ''' Sets Ok to True when NumInv is unused or already belongs to NumRec, and to False when
    ''' another Stock_F row with the same fixed NoInv text uses it. Only the first matching row is
    ''' read. It works on the open command objects of DatabaseType 0, 1 or 2; for any other type Ok
    ''' keeps its previous value.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & NumInv.Text.Replace("'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & NumInv.Text.Replace("'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            ' The MySQL path passes NumInv as a parameter and clears the parameters afterwards, so
            ' the shared command starts clean for its next use.
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'نقاط البيع' And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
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


    ''' <summary>
    ''' Overload for grid cell values, which arrive as Object. Nothing or DBNull becomes an empty
    ''' string, and quotes are doubled. Unlike the String overload, it does not double backslashes
    ''' on DatabaseType 2.
    ''' </summary>
    Private Function SqlText(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return CStr(Value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Writes the whole order. It first removes what an earlier save booked for NumRec, or creates
    ''' a new Stock_F row. It then merges held lines back into DG1 and inserts one Stock_G row per
    ''' grid line, two for gathered items. Stock is booked through Add_Items_Balance, nonzero prices
    ''' go to Stock_D, and the Stock_F header is updated last. NumOrder is stored as hour:minute
    ''' without padding, so 9:05 is saved as 9:5.
    ''' </summary>
    Private Sub SS_Save()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Dim NameA, LDate, EDate, APrint As String
        Dim Accrual, STax As Double
        APrint = "" : NameA = ""
        LDate = "" : EDate = ""
        If Send = False Then
            ' A draft records no payment, so the payment figures are zeroed before saving.
            SolD = 0 : SolPay = 0 : PCash = 0 : PCredit = 0 : PDebit = 0
        End If
        If NumRec > 0 Then
            ' The lines saved before are taken back from the stock balances first, so that saving an
            ' order again books it once.
            Remove_Invoice_Items(NumRec)
            ' The old lines are deleted so the grid can be inserted again from scratch. This
            ' order's Stock_D price rows are deleted too, limited to rows with a code and a
            ' nonzero NumInv.
            Call Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            Call Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        If NumRec = 0 Then
            ' A draft gets an ordinary NumB, while a posted order gets its number and NumInv from
            ' Read_Send_NumB_Stock_F. Both paths take a new PayTime for the order date.
            If Send = False Then
                Call Read_NumB_Stock_F("نقاط البيع", NumB, "") 'Get Num Invoice If Receive
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            ElseIf Send = True Then
                Call Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            ' Add_Rec_Empty creates the Stock_F row first, so the line inserts below can refer to
            ' its Number; the header columns are filled at the end.
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        Dim SolRet As Double = 0
        'Get Order
        Dim x, y, z As Integer
        '----------------------------------------------------------------
        NumP = 1
        ' Held lines from CmdAddOrder are inserted at the top of DG1 in their held order, then
        ' OldDG is emptied. The saved order includes them, and the totals are recomputed right
        ' after.
        With OldDG
            For x = 0 To .RowCount - 1
                DG1.Rows.Insert(x)
                DG1.Item(0, x).Value = .Item(0, x).Value
                DG1.Item(1, x).Value = .Item(1, x).Value
                DG1.Item(2, x).Value = .Item(2, x).Value
                DG1.Item(3, x).Value = .Item(3, x).Value
                DG1.Item(4, x).Value = .Item(4, x).Value
                DG1.Item(5, x).Value = .Item(5, x).Value
                DG1.Item(6, x).Value = .Item(6, x).Value
                DG1.Item(7, x).Value = .Item(7, x).Value
                DG1.Item(8, x).Value = .Item(8, x).Value
                DG1.Item(9, x).Value = .Item(9, x).Value
                DG1.Item(10, x).Value = .Item(10, x).Value
                DG1.Item(11, x).Value = .Item(11, x).Value
                DG1.Item(12, x).Value = .Item(12, x).Value
                DG1.Item(13, x).Value = .Item(13, x).Value
                DG1.Item(14, x).Value = .Item(14, x).Value
                DG1.Item(15, x).Value = .Item(15, x).Value
                DG1.Item(17, x).Value = .Item(17, x).Value
                DG1.Item(18, x).Value = .Item(18, x).Value
                DG1.Item(19, x).Value = .Item(19, x).Value
            Next
            For y = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With
        ' Totals must be current before the loop, because STax divides by Total.
        SumNumbers()
        '-- Insert Items --------------------------
        With DG1
            ' Only rows with an item code are saved; blank rows are skipped.
            For z = 0 To .RowCount - 1
                If .Item(2, z).Value <> "" Then
                    ' Reloads the item so the saved name and Number come from Stock_A rather than
                    ' from the grid.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, z).Value) & "'", "Stock_A", DS)
                    ' With Users_Check(36), a line note not yet in ACC_T (Number 0, NumK 10) is
                    ' added there, so the note combo offers it next time.
                    If MdlConnection.Users_Check(36) = True Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & SqlText(.Item(15, z).Value) & "' And [Number] = 0 And [NumK] = 10", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then : Call Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 10, '', 0, '" & SqlText(.Item(15, z).Value) & "'") : End If
                        DS.Tables("ACC_T").Clear()
                    End If
                    LDate = Format(SDate.Value, S_Date)
                    EDate = Format(SDate.Value, S_Date)
                    '------------------------------------------
                    If Val(Total.Text) <> 0 Then
                        ' STax spreads the order-level SolOther minus SolH across the lines in
                        ' proportion to their totals. A line of 40 in an order of 200, with
                        ' SolOther 10 and SolH 5, gets 40 x 5 / 200 = 1. A zero Total gives 0
                        ' instead of dividing by zero.
                        STax = Math.Round(Val(.Item(13, z).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        STax = 0
                    End If
                    .Item(3, z).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' For a gathered item, Add_Items_Gather is called twice, around an extra
                    ' Stock_G row marked TypeE 'X' that carries Accrual per unit as its price. Ref
                    ' leaves those rows out when reloading.
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString = True Then
                        Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, CStr(.Item(0, z).Value), "", "", "", Val(.Item(8, z).Value), False, Accrual, True, SDate.Value, CStr(.Item(5, z).Value))
                        If Val(.Item(8, z).Value) <> 0 Then
                            ' Accrual, as left by the call above, is divided by the quantity to
                            ' get a per-unit value: 30 for 3 units gives 10, and a zero quantity
                            ' gives 0.
                            Accrual = Math.Round(Accrual / Val(.Item(8, z).Value), Users_Digits)
                        Else
                            Accrual = 0
                        End If
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & SqlText(.Item(0, z).Value) & "', '" & SqlText(.Item(1, z).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, z).Value) & "', '" & SqlText(.Item(3, z).Value) & "', '" & SqlText(.Item(5, z).Value) & "', '" & SqlText(.Item(4, z).Value) & "', '" & SqlText(.Item(15, z).Value) & "', '" & SqlText(.Item(6, z).Value) & "', '" & SqlText(.Item(7, z).Value) & "', '" & LDate & "', '" & EDate & "', '" & SqlText(.Item(9, z).Value) & "', 'X', 0, 0, " & Val(.Item(8, z).Value) & ", " & Accrual & ", " & Math.Round(Val(.Item(8, z).Value) * Accrual, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                        Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, CStr(.Item(0, z).Value), CStr(.Item(6, z).Value), CStr(.Item(7, z).Value), CStr(.Item(9, z).Value), Val(.Item(8, z).Value), True, Accrual, True, SDate.Value, CStr(.Item(5, z).Value))
                        ' The extra row takes a Num of its own, so the main row that follows gets
                        ' the next number.
                        NumP = NumP + 1
                    End If
                    ' Books the line against stock together with its share of order charges, STax.
                    ' SolRet sums Accrual over the lines for the Stock_F header.
                    Call Add_Items_Balance("نقاط البيع", SMoney, SolM, STax, Send, .Item(2, z).Value, .Item(0, z).Value, .Item(6, z).Value, .Item(7, z).Value, .Item(9, z).Value, Val(.Item(8, z).Value), Val(.Item(12, z).Value), Val(.Item(13, z).Value), Accrual, NumRec, SDate.Value)
                    SolRet = Math.Round(SolRet + Accrual, Users_Digits)
                    ' The main Stock_G row keeps the grid values: discount, VAT, quantity, price,
                    ' total, line VAT and Accrual. TypeE is empty so that Ref reloads this row.
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & SqlText(.Item(0, z).Value) & "', '" & SqlText(.Item(1, z).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, z).Value) & "', '" & SqlText(.Item(3, z).Value) & "', '" & SqlText(.Item(5, z).Value) & "', '" & SqlText(.Item(4, z).Value) & "', '" & SqlText(.Item(15, z).Value) & "', '" & SqlText(.Item(6, z).Value) & "', '" & SqlText(.Item(7, z).Value) & "', '" & LDate & "', '" & EDate & "', '" & SqlText(.Item(9, z).Value) & "', '', " & Val(.Item(10, z).Value) & ", " & Val(.Item(11, z).Value) & ", " & Val(.Item(8, z).Value) & ", " & Val(.Item(12, z).Value) & ", " & Val(.Item(13, z).Value) & ", " & Val(.Item(14, z).Value) & ", " & Accrual & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    '----------------------------------------------------------------------------------
                    If Val(.Item(12, z).Value) <> 0 Then
                        ' Lines with a nonzero price leave a Stock_D row with the account, code,
                        ' date, price, currency and unit type.
                        Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", "" & NumRec & ", '" & SCode & "', '" & SqlText(.Item(2, z).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, z).Value) & ", '" & SMoney & "', " & Val(SolM) & ", '" & SqlText(.Item(9, z).Value) & "'")
                    End If
                    '----------------------
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' When PassGo is True after booking, a warning names the item's code and name.
                    If PassGo = True Then MsgBox("The product qty " & .Item(2, z).Value & " - " & .Item(3, z).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With
        '-- Insert Invoice --------------------------
        If Send = True Then : APrint = "مرحل" : Else : APrint = "غير مرحل" : End If
        '---
        Call Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 10, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & SqlText(NumInv.Text) & "', [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & SolRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SMoney & "', [RMoney] = '" & RMoney & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & SCode & "', [Name] = '" & SqlText(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & CCode & "', [Customer] = '" & SqlText(Customer.Text) & "', [TSale] = '" & SqlText(To_Arabic(TSale.Text)) & "', [TSaleE] = '" & SqlText(TSale.Text) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPayE] = '" & SqlText(TPay.Text) & "', [Pay] = '" & Pay & "', [TPay] = '" & SqlText(To_Arabic(TPay.Text)) & "', [Note] = '" & SqlText(Note.Text) & "', [SalesMan] = '" & SqlText(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & APrint & "', [PayE] = '" & PayE & "', [SSendE] = '" & To_English(APrint) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        ' The header update above stores the totals, payment split, customer, posted state and the
        ' fixed NoInv and NoInvE texts; Garsarex then refreshes the buttons for the saved Send
        ' state.
        Call Garsarex()
        Me.Cursor = Cursors.Default
        ' The title is reset without the last-update part that Fill_Card shows.
        Me.Text = "Point of Sale (Delivery) / " & Users_UserName & " - " & NumB
    End Sub


    ''' <summary>
    ''' Validates and saves the order. It refreshes NumCode and SName from ACC_A by SCode, and
    ''' rejects an order without an account or with a zero total by setting Ok to False. When Net is
    ''' True it opens the connection and makes sure NumInv is free before SS_Save runs. IsRef
    ''' reloads the grid from Stock_G after the save. Close_Net runs at the end whichever branch was
    ''' taken.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
        Else
            ' An account code not found in ACC_A leaves NumCode at 0; the save still proceeds as
            ' long as SCode is not empty.
            NumCode = 0
        End If
        DS.Clear()

        If Net = True Then Open_Net()
        If SCode = "" Then
            MsgBox("You cannot save, without the account entry", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("You cannot save, without invoice value", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        Else
            If Net = True Then
                ' A posted order without NumInv gets one here, before the check below.
                If Trim(NumInv.Text) = "" And Send = True Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                If Trim(NumInv.Text) = "" Then
                    Ok = True
                Else
                    Is_Older()
                End If
                ' When another record already uses NumInv, new numbers are fetched instead of
                ' failing the save.
                If Ok = False And Send = False Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Ok = False And Send = True Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            ' From here the save counts as successful for callers. S_Save itself sets Ok to False
            ' only in the two validation branches above.
            Ok = True

            ' SS_Save runs before Garsarex so the buttons reflect the Send state after the save.
            SS_Save()
            Garsarex()
            Is_Save(18) = True
            BBarCode.Focus()
            ' Reloading after the save shows the lines as stored, without held lines and gathered
            ' extras.
            If IsRef Then Ref()
        End If
        Close_Net()
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Saves the order and, for a posted order, runs the payment dialog that matches PayE. A dialog
    ''' result of 1 (OK) prints receipts and 6 (Yes) finishes without printing. A result of 2
    ''' (Cancel) turns the order back into a draft in Stock_F and sets Ok to False, so the caller
    ''' keeps the order on screen. The pole port is closed while the dialog is open and reopened
    ''' afterwards.
    ''' </summary>
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        S_Save(IsRef, True)

        If Ok = True Then
            If Send = True Then
                If PayE = "Cash" Then
                    ' Cash payments use FrmSEE2.
                    Dim Form As New FrmSEE2
                    ' tColor carries the net into the dialog and later the amount received onto
                    ' the receipt; tMensure carries the change.
                    tColor = SolNet.Text
                    Close_Pole()
                    i = Form.ShowDialog(Me)
                    If i = 1 Then
                        If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                            Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument
                            Dim d1 As Double
                            ' The receipt prints the amount received and the change entered in the
                            ' cash dialog.
                            tColor = Form.SolD.Text
                            tMensure = Form.Balance.Text
                            ' With Users_Check(35), a short summary slip from PrintPageHandler1
                            ' prints before the receipts. CPrint in the dialog sets the number of
                            ' copies for both.
                            If Users_Check(35) = True Then
                                PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                                For d1 = 1 To Val(Form.CPrint.Text)
                                    ' Attaching the handler only around Print keeps one PrintPage
                                    ' handler on the document at a time.
                                    AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                    PrintDocument1.Print()
                                    RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                Next
                            End If
                            PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                            For d1 = 1 To Val(Form.CPrint.Text)
                                AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                                PrintDocument1.Print()
                                RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                            Next
                            ' Kitchen and source tickets follow when Users_Check(25) is on.
                            If Users_Check(25) = True Then Print_Sections()
                        End If

                        ' Shows the required, received and change amounts when there is change and
                        ' Users_Check(14) asks for it.
                        If Val(Form.Balance.Text) <> 0 And Users_Check(14) = True Then MsgBox("Required Value : " & Val(Form.SolNet.Text) & Chr(13) & "Received Value : " & Val(Form.SolD.Text) & Chr(13) & "Change Value : " & Val(Form.Balance.Text), MsgBoxStyle.Exclamation, STitle)

                    ElseIf i = 6 Then
                        If Val(Form.Balance.Text) <> 0 And Users_Check(14) = True Then MsgBox("Required Value : " & Val(Form.SolNet.Text) & Chr(13) & "Received Value : " & Val(Form.SolD.Text) & Chr(13) & "Change Value : " & Val(Form.Balance.Text), MsgBoxStyle.Exclamation, STitle)

                    ElseIf i = 2 Then
                        ' Cancel in the dialog turns the order back into a draft: Send and Ok
                        ' become False, and Stock_F is marked as not posted.
                        Send = False : Ok = False
                        Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
                    End If
                    Open_Pole()

                ElseIf PayE = "Credit" Then
                    ' Card payments use FrmSEE1.
                    Dim Form As New FrmSEE1
                    tColor = SolNet.Text
                    Close_Pole()
                    ' A card payment has no change, so tMensure is 0 for the receipt.
                    tMensure = 0
                    i = Form.ShowDialog(Me)
                    If i = 1 Then
                        If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                            Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument
                            Dim d1 As Double
                            If Users_Check(35) = True Then
                                PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                                For d1 = 1 To Val(Form.CPrint.Text)
                                    AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                    PrintDocument1.Print()
                                    RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                Next
                            End If
                            PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                            For d1 = 1 To Val(Form.CPrint.Text)
                                AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                                PrintDocument1.Print()
                                RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                            Next
                            If Users_Check(25) = True Then Print_Sections()
                        End If

                    ElseIf i = 2 Then
                        Send = False : Ok = False
                        Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
                    End If
                    Open_Pole()

                ElseIf PayE = "Debit" Then
                    ' On-account payments use FrmSEE3, which lets the cash, card and on-account
                    ' parts be entered separately.
                    Dim Form As New FrmSEE3
                    tColor = SolNet.Text
                    Close_Pole()
                    ' The dialog receives the account, the net and the current cash and card parts
                    ' as starting values.
                    Form.SCode = SCode
                    Form.SolNet.Text = tColor
                    Form.Cash.Text = PCash
                    Form.Credit.Text = PCredit
                    Form.SName.Text = SName.Text
                    Form.Customer = Customer.Text
                    tMensure = 0
                    i = Form.ShowDialog(Me)
                    If i = 1 Or i = 6 Then
                        ' Cash only: the order is saved again as a cash sale with the whole net
                        ' paid.
                        If Val(Form.Cash.Text) <> 0 And Val(Form.Credit.Text) = 0 And Val(Form.Debit.Text) = 0 Then
                            tColor = Val(Form.Cash.Text)
                            tMensure = Val(Form.VChange.Text)
                            SolD = SolNet.Text
                            SolPay = SolNet.Text
                            PCash = SolD
                            PCredit = 0 : PDebit = 0
                            PayE = "Cash"
                            S_Save(False, False)

                        ElseIf Val(Form.Cash.Text) = 0 And Val(Form.Credit.Text) <> 0 And Val(Form.Debit.Text) = 0 Then
                            tColor = Val(Form.Credit.Text)
                            tMensure = Val(Form.VChange.Text)
                            SolD = 0
                            SolPay = SolNet.Text
                            PCash = 0
                            PCredit = SolPay : PDebit = 0
                            PayE = "Credit"
                            S_Save(False, False)
                        Else
                            ' Mixed split: the account and customer chosen in the dialog replace
                            ' the current ones, and the change is taken out of the cash part.
                            ' Example: a net of 100 entered as 50 cash, 30 card and 30 on account
                            ' with change 10 gives tColor 80, SolD 40, SolPay 70, and PCash 40 for
                            ' the save.
                            SCode = Form.SCode
                            SName.Text = Form.SName.Text
                            Customer.Text = Form.Customer

                            PCash = Val(Form.Cash.Text)
                            PCredit = Val(Form.Credit.Text)
                            PDebit = Val(Form.Debit.Text)
                            tMensure = Val(Form.VChange.Text)
                            tColor = Math.Round(PCash + PCredit, Users_Digits)
                            SolD = Math.Round(PCash - Val(tMensure), Users_Digits)
                            SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                            PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                            ' S_Save books the whole order again with the new split; SS_Save
                            ' removes the earlier booking first, so stock is counted once.
                            S_Save(False, False)
                            ' PCash goes back to the cash handed over, so in the example above the
                            ' receipt shows 50 while 40 was saved.
                            PCash = Val(Form.Cash.Text)
                        End If
                        ' Only OK prints; Yes (6) saves the split without a receipt.
                        If i = 1 Then
                            If Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                                Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument
                                Dim d1 As Double
                                If Users_Check(35) = True Then
                                    PrintDocument1.PrinterSettings.PrinterName = Users_Text01
                                    For d1 = 1 To Val(Form.CPrint.Text)
                                        AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                        PrintDocument1.Print()
                                        RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler1
                                    Next
                                End If
                                PrintDocument1.PrinterSettings.PrinterName = Users_Text01

                                For d1 = 1 To Val(Form.CPrint.Text)
                                    AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                                    PrintDocument1.Print()
                                    RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
                                Next
                                If Users_Check(25) = True Then Print_Sections()
                            End If
                        End If
                    ElseIf i = 2 Then
                        Send = False : Ok = False
                        Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
                    End If
                    Open_Pole()
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Prints one ticket per section and one per source found in DG1. Each goes to the printer
    ''' named in the UserName column of the ACC_Z row whose Ras equals that section or source, and
    ''' names without an ACC_Z row are skipped. Section and Source are set before each Print so
    ''' PrintPageHandler3 and 4 pick the matching lines.
    ''' </summary>
    Private Sub Print_Sections()
        Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument
        ' The empty last argument asks Fill_Sections for sections without a printer filter;
        ' CmdPrint2 and CmdPrint3 pass a printer name instead.
        Fill_Sections(Section, Sections, DG1, "")
        For i As Integer = 0 To Sections.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items(i), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Section = Sections.Items(i)
                PrintDocument1.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler3
                PrintDocument1.Print()
                RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler3
            End If
            DS.Tables("ACC_Z").Clear()
        Next i
        Fill_Sources(Source, Sources, DG1, "")
        For i As Integer = 0 To Sources.Items.Count - 1
            Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sources.Items(i), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(i)
                PrintDocument1.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler4
                PrintDocument1.Print()
                RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler4
            End If
            DS.Tables("ACC_Z").Clear()
        Next i
    End Sub

    ''' <summary>
    ''' Shows the name of the VIP customer whose ACC_B Number is in Pay. Pay 0 means no VIP and
    ''' leaves the labels as Fill_Card set them.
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
    ''' Applies permissions and the order state to the buttons. A posted order keeps its payment
    ''' buttons disabled unless Users_CheckL(0) allows posting again, and the draft button is
    ''' disabled once the order is posted. A line of the form "If X.Enabled Then X.Enabled = ..."
    ''' can only turn a button off. This file has no other assignment to the Enabled property of
    ''' CmdAddOrder and CmdCustomer, so once off they stay off.
    ''' </summary>
    Private Sub Garsarex()
        On Error Resume Next
        If Send = True And Users_CheckL(0) = False Then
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
        ' A posted order cannot be saved as a draft.
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = Not Send
        ' When the order is not editable, section and source ticket printing is disabled too.
        If New_Edit(18) = False Then
            CmdPrint2.Enabled = False
            CmdPrint3.Enabled = False
        End If
        ' The discount, VAT and delivery boxes can be typed into only with EmpChk(90); their label
        ' click handlers test the same flag.
        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82)
        CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        If CmdCustomer.Enabled = True Then CmdCustomer.Enabled = Users_EmpChk(85)
        CmdRound.Visible = Users_Check(23)
        Audit.Enabled = Users_CheckL(106)
        ' The SP check box is visible only in ELVIZA22 mode.
        SP.Visible = ELVIZA22
    End Sub

    ''' <summary>
    ''' Recalculates one line after an edit, then the order totals, then updates the pole display
    ''' and the second screen. When the total in column 13 was edited and a quantity is set, the
    ''' price is derived from the total. Otherwise the total is quantity times price, less the line
    ''' discount percentage in column 10.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim Str1 As String

        With DG1
            If .Item(2, Row).Value <> "" Then
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 Then
                    ' Example: a total of 30 typed for 4 units sets the price to 7.5; the line
                    ' discount is not applied again in this branch.
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Example: 3 x 12.5 = 37.5, and a 10 percent line discount leaves 37.5 - 3.75
                    ' = 33.75.
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits)
                End If
                ' Add_Free_Item runs only with Users_Check(19), when a positive quantity was
                ' entered in column 8.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 Then Add_Free_Item(NumRec, DG1, SCode)

                SumNumbers()

                ' Pole output: the first line is the line price aligned right, and the second is
                ' the total text and the order net. With MaxChar 20 and no currency, 10 spaces, 2
                ' spaces and an 8-wide price make 20 characters. A one-character currency also
                ' fits; a longer one makes the line longer than MaxChar.
                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    Str1 = ""
                    If Users_ACC_T_Currency = "" Then
                        Str1 = Str1.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Str1 = Str1.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    ' The price is formatted with two decimals and padded to 8 characters, so 7.5
                    ' shows as "    7.50".
                    Str1 = Str1 & Format(Val(.Item(12, Row).Value), "0.00").PadLeft(8)
                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(Str1)
                        ' Mid keeps at most MaxChar - 10 characters of the total text, and PadLeft
                        ' aligns it to the right within that space.
                        Str1 = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                        If Users_ACC_T_Currency = "" Then
                            Str1 = Str1.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            Str1 = Str1.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If
                        Str1 = Str1 & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(Str1)
                    Else
                        ' The other screen type gets characters built from settings: the welcome
                        ' setting and MaxChar as single characters, then TotalText read as a comma
                        ' list of numbers (for example "12,34" sends the characters with codes 12
                        ' and 34), then Str1, the price line built above, read with Val and
                        ' formatted with two decimals.
                        Dim Str2 As String = ""
                        Pole.Write(ChrW(Val(Users_ACC_T_WelcomeText)))
                        Pole.Write(ChrW(Users_ACC_T_MaxChar))
                        Dim resultx() As String = Split(Users_ACC_T_TotalText, ",")
                        For i As Integer = 0 To resultx.Length - 1
                            If resultx(i) <> "" Then Str2 = Str2 & ChrW(Val(resultx(i)))
                        Next
                        Pole.Write(Str2)
                        Pole.Write(Format(Val(Str1), "0.00"))
                    End If
                End If
                ' The second screen receives the item code, the currency and price text, the grid
                ' and the net.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
            End If
        End With

    End Sub



    ''' <summary>
    ''' Recomputes the line VAT column and, from DG1, the order Total, quantity sum, line count,
    ''' discount SolH, MVAT and net SolNet. It sets dano to False while it writes to SolH, MVAT and
    ''' SolOther, whose TextChanged handler calls back into SumNumbers, and sets dano to True at the
    ''' end. Returning early while dano is False also keeps it idle during loading.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next
        If dano = False Then Exit Sub
        Dim L3 As Double
        Dim iR1 As Integer
        L3 = 0
        dano = False : Total.Text = 0 : SumNum.Text = 0 : SolNet.Text = 0
        MVAT.Text = 0 : SumLines.Text = 0
        If DG1.RowCount > 0 Then
            For iR1 = 0 To DG1.RowCount - 1
                ' Audit checked means prices exclude VAT, so VAT is added: a total of 115 at 15
                ' percent gives 17.25. Unchecked means prices include VAT, so VAT is taken out:
                ' 115 - 115 / 1.15 = 15.
                If Audit.Checked = True Then
                    DG1.Item(14, iR1).Value = Math.Round(Val(DG1.Item(13, iR1).Value) * Val(DG1.Item(11, iR1).Value) / 100, Users_Digits)
                Else
                    DG1.Item(14, iR1).Value = Math.Round(Val(DG1.Item(13, iR1).Value) - Val(DG1.Item(13, iR1).Value) / (1 + Val(DG1.Item(11, iR1).Value) / 100), Users_Digits)
                End If
                MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, iR1).Value)
                Total.Text = Val(Total.Text) + Val(DG1.Item(13, iR1).Value)
                SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, iR1).Value)

                ' The customer discount percentage applies to lines whose column 19 is not -1.
                ' With Discount 10, lines of 40 and 60 give L3 = 10, and a line with -1 in column
                ' 19 adds nothing.
                If Discount <> 0 And Val(DG1.Item(19, iR1).Value) <> -1 Then
                    L3 = L3 + Val(DG1.Item(13, iR1).Value) * Discount / 100
                End If
                ' Only rows with an item code count as lines; blank rows still add their empty
                ' totals as 0.
                If DG1.Item(2, iR1).Value <> "" Then
                    SumLines.Text = Val(SumLines.Text) + 1
                End If
                DG1.Rows(iR1).HeaderCell.Value = (iR1 + 1).ToString
            Next
            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            ' SolH is overwritten only when a percentage discount is set. An amount typed through
            ' Label20 sets Discount to 0, so that amount is kept here.
            If Discount <> 0 Then
                SolH.Text = Math.Round(L3, Users_Digits)
            End If

            ' Without Users_ACC_T_Note6, VAT is one of two things. With Users_Check(5) it is a
            ' flat Amount6 percent of the discounted total. Otherwise it is the summed line VAT
            ' scaled down by the discount: MVAT 30 on a Total of 200 with SolH 20 becomes 30 x 180
            ' / 200 = 27.
            If Users_ACC_T_Note6 = "" Then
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
                ' With Note6 set, the same choice uses Amount1 and Users_Check(26), and up to
                ' three extra charges are then added into MVAT.
                If Users_Check(26) = True Then
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount1)) / 100, Users_Digits)
                Else
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                    End If
                End If

                ' Extra charges apply when Users_ACC_T_Num1 is 0, and each needs both a label
                ' (Note2 to Note4) and a value (NumDoc2 to NumDoc4). A value containing '%' is a
                ' percentage of Total minus SolH, and any other value is a fixed amount: "10%" on
                ' 200 with SolH 0 adds 20, and "5" adds 5. PrintPageHandler2 recomputes them the
                ' same way to split MVAT on the receipt.
                If Users_ACC_T_Num1 = 0 Then
                    Dim ii1 As Double = 0 : Dim ii2 As Double = 0 : Dim ii3 As Double = 0
                    If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                        If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                            ii1 = Val(Users_ACC_T_NumDoc2)
                        Else
                            ii1 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100, Users_Digits)
                        End If
                    End If
                    If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                        If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                            ii2 = Val(Users_ACC_T_NumDoc3)
                        Else
                            ii2 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100, Users_Digits)
                        End If
                    End If
                    If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                        If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                            ii3 = Val(Users_ACC_T_NumDoc4)
                        Else
                            ii3 = Math.Round((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100, Users_Digits)
                        End If
                    End If
                    MVAT.Text = Math.Round(Val(MVAT.Text) + ii1 + ii2 + ii3, Users_Digits)
                Else
                    ' A nonzero Num1 removes both VAT and the extra charges.
                    MVAT.Text = 0
                End If

            End If
            ' Num6 = 1 switches VAT off.
            If Users_ACC_T_Num6 = 1 Then MVAT.Text = 0
            ' The net of a VAT-inclusive order ignores MVAT, while an exclusive order adds it;
            ' both add the rounding Payment and SolOther and subtract SolH. Inclusive example:
            ' Total 200, SolH 20, SolOther 10 and Payment 0 give 190.
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' Restoring dano lets later edits trigger recalculation again.
        dano = True
    End Sub
    ''' <summary>
    ''' Moves one row down in the same column, stopping at the last row.
    ''' </summary>
    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub
    ''' <summary>
    ''' Moves to the next visible column with a higher index in the same row. Hidden columns are
    ''' skipped, and nothing moves past the last visible one.
    ''' </summary>
    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            Do While i < DG1.ColumnCount - 1
                i = i + 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Moves to the nearest visible column with a lower index in the same row.
    ''' </summary>
    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            Do While i > 0
                i = i - 1
                If DG1.Columns(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Deletes the current grid line and recalculates. On a saved order, deleting a line already
    ''' sent to the kitchen (column 5 'P' or 'PP') opens FrmPassE for a password unless
    ''' Users_Check(20) is on, and the dialog reports back through PassGo. A deleted line of a saved
    ''' order is logged in Stock_M with its name, quantity, price, total and the deleting user.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        If (Users_Check(20) = False And NumRec <> 0) And (DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Or DG1.Item(5, DG1.CurrentRow.Index).Value = "PP") Then
            ' PassGo starts False, so the delete goes ahead only if the dialog sets it to True.
            PassGo = False : LPass_Users_F = "Check20" : LPass = True
            FrmPassE.ShowDialog(Me)
        Else
            PassGo = True
        End If
        If PassGo = True Then
            If NumRec <> 0 Then
                ' The order date and the current time are appended to Del_UserName, which becomes
                ' the Stock_M note.
                Del_UserName = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", NumRec & ", 0, '" & Replace(CStr(DG1.Item(3, DG1.CurrentRow.Index).Value), "'", "''") & "', " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & Replace(Del_UserName, "'", "''") & "'")
            End If
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            SumNumbers()
            DG1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Asks for a search text on the on-screen keyboard and selects the first visible cell after
    ''' the current one whose displayed text contains it. It scans the rest of the current row, then
    ''' the following rows from column 0. The text is kept in SFind so that F11 can continue the
    ''' search.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub
        Dim FrmKeyBoard As New FrmKey
        FrmKeyBoard.Text1.Text = SFind
        If FrmKeyBoard.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = FrmKeyBoard.Text1.Text
            If SFind <> "" Then
                Dim jj As Integer
                Dim ii As Integer
                jj = DG1.CurrentCell.ColumnIndex + 1
                For ii = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For jj = jj To DG1.ColumnCount - 1
                        If DG1.Columns(jj).Visible = False Then
                        Else
                            ' InStr returns the position of the match or 0; stored in the Boolean
                            ' Ok, a nonzero position becomes True.
                            Ok = InStr(DG1.Rows(ii).Cells(jj).FormattedValue, SFind)
                            If Ok = True Then
                                DG1.Rows(ii).Cells(jj).Selected = True
                                DG1.Focus()
                                Exit Sub
                            End If
                        End If
                    Next
                    ' Rows after the first are scanned from column 0.
                    jj = 0
                    Application.DoEvents()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tidies the grid: it drops rows without a name, adds 50 empty rows and recalculates. The
    ''' lines stay in name order afterwards, and that is the order SS_Save writes as Num.
    ''' </summary>
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        Dim iR As Integer
        ' Sorting by name brings blank rows together (.NET to the top, Mono to the bottom); the
        ' loop removes them wherever they are.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        ' Walks from the bottom up, so removing a row doesn't shift the rows still to be checked.
        For iR = DG1.RowCount - 1 To 0 Step -1
            If DG1.Item(3, iR).Value = "" Or DG1.Item(3, iR).Value Is Nothing Then
                DG1.Rows.RemoveAt(iR)
            End If
        Next
        DG1.RowCount = DG1.RowCount + 50
        SumNumbers()
    End Sub

    ''' <summary>
    ''' Prints the customer receipt without payment details; tColor and tMensure are zeroed, so
    ''' Payment and Change print as 0.
    ''' </summary>
    Private Sub CmdPrint1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        On Error Resume Next
        Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
        tColor = 0 : tMensure = 0
        prtpage.PrinterSettings.PrinterName = Users_Text01
        AddHandler prtpage.PrintPage, AddressOf PrintPageHandler2
        prtpage.Print()
        RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler2
        Me.BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Prints section and source tickets for the printer Users_Text02, then saves the order if
    ''' anything was printed, so the 'P' and 'PP' marks the ticket handlers set are stored. NumInv
    ''' is first checked for reuse as in S_Save, and new numbers are taken when it belongs to
    ''' another record.
    ''' </summary>
    Private Sub CmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        On Error Resume Next
        Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Dim j As Integer
        Dim iT As Integer
        Open_Net()
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        tColor = 0 : tMensure = 0
        ' Passing the printer name limits the sections and sources to those routed to
        ' Users_Text02.
        Fill_Sections(Section, Sections, DG1, Users_Text02)
        For j = 0 To Sections.Items.Count - 1
            Section = Sections.Items(j)
            prtpage.PrinterSettings.PrinterName = Users_Text02
            AddHandler prtpage.PrintPage, AddressOf PrintPageHandler3
            prtpage.Print()
            RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler3
        Next
        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For iT = 0 To Sources.Items.Count - 1
            Source = Sources.Items(iT)
            prtpage.PrinterSettings.PrinterName = Users_Text02
            AddHandler prtpage.PrintPage, AddressOf PrintPageHandler4
            prtpage.Print()
            RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler4
        Next
        ' S_Save closes the connection opened above; when nothing was printed, it is closed
        ' directly.
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        Me.BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Same as CmdPrint2, for the printer Users_Text03.
    ''' </summary>
    Private Sub CmdPrint3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        On Error Resume Next
        Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Dim j As Integer
        Dim iT As Integer
        Open_Net()
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        tColor = 0 : tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For j = 0 To Sections.Items.Count - 1
            Section = Sections.Items(j)
            prtpage.PrinterSettings.PrinterName = Users_Text03
            AddHandler prtpage.PrintPage, AddressOf PrintPageHandler3
            prtpage.Print()
            RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler3
        Next
        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For iT = 0 To Sources.Items.Count - 1
            Source = Sources.Items(iT)
            prtpage.PrinterSettings.PrinterName = Users_Text03
            AddHandler prtpage.PrintPage, AddressOf PrintPageHandler4
            prtpage.Print()
            RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler4
        Next
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        Me.BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Prints the order copy without prices, drawn by PrintPageHandler5, on the receipt printer.
    ''' </summary>
    Private Sub CmdPrint4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint4.Click
        On Error Resume Next
        Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
        tColor = 0 : tMensure = 0
        prtpage.PrinterSettings.PrinterName = Users_Text01
        AddHandler prtpage.PrintPage, AddressOf PrintPageHandler5
        prtpage.Print()
        RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler5
        Me.BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Deletes a saved order after confirmation. It first prints a cancel slip for each section on
    ''' that section's ACC_Z printer, then deletes the order's Stock_D, Stock_F and Stock_G rows and
    ''' starts a new order. An unsaved order (NumRec 0) has nothing to cancel.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            Dim prtpage As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
            Dim j As Integer
            ' Sections is filled from DG1 for the cancel slips, and the loop below looks up each
            ' section's printer.
            Fill_Sections_For_Table(Section, Sections, DG1)
            For j = 0 To Sections.Items.Count - 1
                Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(j)), "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items(j)
                    prtpage.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    AddHandler prtpage.PrintPage, AddressOf PrintPageHandler6
                    prtpage.Print()
                    RemoveHandler prtpage.PrintPage, AddressOf PrintPageHandler6
                End If
                DS.Tables("ACC_Z").Clear()
            Next
            Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            ' The next order starts editable and empty.
            New_Edit(18) = True
            NumRec = 0 : Fill_Card()
            Me.GroupBox1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Edits the current line's note on the on-screen keyboard, with the same 50-character limit as
    ''' the grid editor.
    ''' </summary>
    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        Dim FrmKeyBoard As New FrmKey
        DG1.Focus()
        FrmKeyBoard.Text1.MaxLength = 50
        FrmKeyBoard.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If FrmKeyBoard.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            DG1.Item(15, DG1.CurrentRow.Index).Value = FrmKeyBoard.Text1.Text
        End If
        Me.BBarCode.Focus()
    End Sub




    ''' <summary>
    ''' Picks a customer in FrmALE5. On OK or Yes, the code, discount percentage, Number and name
    ''' are read from the current row of the picker's grid, and totals are recomputed with the new
    ''' discount.
    ''' </summary>
    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        Dim X As New FrmALE5
        tCode = "" : tName = ""
        i = X.ShowDialog(Me)
        If i = 1 Or i = 6 Then
            CCode = X.DG.Item(1, X.DG.CurrentRow.Index).Value
            Discount = X.DG.Item(9, X.DG.CurrentRow.Index).Value
            NCustomer = X.DG.Item(0, X.DG.CurrentRow.Index).Value
            Customer.Text = X.DG.Item(2, X.DG.CurrentRow.Index).Value
        End If
        SumNumbers() : BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Saves the order as a draft. With Users_Check(25), section tickets print first and the save
    ''' runs on the connection opened here, so the 'P' marks set while printing are saved with the
    ''' draft. Otherwise S_Save opens the connection itself.
    ''' </summary>
    Private Sub CmdDraftSaves()
        On Error Resume Next
        tColor = 0 : tMensure = 0
        If Users_Check(25) Then
            Open_Net()
            If Trim(NumInv.Text) = "" Then
                Ok = True
            Else
                Is_Older()
            End If
            If Not Ok Then
                ' This renumbering passes LMessage(9) as the NoInv text, where S_Save and the
                ' print commands pass the fixed text.
                Read_NumB_Stock_F(LMessage(9), NumB, NumInv.Text)
                Read_PayTime_Stock_F(LMessage(9), SDate.Value, TPay.Text, PayTime.Text)
            End If
            Print_Sections()
            Send = False : S_Save(True, False)
        Else
            Send = False : S_Save(True, True)
        End If
    End Sub


    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        CmdDraftSaves()
    End Sub

    ''' <summary>
    ''' Posts the order as a full cash sale. With EmpChk(97) the order is moved to the business day
    ''' and renumbered when needed, and with Users_Check(23) the net is rounded first. After a
    ''' successful Save the screen moves on to a new order; a cancelled payment leaves the order on
    ''' screen as a draft.
    ''' </summary>
    Private Sub CmdCashs()
        Dim X As Date
        If Users_EmpChk(97) Then
            ' The business day changes at 6 a.m., as in Fill_Card; at 05:30 the previous day is
            ' used.
            X = Now.Date : If Now.Hour <= 5 Then X = DateAdd("D", -1, Now.Date)
            If SDate.Value <> X Then
                SDate.Value = X
                ' A changed date gets a new PayTime from Read_PayTime_Stock_F.
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
        End If
        If Users_Check(23) Then
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
            ' Rounds the net to a multiple of Users_ACC_T_Num7 and stores the difference in
            ' Payment. A net of 103.4 with Num7 5 gives Round(20.68) x 5 = 105 and Payment 1.6.
            ' Math.Round rounds halves to even, so 102.5 / 5 = 20.5 rounds to 20 and gives 100.
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
        End If

        ' The whole net is taken as cash, so SolD, SolPay and PCash all equal it.
        SolD = SolNet.Text : SolPay = SolNet.Text
        PCash = SolD : PCredit = 0 : PDebit = 0
        PayE = "Cash"
        ' Send = True makes S_Save post the order and makes Save show the cash dialog.
        Send = True
        Save(True)
        If Ok Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        CmdCashs() : BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Posts the order as a card sale, with the same re-dating and rounding as CmdCashs. The whole
    ''' net goes into PCredit and no cash is recorded.
    ''' </summary>
    Private Sub CmdCredit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCredit.Click
        Dim X As Date
        If Users_EmpChk(97) Then
            X = Now.Date : If Now.Hour <= 5 Then X = DateAdd("D", -1, Now.Date)
            If SDate.Value <> X Then
                SDate.Value = X
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
        End If
        If Users_Check(23) Then
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
        End If

        SolD = 0 : SolPay = SolNet.Text : PCash = 0 : PCredit = SolPay : PDebit = 0
        PayE = "Credit"
        Send = True
        Save(True)
        If Ok Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Posts the order on account. The split between cash, card and account is entered in the
    ''' FrmSEE3 dialog that Save opens for PayE "Debit", and the current PCash and PCredit are
    ''' passed in as starting values.
    ''' </summary>
    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        Dim X As Date
        If Users_EmpChk(97) Then
            X = Now.Date : If Now.Hour <= 5 Then X = DateAdd("D", -1, Now.Date)
            If SDate.Value <> X Then
                SDate.Value = X
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
        End If
        If Users_Check(23) Then
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Not Audit.Checked Then
                SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text)), Users_Digits)
            End If
        End If
        PayE = "Debit"
        Send = True
        Save(True)
        If Ok Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Puts a calculator result into the current cell of column 8 or higher, through the same Text1
    ''' commit path as typing. Unless SAMER22 is set, prices need EmpChk(91), and quantities of
    ''' lines already sent to the kitchen need Users_Check(17).
    ''' </summary>
    Private Sub CmdCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim X As New Calculator
        If X.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If DG1.Rows.Count > 0 And DG1.CurrentCell.ColumnIndex >= 8 Then
                If Not SAMER22 Then
                    If (DG1.CurrentCell.ColumnIndex = 12 Or DG1.CurrentCell.ColumnIndex = 13) And Not Users_EmpChk(91) Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Not Users_Check(17) Then Exit Sub
                End If
                ' Making Text1 visible sends PSetCellValue down its Text1 branch, which stores
                ' numbers for columns 8, 12 and 13.
                Text1.Text = X.LBlDisplay.Text : Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Starts a new order. With an editable order and Users_Check(0), the user is asked first: Yes
    ''' saves, No discards and Cancel keeps the current order.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdCash.Enabled And Users_Check(0) Then
            ' AbortRetryIgnore (2) plus OkCancel (1) is 3, the YesNoCancel style, so the answer is
            ' 6 for Yes, 7 for No or 2 for Cancel.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' A failed save, with no account or a zero total, leaves Ok False and keeps the order
            ' on screen.
            If T_NumRec = 6 Then S_Save(False, True)
        End If
        If Ok Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Draws the short payment slip: the order number and payment type, the customer, boxes for the
    ''' required, received and change amounts (the net, tColor and tMensure), the waiter and the
    ''' print time. Positions are in points, within a column from 5 to 270.
    ''' </summary>
    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim myFont As New Font("Tahoma", 8)
        Dim Font2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim strFormat As New StringFormat
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter
        ' Alignment is set to Center and then to Near. Near applies to the header texts drawn
        ' next, while the vertical alignment stays centred.
        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text, myFont, Brushes.Black, 30, 10, strFormat)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", myFont, Brushes.Black, 220, 10, strFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", myFont, Brushes.Black, 180, 10, strFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", myFont, Brushes.Black, 200, 10, strFormat)
        End If
        e.Graphics.DrawString("Customer : " & Customer.Text, Font2, Brushes.Black, New RectangleF(5, 30, 260, 20), strFormat)
        gStr = "Req : " & SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 50, 100, 20), strFormat)

        gStr = "Rec : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(105, 50, 100, 20), strFormat)

        gStr = "Ref : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(205, 50, 65, 20), strFormat)

        strFormat.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            e.Graphics.DrawString("Waiter : " & SalesMan.Text, Font2, Brushes.Black, New RectangleF(5, 70, 265, 30), strFormat)
        End If
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, Font2, Brushes.Black, New RectangleF(5, 90, 265, 30), strFormat)
        e.HasMorePages = False
    End Sub


    ''' <summary>
    ''' Draws the customer receipt. It prints an optional logo and header lines, the order number
    ''' and payment type, the customer and delivery address, and one row per priced line. The footer
    ''' shows the subtotal, discount, VAT or extra charges, delivery, balance, payment details, copy
    ''' count, time, invoice number, note and footer lines. The vertical position is kept in the
    ''' shared field i. Printing a saved order also increments CPay and stores it in Stock_F.
    ''' </summary>
    Private Sub PrintPageHandler2(sender As Object, e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim TInt As Integer = 0
        Dim Dic As Double
        Dim Dis_H As Double
        Dim Dis_P As Double
        Dim tTT1 As Double
        Dim tTT2 As Double
        Dim i_pr As Integer
        Dim i_ft As Integer

        ' Set up fonts used for printing.

        Dim font_nrm As New Font("Tahoma", 8)
        Dim font_bld As New Font("Tahoma", 8, FontStyle.Bold)
        Dim font_max As New Font("Tahoma", 14, FontStyle.Bold)
        Dim font_mid As New Font("Tahoma", 12, FontStyle.Bold)

        ' Define some other drawing items we will need.
        Dim string_format As New StringFormat()

        string_format.Alignment = StringAlignment.Center
        string_format.LineAlignment = StringAlignment.Center
        string_format.Trimming = StringTrimming.EllipsisCharacter

        If System.IO.File.Exists(Application.StartupPath & "\" & "Logo.Png") Then
            ' With a logo the text starts at 110, below the 100-high image.
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\" & "Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If

        string_format.Alignment = StringAlignment.Center
        '-----= Comp Name =-----
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font_max, Brushes.Black, New RectangleF(5, i, 265, 20), string_format)
            i = i + 20
        End If

        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
            i = i + 15
        End If
        '-----= Comp Sub Name =-----
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
            i = i + 15
        End If

        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
            i = i + 15
        End If
        ' CheckL16 adds a large delivery banner.
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** DELIVERY ***", font_max, Brushes.Black, New RectangleF(5, i, 265, 30), string_format)
            i = i + 30
        End If
        string_format.Alignment = StringAlignment.Near
        i = i + 10

        e.Graphics.DrawString("No : " & PayTime.Text, font_max, Brushes.Black, 20, i, string_format)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", font_nrm, Brushes.Black, 220, i, string_format)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", font_nrm, Brushes.Black, 180, i, string_format)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", font_nrm, Brushes.Black, 200, i, string_format)
        End If
        ' -----= Line =-----
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, font_bld, Brushes.Black, New RectangleF(5, i + 20, 260, 30), string_format)
        i = i + 50
        ' The address line is the order note when there is one. Otherwise Debit orders use the
        ' ACC_A address of the account, and other orders use the ACC_B address of a picked
        ' customer.
        gStr = Note.Text
        If PayE = "Debit" And gStr = "" Then

            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                ' Non-empty parts are joined with " / ": Addr3 empty, Addr4 "Street 5" and Phone3
                ' "0123" give "Street 5 / 0123".
                gStr = DS.Tables("ACC_A").Rows(0)("Addr3").ToString()
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString() <> "" Then
                    gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Addr4").ToString()
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString() <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr4").ToString()
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString() <> "" Then
                    gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Addr6").ToString()
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr6").ToString() <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr6").ToString()
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString() <> "" Then
                    gStr &= " / " & DS.Tables("ACC_A").Rows(0)("Phone3").ToString()
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString() <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Phone3").ToString()
                End If
            End If
            DS.Clear()
        Else
            If NCustomer <> 0 And gStr = "" Then

                Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_B", DS)
                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_B").Rows(0)("Addr3").ToString()
                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString() <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr4").ToString()
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr4").ToString() <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr4").ToString()
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString() <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr5").ToString()
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr5").ToString() <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr5").ToString()
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString() <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Addr6").ToString()
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Addr6").ToString() <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Addr6").ToString()
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString() <> "" Then
                        gStr &= " / " & DS.Tables("ACC_B").Rows(0)("Phone3").ToString()
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0)("Phone3").ToString() <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0)("Phone3").ToString()
                    End If
                End If
                DS.Clear()
            End If
        End If
        If gStr <> "" Then
            string_format.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, font_nrm, Brushes.Black, New RectangleF(5, i, 265, 40), string_format)
            i = i + 40
        End If
        ' EmpChk(93) draws boxed table cells; without it, the table uses horizontal rules.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        End If
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, 20))
        string_format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
        ' -----= Line =-----
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, 20))
        string_format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", font_bld, Brushes.Black, New RectangleF(145, i, 30, 20), string_format)
        ' -----= Line =-----
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, 20))
        string_format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", font_bld, Brushes.Black, New RectangleF(175, i, 45, 20), string_format)
        ' -----= Line =-----
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        string_format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", font_bld, Brushes.Black, New RectangleF(220, i, 50, 20), string_format)
        ' -----= Line =-----
        i = i + 20
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        ' -----= Product loop =-----
        With DG1
            For i_pr = 0 To .RowCount - 1
                If .Item(2, i_pr).Value <> "" Then
                    ' With Users_Check(20), the printed unit price is net of the line discount in
                    ' column 10, so 20 at 10 percent prints 18.00.
                    If Users_Check(20) = True Then
                        tTT1 = Math.Round(Val(.Item(12, i_pr).Value) - (Val(.Item(12, i_pr).Value) * Val(.Item(10, i_pr).Value) / 100), Users_Digits)
                    Else
                        tTT1 = Math.Round(Val(.Item(12, i_pr).Value), Users_Digits)
                    End If
                    tTT2 = Math.Round(Val(.Item(13, i_pr).Value), Users_Digits)

                    ' Lines with discount -1 and price 0 are left off the receipt.
                    If Val(.Item(10, i_pr).Value) = -1 And Val(.Item(12, i_pr).Value) = 0 Then
                    Else
                        ' Users_Check(27) gives two-line rows, with the English name from column
                        ' 18 aligned right under the item name. i advances 20 here and 20 more
                        ' below, 40 in all.
                        If Users_Check(27) = True Then
                            TInt = 40
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, TInt))
                            string_format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, i_pr).Value, font_nrm, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                            '-----= Qty =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, TInt))
                            string_format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, i_pr).Value, font_bld, Brushes.Black, New RectangleF(145, i, 30, TInt), string_format)
                            '-----= Price =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, TInt))
                            string_format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(tTT1, "0.00"), font_nrm, Brushes.Black, New RectangleF(175, i, 45, TInt), string_format)
                            ' -----= Total =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, TInt))
                            string_format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(tTT2, "0.00"), font_nrm, Brushes.Black, New RectangleF(220, i, 50, TInt), string_format)
                            '-----= draw Rectangle =-----
                            If .Item(18, i_pr).Value <> "" Then
                                string_format.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(.Item(18, i_pr).Value, font_nrm, Brushes.Black, New RectangleF(5, i + 20, 140, 20), string_format)
                            End If
                            i = i + 20
                        Else

                            TInt = 20
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, TInt))
                            string_format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, i_pr).Value, font_nrm, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                            '-----= Qty =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, TInt))
                            string_format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, i_pr).Value, font_bld, Brushes.Black, New RectangleF(145, i, 30, TInt), string_format)
                            '-----= Price =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, TInt))
                            string_format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(tTT1, "0.00"), font_nrm, Brushes.Black, New RectangleF(175, i, 45, TInt), string_format)
                            ' -----= Total =-----
                            '-----= draw Rectangle =-----
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, TInt))
                            string_format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(tTT2, "0.00"), font_nrm, Brushes.Black, New RectangleF(220, i, 50, TInt), string_format)
                            '--------------------------------------------
                        End If

                        i = i + 20
                    End If
                End If

                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))

            Next
        End With
        '-----= Footer =-----
        Dic = 0 : Dis_H = 0 : Dis_P = 0

        ' Extra charges are recomputed the way SumNumbers added them, so the VAT line can print
        ' MVAT without them. An MVAT of 50 that includes a charge of 20 prints VAT 30, with the
        ' charge of 20 on its own line.
        If Users_ACC_T_Note6 <> "" Then
            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    Dic = Val(Users_ACC_T_NumDoc2)
                Else
                    Dic = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    Dis_H = Val(Users_ACC_T_NumDoc3)
                Else
                    Dis_H = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    Dis_P = Val(Users_ACC_T_NumDoc4)
                Else
                    Dis_P = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", "")) / 100), Users_Digits)
                End If
            End If
        End If

        string_format.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Sub Total", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
        string_format.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(Total.Text), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)

        ' The discount line adds the rounding Payment to SolH.
        tTT1 = Math.Round(Val(SolH.Text) + Payment, Users_Digits)
        If tTT1 <> 0 And Users_Check(32) = True Then
            i = i + 20
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(tTT1, "0.00") & "-", font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
        End If
        ' Without Note6, the whole MVAT prints as VAT.
        If Users_ACC_T_Note6 = "" Then
            If Val(MVAT.Text) <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString("VAT", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)

                gStr = Format(Val(MVAT.Text), "0.00")
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(gStr, font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
        Else
            ' The VAT line is skipped when nothing is left after the charges are taken out.
            If Val(MVAT.Text) - (Dic + Dis_H + Dis_P) <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString("VAT", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)

                gStr = Format((Val(MVAT.Text) - (Dic + Dis_H + Dis_P)), "0.00")
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(gStr, font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
            If Dic <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note2, font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(Dic, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
            If Dis_H <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note3, font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(Dis_H, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
            If Dis_P <> 0 Then
                i = i + 20
                string_format.Alignment = StringAlignment.Near
                e.Graphics.DrawString(Users_ACC_T_Note4, font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
                string_format.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(Dis_P, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
            End If
        End If

        ' SolOther prints as "Delivery" when Users_Check(32) is on.
        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Delivery", font_bld, Brushes.Black, New RectangleF(5, i, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i, 125, 20), string_format)
        End If

        string_format.Alignment = StringAlignment.Near
        ' The balance sits 20 points below the last line drawn, and the payment lines follow 20
        ' apart.
        e.Graphics.DrawString("Balance", font_mid, Brushes.Black, New RectangleF(5, i + 20, 140, 20), string_format)
        string_format.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), font_mid, Brushes.Black, New RectangleF(145, i + 20, 125, 20), string_format)

        ' Debit receipts show the cash, card and on-account parts and the change; other receipts
        ' show the received amount tColor and the change tMensure.
        If PayE = "Debit" Then
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash Payment", font_bld, Brushes.Black, New RectangleF(5, i + 40, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCash, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 40, 125, 20), string_format)
            i = i + 20
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card Payment", font_bld, Brushes.Black, New RectangleF(5, i + 40, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCredit, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 40, 125, 20), string_format)

            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("On Account", font_bld, Brushes.Black, New RectangleF(5, i + 60, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PDebit, "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 60, 125, 20), string_format)

            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", font_bld, Brushes.Black, New RectangleF(5, i + 80, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 80, 125, 20), string_format)

            i = i + 20
        Else
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Payment", font_bld, Brushes.Black, New RectangleF(5, i + 40, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tColor), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 40, 125, 20), string_format)

            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", font_bld, Brushes.Black, New RectangleF(5, i + 60, 140, 20), string_format)
            string_format.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), font_bld, Brushes.Black, New RectangleF(145, i + 60, 125, 20), string_format)
        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))

        ' Printing a saved order increments CPay in Stock_F; an unsaved order still prints its
        ' copy count but stores nothing.
        If NumRec <> 0 Then
            CPay = CPay + 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' Drafts print "Order n Copy", and posted orders print "n Copy".
        If Send = False Then
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", font_bld, Brushes.Black, New RectangleF(5, i + 80, 265, 20), string_format)
        Else
            string_format.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", font_bld, Brushes.Black, New RectangleF(5, i + 80, 265, 20), string_format)
        End If
        string_format.Alignment = StringAlignment.Center
        ' -----= User Name =-----
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, font_bld, Brushes.Black, New RectangleF(5, i + 100, 265, 20), string_format)
        ' -----= Bill No =-----
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, font_bld, Brushes.Black, New RectangleF(5, i + 120, 265, 20), string_format)

        i = i + 160
        ' -----= Note =-----
        If Note.Text.Trim <> "" Then
            string_format.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, font_nrm, Brushes.Black, New RectangleF(5, i, 265, 40), string_format)
            i = i + 40
        End If
        string_format.Alignment = StringAlignment.Center
        ' Up to five footer lines, with empty ones skipped.
        For i_ft = 0 To 4
            If Users_ACC_T_Users_Footer(i_ft) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(i_ft), font_nrm, Brushes.Black, New RectangleF(5, i, 265, 15), string_format)
                i = i + 15
            End If
        Next

        e.HasMorePages = False 'For one page.
    End Sub


    ''Print
    Private Sub PrintPageHandler3(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' Draws a kitchen ticket for the section held in Section and marks its lines 'P' in column
        ' 5, so later tickets skip them. Gathered items (column 17) are first expanded into
        ' temporary component rows from Stock_C whose Mensure is this section. The grid is then
        ' sorted by column 7 to group the lines, and this section's unprinted lines are drawn.
        ' Finally the temporary rows are removed and the original line order is restored.
        On Error Resume Next
        Dim aFont As Font
        Dim aFontB As Font
        Dim aFontH As Font
        Dim aFontB3 As Font
        Dim HH As Integer
        Dim Cat As Double = 0
        Dim Str As String
        HH = 0
        Str = "First"
        aFont = New Font("Tahoma", 8)
        aFontB = New Font("Tahoma", 8, FontStyle.Bold)
        aFontH = New Font("Tahoma", 14, FontStyle.Bold)
        aFontB3 = New Font("Tahoma", 10, FontStyle.Bold)
        Dim aFormat As New StringFormat
        aFormat.Alignment = StringAlignment.Center
        aFormat.LineAlignment = StringAlignment.Center
        aFormat.Trimming = StringTrimming.EllipsisCharacter
        aFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), aFontH, Brushes.Black, New RectangleF(5, 60, 265, 20), aFormat)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), aFont, Brushes.Black, New RectangleF(5, 80, 265, 15), aFormat)
        If CheckL16.Checked Then e.Graphics.DrawString("*** DELIVERY ***", aFontH, Brushes.Black, New RectangleF(5, 95, 265, 30), aFormat)
        gStr1 = ""
        For x As Integer = 0 To DG1.RowCount - 1
            ' " - Completion" marks the ticket when the section already has a printed line, found
            ' as a 'P' or 'PP' line in it.
            If DG1.Item(6, x).Value = Section And (DG1.Item(5, x).Value = "P" Or DG1.Item(5, x).Value = "PP") Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        aFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text & gStr1, aFontH, Brushes.Black, 20, 130, aFormat)
        aFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", aFontB, Brushes.Black, New RectangleF(5, 140, 260, 20), aFormat)
        aFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, aFontB, Brushes.Black, New RectangleF(5, 160, 260, 30), aFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
        aFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", aFontB, Brushes.Black, New RectangleF(5, 190, 215, 20), aFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
        aFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", aFontB, Brushes.Black, New RectangleF(220, 190, 50, 20), aFormat)

        i = 210
        With DG1
            ''Read Numeric Abend
            For Count = 0 To .RowCount - 1
                ' Column 16 takes the original row index, so the final sort can restore the entry
                ' order.
                .Item(16, Count).Value = Count
            Next

            For Count = 0 To .RowCount - 1
                ' Only gathered items that have a code and haven't been printed are expanded.
                If .Item(2, Count).Value <> "" And CBool(.Item(17, Count).Value) And .Item(5, Count).Value <> "P" And .Item(5, Count).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Count).Value), "'", "''") & "'", "Stock_A", DS)
                    ' The Stock_C rows for the item's Stock_A Number are read as its components,
                    ' and a component's Mensure names its section.
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For II = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(II).Item("Mensure").ToString = Section Then
                            .RowCount = .RowCount + 1
                            ' Column 4 of the parent line serves as a counter of components sent
                            ' to this section.
                            .Item(4, Count).Value = Val(.Item(4, Count).Value) + 1
                            ' Temporary rows carry a run of Z characters in column 0, so the
                            ' descending sort below brings them to the top for removal.
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(II).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(II).Item("Name").ToString & " *"
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(II).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(II).Item("Color").ToString
                            ' A component's quantity is per unit of the parent: 2 per unit for 3
                            ' units gives 6.
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(II).Item("Qty").ToString) * Val(.Item(8, Count).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, Count).Value
                        End If
                    Next
                    ' When the counter equals the number of components, the parent itself is
                    ' marked 'P' and column 4 gets its Source back; otherwise the count stays in
                    ' column 4.
                    If Val(.Item(4, Count).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, Count).Value = "P"
                        .Item(4, Count).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            ' Sorting by column 7 groups the lines, so a 10-point gap can separate the groups.
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For Count = 0 To .RowCount - 1
                ' Lines of this section not yet marked 'P' or 'PP' are drawn and marked 'P'.
                If .Item(2, Count).Value <> "" And .Item(6, Count).Value = Section And .Item(5, Count).Value <> "P" And .Item(5, Count).Value <> "PP" Then
                    If .Item(7, Count).Value <> Str Then
                        ' No gap comes before the first group, which is detected by Str still
                        ' holding its starting value "First".
                        If Str <> "First" Then i += 10
                        Str = .Item(7, Count).Value
                    End If
                    .Item(5, Count).Value = "P"
                    Cat += Val(.Item(8, Count).Value)
                    ' Users_Check(27) adds a line with the English name, and a note in column 15
                    ' adds one more line. Row heights are then 60 or 90 points, against 30 or 60
                    ' otherwise.
                    If Users_Check(27) Then
                        If .Item(15, Count).Value <> "" Then
                            HH = 90
                        Else
                            HH = 60
                        End If
                        ''Section
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, HH))
                        aFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, Count).Value, aFontB, Brushes.Black, New RectangleF(5, i, 40, 30), aFormat)
                        aFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Count).Value, aFontB3, Brushes.Black, New RectangleF(45, i, 175, 30), aFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, HH))
                        aFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, Count).Value, aFontB3, Brushes.Black, New RectangleF(220, i, 50, HH), aFormat)
                        If .Item(18, Count).Value <> "" Then
                            aFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, Count).Value, aFontB3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), aFormat)
                        End If
                        i += 30
                        If .Item(15, Count).Value <> "" Then
                            aFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Count).Value, aFontB3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), aFormat)
                            i += 30
                        End If
                    Else
                        If .Item(15, Count).Value <> "" Then
                            HH = 60
                        Else
                            HH = 30
                        End If
                        ''Section
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, HH))
                        aFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, Count).Value, aFontB, Brushes.Black, New RectangleF(5, i, 40, 30), aFormat)
                        aFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Count).Value, aFontB3, Brushes.Black, New RectangleF(45, i, 175, 30), aFormat)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, HH))
                        aFormat.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, Count).Value, aFontB3, Brushes.Black, New RectangleF(220, i, 50, HH), aFormat)
                        If .Item(15, Count).Value <> "" Then
                            aFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Count).Value, aFontB3, Brushes.Black, New RectangleF(5, i + 30, 215, 30), aFormat)
                            i += 30
                        End If
                    End If
                    i += 30

                End If
            Next

            ' The descending sort puts the Z-marked rows first, and the loop removes row 0 while
            ' it carries the marker, up to RowCount times.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For Count = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next

            ' Sorting by the saved index in column 16 restores the original line order.
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With
        aFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        ' Cat totals the quantities drawn on this ticket.
        e.Graphics.DrawString(Cat, aFontB, Brushes.Black, New RectangleF(220, i, 50, 20), aFormat)
        If Not Send Then
            aFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", aFontB, Brushes.Black, New RectangleF(5, i, 265, 20), aFormat)
        Else
            aFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", aFontB, Brushes.Black, New RectangleF(5, i, 265, 20), aFormat)
        End If
        aFormat.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, aFontB, Brushes.Black, New RectangleF(5, i + 20, 265, 20), aFormat)

        If Note.Text.Trim <> "" Then
            aFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, aFont, Brushes.Black, New RectangleF(5, i + 40, 265, 40), aFormat)
            i += 40
        End If

        ' Lists the other sections from Sections after "* Also", for example "* Also Bar - Grill
        ' *".
        gStr = ""
        For AA As Integer = 0 To Sections.Items.Count - 1
            If Sections.Items.Item(AA) <> Section Then
                If gStr = "" Then
                    gStr = "* Also " & Sections.Items.Item(AA)
                Else
                    gStr = gStr & " - " & Sections.Items.Item(AA)
                End If
            End If
        Next
        If gStr <> "" Then gStr = gStr & " *" : e.Graphics.DrawString(gStr, aFontB, Brushes.Black, New RectangleF(5, i + 40, 265, 20), aFormat)

        e.HasMorePages = False
    End Sub



    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' Draws a source ticket, built like PrintPageHandler3 but filtered on column 4 (Source)
        ' and marking lines 'PP'. Only 'PP' lines are skipped here, so a line marked 'P' by a
        ' section ticket can still print on its source ticket, while a 'PP' line is skipped by
        ' both handlers. Components are matched by the Source in their own Stock_A row.
        On Error Resume Next
        Dim T As String = "First"
        Dim iTot As Double = 0.0
        Dim iHead As Integer = 0
        Dim FontBody, FontBody7, FontBody5, FontBody4 As Font
        FontBody = New Font("Tahoma", 8)
        FontBody7 = New Font("Tahoma", 8, FontStyle.Bold)
        FontBody5 = New Font("Tahoma", 14, FontStyle.Bold)
        FontBody4 = New Font("Tahoma", 10, FontStyle.Bold)

        Dim format5 As New StringFormat()
        format5.Alignment = StringAlignment.Center
        format5.LineAlignment = StringAlignment.Center
        format5.Trimming = StringTrimming.EllipsisCharacter
        format5.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontBody5, Brushes.Black, New Rectangle(5, 60, 265, 20), format5)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FontBody, Brushes.Black, New Rectangle(5, 80, 265, 15), format5)
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** DELIVERY ***", FontBody5, Brushes.Black, New Rectangle(5, 95, 265, 30), format5)
        End If

        gStr1 = ""
        For i As Integer = 0 To DG1.RowCount - 1
            ' " - Completion" appears when a line of this source is already marked 'PP'.
            If DG1.Item(4, i).Value = Source And DG1.Item(5, i).Value = "PP" Then
                gStr1 = " - Completion"
                Exit For
            End If
        Next
        format5.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & PayTime.Text & gStr1, FontBody5, Brushes.Black, 20, 130, format5)
        format5.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Source & "*", FontBody7, Brushes.Black, New Rectangle(5, 140, 260, 20), format5)
        format5.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        e.Graphics.DrawString("Customer : " & Customer.Text, FontBody7, Brushes.Black, New Rectangle(5, 160, 260, 30), format5)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 215, 20))
        format5.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", FontBody7, Brushes.Black, New Rectangle(5, 190, 215, 20), format5)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, 190, 50, 20))
        format5.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", FontBody7, Brushes.Black, New Rectangle(220, 190, 50, 20), format5)
        i = 210
        With DG1
            For j = 0 To .RowCount - 1
                .Item(16, j).Value = j
            Next
            For j = 0 To .RowCount - 1
                If .Item(2, j).Value <> "" And CBool(.Item(17, j).Value) And .Item(5, j).Value <> "PP" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, j).Value), "'", "''") & "'", "Stock_A", DS)
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For k As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        DS.Tables("Stock_A").Clear()
                        ' Stock_A is cleared and read again for each component, to get that
                        ' component's Source.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & DS.Tables("Stock_C").Rows(k).Item("Code").ToString.Replace("'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows(0).Item("Source").ToString = Source Then
                            .RowCount += 1
                            .Item(4, j).Value = Val(.Item(4, j).Value) + 1
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(k).Item("Name").ToString & " *"
                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Color").ToString
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(k).Item("Qty").ToString) * Val(.Item(8, j).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, j).Value
                        End If
                    Next
                    ' When the counter equals the number of components, the parent is marked 'PP'
                    ' and its Source is read again into column 4.
                    If Val(.Item(4, j).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, j).Value = "PP"
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, j).Value), "'", "''") & "'", "Stock_A", DS)
                        .Item(4, j).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
            For j = 0 To .RowCount - 1
                If .Item(2, j).Value <> "" And .Item(4, j).Value = Source And .Item(5, j).Value <> "PP" Then
                    If .Item(7, j).Value <> T Then
                        If T <> "First" Then i += 10
                        T = .Item(7, j).Value
                    End If
                    .Item(5, j).Value = "PP"
                    iTot += Val(.Item(8, j).Value)
                    If Users_Check(27) = True Then
                        If .Item(15, j).Value <> "" Then
                            iHead = 90
                        Else
                            iHead = 60
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, iHead))
                        format5.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, j).Value, FontBody7, Brushes.Black, New Rectangle(5, i, 40, 30), format5)
                        format5.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, j).Value, FontBody4, Brushes.Black, New Rectangle(45, i, 175, 30), format5)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, iHead))
                        format5.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, j).Value, FontBody4, Brushes.Black, New Rectangle(220, i, 50, iHead), format5)
                        If .Item(18, j).Value <> "" Then
                            format5.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, j).Value, FontBody4, Brushes.Black, New Rectangle(5, i + 30, 215, 30), format5)
                        End If
                        i += 30
                        If .Item(15, j).Value <> "" Then
                            format5.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, j).Value, FontBody4, Brushes.Black, New Rectangle(5, i + 30, 215, 30), format5)
                            i += 30
                        End If
                    Else
                        If .Item(15, j).Value <> "" Then
                            iHead = 60
                        Else
                            iHead = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 215, iHead))
                        format5.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(2, j).Value, FontBody7, Brushes.Black, New Rectangle(5, i, 40, 30), format5)
                        format5.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, j).Value, FontBody4, Brushes.Black, New Rectangle(45, i, 175, 30), format5)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, iHead))
                        format5.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, j).Value, FontBody4, Brushes.Black, New Rectangle(220, i, 50, iHead), format5)
                        If .Item(15, j).Value <> "" Then
                            format5.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, j).Value, FontBody4, Brushes.Black, New Rectangle(5, i + 30, 215, 30), format5)
                            i += 30
                        End If
                    End If
                    i += 30
                End If
            Next
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For j = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With
        format5.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        e.Graphics.DrawString(iTot, FontBody7, Brushes.Black, New Rectangle(220, i, 50, 20), format5)
        If Send = False Then
            format5.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", FontBody7, Brushes.Black, New Rectangle(5, i, 265, 20), format5)
        Else
            format5.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", FontBody7, Brushes.Black, New Rectangle(5, i, 265, 20), format5)
        End If
        format5.Alignment = StringAlignment.Center

        ' The time line shows the waiter when one is set, otherwise just the time.
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, FontBody7, Brushes.Black, New Rectangle(5, i + 20, 265, 20), format5)
        If Note.Text.Trim <> "" Then
            format5.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, FontBody, Brushes.Black, New Rectangle(5, i + 40, 265, 40), format5)
            i += 40
        End If

        gStr = ""
        For j As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(j) <> Source Then
                If gStr = "" Then
                    gStr = "* Also " & Sources.Items(j)
                Else
                    gStr = gStr & " - " & Sources.Items(j)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " *"
            e.Graphics.DrawString(gStr, FontBody7, Brushes.Black, New Rectangle(5, i + 40, 265, 20), format5)
        End If

        e.HasMorePages = False


    End Sub


        ''' <summary>
        ''' Draws the order copy without prices: the header, number and payment type, customer and
        ''' address, then Description, Qty and Code for each line, followed by the copy count, time,
        ''' note and footer. Like the receipt, it increments CPay for a saved order, and it labels
        ''' the copy "Order n Copy" whatever Send is.
        ''' </summary>
        Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
            e.Graphics.PageUnit = GraphicsUnit.Point

            On Error Resume Next

            Dim PrntFont, PrntFont1, GFont As Font

            PrntFont = New Font("Tahoma", 8)
            PrntFont1 = New Font("Tahoma", 8, FontStyle.Bold)
            GFont = New Font("Tahoma", 14, FontStyle.Bold)

            Dim format = New StringFormat
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            format.Trimming = StringTrimming.EllipsisCharacter

            If IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
                e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
                i = 110

            Else
                i = 10

            End If

            format.Alignment = StringAlignment.Center

            If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(0), GFont, Brushes.Black, New RectangleF(5, i, 265, 20), format)
                i = i + 20
            End If

            If Users_ACC_T_Users_Header(1) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(1), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                i = i + 15
            End If

            If Users_ACC_T_Users_Header(2) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(2), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                i = i + 15
            End If

            If Users_ACC_T_Users_Header(3) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(3), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                i = i + 15
            End If

            If Users_ACC_T_Users_Header(4) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Header(4), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                i = i + 15
            End If

            If CheckL16.Checked = True Then
                e.Graphics.DrawString("*** DELIVERY ***", GFont, Brushes.Black, New RectangleF(5, i, 265, 30), format)
                i = i + 30
            End If

            format.Alignment = StringAlignment.Near
            i = i + 10
            e.Graphics.DrawString("No : " & PayTime.Text, GFont, Brushes.Black, 20, i, format)


            If PayE = "Cash" Then
                e.Graphics.DrawString("(CASH)", PrntFont, Brushes.Black, 220, i, format)
            ElseIf PayE = "Credit" Then
                e.Graphics.DrawString("(CREDIT CARD)", PrntFont, Brushes.Black, 180, i, format)
            ElseIf PayE = "Debit" Then
                e.Graphics.DrawString("(CREDIT)", PrntFont, Brushes.Black, 200, i, format)
            End If

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))

            e.Graphics.DrawString("Customer : " & Customer.Text, PrntFont1, Brushes.Black, New RectangleF(5, i + 20, 260, 30), format)

            i = i + 50

            gStr = Note.Text

            ' NoName is compared with the text 'False' on DatabaseType 0 and with the Boolean
            ' False on types 1 and 2; the address prints only for an account or customer whose
            ' NoName is false.
            If PayE = "Debit" And gStr = "" Then
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [NoName] = 'False'", "ACC_A", DS)
                ElseIf DatabaseType = 1 Or DatabaseType = 2 Then
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [NoName] = False", "ACC_A", DS)
                End If

                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString

                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr6").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                    End If
                End If
                DS.Clear()

            ElseIf NCustomer <> 0 And gStr = "" Then
                If DatabaseType = 0 Then
                    Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [NoName] = 'False'", "ACC_B", DS)
                ElseIf DatabaseType = 1 Or DatabaseType = 2 Then
                    Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [NoName] = False", "ACC_B", DS)
                End If

                If DS.Tables("ACC_B").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_B").Rows(0).Item("Addr3").ToString

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr4").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr5").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Addr6").ToString
                    End If

                    If gStr <> "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = gStr & " / " & DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    ElseIf gStr = "" And DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString <> "" Then
                        gStr = DS.Tables("ACC_B").Rows(0).Item("Phone3").ToString
                    End If
                End If
                DS.Clear()

            End If

            If gStr <> "" Then
                format.Alignment = StringAlignment.Center
                e.Graphics.DrawString(gStr, PrntFont, Brushes.Black, New RectangleF(5, i, 265, 40), format)
                i = i + 40
            End If


            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, 20))

            format.Alignment = StringAlignment.Center

            e.Graphics.DrawString("Description", PrntFont1, Brushes.Black, New RectangleF(5, i, 180, 20), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, 20))


            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Qty", PrntFont1, Brushes.Black, New RectangleF(185, i, 30, 20), format)

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, 20))


            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Code", PrntFont1, Brushes.Black, New RectangleF(215, i, 55, 20), format)

            i = i + 20

            Dim ii, j As Integer
            With DG1
                For ii = 0 To .RowCount - 1
                    If .Item(2, ii).Value <> "" Then

                        ' Lines with discount -1 and price 0 jump to NextRec and are left off, as
                        ' on the receipt.
                        If Val(.Item(10, ii).Value) = -1 And Val(.Item(12, ii).Value) = 0 Then
                            GoTo NextRec
                        End If

                        If Users_Check(27) = True Then

                            If .Item(15, ii).Value <> "" Then
                                j = 60
                            Else
                                j = 40
                            End If

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, j))
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, ii).Value, PrntFont, Brushes.Black, New RectangleF(5, i, 180, 20), format)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, j))

                            format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, ii).Value, PrntFont1, Brushes.Black, New RectangleF(185, i, 30, j), format)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, j))

                            format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, ii).Value, PrntFont1, Brushes.Black, New RectangleF(215, i, 55, j), format)
                            ' With Users_Check(27), the English name is read from Stock_A for the
                            ' line's code.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, ii).Value.ToString, "'", "''") & "'", "Stock_A", DS)
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                format.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, PrntFont, Brushes.Black, New RectangleF(5, i + 20, 180, 20), format)
                            End If
                            DS.Clear()

                            i = i + 20
                            If .Item(15, ii).Value <> "" Then
                                format.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, ii).Value, PrntFont, Brushes.Black, New RectangleF(5, i + 20, 180, 20), format)
                                i = i + 20
                            End If
                        Else
                            If .Item(15, ii).Value <> "" Then
                                j = 40
                            Else
                                j = 20
                            End If

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 180, j))
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, ii).Value, PrntFont, Brushes.Black, New RectangleF(5, i, 180, 20), format)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(185, i, 30, j))

                            format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, ii).Value, PrntFont1, Brushes.Black, New RectangleF(185, i, 30, j), format)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(215, i, 55, j))

                            format.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, ii).Value, PrntFont1, Brushes.Black, New RectangleF(215, i, 55, j), format)
                            If .Item(15, ii).Value <> "" Then
                                format.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, ii).Value, PrntFont, Brushes.Black, New RectangleF(5, i + 20, 180, 20), format)
                                i = i + 20
                            End If
                        End If

                        i = i + 20
                    End If
NextRec:
                Next
            End With

            ' As on the receipt, a saved order's copy count is incremented and stored.
            If NumRec <> 0 Then
                CPay = CPay + 1
                Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
            End If
            format.Alignment = StringAlignment.Near

            e.Graphics.DrawString("Order " & CPay & " Copy", PrntFont1, Brushes.Black, New RectangleF(5, i, 265, 20), format)

            format.Alignment = StringAlignment.Center
            gStr = DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString & " - " & Users_UserName
            e.Graphics.DrawString(gStr, PrntFont1, Brushes.Black, New RectangleF(5, i + 20, 265, 20), format)

            i = i + 40

            If Note.Text.Trim <> "" Then
                format.Alignment = StringAlignment.Center
                e.Graphics.DrawString(Note.Text, PrntFont, Brushes.Black, New RectangleF(5, i, 265, 40), format)
                i = i + 40
            End If

            format.Alignment = StringAlignment.Center
            For j = 0 To 4
                If Users_ACC_T_Users_Footer(j) <> "" Then
                    e.Graphics.DrawString(Users_ACC_T_Users_Footer(j), PrntFont, Brushes.Black, New RectangleF(5, i, 265, 15), format)
                    i = i + 15
                End If
            Next
            e.HasMorePages = False

        End Sub

    ''' <summary>
    ''' Draws a cancel slip for the section in Section: the header, the invoice number (NumInv, or
    ''' PayTime when NumInv is empty), the customer, the section name with "Cancel Order", and the
    ''' time with the waiter.
    ''' </summary>
    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim DefaultFont As New Font("Tahoma", 8)
        Dim BoldFont As New Font("Tahoma", 8, FontStyle.Bold)
        Dim ExtraBoldFont As New Font("Tahoma", 14, FontStyle.Bold)
        Dim F1 As New StringFormat
        F1.Alignment = StringAlignment.Center
        F1.LineAlignment = StringAlignment.Center
        F1.Trimming = StringTrimming.EllipsisCharacter
        F1.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), ExtraBoldFont, Brushes.Black, New RectangleF(5, 60, 265, 20), F1)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), DefaultFont, Brushes.Black, New RectangleF(5, 80, 265, 15), F1)
        F1.Alignment = StringAlignment.Near
        If NumInv.Text = "" Then
            e.Graphics.DrawString("Invoice No : " & PayTime.Text, ExtraBoldFont, Brushes.Black, 20, 100, F1)
        Else
            e.Graphics.DrawString("Invoice No : " & NumInv.Text, ExtraBoldFont, Brushes.Black, 20, 100, F1)
        End If

        e.Graphics.DrawString("Customer : " & Customer.Text, ExtraBoldFont, Brushes.Black, 20, 130, F1)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        F1.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", BoldFont, Brushes.Black, New RectangleF(5, 160, 260, 30), F1)
        F1.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Cancel Order", BoldFont, Brushes.Black, New RectangleF(5, 160, 260, 30), F1)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))
        F1.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text

        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, BoldFont, Brushes.Black, New RectangleF(5, 190, 265, 20), F1)
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Moves the lines that have an item code into OldDG and clears DG1 for the next part of the
    ''' same order; the button turns yellow while lines are held. SS_Save puts the held lines back
    ''' at the top of DG1 before saving, and Fill_Card discards them.
    ''' </summary>
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next
        Dim I, II As Integer
        With OldDG
            For I = 0 To CInt(DG1.RowCount - 1)
                If DG1.Item(2, I).Value <> "" Then
                    .RowCount += 1
                    CmdAddOrder.BackColor = Color.Yellow
                    .Item(0, .RowCount - 1).Value = DG1.Item(0, I).Value
                    .Item(1, .RowCount - 1).Value = DG1.Item(1, I).Value
                    .Item(2, .RowCount - 1).Value = DG1.Item(2, I).Value
                    .Item(3, .RowCount - 1).Value = DG1.Item(3, I).Value
                    .Item(4, .RowCount - 1).Value = DG1.Item(4, I).Value
                    .Item(5, .RowCount - 1).Value = DG1.Item(5, I).Value

                    .Item(6, .RowCount - 1).Value = DG1.Item(6, I).Value
                    .Item(7, .RowCount - 1).Value = DG1.Item(7, I).Value
                    .Item(8, .RowCount - 1).Value = DG1.Item(8, I).Value

                    .Item(9, .RowCount - 1).Value = DG1.Item(9, I).Value
                    .Item(10, .RowCount - 1).Value = DG1.Item(10, I).Value
                    .Item(11, .RowCount - 1).Value = DG1.Item(11, I).Value
                    .Item(12, .RowCount - 1).Value = DG1.Item(12, I).Value
                    .Item(13, .RowCount - 1).Value = DG1.Item(13, I).Value
                    .Item(14, .RowCount - 1).Value = DG1.Item(14, I).Value
                    .Item(15, .RowCount - 1).Value = DG1.Item(15, I).Value
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, I).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, I).Value
                    .Item(19, .RowCount - 1).Value = DG1.Item(19, I).Value

                End If
            Next
            ' RemoveAt(0), repeated as many times as the row count read at the start, empties DG1;
            ' 50 blank rows are then added.
            For II = 0 To CInt(DG1.RowCount - 1)
                DG1.Rows.RemoveAt(0)
            Next
            DG1.RowCount += 50
            SumNumbers()
        End With
    End Sub
    ''' <summary>
    ''' Opens the draft list FrmSME1 for CodeInv 10 and, after OK, loads the record whose number is
    ''' in T_NumRec.
    ''' </summary>
    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim TFrm As New FrmSME1
        TFrm.CodeInv = 10
        TFrm.tFoFo = 0
        If TFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Drafts and invoices set the item-entry flag from different sources. Drafts use
            ' Users_CheckL(102), and invoices use ELVIZA22.
            New_Edit(18) = Users_CheckL(102)
            ' dano = False keeps the totals idle until Fill_Card has loaded the record.
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub
    ''' <summary>
    ''' Opens the invoice list FrmSME2 for CodeInv 10 and, after OK, loads the record whose number
    ''' is in T_NumRec.
    ''' </summary>
    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim TFrm As New FrmSME2
        TFrm.CodeInv = 10
        If TFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = ELVIZA22
            dano = False
            NumRec = T_NumRec
            Fill_Card()
        End If
    End Sub
    ''' <summary>
    ''' Rounds the net to a multiple of Users_ACC_T_Num7 and keeps the difference in Payment.
    ''' SumNumbers adds Payment into later totals until Label20 or Label1 resets it to 0. Example: a
    ''' net of 98.7 with Num7 1 gives Payment 0.3 and a net of 99.
    ''' </summary>
    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(CDbl(Val(Total.Text)) - CDbl(Val(SolH.Text)) + CDbl(Val(SolOther.Text)), Users_Digits)
        Else
            SolNet.Text = Math.Round(CDbl(Val(Total.Text)) + CDbl(Val(MVAT.Text)) + CDbl(Val(SolOther.Text)) - CDbl(Val(SolH.Text)), Users_Digits)
        End If
        Payment = Math.Round((Math.Round(CDbl(Val(SolNet.Text)) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - CDbl(Val(SolNet.Text)), Users_Digits)
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(CDbl(Val(Total.Text)) - CDbl(Val(SolH.Text)) + Payment + CDbl(Val(SolOther.Text)), Users_Digits)
        Else
            SolNet.Text = Math.Round(CDbl(Val(Total.Text)) + CDbl(Val(MVAT.Text)) + Payment + CDbl(Val(SolOther.Text)) - CDbl(Val(SolH.Text)), Users_Digits)
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Opens the cash drawer. "Printer" in NumDoc1 calls OpenCashdrawer; any other non-empty value
    ''' is taken as a serial port name, and a one-character command is written to it. Port errors
    ''' are swallowed by the empty Catch.
    ''' </summary>
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_ACC_T_NumDoc1 = "Printer" Then
            OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Dim COMPort As New SerialPort
                COMPort.PortName = Users_ACC_T_NumDoc1
                COMPort.Open()
                Dim cmd As String = "o"
                COMPort.Write(cmd)
                COMPort.Close()
                COMPort.Dispose()
            Catch ex As Exception
            End Try
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Closes the form, saving first when the settings ask for it. With Users_Check(12), a saved
    ''' order is saved silently and the form closes only if the save succeeds. With Users_Check(3),
    ''' the user is asked: Yes saves, No closes without saving and Cancel keeps the form open.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then
            Ok = True
            ' The arguments 0 and 1 convert to IsRef False and Net True.
            S_Save(0, 1)
            If Ok = True Then
                Me.Close()
            End If
        ElseIf Users_Check(12) And NumRec = 0 Then
            Me.Close()
        ElseIf CmdCash.Enabled And Users_Check(3) Then
            Dim z = MsgBox(LMessage(17), vbYesNoCancel + vbQuestion, STitle)
            If z = vbCancel Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If z = vbYes Then
                    S_Save(0, 1)
                End If
                Me.Cursor = Cursors.Default
                If Ok = True Then
                    Me.Close()
                End If
            End If
        Else
            Me.Close()
        End If
    End Sub

    ' sender is an Object so AddressOf ButtonHandler fits EventHandler as it is; converting to a Button
    ' parameter needs a lambda, which VB refuses in the On Error Resume Next subs that add it.
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' Routes clicks by button Name. A main group shows its groups, Return goes back to the
        ' main groups, a group shows its items, and an item is added to the order. Before a
        ' clicked group button turns cyan, the Panel2 buttons get their saved colours back from
        ' Tag; item buttons turn yellow instead. sender is late-bound, so Name, Text and TabIndex
        ' are looked up at run time.
        If sender.Name = "btn_Main_Group" Then
            For Each Btn As Button In Panel2.Controls
                Btn.BackColor = CType(Btn.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Read_Groups(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then
            For Each Btn As Button In Panel2.Controls
                Btn.BackColor = CType(Btn.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Read_Main_Groups()
            GroupBox4.Text = " Products "
        ElseIf sender.Name = "btn_Group" Then
            For Each Btn As Button In Panel2.Controls
                Btn.BackColor = CType(Btn.Tag, Color)
            Next
            sender.BackColor = Color.Cyan
            Read_Items(sender.Text)
            GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) Then
            For Each Btn As Button In Panel1.Controls
                Btn.BackColor = CType(Btn.Tag, Color)
            Next
            sender.BackColor = Color.Yellow
            ' TabIndex holds the Stock_A Number set by Read_Items.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' Is_Scale 0 lets Add_To_DG1 merge the item into an existing line with the same code.
            Is_Scale = 0
            Add_To_DG1()
            DS.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Keyboard shortcuts: F10 cash sale, Alt+Z draft, F9 new order, Alt+C receipt, Alt+S rounding,
    ''' Alt+X cash drawer, Alt+D exit, F11 find next and F12 exit. F10, Alt+Z, F9, Alt+C and Alt+S
    ''' first check the matching button's state, so those shortcuts follow the same permissions as
    ''' the buttons.
    ''' </summary>
    Private Sub FrmSNE3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 And CmdCash.Enabled Then
            CmdCashs()
        ElseIf e.Alt And e.KeyCode = Keys.Z And CmdDraftSave.Enabled Then
            CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            ' F9 focuses CmdNew and sends Enter, so the button's own Click handler runs.
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.Alt And e.KeyCode = Keys.C And CmdPrint1.Enabled Then
            Dim P1 As New Printing.PrintDocument
            tColor = 0
            tMensure = 0
            P1.PrinterSettings.PrinterName = Users_Text01
            AddHandler P1.PrintPage, AddressOf PrintPageHandler2
            P1.Print()
            RemoveHandler P1.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.S And CmdRound.Enabled And CmdRound.Visible = True Then
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(CDbl(Val(Total.Text)) - CDbl(Val(SolH.Text)) + CDbl(Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round(CDbl(Val(Total.Text)) + CDbl(Val(MVAT.Text)) + CDbl(Val(SolOther.Text)) - CDbl(Val(SolH.Text)), Users_Digits)
            End If
            Payment = Math.Round((Math.Round(CDbl(Val(SolNet.Text)) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - CDbl(Val(SolNet.Text)), Users_Digits)
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(CDbl(Val(Total.Text)) - CDbl(Val(SolH.Text)) + Payment + CDbl(Val(SolOther.Text)), Users_Digits)
            Else
                SolNet.Text = Math.Round(CDbl(Val(Total.Text)) + CDbl(Val(MVAT.Text)) + Payment + CDbl(Val(SolOther.Text)) - CDbl(Val(SolH.Text)), Users_Digits)
            End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.X Then
            If Users_ACC_T_NumDoc1 = "Printer" Then
                OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim COMPort As New SerialPort
                    COMPort.PortName = Users_ACC_T_NumDoc1
                    COMPort.Open()
                    Dim cmd As String = "o"
                    COMPort.Write(cmd)
                    COMPort.Close()
                    COMPort.Dispose()
                Catch ex As Exception
                End Try
            End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.D Then
            ' Same save-before-exit logic as CmdExit_Click.
            If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then
                Ok = True
                S_Save(0, 1)
                If Ok = True Then
                    Me.Close()
                End If
            ElseIf Users_Check(12) And NumRec = 0 Then
                Me.Close()
            ElseIf CmdCash.Enabled And Users_Check(3) Then
                Dim z = MsgBox(LMessage(17), vbYesNoCancel + vbQuestion, STitle)
                If z = vbCancel Then
                    Exit Sub
                Else
                    Ok = True
                    Me.Cursor = Cursors.WaitCursor
                    If z = vbYes Then
                        S_Save(0, 1)
                    End If
                    Me.Cursor = Cursors.Default
                    If Ok = True Then
                        Me.Close()
                    End If
                End If
            Else
                Me.Close()
            End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            Dim I, J As Integer
            J = DG1.CurrentCell.ColumnIndex + 1
            For I = DG1.CurrentRow.Index To DG1.RowCount - 1
                For J = J To DG1.ColumnCount - 1
                    If Not DG1.Columns(J).Visible Then Continue For
                    Ok = InStr(CStr(DG1.Rows(I).Cells(J).FormattedValue), SFind)
                    If Ok Then
                        DG1.Rows(I).Cells(J).Selected = True
                        DG1.Focus()
                        Exit Sub
                    End If
                Next J
                J = 0
            Next I
        ElseIf e.KeyCode = Keys.F12 Then
            ' F12 triggers CmdExit by sending Enter to the focused button.
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' Takes the record to show from T_NumRec, sizes the layout and builds the group buttons, then
    ''' loads the order. dano starts False so nothing recalculates before Fill_Card runs.
    ''' </summary>
    Private Sub FrmSNE3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        NumRec = T_NumRec
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        SFind = ""
        Auto_Size()
        Fill_Card()
    End Sub
    ''' <summary>
    ''' Releases the pole port and resets the second screen with Set_Size(0), the counterpart of
    ''' Set_Size(1) in Open_Pole.
    ''' </summary>
    Private Sub FrmSNE3_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(0)
        End If
    End Sub
    ''' <summary>
    ''' Switching between VAT-inclusive and VAT-exclusive recomputes the line VAT and the net;
    ''' SumNumbers returns at once during loading.
    ''' </summary>
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        SumNumbers()
    End Sub
    ''' <summary>
    ''' One handler serves the three editable amounts. The dano test stops the calls that would come
    ''' from SumNumbers writing these boxes itself.
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, MVAT.TextChanged, SolOther.TextChanged
        If dano Then SumNumbers()
    End Sub

#Region "Add_To_DG1"
    ''' <summary>
    ''' Adds the Stock_A item in DS row 0 to the grid; callers load Stock_A into DS before calling
    ''' and clear it afterwards. Outside scale mode, an unsent line with the same code and no note
    ''' gets one more unit, or one less in return mode. Otherwise a new line is filled after the
    ''' last line that has a code. A scale barcode sets the quantity from its weight or its price.
    ''' </summary>
    Private Sub Add_To_DG1()
        On Error Resume Next
        Dim dg As DataGridView, K As Integer
        dg = DG1
        ' An empty grid gets one row, so there is a current row to work from.
        If dg.RowCount = 0 Then dg.Rows.Insert(0)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            dg.Focus()
            i = dg.CurrentRow.Index
            Ok = False
            '***********************************
            If Not Is_Scale Then
                ' The scan also records in i the last row that has a code; a new line goes below
                ' it.
                For K = 0 To dg.RowCount - 1
                    If dg.Item(2, K).Value <> "" Then i = K
                    ' Lines already sent to the kitchen ('P' or 'PP') and lines with a note are
                    ' not merged into, so a repeated item gets its own line in those cases.
                    If dg.Item(5, K).Value <> "P" And dg.Item(5, K).Value <> "PP" _
                        And dg.Item(2, K).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString And dg.Item(15, K).Value = "" Then
                        j = K : Ok = True : Exit For
                    End If
                Next
            End If
            '*******************************
            If Ok = True Then
                ' CheckBox1, which Ref turns on for orders with a negative quantity, makes added
                ' items count down.
                If CheckBox1.Checked = True Then
                    dg.Item(8, j).Value = Val(dg.Item(8, j).Value) - 1
                Else
                    dg.Item(8, j).Value = Val(dg.Item(8, j).Value) + 1
                End If
                ' Sum_Qty runs with column 8 of the merged row current, then the cursor goes back
                ' to the last row that has a code.
                dg.CurrentCell = dg.Rows(j).Cells(8)
                Sum_Qty(dg.CurrentCell.ColumnIndex, dg.CurrentRow.Index)
                dg.CurrentCell = dg.Rows(i).Cells(8)
                i = j
            Else
                ' A row that already has a code gets a new row inserted below it, while an empty
                ' row is filled in place.
                If dg.Item(2, i).Value <> "" Then
                    i = i + 1 : dg.Rows.Insert(i)
                End If
                dg.CurrentCell = dg.Rows(i).Cells(8)
                ' The stock column takes Users_Stock only when it is empty.
                If dg.Item(0, i).Value = "" Then dg.Item(0, i).Value = Users_Stock
                dg.Item(1, i).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                dg.Item(2, i).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                dg.Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                dg.Item(4, i).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                    dg.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                Else
                    dg.Item(9, i).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                End If
                dg.Item(6, i).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                dg.Item(7, i).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                dg.Item(10, i).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                dg.Item(11, i).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                dg.Item(12, i).Value = Get_UPrice(dg.Item(2, i).Value, SCode, dg.Item(9, i).Value, TSale.Text, SolM, SMoney, True)
                dg.Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                dg.Item(18, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                dg.Item(19, i).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString
                If CheckBox1.Checked = True Then
                    dg.Item(8, i).Value = -1
                Else
                    dg.Item(8, i).Value = 1
                End If
                ' Scale barcodes: when the barcode has no price, the quantity is the weight
                ' BarCode_Kg. When it has a price, a zero unit price is replaced by it; otherwise
                ' the quantity becomes barcode price / unit price rounded to 3 places, for example
                ' 12 / 8 = 1.5.
                If Is_Scale Then
                    If Val(BarCode_Price) = 0 Then
                        dg.Item(8, i).Value = Val(dg.Item(8, i).Value) * Val(BarCode_Kg)
                    Else
                        If Val(dg.Item(12, i).Value) = 0 Then
                            dg.Item(12, i).Value = Val(BarCode_Price)
                            dg.Item(13, i).Value = Val(BarCode_Price)
                        Else
                            dg.Item(8, i).Value = Val(dg.Item(8, i).Value) * Math.Round((Val(BarCode_Price) / Val(dg.Item(12, i).Value)), 3)
                        End If
                    End If
                End If
                Sum_Qty(dg.CurrentCell.ColumnIndex, dg.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
        dg = Nothing

    End Sub
#End Region
#Region "BBarCode_KeyDown"
    ''' <summary>
    ''' Enter in the barcode box looks the text up in Stock_A by exact Serial1, Serial2, Code, NameA
    ''' or NameE and adds the first match to the grid. When nothing matches, Beep.Wav from the
    ''' program folder is played. The box is cleared either way.
    ''' </summary>
    Private Sub BBarCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            Dim sKey As String = Replace(BBarCode.Text, "'", "''")
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & sKey _
                      & "' Or [Serial2] = '" & sKey _
                      & "' Or [Code] = '" & sKey _
                      & "' Or [NameA] = '" & sKey _
                      & "' Or [NameE] = '" & sKey & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1()
            Else
                My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
            End If
            DS.Clear()
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub
#End Region
#Region "NumInv_KeyDown"
    ''' <summary>
    ''' Enter acts as Tab in these header fields and moves focus to the next control.
    ''' </summary>
    Private Sub NumInv_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, SalesMan.KeyDown, SolOther.KeyDown, Customer.KeyDown, SName.KeyDown, SolH.KeyDown, MVAT.KeyDown, NumInv.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
#End Region
#Region "Text1_KeyDown"
    ''' <summary>
    ''' Keys in the text editor: Up and Down commit the value and move the grid cursor, Escape
    ''' cancels, and Enter commits and moves to the next visible column.
    ''' </summary>
    Private Sub Text1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                ' SendKeys runs after focus is back on DG1, so the arrow moves the grid cursor
                ' rather than the caret in the text box.
                SendKeys.Send("{Down}")
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            Case Keys.Return
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                ' i ends at the last column both when the loop selected that column and when no
                ' visible column followed, so in either case the cursor goes on to column 3 of the
                ' next row.
                If LastCol < (DG1.ColumnCount - 1) Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < (DG1.ColumnCount - 1)
                        i = i + 1
                        If DG1.Columns(i).Visible = True Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = (DG1.ColumnCount - 1) Then
                        ' The stock in column 0 is carried down into the next row when that row
                        ' has none.
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                Else
                    ' From the last column, Enter moves to column 3 of the next row unless this is
                    ' the bottom row.
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                End If
        End Select
    End Sub
#End Region
#Region "ACombo1_KeyDown"
    ''' <summary>
    ''' Same Enter and Escape handling as Text1_KeyDown, for the combo editor; the arrow keys stay
    ''' with the combo.
    ''' </summary>
    Private Sub ACombo1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Return
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < (DG1.ColumnCount - 1) Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < (DG1.ColumnCount - 1)
                        i = i + 1
                        If DG1.Columns(i).Visible = True Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = (DG1.ColumnCount - 1) Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub
#End Region

#Region "DG1_KeyDown"
    ''' <summary>
    ''' Grid keys: F2 edits the cell, Insert adds a row below and moves into it, and F4 opens the
    ''' item picker on column 3 or the note list on column 15. Enter moves to the next visible
    ''' column, as in Text1_KeyDown.
    ''' </summary>
    Private Sub DG1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If (DG1.RowCount > 0) Then
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.Insert Then
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
                SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                ' Row 0 is passed, but Activation_FrmBL1 works on the current row.
                Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
                If Users_Check(36) = True Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress stops the grid's own Enter handling, so only the move below
                ' happens.
                e.SuppressKeyPress = True
                If DG1.CurrentCell.ColumnIndex < (DG1.ColumnCount - 1) Then
                    i = DG1.CurrentCell.ColumnIndex
                    Do While i < (DG1.ColumnCount - 1)
                        i = i + 1
                        If DG1.Columns(i).Visible = True Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = (DG1.ColumnCount - 1) Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, (DG1.CurrentRow.Index)).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, (DG1.CurrentRow.Index)).Value = "" Then DG1.Item(0, (DG1.CurrentRow.Index)).Value = gStr
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub
#End Region
#Region "DG1_CellDoubleClick"
    ''' <summary>
    ''' Double-click does what F4 does: the item picker on column 3, the note editor on column 15.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        Select Case DG1.CurrentCell.ColumnIndex
            Case 3
                Activation_FrmBL1("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            Case 15
                If Users_Check(36) = True Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 10")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        End Select
    End Sub
#End Region
#Region "DG1_CellClick"
    ''' <summary>
    ''' Clicking another cell while an editor is open commits the edit to the cell it was opened
    ''' for.
    ''' </summary>
    Private Sub DG1_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub
#End Region
#Region "DG1_KeyPress"
    ''' <summary>
    ''' A typed character opens the editor on the current cell, and pEditGrid decides whether that
    ''' is allowed.
    ''' </summary>
    Private Sub DG1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub
#End Region
#Region "DG1_CellFormatting"
    ''' <summary>
    ''' Sets the row colours: cyan rows alternating with white.
    ''' </summary>
    Private Sub DG1_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        DG1.DefaultCellStyle.BackColor = Color.Cyan
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
#End Region
#Region "SName_KeyPress"
    ''' <summary>
    ''' Blocks the apostrophe in these text boxes, which keeps the SQL quote character out of values
    ''' they hold.
    ''' </summary>
    Private Sub SName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, SName.KeyPress, NumInv.KeyPress, Customer.KeyPress, Note.KeyPress, SalesMan.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
#End Region
#Region "SolH_KeyPress"
    ''' <summary>
    ''' Allows only backspace (8), minus (45), full stop (46) and the digits 48 to 57 in the amount
    ''' boxes.
    ''' </summary>
    Private Sub SolH_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SolOther.KeyPress, MVAT.KeyPress, SolH.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
#End Region
#Region "Label18_Click"
    ''' <summary>
    ''' Edits the waiter name on the on-screen keyboard, up to 50 characters.
    ''' </summary>
    Private Sub Label18_Click(sender As System.Object, e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim FrmKey As New FrmKey
        FrmKey.Text1.MaxLength = 50
        FrmKey.Text1.Text = SalesMan.Text
        If FrmKey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SalesMan.Text = FrmKey.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label17_Click"
    ''' <summary>
    ''' Edits the order note on the on-screen keyboard, up to 255 characters.
    ''' </summary>
    Private Sub Label17_Click(sender As System.Object, e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim FrmKey As New FrmKey
        FrmKey.Text1.MaxLength = 255
        FrmKey.Text1.Text = Note.Text
        If FrmKey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Note.Text = FrmKey.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label20_Click"
    ''' <summary>
    ''' Enters the order discount through FrmCalc when EmpChk(90) allows it. FrmCalc's Label1 marks
    ''' a percentage and its Label2 a minus sign. An amount goes into SolH with Discount 0. A
    ''' percentage goes into Discount, and SolH gets that share of Total: 10 percent of 250 gives
    ''' 25. Payment is reset, which drops any earlier rounding.
    ''' </summary>
    Private Sub Label20_Click(sender As System.Object, e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim FrmCalc As New FrmCalc
        If Val(SolH.Text) < 0 Then FrmCalc.Label2.Text = "-" Else FrmCalc.Label2.Text = ""
        FrmCalc.Label1.Text = ""
        FrmCalc.Text1.Text = SolH.Text
        If FrmCalc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Discount = 0
            Payment = 0
            If FrmCalc.Label1.Text = "" Then
                ' With Discount at 0, SumNumbers leaves this amount in SolH.
                If FrmCalc.Label2.Text = "" Then SolH.Text = Val(FrmCalc.Text1.Text) Else SolH.Text = -Val(FrmCalc.Text1.Text)
            Else
                If FrmCalc.Label2.Text = "" Then Discount = Val(FrmCalc.Text1.Text) Else Discount = -Val(FrmCalc.Text1.Text)
                ' Discount stays set, so SumNumbers recomputes SolH line by line, skipping lines
                ' with -1 in column 19.
                If Discount <> 0 Then SolH.Text = Math.Round(((Val(Total.Text) * Discount) / 100), Users_Digits)
            End If
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label1_Click"
    ''' <summary>
    ''' Sets MVAT through FrmCalc, either as the typed amount or as a percentage of Total, made
    ''' negative by the minus sign. Setting MVAT.Text fires SolH_TextChanged, so SumNumbers runs
    ''' straight after.
    ''' </summary>
    Private Sub Label1_Click(sender As System.Object, e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim FrmCalc As New FrmCalc
        If Val(MVAT.Text) < 0 Then FrmCalc.Label2.Text = "-" Else FrmCalc.Label2.Text = ""
        FrmCalc.Label1.Text = ""
        FrmCalc.Text1.Text = MVAT.Text
        If FrmCalc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Payment = 0
            If FrmCalc.Label1.Text = "" Then
                If FrmCalc.Label2.Text = "" Then MVAT.Text = Val(FrmCalc.Text1.Text) Else MVAT.Text = -Val(FrmCalc.Text1.Text)
            Else
                If FrmCalc.Label2.Text = "" Then
                    MVAT.Text = Math.Round(((Val(Total.Text) * Val(FrmCalc.Text1.Text)) / 100), Users_Digits)
                Else
                    MVAT.Text = -Math.Round(((Val(Total.Text) * Val(FrmCalc.Text1.Text)) / 100), Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label2_Click"
    ''' <summary>
    ''' Enters the delivery charge SolOther through FrmCalc. The change fires SolH_TextChanged, so
    ''' the net is recomputed at once.
    ''' </summary>
    Private Sub Label2_Click(sender As System.Object, e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Users_EmpChk(90) = False Then Exit Sub
        Dim FrmCalc As New FrmCalc
        If Val(SolOther.Text) < 0 Then FrmCalc.Label2.Text = "-" Else FrmCalc.Label2.Text = ""
        FrmCalc.Label1.Text = ""
        FrmCalc.Text1.Text = SolOther.Text
        If FrmCalc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If FrmCalc.Label2.Text = "" Then SolOther.Text = Val(FrmCalc.Text1.Text) Else SolOther.Text = -Val(FrmCalc.Text1.Text)
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "Label8_Click"
    ''' <summary>
    ''' Replaces the customer name with free text and clears the picked customer's Number and code,
    ''' so receipts no longer look up that customer's address.
    ''' </summary>
    Private Sub Label8_Click(sender As System.Object, e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim FrmKey As New FrmKey
        FrmKey.Text1.MaxLength = 255
        FrmKey.Text1.Text = Customer.Text
        If FrmKey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            NCustomer = 0
            CCode = ""
            Customer.Text = FrmKey.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
#End Region
#Region "GroupBox3_MouseDoubleClick"
    ''' <summary>
    ''' Looks up a VIP customer in ACC_B by Code or Identity, from up to 25 typed characters. A
    ''' match stores its Number in Pay and its KindR as the discount percentage, while no match
    ''' clears the VIP, the discount and SolH. Totals are recomputed either way, and an empty entry
    ''' changes nothing.
    ''' </summary>
    Private Sub GroupBox3_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim FrmKey As New FrmKey
        FrmKey.Text1.MaxLength = 25
        If FrmKey.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If FrmKey.Text1.Text = "" Then
                Exit Sub
            End If
            Dim sKey As String = Replace(FrmKey.Text1.Text, "'", "''")
            Read_To_DataSet("SELECT * FROM [ACC_B] Where [Code] = '" & sKey & "' Or [Identity] = '" & sKey & "'", "ACC_B", DS)
            If DS.Tables("ACC_B").Rows.Count > 0 Then
                Pay = DS.Tables("ACC_B").Rows(0).Item("Number").ToString
                Discount = Val(DS.Tables("ACC_B").Rows(0).Item("KindR").ToString)
                GroupBox3.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
                Customer.Text = DS.Tables("ACC_B").Rows(0).Item("Name").ToString
            Else
                Pay = 0
                Discount = 0
                SolH.Text = 0
                GroupBox3.Text = " VIP "
                Customer.Text = ""
            End If
            DS.Tables("ACC_B").Clear()
            SumNumbers()
        End If
    End Sub
#End Region
#Region "GroupBox1_MouseDoubleClick"
    ''' <summary>
    ''' Rebuilds the main-group buttons from Stock_W after FrmZNE1 closes.
    ''' </summary>
    Private Sub GroupBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim FrmZNE1 As New FrmZNE1
        FrmZNE1.ShowDialog(Me)
        For Index As Integer = 0 To GroupList.Count - 1
            GroupList(Index).Dispose()
        Next
        GroupList.Clear()
        Read_Main_Groups()
    End Sub
#End Region
End Class
