Imports System.Reflection
Imports POS

''' <summary>
''' What the takeaway and delivery tests share: the company data a till needs (a cash account and
''' a warehouse in the user's constants, two categories of one main group, two kitchen sections on
''' the PDF printer, two products, a customer, the delivery fee), and the hands that work the
''' screens FrmSNE2/FrmSNE3/FrmQUABELIX2/FrmQUABELIX3, which share their control names.
''' </summary>
Public Class PosKit
    Public Const Burger As String = "Burger"
    Public Const Cola As String = "Cola"
    Public Const BurgerBarcode As String = "6001"
    Public Const Fee As Double = 4

    ''' <summary>A company in language lang with the till's data, signed in; checks lists user options (Constants.CheckN) to switch on.</summary>
    Public Shared Function NewCompany(ByVal lang As Integer, ByVal ParamArray checks() As Integer) As Company
        Dim C As New Company(lang, False)
        Dim Kitchen = "Kitchen" & C.File, Bar = "Bar" & C.File
        C.Query("INSERT INTO ACC_A (Code, Name, CodeR, Money, RMoney, NoName, Gift, SP, Tools) VALUES ('101', 'Cash', '', 'Dollar', '$', 0, 0, 0, 0)")
        C.Query("INSERT INTO ACC_A (Code, Name, CodeR, Money, RMoney, NoName, Gift, SP, Tools) VALUES ('102', 'Sara account', '', 'Dollar', '$', 0, 0, 0, 0)")
        Dim Acc = C.Scalar("SELECT Number FROM ACC_A WHERE Code = '101'")
        C.Query("INSERT INTO Stock_V (Code, Name) VALUES ('1', 'Main')")
        C.Query("UPDATE Constants SET Code3 = '101', Name3 = 'Cash', NumCode3 = " & Acc & ", Stock = 'Main'")
        For Each N In checks
            C.Query("UPDATE Constants SET Check" & N & " = 1")
        Next
        C.Query("INSERT INTO Stock_W (Code, Name, Note, UserName) VALUES ('1', 'Food', '', 'Menu'), ('2', 'Drinks', '', 'Menu')")
        C.Query("INSERT INTO ACC_Z (Ras, UserName) VALUES ('" & Kitchen & "', 'PDF'), ('" & Bar & "', 'PDF')")
        Dim Cols = "Code, NameA, NameE, NoPec, NoPecE, Gather, FileName, GNum, SGroup, Mensure, Source, Maker, Color, Origin, Style, Type1, Type2, Serial1, Serial2, NumType, DefType, NH, VAT, Money, RMoney, Sale01, Sale02, Sale03, SP, UNumIn1, UNumNow1, NumIn1, NumNow1"
        C.Query("INSERT INTO Stock_A (" & Cols & ") VALUES " &
                "('11', '" & Burger & "', '" & Burger & "', 'مخزنية', 'Stock', 0, '', 1, 'Food', '" & Kitchen & "', '', '', '', '', '', 'Piece', '', '" & BurgerBarcode & "', '', 1, 1, 0, 0, 'Dollar', '$', 9, 10, 11, 0, 50, 50, 50, 50), " &
                "('21', '" & Cola & "', '" & Cola & "', 'مخزنية', 'Stock', 0, '', 2, 'Drinks', '" & Bar & "', '', '', '', '', '', 'Piece', '', '7001', '', 1, 1, 0, 0, 'Dollar', '$', 2, 3, 3.5, 0, 50, 50, 50, 50)")
        C.Query("INSERT INTO Stock_B (Number, Code, Stock, Mensure, Color, UNumIn1, UNumNow1, NumIn1, NumNow1) SELECT Number, Code, 'Main', Mensure, '', 50, 50, 50, 50 FROM Stock_A")
        C.Query("INSERT INTO ACC_B (Code, Name, CodeR, KindR, Identity, NoName, SP) VALUES ('C1', 'Sara', '', '10', 'ID1', 0, 0)")
        C.Query("UPDATE ACC_T SET NumDoc = '" & Fee & "' WHERE Number = 6")
        ' The bill header: every bill and ticket of this company carries its file name.
        C.Query("UPDATE ACC_T SET Note = '" & C.File & "' WHERE Number = 7")
        C.Open()
        Return C
    End Function

    ' The screens the steps worked on.
    Private Shared ReadOnly Screens As New List(Of Form)

    ''' <summary>
    ''' Opens Point Of Sale > Takeaway (or Delivery) and runs the queued steps. The closed screen
    ''' is then disposed, which frees the message boxes it owned: Mono's finalizer of an owned
    ''' form lays out its owner, and fails once the owner's fonts are gone at the end of the run.
    ''' </summary>
    Public Shared Sub Open(ByVal delivery As Boolean)
        Try
            Ui.Run(Sub() If delivery Then Company.Main.MenuI3.PerformClick() Else Company.Main.MenuI2.PerformClick())
        Finally
            For Each F In Screens
                F.Dispose()
            Next
            Screens.Clear()
        End Try
    End Sub

    ''' <summary>Queues act for the open takeaway or delivery screen of the current language.</summary>
    Public Shared Sub OnScreen(ByVal delivery As Boolean, ByVal act As Action(Of Form))
        Dim Keep As Action(Of Form) = Sub(F)
                                          If Not Screens.Contains(F) Then Screens.Add(F)
                                          act(F)
                                      End Sub
        If xLang = 0 And delivery Then
            Ui.OnForm(Of FrmQUABELIX3)(Sub(F) Keep(F))
        ElseIf xLang = 0 Then
            Ui.OnForm(Of FrmQUABELIX2)(Sub(F) Keep(F))
        ElseIf delivery Then
            Ui.OnForm(Of FrmSNE3)(Sub(F) Keep(F))
        Else
            Ui.OnForm(Of FrmSNE2)(Sub(F) Keep(F))
        End If
    End Sub

    ''' <summary>Queues act for the dialog of the current language: TA Arabic, TE English.</summary>
    Public Shared Sub OnDialog(Of TA As Form, TE As Form)(ByVal act As Action(Of Form))
        If xLang = 0 Then Ui.OnForm(Of TA)(Sub(F) act(F)) Else Ui.OnForm(Of TE)(Sub(F) act(F))
    End Sub

    ''' <summary>Queues the discount: a click on the discount label, amount typed in FrmCalc, OK.</summary>
    Public Shared Sub Discount(ByVal delivery As Boolean, ByVal amount As String)
        OnScreen(delivery, Sub(F) Click(Ctl(Of Label)(F, "Label20")))
        Ui.OnForm(Of FrmCalc)(Sub(K)
                                  For Each Ch In amount
                                      Ctl(Of Button)(K, "Cmd" & If(Ch = "."c, "Dot", Ch)).PerformClick()
                                  Next
                                  K.CmdOk.PerformClick()
                              End Sub)
    End Sub

    ''' <summary>Queues the two-item order: the burger by barcode, the cola from the touch menu.</summary>
    Public Shared Sub TwoItems(ByVal delivery As Boolean)
        OnScreen(delivery, Sub(F)
                               Scan(F, BurgerBarcode)
                               Touch(F, "Panel2", "Menu")
                               Touch(F, "Panel2", "Drinks")
                               Touch(F, "Panel1", Cola)
                           End Sub)
    End Sub

    ''' <summary>Queues a pick in a list dialog: the grid row whose column col reads value, then P03.</summary>
    Public Shared Sub Pick(ByVal L As Form, ByVal col As Integer, ByVal value As String)
        Dim DG = Ctl(Of DataGridView)(L, "DG")
        For R = 0 To DG.RowCount - 1
            If CStr(DG.Item(col, R).Value) = value Then
                DG.CurrentCell = DG.Item(col, R)
                For Each S In L.Controls.Find("ToolStrip1", True).Concat(L.Controls.OfType(Of ToolStrip)()).OfType(Of ToolStrip)()
                    For Each B In S.Items.OfType(Of ToolStripItem)().Where(Function(x) x.Name = "P03")
                        B.PerformClick()
                        Return
                    Next
                Next
                Throw New Exception(L.Name & " has no P03")
            End If
        Next
        Throw New Exception(value & " is not in the list of " & L.Name)
    End Sub

    ''' <summary>The buttons of an order list (FrmSME1/2, FrmSMA1/2), one per order.</summary>
    Public Shared Function Orders(ByVal L As Form) As List(Of Button)
        Return Ctl(Of Panel)(L, "Panel1").Controls.OfType(Of Button)().ToList()
    End Function

    ''' <summary>Queues a last step that closes the screen.</summary>
    Public Shared Sub Leave(ByVal delivery As Boolean)
        OnScreen(delivery, Sub(F) Press(F, "CmdExit"))
    End Sub

    ''' <summary>The control called name on form F.</summary>
    Public Shared Function Ctl(Of T As Control)(ByVal F As Form, ByVal name As String) As T
        Dim Found = F.Controls.Find(name, True)
        If Found.Length = 0 Then Throw New Exception(F.Name & " has no control " & name)
        Return CType(Found(0), T)
    End Function

    ''' <summary>Presses a key on control X (its KeyDown handlers run).</summary>
    Public Shared Sub Press(ByVal X As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(X, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>Types character ch on control X (its KeyPress handlers run).</summary>
    Public Shared Sub Press(ByVal X As Control, ByVal ch As Char)
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(X, {New KeyPressEventArgs(ch)})
    End Sub

    ''' <summary>Clicks control X (a label or a box: its Click handlers run).</summary>
    Public Shared Sub Click(ByVal X As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(X, {EventArgs.Empty})
    End Sub

    ''' <summary>Types a code into the barcode box and presses Enter.</summary>
    Public Shared Sub Scan(ByVal F As Form, ByVal code As String)
        Dim B = Ctl(Of TextBox)(F, "BBarCode")
        B.Text = code
        Press(B, Keys.Enter)
    End Sub

    ''' <summary>Clicks the touch-menu button with text caption (a main group, category or item).</summary>
    Public Shared Sub Touch(ByVal F As Form, ByVal panel As String, ByVal caption As String)
        Ctl(Of Panel)(F, panel).Controls.OfType(Of Button)().First(Function(b) b.Text = caption).PerformClick()
    End Sub

    ''' <summary>The filled lines of the order grid: code, quantity, price, total.</summary>
    Public Shared Function Lines(ByVal F As Form) As List(Of String)
        Dim DG = Ctl(Of DataGridView)(F, "DG1")
        Dim L As New List(Of String)
        For R = 0 To DG.RowCount - 1
            If CStr(DG.Item(2, R).Value) <> "" Then L.Add(DG.Item(2, R).Value & " x" & DG.Item(8, R).Value & " @" & DG.Item(12, R).Value & " =" & DG.Item(13, R).Value)
        Next
        Return L
    End Function

    Public Shared Function Text(ByVal F As Form, ByVal name As String) As String
        Return Ctl(Of Control)(F, name).Text
    End Function

    Public Shared Sub Press(ByVal F As Form, ByVal button As String)
        Ctl(Of Button)(F, button).PerformClick()
    End Sub
End Class

''' <summary>
''' The pages that land in /root/PDF (CUPS-PDF), read back as text with pdftotext. Other test runs
''' print there too, so a page is told by a text only this company prints (its sections carry the
''' company's file name).
''' </summary>
Public Class Pdfs
    Public Const Folder As String = "/root/PDF"

    ''' <summary>
    ''' Texts of the pages printed since start that contain marker, waiting for count of them. The
    ''' texts come without spaces, since the extraction splits words of right-to-left pages.
    ''' </summary>
    Public Shared Function Since(ByVal start As DateTime, ByVal marker As String, Optional ByVal count As Integer = 1, Optional ByVal seconds As Integer = 30) As List(Of String)
        Dim Found As New List(Of String)
        Dim Until = DateTime.Now.AddSeconds(seconds)
        Do
            Found.Clear()
            For Each F In New IO.DirectoryInfo(Folder).GetFiles("*.pdf").Where(Function(x) x.LastWriteTime >= start.AddSeconds(-1)).OrderBy(Function(x) x.LastWriteTime)
                Dim T = Read(F.FullName)
                If T.Contains(marker) Then Found.Add(T)
            Next
            If Found.Count >= count OrElse DateTime.Now > Until Then Return Found
            Threading.Thread.Sleep(500)
        Loop
    End Function

    Private Shared Function Read(ByVal file As String) As String
        Dim P As New Process
        ' A page still being written makes pdftotext complain on stderr; it is read again later.
        P.StartInfo = New ProcessStartInfo("pdftotext", "-layout """ & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        P.Start()
        Dim S = P.StandardOutput.ReadToEnd()
        P.StandardError.ReadToEnd()
        P.WaitForExit()
        Return S.Replace(" ", "")
    End Function
End Class
