' Runs a touch-screen point-of-sale order form. Menu buttons, the barcode box or typed names put
' items into the grid DG1, and SumNumbers turns the grid into subtotal, tax and net. An order is
' stored as one Stock_F header, Stock_G lines and Stock_D price rows. Loading runs Load →
' Auto_Size (which builds the group buttons) → Fill_Card → Ref → SumNumbers. Paying runs CmdCashs,
' CmdCredit or CmdAccount → Save → S_Save → SS_Save, then a payment dialog, receipts and
' per-section or per-source tickets. Every query shares the DataSet DS, and fields such as NumRec,
' Send, Ok, PayE and dano carry state between these steps.
Imports POS.MdlConnection
Imports POS.MdlFunction
Imports System.IO.Ports
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.Compatibility
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Analog
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports ADODB
Imports POS.ClsConnection
Imports POS.Exchange
Imports POS.Module1
Imports Microsoft.SqlServer.Management.Collections
Imports Microsoft.SqlServer.Management.Smo.Broker
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmQUABELIX2
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' One DataSet shared by every query on the form. Read_To_DataSet fills a named table in it,
    ''' and each caller clears that table or the whole set when done, so a Stock_A, ACC_Z or Stock_C
    ''' table left by one step is not read by the next. The print handlers run several queries at
    ''' once, so they clear tables by name instead of calling DS.Clear.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Number of the VIP record picked from ACC_B by double-clicking GroupBox3; 0 means no VIP, and
    ''' Read_Customer_VIP then does nothing. It is saved in the Pay column of Stock_F and read back
    ''' by Fill_Card.
    ''' </summary>
    Dim Pay As Integer = 0
    ''' <summary>
    ''' Count of receipt copies printed for this order. Fill_Card loads it from Stock_F.
    ''' PrintPageHandler2 and PrintPageHandler5 add one per page and write it back when NumRec is
    ''' not 0. The ticket handlers only print it.
    ''' </summary>
    Dim CPay As Integer = 0
    ''' <summary>
    ''' Last text searched with CmdFind. F11 in the form's KeyDown repeats the search with it and
    ''' does nothing while it is empty.
    ''' </summary>
    Dim SFind As String = ""
    ''' <summary>
    ''' Account code of the order. S_Save refuses to save while it is empty and looks it up in ACC_A
    ''' to refresh NumCode and SName.
    ''' </summary>
    Dim SCode As String
    ''' <summary>
    ''' Customer code chosen in FrmALA5. It is cleared when the customer name is typed by hand
    ''' through Label8.
    ''' </summary>
    Dim CCode As String
    ''' <summary>
    ''' Name of the section being printed. It is set before each Print call so PrintPageHandler3 and
    ''' PrintPageHandler6 know which grid rows (column 6) belong on the page.
    ''' </summary>
    Dim Section As String
    ''' <summary>
    ''' Same role as Section for PrintPageHandler4, matched against grid column 4.
    ''' </summary>
    Dim Source As String
    ''' <summary>
    ''' Used only as string lists. Fill_Sections and Fill_Sources fill them, and the print loops and
    ''' ticket footers read their items; the shown code never adds them to the form.
    ''' </summary>
    Dim Sections As New ListBox
    Dim Sources As New ListBox
    ''' <summary>
    ''' Payment kind: "Cash", "Credit" or "Debit". It selects the dialog branch in Save, is stored
    ''' in Stock_F, and picks the label printed next to the order number on every receipt.
    ''' </summary>
    Dim PayE As String = "Cash"
    ''' <summary>
    ''' SolM is passed to Get_UPrice and saved with the order. Discount is a percentage that
    ''' SumNumbers applies to each line whose column 19 is not -1 to rebuild SolH. Payment is the
    ''' rounding adjustment from CmdRound or the pay buttons, added into the net total.
    ''' </summary>
    Dim SolM, Discount, Payment As Double
    ''' <summary>
    ''' Ok carries the result of Is_Older, S_Save and Save back to callers, and they only start a
    ''' new order when it is True. Send is True once the order is posted rather than kept as a
    ''' draft. dano must be True for SumNumbers to run.
    ''' </summary>
    Dim Ok, Send, dano As Boolean
    ''' <summary>
    ''' True while the overlay editor (Text1 or ACombo1) is open over a cell. DG1_CellClick checks
    ''' it and commits the pending value before the newly clicked cell is used.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Currency codes, seeded from the user settings and reset or reloaded by Fill_Card. Both are
    ''' written to the Stock_F header. SMoney is also passed to Get_UPrice and stored in each
    ''' Stock_D row.
    ''' </summary>
    Dim SMoney As String = Users_Money1
    Dim RMoney As String = Users_RmzMoney1
    ''' <summary>
    ''' NumRec is the Stock_F record of the open order, 0 for an order not yet saved; SS_Save
    ''' creates the header when it is 0. LastCol and LastRow remember the cell the overlay editor
    ''' belongs to, because the current cell can move before the edit is committed. The shared i
    ''' holds dialog results, column indexes while moving, and the running vertical position in the
    ''' print handlers.
    ''' </summary>
    Dim NumRec, NumCode, NCustomer, LastCol, LastRow, i, j, NumB As Integer
    ''' <summary>
    ''' Payment split. SolD is the cash kept and SolPay the amount paid by cash and card together.
    ''' PCash, PCredit and PDebit are the three parts shown on a split receipt. Fill_Card derives
    ''' the parts from SolD, SolPay and the net.
    ''' </summary>
    Dim SolD, SolPay, PCash, PCredit, PDebit As Double
    ''' <summary>
    ''' Group buttons in Panel2 and item buttons in Panel1. Before each rebuild they are disposed
    ''' and the lists cleared, so list index II always matches the row of the query that made the
    ''' button.
    ''' </summary>
    Dim GroupList As New List(Of Button)
    Dim ItemsList As New List(Of Button)
    ''' <summary>
    ''' Serial port of the customer display. Open_Pole configures and opens it, Sum_Qty writes each
    ''' price and the net to it, and Close_Pole closes it around payment dialogs and when the form
    ''' closes.
    ''' </summary>
    Dim Pole As New IO.Ports.SerialPort

    ''' <summary>
    ''' Builds the designer controls only; all data loading happens in the Load handler.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releases the component container; the base form is still disposed in Finally if that
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the customer display and shows the welcome text when the user settings turn it on and
    ''' name a port. Errors such as a missing port are skipped by On Error Resume Next, leaving the
    ''' display blank. The port is opened only when it is not open yet, so a second call does not
    ''' reopen it.
    ''' </summary>
    Private Sub Open_Pole()
        On Error Resume Next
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
                ' Centres the welcome text in a row of Users_ACC_T_MaxChar characters. With 20
                ' characters and an 8-character text, (20 − 8) / 2 = 6, so PadLeft pads to 14
                ' characters and the loop below adds 6 trailing spaces to reach exactly 20.
                InputLine = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " ")
                For i As Integer = 1 To Users_ACC_T_MaxChar - Len(InputLine)
                    InputLine = InputLine & " "
                Next i
                Pole.Write(InputLine)
                ' After the centred row, a full row of MaxChar spaces is written.
                Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
            Else
                ' For any other screen type, the welcome setting holds a number, and only the
                ' single character with that code is sent.
                Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
            End If
        End If
        ' With more than one monitor, the same display switch also drives Second_Screen, which
        ' gets the welcome text, the title, the grid and the current net.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub

    ''' <summary>
    ''' Closes and disposes the display port. Errors are ignored, for example closing a port that
    ''' never opened.
    ''' </summary>
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the top menu level: one button per distinct UserName in Stock_W, each pictured or
    ''' coloured from the largest Note of that group. A click reaches Read_Groups through
    ''' ButtonHandler. Both button lists are discarded first, so the item buttons disappear as well.
    ''' </summary>
    Private Sub Read_Main_Groups()
        On Error Resume Next
        ' Groups with an empty UserName are left out. Max(Note) keeps one note per group, so each
        ' group yields exactly one row and one button.
        Read_To_DataSet("Select [UserName], Max([Note]) AS [FNote] From [Stock_W] Where [UserName] <> '' Group By [UserName] Order By [UserName]", "Stock_W", DS)
        Dim X As Integer
        Dim BTN As Button
        Dim IJ, II, BTLoc, BTTop, BTHei, BTWid, BTFors As Integer

        ' Disposing a button removes it from its panel. The lists are cleared afterwards, so the
        ' indexes used below start from 0 again.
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
        ' BTWid is the number of buttons per row and BTFors the width of each. The panel width,
        ' less a 27-pixel margin, is integer-divided by the configured width Users_ACC_T_NumDoc17,
        ' and the same space is then shared out evenly. With an 877-pixel panel and a 100-pixel
        ' setting, 850 \ 100 = 8 buttons, each 850 / 8 = 106.25, stored as 106.
        BTWid = (Panel2.Width - 27) \ Users_ACC_T_NumDoc17
        BTFors = (Panel2.Width - 27) / BTWid
        ' Number of button rows, rounded up. 17 groups at 8 per row give 17 \ 8 = 2, plus 1 for
        ' the remainder, so 3 rows; 16 groups give exactly 2.
        If DS.Tables("Stock_W").Rows.Count Mod BTWid = 0 Then
            IJ = DS.Tables("Stock_W").Rows.Count \ BTWid
        Else
            IJ = DS.Tables("Stock_W").Rows.Count \ BTWid + 1
        End If
        ' More than one row: each button takes the configured height Users_ACC_T_Note17, and
        ' Panel2 and GroupBox1 grow to fit all rows. GroupBox4 moves down, and it and Panel1
        ' shrink by as much as GroupBox1 grew, so the lower part keeps its bottom edge. II holds
        ' the old height for that difference.
        If DS.Tables("Stock_W").Rows.Count > BTWid Then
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

        ' When all rows fit inside the panel height, the layout is recomputed with a 14-pixel
        ' margin instead of 27, giving slightly wider buttons.
        If IJ * BTHei + BTTop < Panel2.Height Then
            BTWid = (Panel2.Width - 14) \ Users_ACC_T_NumDoc17
            BTFors = (Panel2.Width - 14) / BTWid
        End If


        ' Buttons are laid out left to right in data order and wrap after BTWid. Each is named
        ' "btn_Main_Group" so ButtonHandler knows which level was clicked.
        For II = 0 To DS.Tables("Stock_W").Rows.Count - 1
            BTN = New Button
            BTN.Width = BTFors
            BTN.Height = BTHei
            BTN.Name = "btn_Main_Group"
            BTN.Location = New Point(7 + BTLoc * BTFors, BTTop)
            BTN.Text = DS.Tables("Stock_W").Rows(II)("UserName").ToString
            Panel2.Controls.Add(BTN)
            GroupList.Add(BTN)
            AddHandler BTN.Click, AddressOf ButtonHandler

            GroupList(II).ForeColor = Color.Black
            ' A note naming an existing file in the Users_Text04 folder gives a picture button
            ' with its caption at the bottom. The image is read from disk again on every rebuild.
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(II)("FNote").ToString) And DS.Tables("Stock_W").Rows(II)("FNote").ToString <> "" Then
                GroupList(II).BackColor = Color.White
                GroupList(II).TextAlign = ContentAlignment.BottomCenter
                GroupList(II).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(II).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(II)("FNote").ToString)
            Else
                ' Otherwise, a 13-character note with ';' at positions 3 and 8 is read as a colour
                ' from characters 0–2, 5–7 and 10–12, so "010;0020;0030" gives red 10, green 20,
                ' blue 30. A 13-character note without those semicolons keeps the default colour.
                ' Any other note gives white. All of these use the bold configured font, centred.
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

            ' After every BTWid buttons the column resets and the next row starts BTHei lower.
            ' With 8 per row, the ninth button (II = 8) goes to column 0 of the second row.
            If (II + 1) Mod BTWid = 0 Then
                BTLoc = 0
                BTTop = BTTop + BTHei
            Else
                BTLoc = BTLoc + 1
            End If
            GroupList(II).Cursor = Cursors.Hand
            ' The base colour is kept in Tag so ButtonHandler can restore every button before
            ' highlighting the one clicked.
            GroupList(II).Tag = GroupList(II).BackColor
            ToolTip1.SetToolTip(GroupList(II), BTN.Text)
        Next II
        ' Clears every table in DS, not only Stock_W.
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Shows the sub-groups of one main group as buttons, after a back button. When the main group
    ''' has exactly one row, this level is skipped: the group's items are shown at once and the main
    ''' group buttons stay as they are.
    ''' </summary>
    Private Sub Read_Groups(ByVal MainGroup As String)
        On Error Resume Next
        ' Each Stock_W row whose UserName is the clicked main group is one sub-group. Its Name is
        ' the SGroup that Read_Items filters items by.
        Read_To_DataSet("Select * from [Stock_W] Where [UserName] = '" & Replace(MainGroup, "'", "''") & "' Order By [Code]", "Stock_W", DS)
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
        ' The +1 counts the back button in the first slot, so 15 sub-groups at 8 per row need 16
        ' slots and exactly 2 rows.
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


        ' The loop runs one past the last data row. Index 0 is the back button, and index II shows
        ' data row II − 1, which keeps GroupList(II) pointing at the button just added.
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
                AddHandler BTN.Click, AddressOf ButtonHandler

                GroupList(II).ForeColor = Color.Black
                GroupList(II).BackColor = Color.White
                GroupList(II).TextAlign = ContentAlignment.BottomCenter
                GroupList(II).BackgroundImageLayout = ImageLayout.Zoom
                ' The back button borrows its picture from the CmdReturn control.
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
                AddHandler BTN.Click, AddressOf ButtonHandler

                GroupList(II).ForeColor = Color.Black
                ' Same picture-or-colour rules as the main groups, using this sub-group's own Note
                ' column.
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

    ''' <summary>
    ''' Replaces the item buttons in Panel1 with the items of one sub-group; the group buttons in
    ''' Panel2 stay. Each button carries its item's Stock_A Number so a click can add that item to
    ''' the order.
    ''' </summary>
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
        ' All item buttons use the configured height Users_ACC_T_Note18. Unlike the group level,
        ' no panel is resized here.
        BTHei = Users_ACC_T_Note18

        ' Items with a non-empty Style are not shown. Order is by Maker, then Code.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "' And Style = '' Order By [Maker], [Code]", "Stock_A", DS)

        ' Same column arithmetic as the groups, using Panel1 and Users_ACC_T_NumDoc18.
        BTWid = (Panel1.Width - 27) \ Users_ACC_T_NumDoc18
        BTFors = (Panel1.Width - 27) / BTWid
        If DS.Tables("Stock_A").Rows.Count Mod BTWid = 0 Then
            IJ = DS.Tables("Stock_A").Rows.Count \ BTWid
        Else
            IJ = DS.Tables("Stock_A").Rows.Count \ BTWid + 1
        End If

        ' If all rows fit inside Panel1, the narrower 14-pixel margin gives wider buttons.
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
            ' TabIndex is reused to hold the item's Stock_A Number. ButtonHandler reads
            ' sender.TabIndex to look the item up, so this must stay the record number.
            BTN.TabIndex = DS.Tables("Stock_A").Rows(II)("Number").ToString
            Panel1.Controls.Add(BTN)
            ItemsList.Add(BTN)
            AddHandler BTN.Click, AddressOf ButtonHandler


            ItemsList(II).ForeColor = Color.Black
            ' Every item starts white. A colour in its Origin column, in the same 13-character
            ' form used by the groups, is applied afterwards, so an item can have both a picture
            ' and a colour.
            ItemsList(II).BackColor = Color.White
            ItemsList(II).Cursor = Cursors.Hand

            ' A picture from the FileName column under Users_Text04 moves the caption to the
            ' bottom. Without one, the caption is centred in the bold configured font.
            If (IO.File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(II)("FileName").ToString) And DS.Tables("Stock_A").Rows(II)("FileName").ToString <> "") Then
                ItemsList(II).TextAlign = ContentAlignment.BottomCenter
                ItemsList(II).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(II).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(II)("FileName").ToString)
            Else
                ItemsList(II).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(II).Font = New Drawing.Font("Tahoma", Users_ACC_T_Num18, System.Drawing.FontStyle.Bold)
            End If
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
            ' The tooltip shows the NameA and NameE values on two lines.
            ToolTip1.SetToolTip(ItemsList(II), DS.Tables("Stock_A").Rows(II)("NameA").ToString & vbCr & DS.Tables("Stock_A").Rows(II)("NameE").ToString)
        Next II
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Places the form at the top-left corner, sizes it to the primary monitor, and moves or
    ''' stretches every control by the change in size. Only then does it build the group buttons,
    ''' because their widths come from Panel2.Width.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Dim I_Wid, I_Hei As Integer
        Top = 0
        Left = 0
        I_Wid = Width
        I_Hei = Height

        ' TopMost follows Users_EmpChk(96). When it is off, the form is made 40 pixels shorter
        ' than the monitor.
        TopMost = Users_EmpChk(96)

        Size = SystemInformation.PrimaryMonitorSize

        If Users_EmpChk(96) = False Then
            Height = Height - 40
        End If

        ' I_Hei and I_Wid become the growth in each direction. A form designed at 1024×600 on a
        ' 1366×768 monitor without TopMost gives I_Wid = 342 and I_Hei = 728 − 600 = 128.
        I_Hei = Height - I_Hei
        I_Wid = Width - I_Wid
        ' Controls on the right edge move right by I_Wid, wide ones widen by it, and those along
        ' the bottom move down by I_Hei. DG1 both moves right and grows taller.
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

        ' Called last because the group button sizes depend on the Panel2 width just set.
        Read_Main_Groups()
    End Sub

    ''' <summary>
    ''' Fixes the widths of a few grid columns and lets the name column 3 fill the remaining space.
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
    ''' Reloads the lines of order NumRec from Stock_G. Only rows with an empty TypeE are read, so
    ''' the 'X' rows that SS_Save writes for gathered items never come back into the grid.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim i, j As Integer
        i = -1
        With DG1
            ' Removing row 0 once per row empties the grid.
            For j = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            Call DG_Size()
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            For j = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                i = i + 1
                .Rows(i).HeaderCell.Value = (i + 1).ToString
                ' Grid columns used across the form: 0 stock, 1 group, 2 code, 3 name, 4 barcode
                ' or source, 5 serial (also holds the "P"/"PP" printed marks), 6 unit (ticket
                ' section), 7 colour (ticket grouping), 8 quantity, 9 price type, 10 discount %,
                ' 11 VAT %, 12 unit price, 13 line total, 14 line VAT, 15 note, 16 print order, 17
                ' gathered flag, 18 NameE, 19 GNum.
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
                ' The stored Gather text becomes a Boolean. The ticket handlers test it to expand
                ' the line into its components.
                .Item(17, i).Value = CBool(DS.Tables("Stock_G").Rows(i)("Gather").ToString)
                ' Read_NameE is given the code and the cells of columns 18 and 19.
                Call Read_NameE(.Item(2, i).Value, .Item(18, i).Value, .Item(19, i).Value)
                ' A negative quantity on any line turns CheckBox1 on, so items added afterwards
                ' get −1 instead of +1.
                If Val(.Item(8, i).Value) < 0 Then CheckBox1.Checked = True
            Next
            ' Fifty empty rows are appended below the lines for typing new items.
            .RowCount += 50
            DS.Tables("Stock_G").Clear()
        End With
    End Sub


#Region "DataGrid Cell Clicked"

    'Evdario
    Private Sub Check_Evdario(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Commits text typed into a cell. In the name column of a row without a code, it searches
        ' Stock_A by part of NameA or NameE, or by exact Code. Exactly one match fills the whole
        ' line; none or several open the item browser with the text. Any other cell just takes the
        ' text.
        On Error Resume Next

        With DG1

            If Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then

                Dim SafeValue As String = Replace(TextValue, "'", "''")
                ' For DatabaseType 2 (the MySQL path), backslashes are also doubled, because MySQL
                ' treats a backslash inside a string literal as an escape character.
                If DatabaseType = 2 Then
                    SafeValue = Replace(Replace(TextValue, "\", "\\"), "'", "''")
                End If
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SafeValue & "%' Or [NameE] like '%" & SafeValue & "%' Or [Code] = '" & SafeValue & "') And Style = ''", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' A line keeps a stock already set; an empty one gets the user's default
                    ' stock.
                    If .Item(0, Row).Value = "" Then
                        .Item(0, Row).Value = Users_Stock
                    End If

                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString()
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString()
                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString()

                    ' DefType holds a Boolean as text: True takes the price type from Type1, False
                    ' from Type2.
                    If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString() = True Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString()
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString()
                    End If
                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString() ' Unit
                    .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString()
                    ' A quantity already typed is kept; only an empty or zero quantity becomes 1.
                    If Val(.Item(8, Row).Value) = 0 Then
                        .Item(8, Row).Value = 1
                    End If
                    .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString()
                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString()
                    ' The unit price comes from Get_UPrice for this code, account, price type,
                    ' sale type, SolM and currency.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString())
                    .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString()
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString()
                    ' Recomputes the line total and then all order totals.
                    Sum_Qty(Col, Row)
                Else
                    ' DS is cleared before the browser opens, because Activation_FrmBL1 loads its
                    ' own Stock_A table into the same set.
                    DS.Clear()
                    Activation_FrmBL1("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes the value in the open overlay editor into cell (Col, Row) and hides the editor.
    ''' Quantity, unit price and line total (columns 8, 12, 13) are stored as numbers and
    ''' recomputed. Other columns go through Check_Evdario, so a typed name can look up an item.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        With DG1

            If Text1.Visible = True Then

                If Col = 8 Or Col = 12 Or Col = 13 Then
                    ' Val keeps the leading number: "2.5kg" becomes 2.5, and text without digits
                    ' becomes 0.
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

            ' The editing flag is cleared on every path, even when no editor was visible.
            bDoNotEdit = False
        End With
    End Sub

#End Region

    'Edit Mode
#Region "Edit Mode"

    ''' <summary>
    ''' Opens an overlay editor over the current cell: A = 1 uses the combo ACombo1, A = 2 the text
    ''' box Text1. The cell is stored in LastRow and LastCol so PSetCellValue writes back to it even
    ''' after the grid's current cell has moved.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next

        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex

        If A = 1 Then 'ComboBox
            With DG1.CurrentCell
                ' The cell's display rectangle gives its position and size inside the grid.
                Dim Re As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 15 Then
                    ACombo1.MaxLength = 50
                End If
                ACombo1.Size = DG1.CurrentCell.Size
                ' The editor's left edge mirrors the cell's x position inside the grid. For a
                ' 600-pixel grid and a cell 80 wide at x 100, the editor sits 600 − 80 − 100 = 420
                ' pixels from the grid's left edge.
                ACombo1.Left = DG1.Width - Re.Width - Re.Left + DG1.Left
                ACombo1.Top = Re.Top + DG1.Top
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then 'TextBox
            With DG1.CurrentCell
                Dim Re As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Length limits per column: code 20, name and note 50, column 4 30, any other
                ' column 12.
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
                Text1.Left = DG1.Width - Re.Width - Re.Left + DG1.Left
                Text1.Top = Re.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Opens the item browser FrmBLA1 to fill the current row, when Users_CheckL(11) allows it. The
    ''' browser gets the search code, name and group through the shared tCode, tName and tGroup.
    ''' Result 6 takes every Stock_A item marked SSelect = 'X'; result 1 takes the rows selected in
    ''' the browser's grid.
    ''' </summary>
    Private Sub Activation_FrmBL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next

        ' Rows marked "P" or "PP" in column 5 cannot be re-picked from the browse dialog unless
        ' ELVIZA22 is set.
        If ELVIZA22 = False Then
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Then Exit Sub
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" Then Exit Sub
        End If

        If Users_CheckL(11) = True Then

            Dim F As FrmBLA1 = New FrmBLA1
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' The result is kept in the shared i. 6 and 1 are the values of DialogResult.Yes and
            ' DialogResult.OK.
            i = F.ShowDialog(Me)
            If i = 6 Then

                ' The Row argument is replaced by the current row, so callers may pass 0.
                Row = DG1.CurrentRow.Index

                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X' Order By [Code]", "Stock_A", DS)

                Dim k As Integer
                ' The first item fills the current row. Each further item gets a new row inserted
                ' just below the one filled, and the current cell follows it, so three picked
                ' items fill the current row and two new rows.
                For k = 1 To DS.Tables("Stock_A").Rows.Count

                    With DG1
                        If .Item(0, Row).Value = "" Then
                            .Item(0, Row).Value = Users_Stock
                        End If
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("SGroup").ToString()
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Code").ToString()
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("NameA").ToString()
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Source").ToString()
                        If DS.Tables("Stock_A").Rows(k - 1).Item("DefType").ToString() = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Type1").ToString()
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Type2").ToString()
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Mensure").ToString() ' Unit
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("Color").ToString()
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("NH").ToString()
                        .Item(11, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("VAT").ToString()
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                        .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(k - 1).Item("Gather").ToString())
                        .Item(18, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("NameE").ToString()
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(k - 1).Item("GNum").ToString()
                        ' Recomputes the row just filled. It passes the current column, and only
                        ' column 8 lets Sum_Qty consider free items.
                        Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        ' No row is inserted after the last item.
                        If k < DS.Tables("Stock_A").Rows.Count Then
                            Row += 1
                            .Rows.Insert(Row)
                            .CurrentCell = .Rows(Row).Cells(.CurrentCell.ColumnIndex)
                        End If

                        ' Lets the grid repaint between items.
                        System.Windows.Forms.Application.DoEvents()
                    End With

                Next k

                DS.Clear()
            ElseIf i = 1 Then
                ' i now counts processed selections, so no empty row is inserted after the last
                ' selected one.
                i = 0
                Row = DG1.CurrentRow.Index
                For Each DgvRow As DataGridViewRow In F.DG.SelectedRows

                    ' Column 0 of each selected browser row holds the Stock_A Number to read.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & F.DG.Item(0, DgvRow.Index).Value, "Stock_A", DS)

                    i = i + 1

                    With DG1
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            If .Item(0, Row).Value = "" Then
                                .Item(0, Row).Value = Users_Stock
                            End If
                            .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
                            .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString()
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString()
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString()

                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString() = True Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString()
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString()
                            End If

                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString() ' Unit
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString()
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString()
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString()
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, SolM, SMoney, True)
                            .Item(17, Row).Value = CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString())
                            .Item(18, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString()
                            .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("GNum").ToString()
                            Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                            If i < F.DG.SelectedRows.Count Then
                                Row += 1
                                .Rows.Insert(Row)
                                .CurrentCell = .Rows(Row).Cells(.CurrentCell.ColumnIndex)
                            End If

                            System.Windows.Forms.Application.DoEvents()
                        End If
                    End With
                    DS.Clear()
                Next DgvRow
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts editing a cell from a key. Keys arrive either as typed characters from DG1_KeyPress
    ''' or as Chr(Keys.F2) from DG1_KeyDown. The note column 15 opens the combo, every other column
    ''' the text box.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        ' When ELVIZA22 is not set: "P"/"PP" rows lock columns 3 and 5, and lock column 8 unless
        ' Users_Check(17) allows it. Columns 12 and 13 need Users_EmpChk(91). Setting ELVIZA22
        ' bypasses all of these locks.
        If ELVIZA22 = False Then
            If Col = 3 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "P" Then Exit Sub
            If Col = 3 And DG1.Item(5, Row).Value = "PP" Then Exit Sub
            If Col = 5 And DG1.Item(5, Row).Value = "PP" Then Exit Sub

            If (Col = 12 Or Col = 13) And Users_EmpChk(91) = False Then Exit Sub

            If Col = 8 And DG1.Item(5, Row).Value = "P" And Users_Check(17) = False Then Exit Sub
            If Col = 8 And DG1.Item(5, Row).Value = "PP" And Users_Check(17) = False Then Exit Sub
        End If


        With DG1
            ' Enter (13) and Escape (27) never start an edit.
            If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
                ' 113 is the value DG1_KeyDown passes for F2. The editor then opens holding the
                ' cell's current value.
                If Asc(KeyCode) = 113 Then
                    'F2
                    If Col = 15 Then
                        ' With Users_Check(36), the combo is refilled with the saved note list
                        ' from ACC_T (Number 0, NumK 9), the same list SS_Save adds new notes to.
                        If Users_Check(36) = True Then
                            Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                        End If
                        Activation_Item(1)
                        ACombo1.Text = .Item(Col, Row).Value
                    Else
                        Activation_Item(2)
                        Text1.Text = .Item(Col, Row).Value
                    End If
                Else
                    If Col = 15 Then
                        If Users_Check(36) = True Then
                            Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                        End If
                        ' Any other key opens an empty editor and replays the key into it through
                        ' SendKeys, so the first keystroke becomes the first character.
                        Activation_Item(1)
                        ACombo1.Text = ""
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
        End With

    End Sub

#End Region

    ''' <summary>
    ''' Resets every field for a new order, then loads the Stock_F header of NumRec if it exists;
    ''' otherwise it reserves the next order and pay numbers. It then sets the buttons, loads the
    ''' lines, totals them, applies the VIP record, derives the payment split, drops held orders and
    ''' opens the display. Callers set NumRec (0 for new) and New_Edit(18) before calling.
    ''' </summary>
    Private Sub Fill_Card()

        On Error Resume Next

        ' CheckL16 follows Users_Check(16); when ticked, the receipt and tickets print the
        ' takeaway banner.
        CheckL16.Checked = Users_Check(16)
        dano = False
        SDate.Value = Now.Date
        ' VAT is added on top of prices (Audit ticked) unless Users_EmpChk(95) is set.
        Audit.Checked = Not Users_EmpChk(95)
        TSale.Text = "مبيع سفري"
        Payment = 0
        Send = False
        NumB = 0
        NumInv.Text = ""
        Note.Text = ""
        Discount = 0
        SolH.Text = 0
        SolOther.Text = 0
        MVAT.Text = 0
        CPay = 0
        SalesMan.Text = Users_UserName

        CheckBox1.Checked = False

        ' Before 06:00 the order date is set to the previous day, so an order entered at 02:30 is
        ' dated the day before.
        If Now.Hour <= 5 Then
            SDate.Value = DateAdd("D", -1, Now.Date)
        End If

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

        ' Loads the saved header. Numeric fields are assigned from text and rely on VB's implicit
        ' conversion.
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
            ' Send comes back from the stored Boolean text, so a posted order reopens as posted.
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString
            tTPay = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            tNoInv = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
            PayE = DS.Tables("Stock_F").Rows(0).Item("PayE").ToString
            SolD = DS.Tables("Stock_F").Rows(0).Item("SolD").ToString
            SolPay = DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString
            ' The window title shows the user who saved the order, NumB, the last update date, and
            ' the time stored in NumOrder.
            Me.Text = "نقاط البيع (سفري) / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString & _
                " - آخر تحديث : " & Format(CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString), "dd/MM/yyyy") & " - " & DS.Tables("Stock_F").Rows(0).Item("NumOrder").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0).Item("TPay").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
        Else
            ' New order: the VIP caption is reset, TPay takes the shared default, and NumB and
            ' PayTime get the next free numbers so they show before the first save.
            Me.GroupBox3.Text = " VIP "
            TPay.Text = tTPay
            SP.Checked = False
            Read_NumB_Stock_F("نقاط البيع", NumB, "")
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            Me.Text = "نقاط البيع (سفري) / " & Users_UserName & " - جديد - " & NumB
        End If

        ' A draft (Send False) is made editable even when the list it was opened from set
        ' New_Edit(18) to False.
        If New_Edit(18) = False And Send = False Then
            New_Edit(18) = True
        End If

        DS.Clear()
        Garsarex()
        ' dano stays False from the start of loading until after Garsarex has run.
        dano = True

        ' Ref runs after dano is True, so the SumNumbers call after it really computes the totals.
        Ref()

        SumNumbers()

        Read_Customer_VIP()

        ' The split is rebuilt from the stored amounts. With a net of 50, SolPay 40 and SolD 25:
        ' cash 25, card 40 − 25 = 15, and 50 − 40 = 10 on account.
        PCash = SolD
        PCredit = Math.Round(SolPay - SolD, Users_Digits)
        PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)

        'Delete OLDDG Rows
        Dim i As Integer
        ' Held orders from CmdAddOrder are dropped, so SS_Save does not merge them into this
        ' order.
        For i = 0 To OldDG.RowCount - 1
            OldDG.Rows.RemoveAt(0)
        Next i

        CmdAddOrder.BackColor = Color.White

        BBarCode.Focus()
        ' The display is opened last, after the order is loaded.
        Open_Pole()

    End Sub

#Region "Is_ Older ...."

    ''' <summary>
    ''' Sets Ok to whether NumInv is free among point-of-sale Stock_F records. Ok is True when no
    ''' record has the number or when the first one found is this order (NumRec), and False when
    ''' another record owns it. Only the first row read is checked. The caller must have opened the
    ''' connection. For any other DatabaseType, Ok is left as it was.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next

        ' DatabaseType picks which shared command and reader run the same query: 0 uses GSQLCmd, 1
        ' AccessCmd, and 2 MySQLCmd with a named parameter.
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            ElseIf GDR("Number") = NumRec Then
                Ok = True
            ElseIf GDR("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = 'نقاط البيع' And [NumInv] = '" & Replace(NumInv.Text, "'", "''") & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            ElseIf AccessDR("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = 2 Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = 'نقاط البيع' And NumInv = @NumInv"
            ' Parameters are cleared before and after, so the shared command carries none into its
            ' next use elsewhere.
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            ElseIf MyDR("Number") = NumRec Then
                Ok = True
            ElseIf MyDR("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If

    End Sub

#End Region



    ''' <summary>
    ''' Writes the open order. An existing order first has its old stock effects and lines removed;
    ''' a new one gets numbers and an empty header row. Held orders are merged in, and every coded
    ''' line is written with its stock and cost effects. The header is updated last with totals,
    ''' status and payment split. S_Save checks the account and total before this runs, and the
    ''' caller sets Send, PayE and the split.
    ''' </summary>
    Private Sub SS_Save()
        On Error Resume Next

        Cursor = Cursors.WaitCursor 'مؤشر الماوس

        Dim NowSend As String, NowSendE As String
        Dim NowDate As String, LastDate As String
        Dim SolRet As Double, SNewCo As Double, SolRetI As Double
        Dim IG As Integer, IR As Integer

        NowSend = "" : NowSendE = "" : NowDate = "" : LastDate = ""

        ' A draft stores no payment: the split is zeroed before the header is written.
        If Send = False Then
            SolD = 0

            SolPay = 0
            PCash = 0
            PCredit = 0
            PDebit = 0
        End If

        ' Existing order (NumRec > 0): everything it saved before is removed, so the loop below
        ' can write every line afresh.
        If NumRec > 0 Then 'تسجيل فاتورة مشتريات ٍجديدة او تعديل فاتورة
            ' The lines saved before are taken back from the stock balances first, so that saving an
            ' order again books it once.
            Remove_Invoice_Items(NumRec)
            ' All old lines go, including the 'X' rows. The Stock_D price rows with a code are
            ' deleted next for the same reason.
            Data_Delete("Stock_G", " Where [Number] = " & NumRec) 'مسح المواد
            'مسح تنفيذ الدفع
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        ' New order. A posted one also gets its invoice number NumInv from Read_Send_NumB_Stock_F;
        ' a draft gets only NumB. Both get a PayTime for the order date.
        If NumRec = 0 Then 'تسجيل فاتورة مشتريات ٍجديدة 
            If Send = False Then
                Read_NumB_Stock_F("نقاط البيع", NumB, "")
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            ElseIf Send = True Then
                Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)

                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            ' An empty Stock_F row is inserted and its number kept, so every line below can point
            ' at it. The update at the end fills in its fields.
            NumRec = Add_Rec_Empty(13, "Stock_F") 'اضافة تسجيلة جديدة للاستفسار
        End If
        'حفظ اوامر الفاتورة المؤقتة
        SolRet = 0
        ' NumP numbers this order's Stock_G rows from 1, including the extra 'X' rows of gathered
        ' items.
        NumP = 1
        ' Held orders in OldDG are inserted at the top of DG1 row for row, so they are saved as
        ' part of this order. OldDG is then emptied and the hold button goes back to white.
        With OldDG
            'ادخال تسجيلات لوضع الاصناف المؤقت
            For IG = 0 To .RowCount - 1
                'عرض تسجيلات جدول
                DG1.Rows.Insert(IG, New Object() {})

                ' Columns are copied one by one. Column 16 is left out; it only matters while
                ' printing.
                DG1.Item(0, IG).Value = .Item(0, IG).Value
                DG1.Item(1, IG).Value = .Item(1, IG).Value
                DG1.Item(2, IG).Value = .Item(2, IG).Value
                DG1.Item(3, IG).Value = .Item(3, IG).Value
                DG1.Item(4, IG).Value = .Item(4, IG).Value
                DG1.Item(5, IG).Value = .Item(5, IG).Value
                DG1.Item(6, IG).Value = .Item(6, IG).Value
                DG1.Item(7, IG).Value = .Item(7, IG).Value
                DG1.Item(8, IG).Value = .Item(8, IG).Value
                DG1.Item(9, IG).Value = .Item(9, IG).Value

                DG1.Item(10, IG).Value = .Item(10, IG).Value
                DG1.Item(11, IG).Value = .Item(11, IG).Value
                DG1.Item(12, IG).Value = .Item(12, IG).Value
                DG1.Item(13, IG).Value = .Item(13, IG).Value
                DG1.Item(14, IG).Value = .Item(14, IG).Value
                DG1.Item(15, IG).Value = .Item(15, IG).Value
                DG1.Item(17, IG).Value = .Item(17, IG).Value
                DG1.Item(18, IG).Value = .Item(18, IG).Value
                DG1.Item(19, IG).Value = .Item(19, IG).Value
            Next
            For IR = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With
        ' Totals are recomputed with the merged rows before any line is written, because the cost
        ' share below divides by Total.
        SumNumbers() 'تجميع الارقام

        'كتابة الاصناف
        With DG1
            For IR = 0 To .RowCount - 1
                ' Rows without a code, such as the blank rows left for typing, are skipped.
                If .Item(2, IR).Value <> "" Then
                    'قراءة المواد
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Str(.Item(2, IR).Value) & "'", "Stock_A", DS)

                    'حساب نسبة كل صنف
                    If Users_Check(36) = True Then
                        ' With Users_Check(36), a line note not yet in ACC_T (Number 0, NumK 9) is
                        ' added, so the note combo offers it next time.
                        Read_To_DataSet("SELECT * FROM [ACC_T] Where [Note] = '" & Sql_Str(.Item(15, IR).Value) & "' And [Number] = 0 And [NumK] = 9", "ACC_T", DS)
                        If DS.Tables("ACC_T").Rows.Count = 0 Then
                            Data_Insert("ACC_T", "[Number], [Num], [NumK], [NumDoc], [Amount], [Note]", "0, 0, 9, '', 0, '" & Sql_Str(.Item(15, IR).Value) & "'")
                        End If
                        DS.Tables("ACC_T").Clear()
                    End If

                    'حفظ البيانات 
                    NowSend = Format(SDate.Value, S_Date)
                    NowSendE = Format(SDate.Value, S_Date)
                    If Val(Total.Text) <> 0 Then
                        ' SNewCo is this line's share of the extra charges minus the discount, in
                        ' proportion to its total. A line of 20 in an order of 100, with SolOther
                        ' 10 and SolH 5, gets 20 × (10 − 5) / 100 = 1. When the total is 0, the
                        ' share is 0 instead of dividing.
                        SNewCo = Math.Round((Val(.Item(13, IR).Value) * (Val(SolOther.Text) - Val(SolH.Text))) / Val(Total.Text), Users_Digits)
                    Else
                        SNewCo = 0
                    End If
                    ' The line name is refreshed from the Stock_A record, overriding what the grid
                    ' showed.
                    .Item(3, IR).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' Gathered items get extra steps. Add_Items_Gather is called once with False
                    ' before an extra Stock_G row, and once with True after it. Both calls get the
                    ' line's stock, quantity, date and serial, and the SolRetI variable.
                    If CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString) Then
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString,
 .Item(0, IR).Value, "", "", "", Val(.Item(8, IR).Value), False, SolRetI, True, SDate.Value, CStr(.Item(5, IR).Value))
                        ' SolRetI becomes a per-unit value: 30 for a quantity of 3 gives 10. A
                        ' zero quantity gives 0.
                        If Val(.Item(8, IR).Value) <> 0 Then
                            SolRetI = Math.Round(SolRetI / Val(.Item(8, IR).Value), Users_Digits)
                        Else
                            SolRetI = 0
                        End If


                        ' The extra row has TypeE 'X', zero discount, VAT and price. It carries
                        ' SolRetI as its SolRet, and quantity × SolRetI as its Total. Ref never
                        ' reads these rows back into the grid.
                        Data_Insert("Stock_G",
                "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                NumRec & ", " & NumP & ", '" & Sql_Str(.Item(0, IR).Value) & "', '" & Sql_Str(.Item(1, IR).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Str(.Item(2, IR).Value) & "', '" & Sql_Str(.Item(3, IR).Value) & "', '" & Sql_Str(.Item(5, IR).Value) & "', '" & Sql_Str(.Item(4, IR).Value) & "', '" & Sql_Str(.Item(15, IR).Value) & "', '" & Sql_Str(.Item(6, IR).Value) & "', '" & Sql_Str(.Item(7, IR).Value) & "', '" & NowSend & "', '" & NowSendE & "', '" & Sql_Str(.Item(9, IR).Value) & "', 'X', " &
                "0, 0, " & Val(.Item(8, IR).Value) & ", " & SolRetI & ", " & Math.Round(Val(.Item(8, IR).Value) * SolRetI, Users_Digits) & ", 0, 0, " & Change_To_String(True))

                        '*************حساب اقلام تجميع المواد 
                        Add_Items_Gather(NumRec, "نقاط البيع", SMoney, Val(SolM), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString,
 .Item(0, IR).Value, .Item(6, IR).Value, .Item(7, IR).Value,
 .Item(9, IR).Value, Val(.Item(8, IR).Value), True, SolRetI, True, SDate.Value, CStr(.Item(5, IR).Value))
                        ' The extra row uses up a line number, so the real line gets the next one.
                        NumP = NumP + 1
                    End If


                    'حساب الاقلام والحسابات
                    Add_Items_Balance("نقاط البيع", SMoney, SolM, SNewCo, Send, .Item(2, IR).Value,
  .Item(0, IR).Value, .Item(6, IR).Value, .Item(7, IR).Value,
  .Item(9, IR).Value, Val(.Item(8, IR).Value), Val(.Item(12, IR).Value), Val(.Item(13, IR).Value), SolRetI, NumRec, SDate.Value)
                    ' SolRet adds up SolRetI over all lines and is stored in the header.
                    ' Add_Items_Balance, called just above with the line's quantity, price, total
                    ' and SNewCo, runs for every coded line.
                    SolRet = Math.Round(SolRet + SolRetI, Users_Digits)

                    '*****كتابة بيانات المواد
                    Data_Insert("Stock_G",
                "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                NumRec & ", " & NumP & ", '" & Sql_Str(.Item(0, IR).Value) & "', '" & Sql_Str(.Item(1, IR).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Str(.Item(2, IR).Value) & "', '" & Sql_Str(.Item(3, IR).Value) & "', '" & Sql_Str(.Item(5, IR).Value) & "', '" & Sql_Str(.Item(4, IR).Value) & "', '" & Sql_Str(.Item(15, IR).Value) & "', '" & Sql_Str(.Item(6, IR).Value) & "', '" & Sql_Str(.Item(7, IR).Value) & "', '" & NowSend & "', '" & NowSendE & "', '" & Sql_Str(.Item(9, IR).Value) & "', '', " & Val(.Item(10, IR).Value) & ", " & Val(.Item(11, IR).Value) & ", " & Val(.Item(8, IR).Value) & ", " & Val(.Item(12, IR).Value) & ", " & Val(.Item(13, IR).Value) & ", " & Val(.Item(14, IR).Value) & ", " & SolRetI & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                    ' A Stock_D row records the unit price for the account and item code, only for
                    ' lines with a non-zero price. A later re-save deletes these rows through the
                    ' [CodeB] <> '' condition above.
                    If Val(.Item(12, IR).Value) <> 0 Then
                        '**إدخال المواد في جدول تنفيذ الدفع
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]",
             NumRec & ", '" & Sql_Str(SCode) & "', '" & Sql_Str(.Item(2, IR).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, IR).Value) & ", '" & Sql_Str(SMoney) & "', " & Val(SolM) & ", '" & Sql_Str(.Item(9, IR).Value) & "'")
                    End If
                    ' Only the Stock_A table is cleared here; ACC_T was cleared right after its
                    ' check.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' When the shared PassGo flag is True at this point, a warning names this item
                    ' as having a negative quantity. CmdDel_Click also sets that flag.
                    If PassGo Then MsgBox("كمية المادة " & .Item(2, IR).Value & " - " & .Item(3, IR).Value & " سالبة", vbExclamation + vbOKOnly, STitle)
                End If
            Next
        End With

        ' Status text for the SSend column of the header update below. That update also stamps
        ' NumOrder with hour and minute without padding (09:05 gives "9:5"), sets CodeInv 9, the
        ' code the list dialogs are given, and writes SP as False.
        If Send = True Then
            NowSend = "مرحل"
        Else
            NowSend = "غير مرحل"
        End If
        '*******تعديل بيانات الفاتورة
        'المستودع
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 9, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & Sql_Str(NumInv.Text) & "', [NumOrder] = '" & VB.Now.Hour & ":" & VB.Now.Minute & "', [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & SolRet & ", [MVAT] = " & Val(MVAT.Text) & ", [Discount] = " & Discount & ", [Payment] = " & Payment & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & Sql_Str(SMoney) & "', [RMoney] = '" & Sql_Str(RMoney) & "', [SolM] = " & SolM & ", [NumCode] = " & NumCode & ", [Code] = '" & Sql_Str(SCode) & "', [Name] = '" & Sql_Str(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & Sql_Str(CCode) & "', [Customer] = '" & Sql_Str(Customer.Text) & "', [TSale] = '" & Sql_Str(TSale.Text) & "', [TSaleE] = '" & Sql_Str(To_English(TSale.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPay] = '" & Sql_Str(TPay.Text) & "', [Pay] = '" & Pay & "', [TPayE] = '" & Sql_Str(To_English(TPay.Text)) & "', [Note] = '" & Sql_Str(Note.Text) & "', [SalesMan] = '" & Sql_Str(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & NowSend & "', [PayE] = '" & Sql_Str(PayE) & "', [SSendE] = '" & Sql_Str(To_English(NowSend)) & "', [SP] = " & Change_To_String(False) & ", [UserName] = '" & Sql_Str(Users_UserName) & "', [LastDate] = '" & Format(VB.Now.Date, S_Date) & "'",
                    " Where [Number] = " & NumRec)


        'انهاء منضدة العرض
        Garsarex()

        ' The cursor is restored after Garsarex has set the buttons for the new Send state.
        Cursor = Cursors.Default 'مؤشر الماوس

        ' The title now shows the current user and NumB, without the new-order marker.
        Me.Text = "نقاط البيع (سفري) / " & Users_UserName & " - " & NumB

    End Sub

    ''' <summary>
    ''' Doubles single quotes so the value fits inside a quoted SQL literal. Nothing becomes an
    ''' empty string through Convert.ToString.
    ''' </summary>
    Private Shared Function Sql_Str(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function


    ''' <summary>
    ''' Checks and saves the order. It refreshes NumCode and SName from the account SCode. With Net
    ''' it opens the connection and checks that the order number is free, renumbering if not. An
    ''' order without an account or with a zero total is refused and Ok set False. IsRef reloads the
    ''' lines afterwards. The connection is closed at the end on every path, including when Net is
    ''' False.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean, ByVal Net As Boolean)
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
        If DS.Tables("ACC_A").Rows.Count > 0 Then
            NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
            SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
        Else
            ' An unknown account leaves NumCode 0 and keeps the name already shown.
            NumCode = 0
        End If
        DS.Clear()
        If Net = True Then Call Open_Net()
        If SCode = "" Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الحساب", MsgBoxStyle.Exclamation, STitle)
            Ok = False : BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون قيمة للفاتورة", MsgBoxStyle.Exclamation, STitle)
            Ok = False : BBarCode.Focus()
        Else
            If Net = True Then
                ' A posted order without an invoice number gets one before the check, so the check
                ' has a number to test.
                If Trim(NumInv.Text) = "" And Send = True Then Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                ' A blank number counts as free; otherwise Is_Older sets Ok.
                If Trim(NumInv.Text) = "" Then Ok = True Else Call Is_Older()
                ' If the number is taken, a draft gets a new NumB and PayTime, and a posted order
                ' a new NumInv and PayTime.
                If Ok = False And Send = False Then
                    Read_NumB_Stock_F("نقاط البيع", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                ElseIf Ok = False And Send = True Then
                    Read_Send_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            ' Ok is set True once the checks have passed. Is_Save(18) records that the form was
            ' saved.
            Ok = True : Call SS_Save()
            Call Garsarex()
            Is_Save(18) = True
            BBarCode.Focus()
            ' IsRef reloads the grid from Stock_G, which also drops the blank typing rows and
            ' refreshes the numbering.
            If IsRef = True Then Call Ref()
        End If
        Call Close_Net()
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Saves through S_Save. When the order was posted, it runs the payment step for PayE: FrmSEA2
    ''' for cash, FrmSEA1 for card, FrmSEA3 for a split or account payment. The display is closed
    ''' during the dialog and reopened after. OK prints; Yes finishes without printing. Cancel turns
    ''' the order back into a draft and sets Ok False, so the caller keeps it on screen.
    ''' </summary>
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Call S_Save(IsRef, True)
        If Ok = True And Send = True And PayE = "Cash" Then
            Dim PP As New FrmSEA2, vPrint As PrintDocument, I3 As Double
            ' tColor and tMensure are shared values the print handlers print as amount received
            ' and change. tColor starts as the net.
            tColor = SolNet.Text : Call Close_Pole()
            i = PP.ShowDialog(Me)
            If i = DialogResult.OK Then
                ' With no printer installed nothing prints, but the order stays saved.
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    vPrint = New PrintDocument
                    ' The received amount and the change come from the dialog.
                    tColor = PP.SolD.Text : tMensure = PP.Balance.Text
                    '-------------------------------------------------------------------
                    If Users_Check(35) = True Then
                        vPrint.PrinterSettings.PrinterName = Users_Text01
                        For I3 = 1 To Val(PP.CPrint.Text)
                            AddHandler vPrint.PrintPage, AddressOf PrintPageHandler1 : vPrint.Print()
                            RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    '-------------------------------------------------------------------
                    vPrint.PrinterSettings.PrinterName = Users_Text01
                    For I3 = 1 To Val(PP.CPrint.Text)
                        AddHandler vPrint.PrintPage, AddressOf PrintPageHandler2 : vPrint.Print()
                        RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler2
                    Next
                    '-------------------------------------------------------------------
                    If Users_Check(25) = True Then Call Print_Sections()
                End If
                ' With Users_Check(14) and non-zero change, a message lists the amount due, the
                ' amount received and the change.
                If Val(PP.Balance.Text) <> 0 And Users_Check(14) = True Then
                    MsgBox("المبلغ المطلوب : " & Val(PP.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(PP.SolD.Text) & _
                           vbCr & "المبلغ المرتجع : " & Val(PP.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf i = DialogResult.Yes Then
                If Val(PP.Balance.Text) <> 0 And Users_Check(14) = True Then
                    MsgBox("المبلغ المطلوب : " & Val(PP.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(PP.SolD.Text) & _
                           vbCr & "المبلغ المرتجع : " & Val(PP.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf i = DialogResult.Cancel Then
                ' Cancel only resets the Send and status columns of the header; the lines just
                ' saved stay in the database.
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        ElseIf Ok = True And Send = True And PayE = "Credit" Then
            Dim PP As New FrmSEA1, vPrint As PrintDocument, I3 As Double
            tColor = SolNet.Text : Call Close_Pole()
            ' For a card payment the change is 0, and the received amount stays the net.
            tMensure = 0 : i = PP.ShowDialog(Me)
            If i = DialogResult.OK Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    vPrint = New PrintDocument
                    '-------------------------------------------------------------------
                    If Users_Check(35) = True Then
                        vPrint.PrinterSettings.PrinterName = Users_Text01
                        For I3 = 1 To Val(PP.CPrint.Text)
                            AddHandler vPrint.PrintPage, AddressOf PrintPageHandler1 : vPrint.Print()
                            RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    '-------------------------------------------------------------------
                    vPrint.PrinterSettings.PrinterName = Users_Text01
                    For I3 = 1 To Val(PP.CPrint.Text)
                        AddHandler vPrint.PrintPage, AddressOf PrintPageHandler2 : vPrint.Print()
                        RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler2
                    Next
                    '-------------------------------------------------------------------
                    If Users_Check(25) = True Then Call Print_Sections()
                End If
            ElseIf i = DialogResult.Cancel Then
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        ElseIf Ok = True And Send = True And PayE = "Debit" Then
            Dim PP As New FrmSEA3, vPrint As PrintDocument, I3 As Double
            tColor = SolNet.Text : Call Close_Pole()
            ' The split dialog starts with the account, customer, net and the current cash and
            ' card parts.
            PP.SCode = SCode : PP.SolNet.Text = tColor
            PP.Cash.Text = PCash : PP.Credit.Text = PCredit
            PP.SName.Text = SName.Text : PP.Customer = Customer.Text
            tMensure = 0 : i = PP.ShowDialog(Me)
            If i = DialogResult.OK Or i = DialogResult.Yes Then
                ' Only cash entered: the order becomes a plain cash order and is saved again
                ' without reopening the connection.
                If Val(PP.Cash.Text) <> 0 And Val(PP.Credit.Text) = 0 And Val(PP.Debit.Text) = 0 Then
                    tColor = Val(PP.Cash.Text) : tMensure = Val(PP.VChange.Text)
                    '-------------------------------------------------------
                    SolD = SolNet.Text : SolPay = SolNet.Text
                    PCash = SolD : PCredit = 0 : PDebit = 0 : PayE = "Cash"
                    Call S_Save(False, False)
                ElseIf Val(PP.Cash.Text) = 0 And Val(PP.Credit.Text) <> 0 And Val(PP.Debit.Text) = 0 Then
                    tColor = Val(PP.Credit.Text) : tMensure = Val(PP.VChange.Text)
                    '-------------------------------------------------------
                    SolD = 0 : SolPay = SolNet.Text
                    PCash = 0 : PCredit = SolPay : PDebit = 0 : PayE = "Credit"
                    Call S_Save(False, False)
                Else
                    SCode = PP.SCode : SName.Text = PP.SName.Text
                    Customer.Text = PP.Customer : PCash = Val(PP.Cash.Text)
                    PCredit = Val(PP.Credit.Text) : PDebit = Val(PP.Debit.Text)
                    tMensure = Val(PP.VChange.Text)
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    SolD = Math.Round(PCash - Val(tMensure), Users_Digits)
                    SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    Call S_Save(False, False)
                    PCash = Val(PP.Cash.Text)
                End If
                ' Only OK prints; Yes keeps the saved split without printing.
                If i = DialogResult.OK Then
                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        vPrint = New PrintDocument
                        '-------------------------------------------------------------------
                        If Users_Check(35) = True Then
                            vPrint.PrinterSettings.PrinterName = Users_Text01
                            For I3 = 1 To Val(PP.CPrint.Text)
                                AddHandler vPrint.PrintPage, AddressOf PrintPageHandler1 : vPrint.Print()
                                RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler1
                            Next
                        End If
                        '-------------------------------------------------------------------
                        vPrint.PrinterSettings.PrinterName = Users_Text01
                        For I3 = 1 To Val(PP.CPrint.Text)
                            AddHandler vPrint.PrintPage, AddressOf PrintPageHandler2 : vPrint.Print()
                            RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler2
                        Next
                        '-------------------------------------------------------------------
                        If Users_Check(25) = True Then Call Print_Sections()
                    End If
                End If
            ElseIf i = DialogResult.Cancel Then
                Send = False : Ok = False
                Data_UpDate("Stock_F", "[Send] = " & Change_To_String(Send) & ", [SSend] = 'غير مرحل', [SSendE] = 'Draft'", " Where [Number] = " & NumRec)
            End If
            Call Open_Pole()
        End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Prints one ticket per section and per source in the grid. Each goes to the printer named in
    ''' the UserName column of the ACC_Z row whose Ras is that name; names without an ACC_Z row get
    ''' no ticket. Section or Source is set before each Print so PrintPageHandler3 or 4 prints only
    ''' matching lines. There is no On Error here, so an error goes to the caller's handler.
    ''' </summary>
    Private Sub Print_Sections()
        Dim vPrint As New PrintDocument, i1 As Integer, i2 As Integer
        Fill_Sections(Section, Sections, DG1, "")
        For i1 = 0 To Sections.Items.Count - 1
            Call Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sections.Items(i1)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Section = Sections.Items(i1)
                vPrint.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler vPrint.PrintPage, AddressOf PrintPageHandler3
                vPrint.Print()
                RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler3
            End If
            DS.Tables("ACC_Z").Clear()
        Next
        Fill_Sources(Source, Sources, DG1, "")
        For i2 = 0 To Sources.Items.Count - 1
            Call Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(CStr(Sources.Items(i2)), "'", "''") & "'", "ACC_Z", DS)
            If DS.Tables("ACC_Z").Rows.Count > 0 Then
                Source = Sources.Items(i2)
                vPrint.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                AddHandler vPrint.PrintPage, AddressOf PrintPageHandler4
                vPrint.Print()
                RemoveHandler vPrint.PrintPage, AddressOf PrintPageHandler4
            End If
            DS.Tables("ACC_Z").Clear()
        Next
    End Sub
    ''' <summary>
    ''' Shows the name of ACC_B record Pay in GroupBox3 and as the customer. Does nothing when Pay
    ''' is 0.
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
    ''' Enables and shows buttons from the user's permission flags and the order state. A posted
    ''' order cannot be paid again unless Users_CheckL(0) allows it. Draft save needs New_Edit(18)
    ''' and a draft. The ticket reprint buttons 2 and 3 need New_Edit(18).
    ''' </summary>
    Private Sub Garsarex()
        On Error Resume Next
        If Send = True And Users_CheckL(0) = False Then
            CmdCash.Enabled = False : CmdCredit.Enabled = False : CmdAccount.Enabled = False
        Else
            CmdCash.Enabled = Users_Check(24) : CmdCredit.Enabled = Users_Check(24) : CmdAccount.Enabled = Users_Check(24)
        End If
        CmdNew.Enabled = Users_CheckL(103) : CmdCancel.Visible = Users_Check(20)
        CmdDraftSave.Enabled = New_Edit(18)
        CmdPrint1.Enabled = Users_Check(34) : CmdPrint2.Enabled = Users_CheckL(105) : CmdPrint3.Enabled = Users_CheckL(105)
        CmdPrint4.Enabled = Users_CheckL(105) : CmdCashDrawer.Enabled = Users_Check(9)
        ' Draft save stays off for a posted order.
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = (Send = False)
        If New_Edit(18) = False Then
            CmdPrint2.Enabled = False : CmdPrint3.Enabled = False
        End If
        SolH.ReadOnly = Not Users_EmpChk(90) : MVAT.ReadOnly = Not Users_EmpChk(90) : SolOther.ReadOnly = Not Users_EmpChk(90)
        ' These two buttons can only be switched off here; one already disabled is not re-enabled
        ' by its permission.
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        CmdInvList.Enabled = Users_EmpChk(82) : CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        CmdRound.Visible = Users_Check(23) : Audit.Enabled = Users_CheckL(106)
        ' The SP control is shown only while ELVIZA22 is set.
        SP.Visible = ELVIZA22
    End Sub
    ''' <summary>
    ''' Recomputes one line after its quantity, price or total changed, then the order totals, and
    ''' sends the unit price and net to the customer display. Rows without a code are left alone.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim Xi As String, Xn As String, Xw() As String, Xj As Integer
        With DG1
            If .Item(2, Row).Value <> "" Then
                ' Editing the total (column 13) with a non-zero quantity derives the unit price:
                ' 25 for 2 units gives 12.5.
                If Col = 13 And Not Val(.Item(8, Row).Value) = 0 Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Otherwise the total is quantity × price, less the column 10 discount: 3 × 10
                    ' = 30, less 10 %, gives 27.
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                End If
                ' With Users_Check(19), a positive quantity entered in column 8 lets Add_Free_Item
                ' add free lines for this order.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 Then
                    Call Add_Free_Item(NumRec, DG1, SCode)
                End If
                Call SumNumbers()
                ' Screen type 0: MaxChar − 10 spaces, then the currency or two spaces, then the
                ' price right-aligned in 8 characters. With 20 characters and no currency that is
                ' 10 + 2 + 8 = 20.
                If Users_ACC_T_Pole = 1 And Not Users_ACC_T_ComPort = "" Then
                    Xi = ""
                    If Users_ACC_T_Currency = "" Then
                        Xi = Xi.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Xi = Xi.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    Xi = Xi & Format(Val(.Item(12, Row).Value), "0.00").PadLeft(8)
                    If Users_ACC_T_ScreenType = 0 Then
                        Pole.Write(Xi)
                        ' The second row holds the total caption, cut to MaxChar − 10 and
                        ' right-aligned, followed by the net in the same format.
                        Xi = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                        If Users_ACC_T_Currency = "" Then
                            Xi = Xi.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                        Else
                            Xi = Xi.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                        End If
                        Xi = Xi & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                        Pole.Write(Xi)
                    Else
                        ' Other screen types: the welcome code and MaxChar are each sent as one
                        ' character. Then the TotalText setting is read as comma-separated numeric
                        ' codes, each also sent as one character; empty entries are skipped.
                        Xn = ""
                        Pole.Write(Convert.ToString(ChrW(Val(Users_ACC_T_WelcomeText))))
                        Pole.Write(Convert.ToString(ChrW(Users_ACC_T_MaxChar)))
                        Xw = Split(Users_ACC_T_TotalText, ",")
                        For Xj = 0 To Xw.Length - 1
                            If Not Xw(Xj) = "" Then Xn = Xn & ChrW(Val(Xw(Xj)))
                        Next
                        Pole.Write(Convert.ToString(Xn))
                        Pole.Write(Format(Val(Xi), "0.00"))
                    End If
                End If
                ' With a second monitor, the line's code, currency with price, the grid and the
                ' net go to Second_Screen.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If
        End With
    End Sub

    '=================
    '=================
    '------
    '=================
    Private Sub SumNumbers()
        ' Rebuilds every total from the grid: line VAT, Total, item count SumNum, line count
        ' SumLines, SolH from Discount, MVAT with any extra charges, and the net SolNet. It writes
        ' to SolH and MVAT, whose TextChanged handler calls it again. dano is False while it runs,
        ' so that nested call returns at once. With an empty grid the boxes are only zeroed.
        On Error Resume Next
        If dano = False Then Exit Sub
        '----------
        Dim Dor As Double = 0
        '----------
        dano = False
        Total.Text = 0
        SumNum.Text = 0
        SolNet.Text = 0
        MVAT.Text = 0
        SumLines.Text = 0

        '-الاجمالي----------------------------------------------------------------------
        If DG1.RowCount > 0 Then
            Dim i As Integer
            For i = 0 To DG1.RowCount - 1
                ' With Audit ticked, VAT is added on top: a line of 100 at 15 % carries 15.
                ' Unticked, prices include VAT and it is taken out: 115 at 15 % carries 115 − 115
                ' / 1.15 = 15.
                If Audit.Checked = True Then
                    DG1.Item(14, i).Value = Math.Round(Val(DG1.Item(13, i).Value) * Val(DG1.Item(11, i).Value) / 100, Users_Digits)
                Else
                    DG1.Item(14, i).Value = Math.Round(Val(DG1.Item(13, i).Value) - (Val(DG1.Item(13, i).Value) / (1 + (Val(DG1.Item(11, i).Value) / 100))), Users_Digits)
                End If
                '-------------
                MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, i).Value)
                Total.Text = Val(Total.Text) + Val(DG1.Item(13, i).Value)
                ' The Discount percentage is then taken from every line whose column 19 is not −1.
                ' 10 % on lines of 50 and 30 gives 8, which becomes SolH below.
                SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, i).Value)
                '-----------------------------------------------
                If Discount <> 0 And Val(DG1.Item(19, i).Value) <> -1 Then Dor += Val(DG1.Item(13, i).Value) * Discount / 100
                '------------------------
                If DG1.Item(2, i).Value <> "" Then
                    ' SumLines counts only rows with a code; blank typing rows do not count.
                    SumLines.Text = Val(SumLines.Text) + 1
                End If
                '-------------
                DG1.Rows.Item(i).HeaderCell.Value = (i + 1).ToString
            Next i
            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            ' SolH is replaced only when Discount is not 0, so a fixed amount entered through
            ' Label20 survives the recount.
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            '===================
            If Discount <> 0 Then SolH.Text = Math.Round(Dor, Users_Digits)
            '-----
            Dim DUE1 As Double
            Dim DUE2 As Double
            Dim DUE3 As Double
            '-ض.م------------------------------------------------------
            If Users_ACC_T_Note5 = "" Then
                If Users_Check(7) = True Then
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount5)) / 100, Users_Digits)
                Else
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        '-عرض الفاتورة من غير الضريبة----------------------------------------
                        MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                        '--------------------------------------------------------------------
                    End If
                End If
            Else
                '=============================================
                If Users_Check(26) = True Then
                    ' With Users_ACC_T_Note5 set, Users_Check(26) uses the fixed rate
                    ' Users_ACC_T_Amount1 instead. The proportional case works as above.
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_Amount1)) / 100, Users_Digits)
                Else
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        '-عرض الفاتورة من غير الضريبة----------------------------------------
                        MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                        '--------------------------------------------------------------------
                    End If
                End If
                '=============================================
                If Users_ACC_T_Num1 = 0 Then
                    ' When Users_ACC_T_Num1 is 0, up to three extra charges are added to MVAT.
                    ' Each applies only when its caption (Note2–4) and value (NumDoc2–4) are both
                    ' set. A value containing '%' is a percentage of the discounted subtotal,
                    ' anything else a fixed amount: "5%" on 180 gives 9, and "3" gives 3.
                    DUE1 = 0
                    DUE2 = 0
                    DUE3 = 0
                    '------------------1
                    If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                        If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                            DUE1 = Val(Users_ACC_T_NumDoc2)
                        Else
                            DUE1 = Math.Round((((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100), Users_Digits)
                        End If
                    End If
                    '------------------2
                    If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                        If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                            DUE2 = Val(Users_ACC_T_NumDoc3)
                        Else
                            DUE2 = Math.Round((((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100), Users_Digits)
                        End If
                    End If
                    '------------------3
                    If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                        If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                            DUE3 = Val(Users_ACC_T_NumDoc4)
                        Else
                            DUE3 = Math.Round((((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100), Users_Digits)
                        End If
                    End If
                    '------------------
                    MVAT.Text = Math.Round(Val(MVAT.Text) + DUE1 + DUE2 + DUE3, Users_Digits)
                Else
                    ' Any other Num1 clears the tax and the extra charges.
                    MVAT.Text = 0
                End If
                '=============================================
            End If
            ' Users_ACC_T_Num5 = 1 clears MVAT in every mode.
            If Users_ACC_T_Num5 = 1 Then MVAT.Text = 0
            '---------------------------------------------------------
            If Audit.Checked = False Then
                ' Without Audit, prices already include VAT, so net = Total − SolH + Payment +
                ' SolOther. With Audit, MVAT is added as well.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If
        ' dano is restored on every path, including an empty grid.
        dano = True
    End Sub

    ''' <summary>
    ''' Moves the current cell one row down in the same column. On the last row it does nothing.
    ''' </summary>
    Private Sub CmdDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        If DG1.CurrentRow.Index >= DG1.Rows.Count - 1 Then Exit Sub
        DG1.CurrentCell = DG1.Rows.Item(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Moves the current cell one row up in the same column. On the first row it does nothing.
    ''' </summary>
    Private Sub CmdUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index <= 0 Then Exit Sub

        DG1.CurrentCell = DG1.Rows.Item(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Moves to the next visible column with a higher index on the same row, skipping hidden ones.
    ''' From the last column it does nothing.
    ''' </summary>
    Private Sub CmdLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        If DG1.CurrentCell.ColumnIndex >= DG1.ColumnCount - 1 Then Exit Sub
        '------------------------
        i = DG1.CurrentCell.ColumnIndex
        '------------
        While i < DG1.ColumnCount - 1
            i = i + 1
            '-----
            If DG1.Columns.Item(i).Visible = True Then
                DG1.CurrentCell = DG1.Rows.Item(DG1.CurrentRow.Index).Cells(i)
                '---------------------------------------
                Exit Sub
            End If
        End While
    End Sub

    ''' <summary>
    ''' Moves to the nearest visible column with a lower index on the same row. From column 0 it
    ''' does nothing.
    ''' </summary>
    Private Sub CmdRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        If DG1.CurrentCell.ColumnIndex <= 0 Then Exit Sub
        '------------------------
        i = DG1.CurrentCell.ColumnIndex
        '------------
        While i > 0
            i = i - 1
            '-----
            If DG1.Columns.Item(i).Visible = True Then
                DG1.CurrentCell = DG1.Rows.Item(DG1.CurrentRow.Index).Cells(i)
                '---------------------------------------
                Exit Sub
            End If
        End While
    End Sub

    '=============================================
    Private Sub CmdDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        ' Removes the current grid line. On a saved order, a line already printed on a ticket ("P"
        ' or "PP") needs Users_Check(20) or the password form. Every permitted deletion from a
        ' saved order is logged to Stock_M.
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        '------------------
        Dim x As String
        'User Check
        If Not (Not Users_Check(20) And NumRec <> 0 And (DG1.Item(5, DG1.CurrentRow.Index).Value = "P" Or DG1.Item(5, DG1.CurrentRow.Index).Value = "PP")) Then
            PassGo = True
        Else
            '-------------------
            PassGo = False
            LPass_Users_F = "Check20"
            LPass = True
            '-------------------
            FrmPassA.ShowDialog(Me)
        End If
        If PassGo = True Then
            If NumRec <> 0 Then
                ' Each logged deletion appends the order date and the current time to Del_UserName
                ' and stores that text as the note. The line's name, quantity, price and total are
                ' logged with it.
                x = Del_UserName & " - " & Format(SDate.Value, "dd/MM/yyyy") & "-" & Now.Hour & ":" & Now.Minute
                Del_UserName = x
                Data_Insert("Stock_M", "[Number], [Num], [Name], [Qty], [UPrice], [Total], [Note]", _
                           NumRec & ", 0, '" & Replace(DG1.Item(3, DG1.CurrentRow.Index).Value & "", "'", "''") & "', " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & ", " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value) & ", " & _
                           Val(DG1.Item(13, DG1.CurrentRow.Index).Value) & ", '" & Replace(Del_UserName & "", "'", "''") & "'")
            End If
            ' Lines deleted from an unsaved order are not logged; in both cases the totals are
            ' recomputed.
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            SumNumbers()
            DG1.Focus()
        End If
    End Sub
    '=============================================
    Private Sub CmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        ' Asks for a text and selects the first visible cell, from just after the current one,
        ' whose displayed value contains it. The search runs through the rest of the current row,
        ' then later rows from column 0. It does not wrap, and with no match the selection stays.
        If DG1.RowCount = 0 Then Exit Sub
        '-------------------------
        Dim FINDK As New FrmKey : Dim x As Integer : Dim y As Integer : Dim x1 As Integer
        '-----------------------
        FINDK.Text1.Text = SFind
        If FINDK.ShowDialog(Me) = DialogResult.OK Then
            SFind = FINDK.Text1.Text
            '-----------------------
            If SFind <> "" Then
                x1 = DG1.CurrentCell.ColumnIndex + 1
                For x = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For y = x1 To DG1.ColumnCount - 1
                        If DG1.Columns.Item(y).Visible = False Then Continue For
                        ' Ok receives InStr's position; any non-zero position counts as a match.
                        Ok = InStr(DG1.Rows.Item(x).Cells(y).FormattedValue, SFind)
                        If Ok <> 0 Then
                            DG1.Rows.Item(x).Cells(y).Selected = True
                            DG1.Focus()
                            '-------------------
                            Exit Sub
                        End If
                    Next
                    x1 = 0 : Application.DoEvents()
                Next
            End If
        End If
    End Sub
    '=============================================
    Private Sub CmdRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        ' Rows with a blank name sort together (.NET to the top, Mono to the bottom); the loop
        ' below removes them wherever they are.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        ' Walks backwards, so removing a row does not shift the rows still to be checked.
        For i As Integer = DG1.RowCount - 1 To 0 Step -1
            If DG1.Item(3, i).Value = "" Or DG1.Item(3, i).Value Is Nothing Then
                DG1.Rows.RemoveAt(i)
            End If
        Next
        ' Fifty blank rows are added back for typing.
        DG1.RowCount += 50
        SumNumbers()
    End Sub
    '=============================================
    Private Sub CmdPrint1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint1.Click
        ' Prints the full receipt to the Users_Text01 printer. tColor and tMensure are set to 0,
        ' so received and change print as 0.
        On Error Resume Next
        Dim PrtDoc As New PrintDocument
        '------------------------
        tColor = 0 : tMensure = 0
        PrtDoc.PrinterSettings.PrinterName = Users_Text01
        AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler2
        PrtDoc.Print()
        RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub

    Private Sub CmdPrint2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint2.Click
        ' Prints tickets for new lines to the Users_Text02 printer: one per section, then one per
        ' source. If any ticket printed, the order is saved and reloaded. That stores the "P"/"PP"
        ' marks the handlers put in column 5 into Stock_G's Serial column, so later tickets show
        ' only newer lines.
        On Error Resume Next
        Dim PrtDoc As New PrintDocument
        '------------
        Open_Net()
        '-----------
        If Trim(NumInv.Text) = "" Then
            ' The order number is checked before printing, so the ticket shows the number the save
            ' keeps. A taken number gets new NumB and PayTime values.
            Ok = True
        Else
            Is_Older()
        End If
        '---------------
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        '---------------------------------------
        Dim x As Integer
        '----------
        tColor = 0 : tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text02)
        For x = 0 To Sections.Items.Count - 1
            Section = Sections.Items(x)
            PrtDoc.PrinterSettings.PrinterName = Users_Text02
            AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
            PrtDoc.Print()
            RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
        Next
        '------------------------
        Fill_Sources(Source, Sources, DG1, Users_Text02)
        For x = 0 To Sources.Items.Count - 1
            Source = Sources.Items(x)
            PrtDoc.PrinterSettings.PrinterName = Users_Text02
            AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
            PrtDoc.Print()
            RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
        Next
        ' S_Save runs without Net because the connection is already open. When nothing printed,
        ' only the connection is closed.
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        BBarCode.Focus()
    End Sub
    '-----------------
    Private Sub CmdPrint3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint3.Click
        ' Same as CmdPrint2, but for the printer named in Users_Text03.
        On Error Resume Next
        Dim PrtDoc As New PrintDocument
        '-----------
        Open_Net()
        '-----------
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If
        '---------------
        If Ok = False Then
            Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
            Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If
        '---------------------------------------
        Dim x As Integer
        '----------
        tColor = 0 : tMensure = 0
        Fill_Sections(Section, Sections, DG1, Users_Text03)
        For x = 0 To Sections.Items.Count - 1
            Section = Sections.Items(x)
            PrtDoc.PrinterSettings.PrinterName = Users_Text03
            AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
            PrtDoc.Print()
            RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler3
        Next
        '------------------------
        Fill_Sources(Source, Sources, DG1, Users_Text03)
        For x = 0 To Sources.Items.Count - 1
            Source = Sources.Items(x)
            PrtDoc.PrinterSettings.PrinterName = Users_Text03
            AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
            PrtDoc.Print()
            RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler4
        Next
        If Sections.Items.Count + Sources.Items.Count > 0 Then
            S_Save(True, False)
        Else
            Close_Net()
        End If
        BBarCode.Focus()
    End Sub
    '=============================================
    Private Sub CmdPrint4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint4.Click
        ' Prints the item list with codes (PrintPageHandler5) to the Users_Text01 printer, with
        ' received and change reset to 0.
        On Error Resume Next
        Dim PrtDoc As New PrintDocument
        '------------------------
        tColor = 0 : tMensure = 0
        PrtDoc.PrinterSettings.PrinterName = Users_Text01
        AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler5
        PrtDoc.Print()
        RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler5
        BBarCode.Focus()
    End Sub
    '=============================================
    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ' Deletes a saved order after confirmation. A cancellation notice goes to each section
        ' printer found in ACC_Z. Then the order's Stock_D, Stock_F and Stock_G rows are deleted
        ' and a new order starts. An unsaved order (NumRec 0) is ignored.
        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        '---------------------
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Dim PrtDoc As New PrintDocument : Dim X As Integer
            '----------------------
            Fill_Sections_For_Table(Section, Sections, DG1)
            For X = 0 To Sections.Items.Count - 1
                Read_To_DataSet("SELECT * FROM [ACC_Z] Where [Ras] = '" & Replace(Sections.Items(X) & "", "'", "''") & "'", "ACC_Z", DS)
                If DS.Tables("ACC_Z").Rows.Count > 0 Then
                    Section = Sections.Items(X)
                    PrtDoc.PrinterSettings.PrinterName = DS.Tables("ACC_Z").Rows(0).Item("UserName").ToString
                    AddHandler PrtDoc.PrintPage, AddressOf PrintPageHandler6
                    PrtDoc.Print()
                    RemoveHandler PrtDoc.PrintPage, AddressOf PrintPageHandler6
                End If
                DS.Tables("ACC_Z").Clear()
            Next
            '----------------------
            Data_Delete("Stock_D", " Where [NumInv] <> 0 And [NumInv] = " & NumRec)
            Data_Delete("Stock_F", " Where [Number] = " & NumRec)
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            ' The new order that follows starts editable.
            New_Edit(18) = True
            NumRec = 0 : Fill_Card()
            GroupBox1.Focus()
        End If
    End Sub

    Private Sub CmdAddNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        ' Edits the note of the current line (column 15, up to 50 characters) in the FrmKey
        ' dialog.
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        '-------------------------
        Dim NOTEK As New FrmKey
        DG1.Focus()
        NOTEK.Text1.MaxLength = 50
        NOTEK.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If NOTEK.ShowDialog(Me) = DialogResult.OK Then
            DG1.Item(15, DG1.CurrentRow.Index).Value = NOTEK.Text1.Text
        End If
        BBarCode.Focus()
    End Sub


    Private Sub CmdCustomer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        ' Picks a customer in FrmALA5. On result 1 or 6 (OK or Yes), the code, discount
        ' percentage, number and name come from the selected row. SumNumbers then applies the new
        ' discount to the lines.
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

    Private Sub CmdDraftSaves()
        ' Saves the order as a draft. With Users_Check(25), tickets print first: the connection is
        ' opened, the number checked, tickets printed, and the order saved without reopening.
        ' Otherwise S_Save opens and checks on its own.
        On Error Resume Next
        tColor = 0
        tMensure = 0
        If Users_Check(25) = True Then
            Open_Net()
            ' A blank number skips Is_Older and counts as free.
            If Trim(NumInv.Text) = "" Then Ok = True : GoTo 100

            Is_Older()
100:

            If Not Ok Then
                Read_NumB_Stock_F("نقاط البيع", NumB, NumInv.Text)
                Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If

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

    Private Sub CmdCashs()
        ' Pays the order in cash. It may force the business date and round the net, records the
        ' whole net as cash, posts and saves, and starts a new order when Ok is True.
        If Users_EmpChk(97) = True Then
            Dim Yesterday As Date = Now.Date
            ' With Users_EmpChk(97), the order date becomes the business day (before 06:00, the
            ' previous day). PayTime is renumbered only if the date actually changed.
            If Now.Hour <= 5 Then Yesterday = DateAdd("D", -1, Now.Date)


            If SDate.Value <> Yesterday Then SDate.Value = Yesterday : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
        End If

        If Users_Check(23) = True Then

            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
            ' Rounds the net to a multiple of Users_ACC_T_Num7 and keeps the difference in
            ' Payment. With 0.25 and a net of 10.37: 10.37 / 0.25 = 41.48 rounds to 41, giving
            ' 10.25 and Payment −0.12. Math.Round sends halves to the even number, so 41.5 becomes
            ' 42.
            Payment = Math.Round((Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7) - Val(SolNet.Text), Users_Digits)

            ' The net is rebuilt with Payment included.
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
            End If
        End If

        ' Cash covers the whole net: cash and paid both equal it, and nothing is on card or
        ' account.
        SolD = SolNet.Text
        SolPay = SolNet.Text

        PCash = SolD
        PCredit = 0
        PDebit = 0

        PayE = "Cash"
        Send = True
        Save(True)

        ' A cancelled payment dialog leaves Ok False, so the order stays on screen as a draft.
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
    ''' Same as the cash button, except the net is recorded as paid by card with nothing in cash.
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
    ''' Same date and rounding steps, then posts with PayE "Debit". The split is set by the FrmSEA3
    ''' dialog inside Save.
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
    ''' Puts the calculator result into the current cell, if it is column 8 or later. It goes
    ''' through Text1 and PSetCellValue, so totals are recomputed as for typed input.
    ''' </summary>
    Private Sub CmdCalc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim Calc As New Calculator
        If Calc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If DG1.Rows.Count > 0 And DG1.CurrentCell.ColumnIndex >= 8 Then
                If ELVIZA22 = False Then
                    ' Same locks as pEditGrid unless ELVIZA22 is set. Price and total need
                    ' Users_EmpChk(91); quantity on a printed line needs Users_Check(17).
                    If (DG1.CurrentCell.ColumnIndex = 12 Or DG1.CurrentCell.ColumnIndex = 13) And Users_EmpChk(91) = False Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "P" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                    If DG1.Item(5, DG1.CurrentRow.Index).Value = "PP" And DG1.CurrentCell.ColumnIndex = 8 And Users_Check(17) = False Then Exit Sub
                End If
                Text1.Text = Calc.LBlDisplay.Text
                Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Starts a new order. When payment is still possible and Users_Check(0) is set, it asks first.
    ''' The style flags add up to 3 + 32, Yes/No/Cancel with a question icon: 2 (Cancel) stops, 6
    ''' (Yes) saves first, 7 (No) discards.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True

        If CmdCash.Enabled = True And Users_Check(0) = True Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question + MsgBoxStyle.OkCancel, STitle)

            If T_NumRec = 2 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = 6 Then S_Save(False, True)
        End If

        ' A failed save leaves Ok False, and the order stays.
        If Ok = True Then
            New_Edit(18) = True
            NumRec = 0
            Fill_Card()
            GroupBox1.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Prints the short slip: order number, payment kind, customer, boxes for change (tMensure),
    ''' received (tColor) and net, the host from SalesMan, and time and user.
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
        ' Each payment label has its own x position. The GoTo skips the remaining tests once one
        ' has matched.
        If PayE = "Cash" Then e.Graphics.DrawString("(نقداً)", Fnt, Brushes.Black, 220, 10, sf) : GoTo 100
        If PayE = "Credit" Then e.Graphics.DrawString("(بطاقة إئتمان)", Fnt, Brushes.Black, 180, 10, sf) : GoTo 100
        If PayE = "Debit" Then e.Graphics.DrawString("(على الحساب)", Fnt, Brushes.Black, 175, 10, sf) : GoTo 100
100:
        sf.Alignment = StringAlignment.Near

        e.Graphics.DrawString("الزبون : " & Customer.Text, FntB, Brushes.Black, New RectangleF(5, 30, 260, 20), sf)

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
    ''' Prints the full receipt. The shared field i holds the vertical position and grows as each
    ''' block is drawn: logo or header, takeaway banner, number and payment kind, customer, the line
    ''' table, totals, tax and extra charges, net, amounts paid, copy count, time, invoice number,
    ''' note and footer.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, _
                             ByVal e As PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next

        Dim n As Integer = 0
        Dim f10 As New Font("Tahoma", 8)
        Dim f10B As New Font("Tahoma", 8, FontStyle.Bold)
        Dim f14B As New Font("Tahoma", 14, FontStyle.Bold)
        Dim f10BU As New Font("Tahoma", 10, FontStyle.Bold)
        Dim DFormat As New StringFormat()
        DFormat.Alignment = StringAlignment.Center
        DFormat.LineAlignment = StringAlignment.Center
        DFormat.Trimming = StringTrimming.EllipsisCharacter
        DFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        ' If Logo.Png is next to the program, the logo takes the top of the page and drawing
        ' continues at 110. Otherwise it starts at 10.
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") = True Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If

        DFormat.Alignment = StringAlignment.Center
        ' i still 10 means no logo was drawn; only then is the first header line printed.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), f14B, Brushes.Black, New RectangleF(5, i, 265, 20), DFormat) : i = i + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
        End If
        If CheckL16.Checked = True Then e.Graphics.DrawString("*** سفري ***", f14B, Brushes.Black, New RectangleF(5, i, 265, 30), DFormat) : i = i + 30
        'رقم الفاتوره
        DFormat.Alignment = StringAlignment.Far : i = i + 10
        e.Graphics.DrawString("رقم : " & PayTime.Text, f14B, Brushes.Black, 40, i, DFormat)
        If PayE = "Cash" Then e.Graphics.DrawString("(نقداً)", f10, Brushes.Black, 220, i, DFormat)
        If PayE = "Credit" Then e.Graphics.DrawString("(بطاقة إئتمان)", f10, Brushes.Black, 180, i, DFormat)
        If PayE = "Debit" Then e.Graphics.DrawString("(على الحساب)", f10, Brushes.Black, 175, i, DFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        'اسم العميل
        DFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer.Text, f10B, Brushes.Black, New RectangleF(5, i + 20, 260, 30), DFormat)
        ' With Users_EmpChk(93), every cell gets a box. Without it, rows are separated by
        ' full-width rules.
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 265, 1))
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 50, 20))
        DFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", f10B, Brushes.Black, New RectangleF(5, i + 50, 50, 20), DFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i + 50, 45, 20))
        DFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", f10B, Brushes.Black, New RectangleF(55, i + 50, 45, 20), DFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i + 50, 30, 20))
        DFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", f10B, Brushes.Black, New RectangleF(100, i + 50, 30, 20), DFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i + 50, 140, 20))
        DFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", f10B, Brushes.Black, New RectangleF(130, i + 50, 140, 20), DFormat) : i = i + 70

        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        Dim r, k As Integer
        Dim Val1, Val2 As Double
        With DG1
            For r = 0 To .RowCount - 1
                If .Item(2, r).Value <> "" Then
                    ' With Users_Check(20), the unit price shown is after the line discount: 10 at
                    ' 10 % shows 9.
                    If Users_Check(20) = True Then
                        Val2 = Val(.Item(12, r).Value) - (Val(.Item(12, r).Value) * Val(.Item(10, r).Value) / 100)
                        Val2 = (Math.Round(Val2, Users_Digits))
                    Else
                        Val2 = (Math.Round(Val(.Item(12, r).Value), Users_Digits))
                    End If

                    Val1 = (Math.Round(Val(.Item(13, r).Value), Users_Digits))
                    ' Lines with discount −1 and a price of 0 are not printed.
                    If Val(.Item(10, r).Value) = -1 And Val(.Item(12, r).Value) = 0 Then
                    Else
                        ' With Users_Check(27), each line takes 40 points with the NameE text
                        ' under the name. Otherwise it takes 20.
                        If Users_Check(27) = True Then
                            n = 40
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(Val1, f10, Brushes.Black, New RectangleF(5, i, 50, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(Val2, f10, Brushes.Black, New RectangleF(55, i, 45, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, n))
                            DFormat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, r).Value, f10B, Brushes.Black, New RectangleF(100, i, 30, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, r).Value, f10, Brushes.Black, New RectangleF(130, i, 140, 20), DFormat)
                            If .Item(18, r).Value <> "" Then
                                DFormat.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(.Item(18, r).Value, f10, Brushes.Black, New RectangleF(130, i + 20, 140, 20), DFormat)
                            End If
                            i = i + 20
                        Else
                            n = 20
                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(Val1, f10, Brushes.Black, New RectangleF(5, i, 50, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(Val2, f10, Brushes.Black, New RectangleF(55, i, 45, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, n))
                            DFormat.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, r).Value, f10B, Brushes.Black, New RectangleF(100, i, 30, n), DFormat)

                            If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, n))
                            DFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, r).Value, f10, Brushes.Black, New RectangleF(130, i, 140, 20), DFormat)
                        End If
                        i = i + 20
                    End If
                End If
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With
        ' Set1 to Set3 repeat the extra-charge calculation of SumNumbers, so the tax can be
        ' printed without them. With MVAT 36 that includes 9 of extras, 27 prints as tax and the 9
        ' on its own line.
        Dim Set1, Set2, Set3 As Double

        Set1 = 0 : Set2 = 0 : Set3 = 0

        If Users_ACC_T_Note5 <> "" Then

            If Users_ACC_T_Note2 <> "" And Users_ACC_T_NumDoc2 <> "" Then
                If Users_ACC_T_NumDoc2.IndexOf("%") = -1 Then
                    Set1 = Val(Users_ACC_T_NumDoc2)
                Else
                    Set1 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc2.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note3 <> "" And Users_ACC_T_NumDoc3 <> "" Then
                If Users_ACC_T_NumDoc3.IndexOf("%") = -1 Then
                    Set2 = Val(Users_ACC_T_NumDoc3)
                Else
                    Set2 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc3.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If
            If Users_ACC_T_Note4 <> "" And Users_ACC_T_NumDoc4 <> "" Then
                If Users_ACC_T_NumDoc4.IndexOf("%") = -1 Then
                    Set3 = Val(Users_ACC_T_NumDoc4)
                Else
                    Set3 = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(Users_ACC_T_NumDoc4.Replace("%", ""))) / 100, Users_Digits)
                End If
            End If

        End If


        DFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("المجموع", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)

        e.Graphics.DrawString(Total.Text, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)

        ' The discount line includes the rounding Payment: SolH 5 with Payment −0.12 prints
        ' "4.88-".
        Val2 = Math.Round(Val(SolH.Text) + Payment, Users_Digits)

        If Val2 <> 0 And Users_Check(32) = True Then
            i = i + 20
            e.Graphics.DrawString("الحسم", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
            e.Graphics.DrawString(Val2 & "-", f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
        End If
        If Users_ACC_T_Note5 = "" Then
            If Not Val(MVAT.Text) = 0 Then
                i = i + 20
                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount5 & "%", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                e.Graphics.DrawString(MVAT.Text, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
            End If
        Else
            If Val(MVAT.Text) - (Set1 + Set2 + Set3) <> 0 Then
                i = i + 20
                e.Graphics.DrawString("رسم إنفاق إستهلاكي " & Users_ACC_T_Amount1 & "%", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                gStr = Val(MVAT.Text) - (Set1 + Set2 + Set3)
                e.Graphics.DrawString(gStr, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)

            End If
            If Set1 <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note2, f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                e.Graphics.DrawString(Set1, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
            End If
            If Set2 <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note3, f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                e.Graphics.DrawString(Set2, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
            End If
            If Set3 <> 0 Then
                i = i + 20
                e.Graphics.DrawString(Users_ACC_T_Note4, f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)
                e.Graphics.DrawString(Set3, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)

            End If
        End If
        If Val(SolOther.Text) <> 0 And Users_Check(32) = True Then
            i = i + 20
            e.Graphics.DrawString("خدمات إضافية", f10, Brushes.Black, New RectangleF(65, i, 205, 20), DFormat)

            e.Graphics.DrawString(SolOther.Text, f10, Brushes.Black, New RectangleF(5, i, 60, 20), DFormat)
        End If


        e.Graphics.DrawString("المجموع النهائي", f10BU, Brushes.Black, New RectangleF(65, i + 20, 205, 20), DFormat)

        DFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString(SolNet.Text, f10BU, Brushes.Black, New RectangleF(5, i + 20, 100, 20), DFormat)

        DFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 100, 20))

        ' A split payment lists cash, card, account and change on separate lines. Other kinds
        ' print only received and change.
        If PayE = "Debit" Then

            e.Graphics.DrawString("المقبوض (نقداً)", f10B, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DFormat)
            e.Graphics.DrawString(PCash, f10B, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DFormat)
            i = i + 20
            e.Graphics.DrawString("المقبوض (بطاقة إئتمان)", f10B, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DFormat)
            e.Graphics.DrawString(PCredit, f10B, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DFormat)

            e.Graphics.DrawString("على الحساب", f10B, Brushes.Black, New RectangleF(65, i + 60, 205, 20), DFormat)
            e.Graphics.DrawString(PDebit, f10B, Brushes.Black, New RectangleF(5, i + 60, 60, 20), DFormat)

            e.Graphics.DrawString("الباقي", f10B, Brushes.Black, New RectangleF(65, i + 80, 205, 20), DFormat)
            e.Graphics.DrawString(tMensure, f10B, Brushes.Black, New RectangleF(5, i + 80, 60, 20), DFormat)
            i = i + 20

        Else
            e.Graphics.DrawString("المقبوض", f10B, Brushes.Black, New RectangleF(65, i + 40, 205, 20), DFormat)
            e.Graphics.DrawString(tColor, f10B, Brushes.Black, New RectangleF(5, i + 40, 60, 20), DFormat)

            e.Graphics.DrawString("الباقي", f10B, Brushes.Black, New RectangleF(65, i + 60, 205, 20), DFormat)
            e.Graphics.DrawString(tMensure, f10B, Brushes.Black, New RectangleF(5, i + 60, 60, 20), DFormat)

        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))

        ' Each printed page of a saved order adds one to CPay and stores it, so reprints show a
        ' rising count.
        If NumRec <> 0 Then
            CPay = CPay + 1 : Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' A draft prints the count under a different caption than a posted order.
        If Not Send Then
            DFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", f10B, Brushes.Black, New RectangleF(5, i + 80, 265, 20), DFormat)
        Else
            DFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", f10B, Brushes.Black, New RectangleF(5, i + 80, 265, 20), DFormat)
        End If

        DFormat.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, f10B, Brushes.Black, New RectangleF(5, i + 100, 265, 20), DFormat)
        gStr = "* " & NumInv.Text & " *"
        e.Graphics.DrawString(gStr, f10B, Brushes.Black, New RectangleF(5, i + 120, 265, 20), DFormat)

        i = i + 160

        If Note.Text.Trim <> "" Then
            DFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, f10, Brushes.Black, New RectangleF(5, i, 265, 40), DFormat)
            i = i + 40
        End If
        DFormat.Alignment = StringAlignment.Center

        ' Up to five footer lines, skipping empty ones.
        For k = 0 To 4
            If Users_ACC_T_Users_Footer(k) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(k), f10, Brushes.Black, New RectangleF(5, i, 265, 15), DFormat) : i = i + 15
            End If
        Next

        e.HasMorePages = False

    End Sub

#Region "Printing Occations"


    ''' <summary>
    ''' Prints a ticket for Section: lines whose column 6 equals it and that are not yet marked "P"
    ''' or "PP". Gathered lines are first expanded into temporary rows for their components in this
    ''' section. Lines are grouped by column 7, printed and marked "P", and the temporary rows are
    ''' then removed and the row order restored. The marks stay in the grid, so later tickets skip
    ''' what was printed.
    ''' </summary>
    Private Sub PrintPageHandler3(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim font1, font2, font3 As Font
        Dim Status As String
        Dim Hegiht As Integer
        Dim x As Integer
        Dim Tot As Double = 0
        Hegiht = 0
        Status = "First"
        font1 = New Font("Tahoma", 8)
        font2 = New Font("Tahoma", 8, FontStyle.Bold)
        font3 = New Font("Tahoma", 14, FontStyle.Bold)
        Dim font4 As Font = New Font("Tahoma", 10, FontStyle.Bold)
        Dim format As StringFormat = New StringFormat
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        format.Trimming = StringTrimming.EllipsisCharacter
        format.FormatFlags = StringFormatFlags.DirectionRightToLeft
        format.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), font3, Brushes.Black, New RectangleF(5, 60, 265, 20), format)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), font1, Brushes.Black, New RectangleF(5, 80, 265, 15), format)
        If CheckL16.Checked = True Then e.Graphics.DrawString("*** " & "سفري" & " ***", font3, Brushes.Black, New RectangleF(5, 95, 265, 30), format)
        ' Printing Order Code
        gStr1 = ""
        Dim y As Integer
        For y = 0 To DG1.RowCount - 1
            ' The title gets a continuation suffix when this section already has printed lines.
            If DG1.Item(6, y).Value = Section And (DG1.Item(5, y).Value = "P" Or DG1.Item(5, y).Value = "PP") Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next
        format.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طلب رقم : " & PayTime.Text & gStr1, font3, Brushes.Black, 265, 130, format)

        format.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", font2, Brushes.Black, New RectangleF(5, 140, 260, 20), format)


        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        format.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم الزبون : " & Customer.Text, font2, Brushes.Black, New RectangleF(5, 160, 260, 30), format)


        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20))
        format.Alignment = StringAlignment.Center
        Dim k As Integer
        e.Graphics.DrawString("الكمية", font2, Brushes.Black, New RectangleF(5, 190, 50, 20), format)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20))
        e.Graphics.DrawString("الصنف", font2, Brushes.Black, New RectangleF(55, 190, 215, 20), format)
        i = 210


        ' Column 16 gets each row's index, so the grid can be sorted back into its original order
        ' at the end.
        With DG1
            For x = 0 To .RowCount - 1
                .Item(16, x).Value = x
            Next
            For x = 0 To .RowCount - 1
                ' Only gathered lines not yet printed are expanded. Their components come from
                ' Stock_C rows with the item's Stock_A Number.
                If .Item(2, x).Value <> "" And CBool(.Item(17, x).Value) And .Item(5, x).Value <> "P" And .Item(5, x).Value <> "PP" Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, x).Value), "'", "''") & "'", "Stock_A", DS)
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString, "Stock_C", DS)
                    For k = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        If DS.Tables("Stock_C").Rows(k).Item("Mensure").ToString = Section Then
                            ' Each component in this section adds a row marked "ZZZ..." in column
                            ' 0 with the component's code, name, unit, colour, and quantity × the
                            ' line's quantity, plus the line's note. The line's column 4 counts
                            ' these rows, starting from Val of its source text, which is 0 for
                            ' plain text.
                            .RowCount = .RowCount + 1
                            .Item(4, x).Value = Val(.Item(4, x).Value) + 1
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(k).Item("Name").ToString & " *"
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(k).Item("Color").ToString
                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(k).Item("Qty").ToString) * Val(.Item(8, x).Value)
                            .Item(15, .RowCount - 1).Value = .Item(15, x).Value
                        End If
                    Next
                    ' When every component landed in this section, the line is marked "P" and its
                    ' source is restored. Otherwise it stays unmarked: 3 components with 2 here
                    ' leave the counter at 2.
                    If Val(.Item(4, x).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, x).Value = "P"
                        .Item(4, x).Value = DS.Tables("Stock_A").Rows(0).Item("Source").ToString
                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next
            ' Sorting For Group
            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            ' After the grid is sorted by column 7, each new value there starts a group 10 points
            ' lower.
            For x = 0 To .RowCount - 1
                If .Item(2, x).Value <> "" And .Item(6, x).Value = Section And .Item(5, x).Value <> "P" And .Item(5, x).Value <> "PP" Then
                    If .Item(7, x).Value <> Status Then
                        If Status <> "First" Then i += 10
                        Status = .Item(7, x).Value
                    End If
                    ' The line is marked printed so a reprint or later ticket skips it. Tot adds
                    ' up the printed quantities.
                    .Item(5, x).Value = "P"
                    Tot += Val(.Item(8, x).Value)
                    If Users_Check(27) = True Then
                        ' With Users_Check(27), a row is 60 points high (90 with a note) with
                        ' NameE below the name. Otherwise it is 30 (60 with a note).
                        If .Item(15, x).Value <> "" Then Hegiht = 90 Else Hegiht = 60
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, Hegiht))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, x).Value, font4, Brushes.Black, New RectangleF(5, i, 50, Hegiht), format)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, Hegiht))
                        format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, x).Value, font4, Brushes.Black, New RectangleF(55, i, 215, 30), format)
                        If .Item(18, x).Value <> "" Then
                            format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, x).Value, font4, Brushes.Black, New RectangleF(55, i + 30, 215, 30), format)
                        End If
                        i += 30
                        If .Item(15, x).Value <> "" Then
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, x).Value, font4, Brushes.Black, New RectangleF(55, i + 30, 215, 30), format)
                            i += 30
                        End If
                    Else
                        If .Item(15, x).Value <> "" Then Hegiht = 60 Else Hegiht = 30
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, Hegiht))
                        format.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, x).Value, font4, Brushes.Black, New RectangleF(5, i, 50, Hegiht), format)
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, Hegiht))
                        format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, x).Value, font4, Brushes.Black, New RectangleF(55, i, 215, 30), format)
                        If .Item(15, x).Value <> "" Then
                            format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, x).Value, font4, Brushes.Black, New RectangleF(55, i + 30, 215, 30), format)
                            i += 30
                        End If
                    End If
                    i += 30
                End If
            Next
            ' After a descending sort on column 0, row 0 is removed as long as it holds the
            ' temporary marker. Sorting on column 16 then puts the remaining rows back in their
            ' original order.
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For x = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then .Rows.RemoveAt(0)
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With


        ' The box at the bottom left shows the total quantity printed.
        format.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        e.Graphics.DrawString(Tot, font2, Brushes.Black, New RectangleF(5, i, 50, 20), format)

        'Copies Number
        If Send = False Then
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", font2, Brushes.Black, New RectangleF(5, i, 265, 20), format)
        Else
            format.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", font2, Brushes.Black, New RectangleF(5, i, 265, 20), format)
        End If

        format.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, font2, Brushes.Black, New RectangleF(5, i + 20, 265, 20), format)

        'Print Notes
        If Note.Text.Trim <> "" Then
            format.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, font1, Brushes.Black, New RectangleF(5, i + 40, 265, 40), format)
            i += 40
        End If
        gStr = ""
        Dim t As Integer
        ' The footer names the other entries in Sections besides the one on this ticket.
        For t = 0 To Sections.Items.Count - 1
            If Sections.Items(t) <> Section Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sections.Items(t)
                Else
                    gStr = gStr & " - " & Sections.Items(t)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr = gStr & " " & "*"
            e.Graphics.DrawString(gStr, font2, Brushes.Black, New RectangleF(5, i + 40, 265, 20), format)
        End If

        'End Printing
        e.HasMorePages = False


    End Sub


#End Region



#Region "PrintHandler"
    ''' <summary>
    ''' Same as PrintPageHandler3, but by source: lines whose column 4 equals Source and not marked
    ''' "PP". Components of a gathered line are matched by the Source in their own Stock_A record,
    ''' and printed lines are marked "PP".
    ''' </summary>
    Private Sub PrintPageHandler4(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim Font8 As New Font("Tahoma", 8)
        Dim FontBold8 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim FontBold14 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim FontBold10 As New Font("Tahoma", 10, FontStyle.Bold)

        Dim D1 As Double = 0

        Dim PS4 As Integer = 0

        Dim Last As String = "First"

        Dim SF As New StringFormat()
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        SF.Trimming = StringTrimming.EllipsisCharacter

        SF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        SF.Alignment = StringAlignment.Center

        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontBold14, Brushes.Black, New RectangleF(5, 60, 265, 20), SF)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font8, Brushes.Black, New RectangleF(5, 80, 265, 15), SF)

        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** " & "سفري" & " ***", FontBold14, Brushes.Black, New RectangleF(5, 95, 265, 30), SF)
        End If
        gStr1 = ""
        For r4 As Integer = 0 To DG1.RowCount - 1
            ' The title gets a continuation suffix when a line of this source is already marked
            ' "PP".
            If DG1.Item(4, r4).Value = Source And DG1.Item(5, r4).Value = "PP" Then
                gStr1 = " - تتمة"
                Exit For
            End If
        Next

        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طلب رقم : " & Me.PayTime.Text & gStr1, FontBold14, Brushes.Black, 265, 130, SF)

        SF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Source & "*", FontBold8, Brushes.Black, New RectangleF(5, 140, 260, 20), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        SF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إسم الزبون : " & Me.Customer.Text, FontBold8, Brushes.Black, New RectangleF(5, 160, 260, 30), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 50, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكمية", FontBold8, Brushes.Black, New RectangleF(5, 190, 50, 20), SF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, 190, 215, 20))
        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", FontBold8, Brushes.Black, New RectangleF(55, 190, 215, 20), SF)
        i = 210

        With DG1
            For r4 As Integer = 0 To .RowCount - 1
                .Item(16, r4).Value = r4
            Next
            For r4 As Integer = 0 To .RowCount - 1
                ' A line marked "P" by a section ticket can still print here; only "PP" is
                ' skipped.
                If .Item(2, r4).Value <> "" And CBool(.Item(17, r4).Value) And .Item(5, r4).Value <> "PP" Then

                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, r4).Value), "'", "''") & "'", "Stock_A", DS)

                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & DS.Tables("Stock_A").Rows(0)("Number").ToString, "Stock_C", DS)
                    For r5 As Integer = 0 To DS.Tables("Stock_C").Rows.Count - 1
                        ' The Stock_A table is replaced by each component's record in turn, so the
                        ' line's own record is read again below before its source is restored.
                        DS.Tables("Stock_A").Clear()
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(r5)("Code").ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows(0)("Source").ToString = Source Then
                            .RowCount += 1
                            .Item(4, r4).Value = Val(.Item(4, r4).Value) + 1
                            .Item(0, .RowCount - 1).Value = "ZZZZZZZZZZZZZZZZZZZZ"
                            .Item(2, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(r5)("Code").ToString
                            .Item(3, .RowCount - 1).Value = "* " & DS.Tables("Stock_C").Rows(r5)("Name").ToString & " *"

                            .Item(4, .RowCount - 1).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                            .Item(6, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(r5)("Mensure").ToString
                            .Item(7, .RowCount - 1).Value = DS.Tables("Stock_C").Rows(r5)("Color").ToString

                            .Item(8, .RowCount - 1).Value = Val(DS.Tables("Stock_C").Rows(r5)("Qty").ToString) * Val(.Item(8, r4).Value)

                            .Item(15, .RowCount - 1).Value = .Item(15, r4).Value
                        End If
                    Next
                    ' When every component matched this source, the line is marked "PP" and column
                    ' 4 gets its source back from Stock_A.
                    If Val(.Item(4, r4).Value) = DS.Tables("Stock_C").Rows.Count Then
                        .Item(5, r4).Value = "PP"

                        DS.Tables("Stock_A").Clear()
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, r4).Value), "'", "''") & "'", "Stock_A", DS)
                        .Item(4, r4).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString

                    End If
                    DS.Tables("Stock_C").Clear()
                    DS.Tables("Stock_A").Clear()
                End If
            Next

            .Sort(.Columns(7), System.ComponentModel.ListSortDirection.Ascending)

            For r4 As Integer = 0 To .RowCount - 1
                If .Item(2, r4).Value <> "" And .Item(4, r4).Value = Source And .Item(5, r4).Value <> "PP" Then
                    If .Item(7, r4).Value <> Last Then
                        If Last <> "First" Then
                            i += 10
                        End If
                        Last = .Item(7, r4).Value
                    End If
                    .Item(5, r4).Value = "PP"
                    D1 += Val(.Item(8, r4).Value)
                    If Users_Check(27) = True Then

                        If .Item(15, r4).Value <> "" Then PS4 = 90 Else PS4 = 60
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, PS4))
                        SF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r4).Value, FontBold10, Brushes.Black, New RectangleF(5, i, 50, PS4), SF)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, PS4))
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i, 215, 30), SF)

                        If .Item(18, r4).Value <> "" Then
                            SF.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(.Item(18, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i + 30, 215, 30), SF)

                        End If

                        i += 30

                        If .Item(15, r4).Value <> "" Then
                            SF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i + 30, 215, 30), SF)
                            i += 30
                        End If
                    Else
                        If .Item(15, r4).Value <> "" Then
                            PS4 = 60
                        Else
                            PS4 = 30
                        End If
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, PS4))
                        SF.Alignment = StringAlignment.Center
                        e.Graphics.DrawString(.Item(8, r4).Value, FontBold10, Brushes.Black, New RectangleF(5, i, 50, PS4), SF)

                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 215, PS4))
                        SF.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i, 215, 30), SF)
                        If .Item(15, r4).Value <> "" Then
                            SF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, r4).Value, FontBold10, Brushes.Black, New RectangleF(55, i + 30, 215, 30), SF)
                            i += 30
                        End If
                    End If
                    i += 30
                End If
            Next

            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Descending)

            For r4 As Integer = 0 To .RowCount - 1
                If .Item(0, 0).Value = "ZZZZZZZZZZZZZZZZZZZZ" Then
                    .Rows.RemoveAt(0)
                End If
            Next
            .Sort(.Columns(16), System.ComponentModel.ListSortDirection.Ascending)
        End With

        SF.Alignment = StringAlignment.Center
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        e.Graphics.DrawString(D1, FontBold8, Brushes.Black, New RectangleF(5, i, 50, 20), SF)

        If Send = False Then
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", FontBold8, Brushes.Black, New RectangleF(5, i, 265, 20), SF)

        Else
            SF.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", FontBold8, Brushes.Black, New RectangleF(5, i, 265, 20), SF)

        End If
        SF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, FontBold8, Brushes.Black, New RectangleF(5, i + 20, 265, 20), SF)

        If Note.Text.Trim <> "" Then
            SF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, Font8, Brushes.Black, New RectangleF(5, i + 40, 265, 40), SF)
            i += 40
        End If
        gStr = ""
        For r7 As Integer = 0 To Sources.Items.Count - 1
            If Sources.Items(r7) <> Source Then
                If gStr = "" Then
                    gStr = "* يوجد " & Sources.Items(r7)
                Else
                    gStr &= " - " & Sources.Items(r7)
                End If
            End If
        Next
        If gStr <> "" Then
            gStr &= " *"
            e.Graphics.DrawString(gStr, FontBold8, Brushes.Black, New RectangleF(5, i + 40, 265, 20), SF)
        End If
        e.HasMorePages = False
    End Sub
#End Region


    ''' <summary>
    ''' Prints a list of the lines with code, quantity and name under the same header as the
    ''' receipt, with no prices or totals. Each print of a saved order adds one to CPay.
    ''' </summary>
    Private Sub PrintPageHandler5(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim MyHeight As Integer = 0
        Dim fontN = New Drawing.Font("Tahoma", 8)
        Dim fontBold = New Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim fontH = New Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim fontH3 = New Drawing.Font("Tahoma", 10, FontStyle.Bold)
        Dim MyStringF As New StringFormat()
        MyStringF.Alignment = StringAlignment.Center
        MyStringF.LineAlignment = StringAlignment.Center
        MyStringF.Trimming = StringTrimming.EllipsisCharacter
        MyStringF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        If File.Exists(Application.StartupPath & "\Logo.Png") Then
            e.Graphics.DrawImage(Image.FromFile(Application.StartupPath & "\Logo.Png"), 70, 5, 135, 100)
            i = 110
        Else
            i = 10
        End If
        MyStringF.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fontH, Brushes.Black, New RectangleF(5, i, 265, 20), MyStringF) : i += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15

        End If
        If CheckL16.Checked = True Then
            e.Graphics.DrawString("*** طلب سفري ***", fontH, Brushes.Black, New RectangleF(5, i, 265, 30), MyStringF) : i += 30

        End If
        MyStringF.Alignment = StringAlignment.Far
        i += 10
        e.Graphics.DrawString("رقم : " & PayTime.Text, fontH, Brushes.Black, 40, i, MyStringF)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", fontN, Brushes.Black, 220, i, MyStringF)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", fontN, Brushes.Black, 180, i, MyStringF)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", fontN, Brushes.Black, 175, i, MyStringF)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        MyStringF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & Customer.Text, fontBold, Brushes.Black, New RectangleF(5, i + 20, 260, 30), MyStringF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 50, 55, 20))
        MyStringF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الكود", fontBold, Brushes.Black, New RectangleF(5, i + 50, 55, 20), MyStringF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i + 50, 30, 20))
        MyStringF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", fontBold, Brushes.Black, New RectangleF(60, i + 50, 30, 20), MyStringF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i + 50, 180, 20))
        MyStringF.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", fontBold, Brushes.Black, New RectangleF(90, i + 50, 180, 20), MyStringF)
        i += 70
        Dim n As Integer
        With Me.DG1
            For n = 0 To .RowCount - 1
                If .Item(2, n).Value <> "" Then
                    ' Lines with discount −1 and a price of 0 are left off, as on the receipt.
                    If Val(.Item(10, n).Value) = -1 And Val(.Item(12, n).Value) = 0 Then

                    Else

                        If Users_Check(27) Then
                            If .Item(15, n).Value <> "" Then
                                MyHeight = 60
                            Else
                                MyHeight = 40
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, MyHeight))
                            MyStringF.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, n).Value, fontN, Brushes.Black, New RectangleF(5, i, 55, MyHeight), MyStringF)

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, MyHeight))
                            MyStringF.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, n).Value, fontBold, Brushes.Black, New RectangleF(60, i, 30, MyHeight), MyStringF)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, MyHeight))
                            MyStringF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, n).Value, fontN, Brushes.Black, New RectangleF(90, i, 180, 20), MyStringF)
                            ' With Users_Check(27), NameE is read from Stock_A for each line and
                            ' printed under the name.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, n).Value), "'", "''") & "'", "Stock_A", DS)
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                MyStringF.Alignment = StringAlignment.Far
                                e.Graphics.DrawString((DS.Tables("Stock_A").Rows(0).Item("NameE").ToString), fontN, Brushes.Black, New RectangleF(90, i + 20, 180, 20), MyStringF)
                            End If
                            DS.Clear()
                            i += 20
                            If .Item(15, n).Value <> "" Then
                                MyStringF.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, n).Value, fontN, Brushes.Black, New RectangleF(90, i + 20, 180, 20), MyStringF)
                                i += 20
                            End If
                        Else


                            If .Item(15, n).Value <> "" Then
                                MyHeight = 40
                            Else
                                MyHeight = 20
                            End If
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 55, MyHeight))
                            MyStringF.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(2, n).Value, fontN, Brushes.Black, New RectangleF(5, i, 55, MyHeight), MyStringF)


                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(60, i, 30, MyHeight))
                            MyStringF.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(.Item(8, n).Value, fontBold, Brushes.Black, New RectangleF(60, i, 30, MyHeight), MyStringF)
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(90, i, 180, MyHeight))
                            MyStringF.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(3, n).Value, fontN, Brushes.Black, New RectangleF(90, i, 180, 20), MyStringF)
                            If .Item(15, n).Value <> "" Then
                                MyStringF.Alignment = StringAlignment.Near
                                e.Graphics.DrawString(.Item(15, n).Value, fontN, Brushes.Black, New RectangleF(90, i + 20, 180, 20), MyStringF)
                                i += 20
                            End If
                        End If
                        i += 20
                    End If
                End If
            Next
        End With
        If NumRec <> 0 Then CPay += 1 : Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        MyStringF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("طلب " & CPay & " نسخة", fontBold, Brushes.Black, New RectangleF(5, i, 265, 20), MyStringF)
        MyStringF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, fontBold, Brushes.Black, New RectangleF(5, i + 20, 265, 20), MyStringF)
        i += 40

        If Note.Text.Trim <> "" Then
            MyStringF.Alignment = StringAlignment.Center
            e.Graphics.DrawString(Note.Text, fontN, Brushes.Black, New RectangleF(5, i, 265, 40), MyStringF) : i += 40
        End If

        MyStringF.Alignment = StringAlignment.Center
        For n = 0 To 4
            If Users_ACC_T_Users_Footer(n) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(n), fontN, Brushes.Black, New RectangleF(5, i, 265, 15), MyStringF) : i += 15
            End If
        Next
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Prints a cancellation notice for Section with the invoice number (PayTime when NumInv is
    ''' blank), the customer, and the time and user.
    ''' </summary>
    Private Sub PrintPageHandler6(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Under Mono the PDF printer draws text in layout boxes only with points as page unit.
        e.Graphics.PageUnit = GraphicsUnit.Point
        On Error Resume Next
        Dim fontN = New Drawing.Font("Tahoma", 8)
        Dim fontBold = New Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim fontH = New Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim MyStringF As New StringFormat()
        MyStringF.Alignment = StringAlignment.Center
        MyStringF.LineAlignment = StringAlignment.Center
        MyStringF.Trimming = StringTrimming.EllipsisCharacter
        MyStringF.FormatFlags = StringFormatFlags.DirectionRightToLeft
        MyStringF.Alignment = StringAlignment.Center
        e.Graphics.DrawString(Users_ACC_T_Users_Header(0), fontH, Brushes.Black, New RectangleF(5, 60, 265, 20), MyStringF)
        e.Graphics.DrawString(Users_ACC_T_Users_Header(2), fontN, Brushes.Black, New RectangleF(5, 80, 265, 15), MyStringF)
        MyStringF.Alignment = StringAlignment.Near
        If Me.NumInv.Text = "" Then
            e.Graphics.DrawString("فاتورة رقم : " & Me.PayTime.Text, fontH, Brushes.Black, 265, 100, MyStringF)
        Else
            e.Graphics.DrawString("فاتورة رقم : " & Me.NumInv.Text, fontH, Brushes.Black, 265, 100, MyStringF)
        End If

        e.Graphics.DrawString("الزبون : " & Me.Customer.Text, fontH, Brushes.Black, 265, 130, MyStringF)

        MyStringF.Alignment = StringAlignment.Far
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 160, 265, 1))
        MyStringF.Alignment = StringAlignment.Far
        e.Graphics.DrawString("*" & Section & "*", fontBold, Brushes.Black, New RectangleF(5, 160, 260, 30), MyStringF)
        MyStringF.Alignment = StringAlignment.Near
        e.Graphics.DrawString("إلغاء الطلب", fontBold, Brushes.Black, New RectangleF(5, 160, 260, 30), MyStringF)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 190, 265, 1))
        MyStringF.Alignment = StringAlignment.Center
        gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & Users_UserName
        e.Graphics.DrawString(gStr, fontBold, Brushes.Black, New RectangleF(5, 190, 265, 20), MyStringF)
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Moves every coded line of DG1 into OldDG, turns the hold button yellow, and empties DG1
    ''' leaving 50 blank rows. SS_Save merges the held lines back on the next save; Fill_Card
    ''' discards them.
    ''' </summary>
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next
        Dim i, n As Integer
        With OldDG
            For i = 0 To DG1.RowCount - 1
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
            For n = 0 To DG1.RowCount - 1
                Me.DG1.Rows.RemoveAt(0)
            Next
            DG1.RowCount += 50
            Call SumNumbers()
        End With
    End Sub
    ''' <summary>
    ''' Opens a draft chosen in FrmSMA1 (document code 9); the chosen record number comes back in
    ''' T_NumRec. Users_CheckL(102) sets editability, but Fill_Card makes drafts editable anyway.
    ''' dano is cleared so no totals run until loading ends.
    ''' </summary>
    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim f As New FrmSMA1
        f.CodeInv = 9
        f.tFoFo = 0
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Call Fill_Card()
        End If
    End Sub
    ''' <summary>
    ''' Opens a posted order chosen in FrmSMA2. It is editable only while ELVIZA22 is set.
    ''' </summary>
    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim f As New FrmSMA2
        f.CodeInv = 9
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = ELVIZA22
            dano = False
            NumRec = T_NumRec
            Call Fill_Card()
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------
    ' Calculate Round OK
    '-------------------------------------------------------------------------------------------------------------
    Private Sub CmdRound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRound.Click
        ' Same rounding as the pay buttons, without saving anything.
        If Audit.Checked = False Then : SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else : SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits) : End If
        Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
        If Audit.Checked = False Then : SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
        Else : SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits) : End If
        BBarCode.Focus()
    End Sub
    ''' <summary>
    ''' Opens the cash drawer: through the receipt printer when the setting is "Printer", otherwise
    ''' by writing "o" to the serial port named in the setting. Port errors are ignored, and an
    ''' empty setting does nothing.
    ''' </summary>
    Private Sub CmdCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCashDrawer.Click
        If Users_ACC_T_NumDoc1 = "Printer" Then
            Call OpenCashdrawer()
        ElseIf Users_ACC_T_NumDoc1 <> "" Then
            Try
                Dim Serial As New SerialPort
                Serial.PortName = Users_ACC_T_NumDoc1
                Serial.Open()
                Serial.Write("o")
                Serial.Close()
                Serial.Dispose()
            Catch exp As Exception
            End Try
        End If
        BBarCode.Focus()
    End Sub
    '-------------------------------------------------------------------------------------------------------------
    ' Exit Form
    '-------------------------------------------------------------------------------------------------------------
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Closes the form. With Users_Check(12), a saved order is saved again without asking, and
        ' the form stays open if that save fails. With Users_Check(3) it asks Yes/No/Cancel: Yes
        ' saves first, Cancel stays. Otherwise it just closes.
        If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then : Ok = True : Call S_Save(False, True) : If Ok Then : Close() : End If
        ElseIf Users_Check(12) And NumRec = 0 Then : Close()
        ElseIf CmdCash.Enabled And Users_Check(3) Then
            Dim Db_msg As Integer
            Db_msg = MsgBox(LMessage(17), vbQuestion + MsgBoxStyle.YesNoCancel, STitle)
            If Db_msg = vbCancel Then : Exit Sub
            Else : Ok = True : Me.Cursor = Cursors.WaitCursor
                If Db_msg = vbYes Then : Call S_Save(False, True) : End If
                Me.Cursor = Cursors.Default : If Ok Then : Close() : End If
            End If
        Else : Close() : End If
    End Sub
    ' sender is an Object so AddressOf ButtonHandler fits EventHandler as it is; converting to a Button
    ' parameter needs a lambda, which VB refuses in the On Error Resume Next subs that add it.
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Acts on the clicked button's Name. A main group shows its sub-groups, the back button
        ' shows the main groups again, and a group shows its items. An item is added to the order
        ' only while New_Edit(18) allows editing. Before the highlight, every button in that panel
        ' gets its Tag colour back.
        If sender.Name = "btn_Main_Group" Then
            Dim Buttons As Button
            For Each Buttons In Panel2.Controls
                Buttons.BackColor = Buttons.Tag
            Next
            ' The clicked group turns cyan, and GroupBox4's caption shows its name.
            sender.BackColor = Color.Cyan : Read_Groups(sender.Text) : GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Return" Then
            Dim Buttons As Button
            For Each Buttons In Panel2.Controls
                Buttons.BackColor = Buttons.Tag
            Next
            sender.BackColor = Color.Cyan : Read_Main_Groups() : GroupBox4.Text = " الأصناف "
        ElseIf sender.Name = "btn_Group" Then
            Dim Buttons As Button
            For Each Buttons In Panel2.Controls
                Buttons.BackColor = Buttons.Tag
            Next
            sender.BackColor = Color.Cyan : Read_Items(sender.Text) : GroupBox4.Text = " " & sender.Text & " "
        ElseIf sender.Name = "btn_Item" And New_Edit(18) Then : Dim Buttons As Button
            For Each Buttons In Panel1.Controls
                Buttons.BackColor = Buttons.Tag
            Next
            sender.BackColor = Color.Yellow
            ' TabIndex holds the item's Stock_A Number, set in Read_Items.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & sender.TabIndex, "Stock_A", DS)
            ' Is_Scale is cleared, so Add_To_DG1 raises an existing line instead of treating the
            ' click as a weighed item.
            Is_Scale = False : Add_To_DG1() : DS.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Keyboard shortcuts: F10 cash, Alt+Z draft, F9 new, Alt+C receipt, Alt+S round, Alt+X cash
    ''' drawer, Alt+D exit, F11 find again, F12 exit. F10, Alt+Z, F9, Alt+C and Alt+S work only
    ''' while their button is enabled.
    ''' </summary>
    Private Sub FrmQUABELIX2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 And CmdCash.Enabled Then : CmdCashs()
        ElseIf e.Alt And e.KeyCode = Keys.Z And CmdDraftSave.Enabled Then : CmdDraftSaves()
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then : CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.Alt And e.KeyCode = Keys.C And CmdPrint1.Enabled Then
            Dim PD As New System.Drawing.Printing.PrintDocument : tColor = 0 : tMensure = 0
            PD.PrinterSettings.PrinterName = Users_Text01
            AddHandler PD.PrintPage, AddressOf PrintPageHandler2 : PD.Print()
            RemoveHandler PD.PrintPage, AddressOf PrintPageHandler2
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.S And CmdRound.Enabled And CmdRound.Visible Then
            If Audit.Checked = False Then : SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
            Else : SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits) : End If
            Payment = Math.Round(Math.Round(Val(SolNet.Text) / Users_ACC_T_Num7) * Users_ACC_T_Num7 - Val(SolNet.Text), Users_Digits)
            If Audit.Checked = False Then : SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Payment + Val(SolOther.Text), Users_Digits)
            Else : SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Payment + Val(SolOther.Text) - Val(SolH.Text), Users_Digits) : End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.X Then
            If Users_ACC_T_NumDoc1 = "Printer" Then
                Call OpenCashdrawer()
            ElseIf Users_ACC_T_NumDoc1 <> "" Then
                Try
                    Dim Serial As New SerialPort
                    Serial.PortName = Users_ACC_T_NumDoc1
                    Serial.Open() : Serial.Write("o") : Serial.Close() : Serial.Dispose()
                Catch exp As Exception
                End Try
            End If
            BBarCode.Focus()
        ElseIf e.Alt And e.KeyCode = Keys.D Then : Dim Db_msg As Integer
            If CmdCash.Enabled And Users_Check(12) And NumRec <> 0 Then : Ok = True : Call S_Save(False, True) : If Ok Then : Close() : End If
            ElseIf Users_Check(12) And NumRec = 0 Then : Close()
            ElseIf CmdCash.Enabled And Users_Check(3) Then
                Db_msg = MsgBox(LMessage(17), vbQuestion + MsgBoxStyle.YesNoCancel, STitle)
                If Db_msg = vbCancel Then : Exit Sub
                Else : Ok = True : Me.Cursor = Cursors.WaitCursor
                    If Db_msg = vbYes Then : Call S_Save(False, True) : End If
                    Me.Cursor = Cursors.Default : If Ok Then : Close() : End If
                End If
            Else : Close() : End If
            BBarCode.Focus()
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' F11 repeats CmdFind's search from the column after the current cell, with the same
            ' rules.
            Dim col As Integer = DG1.CurrentCell.ColumnIndex + 1
            For row As Integer = DG1.CurrentRow.Index To DG1.RowCount - 1
                For col = col To DG1.ColumnCount - 1
                    If Not DG1.Columns(col).Visible Then Continue For
                    Ok = InStr(DG1.Rows(row).Cells(col).FormattedValue, SFind)
                    If Ok Then
                        DG1.Rows(row).Cells(col).Selected = True : DG1.Focus() : Exit Sub
                    End If
                Next
                col = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            ' F12 presses the exit button, so its save rules apply.
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub

    ''' <summary>
    ''' NumRec comes from T_NumRec, set by whoever opened the form. dano stays False until Fill_Card
    ''' ends, and the SalesMan list is filled from Stock_F.
    ''' </summary>
    Private Sub FrmQUABELIX2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False : NumRec = T_NumRec : Read_Text(SalesMan, "Stock_F", "SalesMan") : SFind = ""
        Auto_Size() : Fill_Card()
    End Sub
    ''' <summary>
    ''' Closes the display and, with a second monitor, tells Second_Screen to shrink back.
    ''' </summary>
    Private Sub FrmQUABELIX2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Close_Pole()
        If Users_ACC_T_Pole = 1 And System.Windows.Forms.Screen.AllScreens.Length > 1 Then : Second_Screen.Set_Size(0)
        End If
    End Sub
    ''' <summary>
    ''' Switching the VAT mode recomputes the totals. While an order loads, dano is False and
    ''' SumNumbers returns at once.
    ''' </summary>
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        Call SumNumbers()
    End Sub
    ''' <summary>
    ''' Recomputes the totals when the user edits these boxes. Changes made by SumNumbers itself
    ''' happen while dano is False and are ignored.
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged, MVAT.TextChanged
        If dano Then : Call SumNumbers() : End If
    End Sub
    ''' <summary>
    ''' Adds the item in row 0 of DS's Stock_A table. Unless it is weighed (Is_Scale), a line with
    ''' the same code, not printed and without a note, gets its quantity raised by 1, or lowered in
    ''' return mode. Otherwise a new line with the item's price, type and VAT goes after the last
    ''' coded line, with quantity ±1 or the barcode's weight or price.
    ''' </summary>
    Private Sub Add_To_DG1()
        On Error Resume Next
        With DG1
            ' An empty grid gets one row first, so there is a current row to work with.
            If .RowCount = 0 Then : .Rows.Insert(0) : End If
            If DS.Tables("Stock_A").Rows.Count > 0 Then : .Focus()
                i = .CurrentRow.Index : Ok = False
                If Not Is_Scale Then
                    For k As Integer = 0 To .RowCount - 1
                        ' i ends as the last row with a code; j is the first open line with the
                        ' same code and no note.
                        If .Item(2, k).Value <> "" Then : i = k : End If
                        If .Item(5, k).Value <> "P" And .Item(5, k).Value <> "PP" And .Item(2, k).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString And .Item(15, k).Value = "" Then : j = k : Ok = True : Exit For : End If
                    Next
                End If
                If Ok = True Then
                    If CheckBox1.Checked Then
                        .Item(8, j).Value = Val(.Item(8, j).Value) - 1
                    Else
                        .Item(8, j).Value = Val(.Item(8, j).Value) + 1
                    End If
                    ' The current cell moves to the matched line so Sum_Qty recomputes that row,
                    ' then moves back; i then points at the matched line.
                    .CurrentCell = .Rows(j).Cells(8) : Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index) : .CurrentCell = .Rows(i).Cells(8) : i = j
                Else
                    ' If row i has a code, the new line is inserted just after it; a blank row i
                    ' is reused.
                    If .Item(2, i).Value <> "" Then : i = i + 1 : .Rows.Insert(i) : End If
                    .CurrentCell = .Rows(i).Cells(8) : If .Item(0, i).Value = "" Then : .Item(0, i).Value = Users_Stock : End If
                    .Item(1, i).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, i).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, i).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    .Item(4, i).Value = DS.Tables("Stock_A").Rows(0)("Source").ToString
                    If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                        .Item(9, i).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                    Else : .Item(9, i).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                    End If
                    .Item(6, i).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                    .Item(7, i).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                    .Item(10, i).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString : .Item(11, i).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    .Item(12, i).Value = Get_UPrice(.Item(2, i).Value, SCode, .Item(9, i).Value, TSale.Text, SolM, SMoney, True)
                    .Item(17, i).Value = CBool(DS.Tables("Stock_A").Rows(0)("Gather").ToString) : .Item(18, i).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(19, i).Value = DS.Tables("Stock_A").Rows(0)("GNum").ToString
                    If CheckBox1.Checked Then
                        .Item(8, i).Value = -1
                    Else
                        .Item(8, i).Value = 1
                    End If
                    If Is_Scale Then
                        ' Weighed item without a price in the barcode: the barcode weight becomes
                        ' the quantity, e.g. 0.750.
                        If Val(BarCode_Price) = 0 Then
                            .Item(8, i).Value = Val(.Item(8, i).Value) * Val(BarCode_Kg)
                        Else
                            ' A priced barcode for an item without a unit price sets both price
                            ' and total to the barcode price.
                            If Val(.Item(12, i).Value) = 0 Then
                                .Item(12, i).Value = Val(BarCode_Price) : .Item(13, i).Value = Val(BarCode_Price)
                            Else
                                ' Otherwise the quantity is barcode price over unit price, to 3
                                ' decimals: 4.50 at 6.00 per unit gives 0.75.
                                .Item(8, i).Value = Val(.Item(8, i).Value) * Math.Round(Val(BarCode_Price) / Val(.Item(12, i).Value), 3)
                            End If
                        End If
                    End If
                    Sum_Qty(.CurrentCell.ColumnIndex, .CurrentRow.Index)
                End If
            End If
            BBarCode.Focus()
        End With
    End Sub
    ''' <summary>
    ''' On Enter, looks the text up in Stock_A by exact Serial1, Serial2, Code, NameA or NameE and
    ''' adds the first row found. When nothing is found, Beep.Wav plays. Check_Scale_BarCode may
    ''' rewrite the text first. The box is cleared and refocused either way.
    ''' </summary>
    Private Sub BBarCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Serial2] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Code] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [NameA] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [NameE] = '" & Replace(BBarCode.Text, "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then : Add_To_DG1()
            Else : My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background) : End If
            DS.Clear() : BBarCode.Text = "" : BBarCode.Focus()
        End If
    End Sub
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, SolOther.KeyDown, MVAT.KeyDown
        ' Enter in these boxes moves to the next control.
        If e.KeyCode = Keys.Enter Then : SendKeys.Send("{TAB}") : End If
    End Sub
    ''' <summary>
    ''' Enter commits the edit and moves to the next visible column. From the last column, it moves
    ''' to the name cell of the next row, which takes the previous row's stock if it has none.
    ''' Escape discards the edit. Up and Down commit and then move.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow) : DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then : DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i) : Exit While : End If
                    End While
                    ' When the search reached the last column, the next row's name cell is
                    ' selected and takes the stock of the row just left if its own is empty.
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value : DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then : DG1.Item(0, DG1.CurrentRow.Index).Value = gStr : End If
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1.Item(0, DG1.CurrentRow.Index).Value : DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then : DG1.Item(0, DG1.CurrentRow.Index).Value = gStr : End If
                    End If
                End If
            Case Keys.Escape : bDoNotEdit = False : Text1.Visible = False : DG1.Focus()
            Case Keys.Up : PSetCellValue(LastCol, LastRow) : DG1.Focus() : SendKeys.Send("{Up}")
            Case Keys.Down : PSetCellValue(LastCol, LastRow) : DG1.Focus() : SendKeys.Send("{Down}")
        End Select
    End Sub


    ''' <summary>
    ''' Same keys for the note combo: Enter commits and moves on, Escape discards.
    ''' </summary>
    Private Sub ACombo1_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case 13
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                If LastCol < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1(0, DG1.CurrentRow.Index).Value = "" Then DG1(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1(0, DG1.CurrentRow.Index).Value = "" Then DG1(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
            Case 27
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' F2 edits in place, Insert adds a row below, and F4 opens the item browser on the name column
    ''' or the note list on the note column. Enter moves like it does in the editors.
    ''' </summary>
    Private Sub DG1_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                Call pEditGrid(Chr(e.KeyCode), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.Insert Then
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
                Call SumNumbers()
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Call Activation_FrmBL1("", DG1(3, DG1.CurrentRow.Index).Value, DG1(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 15 Then
                If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
                Call Activation_Item(1)
                ACombo1.Text = DG1(15, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress stops the grid's own Enter handling and the KeyPress that would
                ' otherwise start an edit.
                e.SuppressKeyPress = True
                If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
                    i = DG1.CurrentCell.ColumnIndex
                    While i < DG1.ColumnCount - 1
                        i = i + 1
                        If DG1.Columns(i).Visible Then
                            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG1.ColumnCount - 1 Then
                        gStr = DG1(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1(0, DG1.CurrentRow.Index).Value = "" Then DG1(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    If DG1.CurrentRow.Index + 1 <> DG1.RowCount Then
                        gStr = DG1(0, DG1.CurrentRow.Index).Value
                        DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(3)
                        If DG1(0, DG1.CurrentRow.Index).Value = "" Then DG1(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking the name cell opens the item browser; double-clicking the note cell opens
    ''' the note combo.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmBL1("", DG1(3, DG1.CurrentRow.Index).Value, DG1(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 15 Then
            If Users_Check(36) Then Read_Text_Where(ACombo1, "ACC_T", "Note", " Where Number = 0 And NumK = 9")
            Call Activation_Item(1)
            ACombo1.Text = DG1(15, DG1.CurrentRow.Index).Value
        End If
    End Sub
    ''' <summary>
    ''' A click elsewhere while an editor is open commits its value to the cell it belongs to.
    ''' </summary>
    Private Sub DG1_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit Then Call PSetCellValue(LastCol, LastRow)
    End Sub
    Private Sub DG1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        ' A character typed on the grid starts an edit of the current cell through pEditGrid.
        Call pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub

    Private Sub DG1_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        ' Sets the row colours on every formatting event: PowderBlue rows alternating with white.
        DG1.DefaultCellStyle.BackColor = Color.PowderBlue
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub SName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress
        ' The apostrophe cannot be typed in these boxes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub SolH_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress, SolOther.KeyPress, MVAT.KeyPress
        ' Only backspace (8), minus (45), point (46) and the digits 48–57 are accepted. And binds
        ' tighter than Or, so the digit range is tested as one unit.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then e.Handled = False Else e.Handled = True
    End Sub

    ''' <summary>
    ''' Edits the host name (SalesMan), up to 50 characters.
    ''' </summary>
    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim fNewSeason As New FrmKey
        fNewSeason.Text1.MaxLength = 50
        fNewSeason.Text1.Text = SalesMan.Text
        If fNewSeason.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SalesMan.Text = fNewSeason.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Edits the order note, up to 255 characters.
    ''' </summary>
    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim fNewSeason As New FrmKey
        fNewSeason.Text1.MaxLength = 255
        fNewSeason.Text1.Text = Note.Text
        If fNewSeason.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Note.Text = fNewSeason.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Sets the discount through FrmCalc when Users_EmpChk(90) allows. An empty Label1 means a
    ''' fixed amount; otherwise the value is a percentage kept in Discount, so SumNumbers rebuilds
    ''' SolH from the lines. A "-" in Label2 makes it negative. Payment is reset, so any rounding
    ''' must be redone.
    ''' </summary>
    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim Frm As New FrmCalc
        If Val(SolH.Text) < 0 Then Frm.Label2.Text = "-" Else Frm.Label2.Text = ""
        Frm.Label1.Text = ""
        Frm.Text1.Text = SolH.Text
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Discount = 0
            Payment = 0
            If Frm.Label1.Text = "" Then
                If Frm.Label2.Text = "" Then SolH.Text = Val(Frm.Text1.Text) Else SolH.Text = -Val(Frm.Text1.Text)
            Else
                If Frm.Label2.Text = "" Then
                    Discount = Val(Frm.Text1.Text)
                Else
                    Discount = -Val(Frm.Text1.Text)
                End If
                ' A 10 % discount on a Total of 80 gives SolH 8.
                If Discount <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits)
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Sets MVAT by hand when Users_EmpChk(90) allows: a fixed amount, or a percentage of Total
    ''' when Label1 is not empty. A "-" in Label2 makes it negative, and the rounding Payment is
    ''' reset.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim Frm As New FrmCalc
        If Val(MVAT.Text) < 0 Then Frm.Label2.Text = "-" Else Frm.Label2.Text = ""
        Frm.Label1.Text = ""
        Frm.Text1.Text = MVAT.Text
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Payment = 0
            If Frm.Label1.Text = "" Then
                If Frm.Label2.Text = "" Then MVAT.Text = Val(Frm.Text1.Text) Else MVAT.Text = -Val(Frm.Text1.Text)
            Else
                If Frm.Label2.Text = "" Then
                    ' A percentage of Total: 15 on a Total of 80 gives 12.
                    MVAT.Text = Math.Round(Val(Total.Text) * Val(Frm.Text1.Text) / 100, Users_Digits)
                Else
                    MVAT.Text = -Math.Round(Val(Total.Text) * Val(Frm.Text1.Text) / 100, Users_Digits)
                End If
            End If
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Sets SolOther as a fixed amount when Users_EmpChk(90) allows, negative when Label2 holds
    ''' "-".
    ''' </summary>
    Private Sub Label2_Click(sender As System.Object, e As System.EventArgs) Handles Label2.Click
        On Error Resume Next
        If Not Users_EmpChk(90) Then Exit Sub
        Dim Frm As New FrmCalc
        If Val(SolOther.Text) < 0 Then Frm.Label2.Text = "-" Else Frm.Label2.Text = ""
        Frm.Label1.Text = ""
        Frm.Text1.Text = SolOther.Text
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If Frm.Label2.Text = "" Then SolOther.Text = Val(Frm.Text1.Text) Else SolOther.Text = -Val(Frm.Text1.Text)
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Types a customer name by hand. NCustomer and CCode are cleared, so the order no longer
    ''' points at a customer record.
    ''' </summary>
    Private Sub Label8_Click(sender As System.Object, e As System.EventArgs) Handles Label8.Click
        On Error Resume Next
        Dim fNewSeason As New FrmKey
        fNewSeason.Text1.MaxLength = 255
        fNewSeason.Text1.Text = Customer.Text
        If fNewSeason.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            NCustomer = 0
            CCode = ""
            Customer.Text = fNewSeason.Text1.Text
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Looks up a VIP record in ACC_B by code or identity. A hit sets Pay, takes Discount from
    ''' KindR, and shows the name. A miss clears Pay, Discount and SolH. The totals are then
    ''' recomputed.
    ''' </summary>
    Private Sub GroupBox3_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox3.MouseDoubleClick
        On Error Resume Next
        Dim frmNew1 As New FrmKey
        frmNew1.Text1.MaxLength = 25
        If frmNew1.ShowDialog(Me) = DialogResult.OK Then
            If frmNew1.Text1.Text = "" Then Exit Sub
            Dim sKey As String = Replace(frmNew1.Text1.Text, "'", "''")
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
            Call SumNumbers()
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmZNA1 and then rebuilds the group buttons, so changes made there show at once.
    ''' </summary>
    Private Sub GroupBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDoubleClick
        Dim frNew As New FrmZNA1
        frNew.ShowDialog(Me)

        Dim i As Integer

        For i = 0 To GroupList.Count - 1
            GroupList(i).Dispose()
        Next i

        GroupList.Clear()

        Read_Main_Groups()
    End Sub
End Class
