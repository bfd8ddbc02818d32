Imports System.IO
Imports POS

''' <summary>
''' The list-screen kit on Cards > Accounts Table, in Arabic (0) and
''' English (1), over accounts made through the table's New button and the account card.
''' </summary>
Public Class KitTests
    ''' <summary>
    ''' The three names are already in alphabetical order, so the tests can compare them with a
    ''' sorted grid column. Only Beta and Zeta contain "eta", which the filter test relies on.
    ''' </summary>
    Private Shared ReadOnly Names() As String = {"Alpha", "Beta", "Zeta"}

    ''' <summary>
    ''' Queues, for each name, a New click on the table and a card that saves that account. Nothing
    ''' runs until KitUi.Run opens the table, so these steps must be queued before any step that
    ''' reads the grid.
    ''' </summary>
    Private Shared Sub AddAccounts(ByVal lang As Integer)
        For Each N In Names
            KitUi.AddAccount(lang, N)
        Next
    End Sub

    ''' <summary>
    ''' Each test runs twice: language 0 drives the Arabic form classes and language 1 drives the
    ''' English twins.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub CustomFilterNarrowsTheGrid(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim Before As List(Of String) = Nothing, After As List(Of String) = Nothing
            AddAccounts(lang)
            ' This table step is queued after the three card steps, so it reads the grid only once
            ' the last card has closed and the table has refreshed; Before therefore holds all
            ' three accounts. P02 then opens the custom filter dialog handled below.
            KitUi.OnTable(lang, Sub(F)
                                    Before = KitUi.Column(KitUi.Ctl(Of DataGridView)(F, "DG"), "Name")
                                    KitUi.Item(F, "P02").PerformClick()
                                End Sub)
            ' Account Name contains "eta".
            Dim Fill = Sub(F As Form)
                           ' SField index 1 and SOper index 6 are positions in the dialog's combo
                           ' lists, not values, so reordering those lists breaks this test.
                           KitUi.Ctl(Of ComboBox)(F, "SField").SelectedIndex = 1
                           KitUi.Ctl(Of ComboBox)(F, "SOper").SelectedIndex = 6
                           KitUi.Ctl(Of TextBox)(F, "SValue").Text = "eta"
                           KitUi.Ctl(Of Button)(F, "CmdOk").PerformClick()
                       End Sub
            ' The filter dialog is a different class per language, so the step has to be queued on
            ' the matching type.
            If lang = 0 Then KitUi.OnTop(Of FrmFilterA)(Fill) Else KitUi.OnTop(Of FrmFilterE)(Fill)
            ' This step waits until the filter dialog has closed, so the grid it reads is the
            ' filtered one. Closing the table lets Run return.
            KitUi.OnTable(lang, Sub(F)
                                    After = KitUi.Column(KitUi.Ctl(Of DataGridView)(F, "DG"), "Name")
                                    F.Close()
                                End Sub)
            ' Runs every queued step inside one application run. A step that threw while waiting
            ' for its turn makes Run fail, not the assertions below.
            KitUi.Run(AddressOf KitUi.OpenTable)
            ' The grid's row order is not asserted, so each side is sorted first.
            Assert.Equal(Names, Before.OrderBy(Function(x) x))
            Assert.Equal({"Beta", "Zeta"}, After.OrderBy(Function(x) x))
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub HiddenColumnStaysHiddenAfterReopening(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim ShownBefore As Boolean, Shown As Boolean, ShownAgain As Boolean, NameShown As Boolean
            AddAccounts(lang)
            KitUi.OnTable(lang, Sub(F)
                                    ' This records that Phone3 starts visible, so the later False
                                    ' proves the layout change hid it. P08 opens the column-layout
                                    ' dialog.
                                    ShownBefore = KitUi.Ctl(Of DataGridView)(F, "DG").Columns("Phone3").Visible
                                    KitUi.Item(F, "P08").PerformClick()
                                End Sub)
            ' Untick Mobile No. (the seventh column of the layout) and apply.
            Dim Untick = Sub(F As Form)
                             ' Index 6 is the seventh entry; its position, not its caption, picks
                             ' the column.
                             KitUi.Ctl(Of CheckedListBox)(F, "List1").SetItemChecked(6, False)
                             KitUi.Ctl(Of Button)(F, "CmdOk").PerformClick()
                         End Sub
            If lang = 0 Then KitUi.OnTop(Of FrmFixedA)(Untick) Else KitUi.OnTop(Of FrmFixedE)(Untick)
            ' Queues a Yes answer for the message box that follows applying the layout.
            Ui.OnMessage(DialogResult.Yes)
            KitUi.OnTable(lang, Sub(F)
                                    Shown = KitUi.Ctl(Of DataGridView)(F, "DG").Columns("Phone3").Visible
                                    F.Close()
                                End Sub)
            KitUi.Run(AddressOf KitUi.OpenTable)
            Assert.True(ShownBefore)
            Assert.False(Shown)

            ' A second run opens a new table form. Phone3 still hidden here shows the layout was
            ' kept, not just changed on the old form. Name staying visible shows only the unticked
            ' column went.
            KitUi.OnTable(lang, Sub(F)
                                    Dim DG = KitUi.Ctl(Of DataGridView)(F, "DG")
                                    ShownAgain = DG.Columns("Phone3").Visible
                                    NameShown = DG.Columns("Name").Visible
                                    F.Close()
                                End Sub)
            KitUi.Run(AddressOf KitUi.OpenTable)
            Assert.False(ShownAgain)
            Assert.True(NameShown)
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub PrintingTheGridLeavesAPdfShowingTheRows(ByVal lang As Integer)
        Using C As New Company(lang)
            ' Files written before this moment belong to other runs and are skipped by the search
            ' below.
            Dim Started = DateTime.Now
            AddAccounts(lang)
            ' An account named after this company marks this test's page among other new pages.
            KitUi.AddAccount(lang, C.File)
            KitUi.OnTable(lang, Sub(F)
                                    ' P06 prints the grid. The table closes at once, and the PDF
                                    ' is looked for after Run returns.
                                    KitUi.Item(F, "P06").PerformClick()
                                    F.Close()
                                End Sub)
            KitUi.Run(AddressOf KitUi.OpenTable)
            Dim Found As Boolean = False
            ' The PDF may appear only after Run returns, so the test checks once a second for up
            ' to 60 seconds.
            Dim Until = DateTime.Now.AddSeconds(60)
            Do While Not Found And DateTime.Now < Until
                Threading.Thread.Sleep(1000)
                ' The one-second allowance keeps a file whose write time is stamped just before
                ' Started.
                For Each Pdf In New DirectoryInfo("/root/PDF").GetFiles("*.pdf").Where(Function(x) x.LastWriteTime >= Started.AddSeconds(-1))
                    Dim Text = PdfText(Pdf.FullName)
                    ' All four names must occur in the text of the same file, so an older or
                    ' unrelated PDF lacking this company's name never counts.
                    If Names.Concat({C.File}).All(Function(N) Text.Contains(N)) Then Found = True
                Next
            Loop
            Assert.True(Found, "No new PDF in /root/PDF shows the accounts")
        End Using
    End Sub

    Private Shared Function PdfText(ByVal file As String) As String
        ' The file name is quoted so spaces survive, and "-" makes pdftotext write the text to
        ' standard output.
        Dim P = Process.Start(New ProcessStartInfo("pdftotext", """" & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Standard output is read to its end before WaitForExit, so a full pipe buffer cannot
        ' leave both processes waiting.
        Dim S = P.StandardOutput.ReadToEnd()
        P.WaitForExit()
        Return S
    End Function

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ExcelExportWritesTheGridsRows(ByVal lang As Integer)
        Using C As New Company(lang)
            ' The file is named after the company and put in the temp folder, which keeps runs
            ' from sharing an export file.
            Dim Target = Path.Combine(Path.GetTempPath(), C.File & ".csv")
            AddAccounts(lang)
            KitUi.OnTable(lang, Sub(F) KitUi.Item(F, "P09").PerformClick())
            Dim Export = Sub(F As Form)
                             KitUi.Ctl(Of TextBox)(F, "FileName").Text = Target
                             KitUi.Ctl(Of Button)(F, "CmdOk").PerformClick()
                         End Sub
            If lang = 0 Then KitUi.OnTop(Of ExpExcelA)(Export) Else KitUi.OnTop(Of ExpExcelE)(Export)
            ' Dismisses the message shown after the export.
            Ui.OnMessage()
            KitUi.OnTable(lang, Sub(F) F.Close())
            KitUi.Run(AddressOf KitUi.OpenTable)
            Try
                ' The Finally deletes the file even when an assertion fails.
                Dim Lines = File.ReadAllLines(Target)
                ' One header line plus one line per account: 1 + 3 = 4 lines.
                Assert.Equal(1 + Names.Length, Lines.Length)
                For Each N In Names
                    ' Fields are split on commas and matched whole, so "eta" inside "Beta" would
                    ' not count as a match.
                    Assert.Contains(Lines, Function(L) L.Split(","c).Contains(N))
                Next
            Finally
                File.Delete(Target)
            End Try
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub ReportButtonShowsTheDataSetInFrmReport(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim Shown As List(Of String) = Nothing
            AddAccounts(lang)
            ' P10 opens FrmReport over the table's data.
            KitUi.OnTable(lang, Sub(F) KitUi.Item(F, "P10").PerformClick())
            KitUi.OnTop(Of FrmReport)(Sub(F)
                                          ' The report viewer's grid is found by type at any
                                          ' depth, since it has no known name.
                                          Shown = KitUi.Column(KitUi.Inner(Of DataGridView)(F.CrystalReportViewer1), "Name")
                                          F.Close()
                                      End Sub)
            KitUi.OnTable(lang, Sub(F) F.Close())
            KitUi.Run(AddressOf KitUi.OpenTable)
            Assert.Equal(Names, Shown.OrderBy(Function(x) x))
        End Using
    End Sub

    <Theory, InlineData(0), InlineData(1)>
    Public Sub KeyboardReturnsTypedTextAndCancelLeavesTheField(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim Typed As String = Nothing, Kept As String = Nothing
            ' Each string is typed as key captions, so its characters must exist as buttons on
            ' that language's on-screen keyboard.
            Dim Keys = If(lang = 0, "بيت", "abc")
            KitUi.OnTable(lang, Sub(F) KitUi.Item(F, "P05").PerformClick())
            KitUi.OnCard(lang, Sub(F)
                                   ' The field is set to "Old" first, so the result shows that
                                   ' typed text is appended rather than replacing the value.
                                   KitUi.Ctl(Of TextBox)(F, "SName").Text = "Old"
                                   ' The caption label has no PerformClick, so its OnClick is
                                   ' invoked to open FrmKey.
                                   KitUi.Click(KitUi.Ctl(Of Label)(F, "Label5"))
                               End Sub)
            KitUi.OnTop(Of FrmKey)(Sub(F)
                                       Press(F, Keys)
                                       F.CmdOk.PerformClick()
                                   End Sub)
            KitUi.OnCard(lang, Sub(F)
                                   Typed = KitUi.Ctl(Of TextBox)(F, "SName").Text
                                   ' Reads what OK left in the field, then opens the keyboard
                                   ' again for the Cancel case.
                                   KitUi.Click(KitUi.Ctl(Of Label)(F, "Label5"))
                               End Sub)
            KitUi.OnTop(Of FrmKey)(Sub(F)
                                       Press(F, Keys)
                                       F.CmdCancel.PerformClick()
                                   End Sub)
            KitUi.OnCard(lang, Sub(F)
                                   Kept = KitUi.Ctl(Of TextBox)(F, "SName").Text
                                   ' The card closes without saving; only the field's text is
                                   ' under test.
                                   F.Close()
                               End Sub)
            KitUi.OnTable(lang, Sub(F) F.Close())
            KitUi.Run(AddressOf KitUi.OpenTable)
            Assert.Equal("Old" & Keys, Typed)
            ' After cancelling, the field still holds "Old" plus the keys once, not twice, so the
            ' second typing was thrown away.
            Assert.Equal("Old" & Keys, Kept)
        End Using
    End Sub

    ''' <summary>Presses the on-screen key of each character of S.</summary>
    Private Shared Sub Press(ByVal F As FrmKey, ByVal S As String)
        For Each Ch In S
            ' First throws if no key carries that character, which fails the test as a dialog
            ' step.
            F.Panel1.Controls.OfType(Of Button)().First(Function(B) B.Text = Ch).PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' A grouped report lists calculated columns ("expression AS Alias" in its layout): the grid
    ''' shows them under their captions, and the custom filter on one narrows the grid (HAVING).
    ''' Reports > Total Products Movement over two sold products.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub CustomFilterOnACalculatedColumnNarrowsAGroupedReport(ByVal lang As Integer)
        Using C As New Company(lang)
            ' One invoice header dated today. The two item rows below share its Number 1.
            Data_Insert("Stock_F", "[Number], [Date], [NumInv], [CodeInv], [NoInv], [Code], [Name], [CCode], [Customer], [SolM]", _
                        "1, '" & Format(Today, S_Date) & "', '1', 8, 'نقاط البيع', '', '', '', '', 1")
            ' Tea: quantity 2 at 5, total 10.
            Data_Insert("Stock_G", "[Number], [Stock], [SGroup], [NumCode], [Code], [Name], [Type], [TypeE], [Gather], [VAT], [Qty], [UPrice], [Total], [SolRet]", _
                        "1, '', 'Drinks', 1, 'P1', 'Tea', '', '', " & Change_To_String(False) & ", 0, 2, 5, 10, 0")
            ' Coffee: quantity 5 at 4, total 20.
            Data_Insert("Stock_G", "[Number], [Stock], [SGroup], [NumCode], [Code], [Name], [Type], [TypeE], [Gather], [VAT], [Qty], [UPrice], [Total], [SolRet]", _
                        "1, '', 'Drinks', 2, 'P2', 'Coffee', '', '', " & Change_To_String(False) & ", 0, 5, 4, 20, 0")
            Dim Before As List(Of String) = Nothing, After As List(Of String) = Nothing, Sold As List(Of String) = Nothing
            Dim Report = Sub(F As Form)
                             Dim DG = KitUi.Ctl(Of DataGridView)(F, "DG")
                             ' G_Name and SQtyOut are grid column names, not captions. Sold keeps
                             ' the grid's own order.
                             Before = KitUi.Column(DG, "G_Name")
                             Sold = KitUi.Column(DG, "SQtyOut")
                             KitUi.Item(F, "P02").PerformClick()
                         End Sub
            If lang = 0 Then KitUi.OnTop(Of FrmIAA27)(Report) Else KitUi.OnTop(Of FrmIAE27)(Report)
            ' Qty Sold (the seventh field of the layout) greater than 3.
            Dim Fill = Sub(F As Form)
                           ' Index 6 selects the calculated Qty Sold field, so the filter applies
                           ' to an aggregate rather than a stored column.
                           KitUi.Ctl(Of ComboBox)(F, "SField").SelectedIndex = 6
                           KitUi.Ctl(Of ComboBox)(F, "SOper").SelectedIndex = 2
                           KitUi.Ctl(Of TextBox)(F, "SValue").Text = "3"
                           KitUi.Ctl(Of Button)(F, "CmdOk").PerformClick()
                       End Sub
            If lang = 0 Then KitUi.OnTop(Of FrmFilterA)(Fill) Else KitUi.OnTop(Of FrmFilterE)(Fill)
            Dim Filtered = Sub(F As Form)
                               After = KitUi.Column(KitUi.Ctl(Of DataGridView)(F, "DG"), "G_Name")
                               F.Close()
                           End Sub
            ' The same report form is top again once the filter dialog closes, and its grid is
            ' then filtered.
            If lang = 0 Then KitUi.OnTop(Of FrmIAA27)(Filtered) Else KitUi.OnTop(Of FrmIAE27)(Filtered)
            ' This test opens the report from the main menu instead of the accounts table.
            KitUi.Run(Sub() Company.Main.MenuS27.PerformClick())
            Assert.Equal({"Coffee", "Tea"}, Before.OrderBy(Function(x) x))
            ' Val then CStr turns a formatted quantity such as "5.00" into "5" before comparing.
            Assert.Equal({"2", "5"}, Sold.Select(Function(x) CStr(Val(x))))
            ' Only Coffee passes: 5 > 3, while Tea's 2 does not.
            Assert.Equal({"Coffee"}, After)
        End Using
    End Sub
End Class
