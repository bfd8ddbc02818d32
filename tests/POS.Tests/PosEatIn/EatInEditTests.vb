Imports POS

''' <summary>Point Of Sale > Eat in: editing the order's lines, and the second kitchen button.</summary>
Public Class EatInEditTests
    ''' <summary>Presses a key in the order grid, on column Col of the current line.</summary>
    Private Shared Sub Key(ByVal F As Form, ByVal Col As Integer, ByVal K As Keys)
        Dim DG As DataGridView = EatIn.Field(F, "DG1")
        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(Col)
        EatIn.Invoke(F, "DG1_KeyDown", DG, New KeyEventArgs(K))
    End Sub

    ''' <summary>
    ''' The up arrow goes from the Cola line back to the Burger line; F4 on its name opens the
    ''' product lookup filtered by that line's category and name; the product picked there takes
    ''' the line, at its price, keeping the quantity.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ProductLookupFillsTheLine(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            Dim L As List(Of String()) = Nothing, Filter = ""
            EatIn.OnTable(C, lang, 1,
                     Sub() EatIn.OnScreen(lang, Sub(F)
                                                    EatIn.Scan(F, EatIn.BurgerBarCode)
                                                    EatIn.Scan(F, EatIn.BurgerBarCode)
                                                    EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                                    EatIn.Press(F, "CmdUp")
                                                    Key(F, 3, Keys.F4)
                                                    L = EatIn.Lines(F)
                                                    EatIn.Press(F, "CmdExit")
                                                End Sub),
                     Sub() EatIn.OnForm(Of FrmBLA1, FrmBLE1)(lang, Sub(F)
                                                                       Filter = EatIn.Field(F, "SGroup").Text & " " & EatIn.Field(F, "NameA").Text
                                                                       EatIn.Field(F, "SGroup").Text = ""
                                                                       EatIn.Field(F, "NameA").Text = EatIn.Cola
                                                                       Dim DG As DataGridView = EatIn.Field(F, "DG")
                                                                       DG.CurrentCell = DG.Rows(0).Cells(1)
                                                                       EatIn.Invoke(F, "DG_KeyDown", DG, New KeyEventArgs(Keys.Enter))
                                                                   End Sub))
            Assert.Equal("Meals " & EatIn.Burger, Filter)
            Assert.Equal({"Cola|2|3.25|6.5", "Cola|1|3.25|3.25"}, L.Select(Function(x) String.Join("|", x)).ToArray())
        End Using
    End Sub

    ''' <summary>With option 36, F4 on the note column offers the saved notes; the one picked is the line's note.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub SavedNoteGoesOnTheLine(ByVal lang As Integer)
        Using C = EatIn.Open(lang, "UPDATE Constants SET Check36 = 1; INSERT INTO ACC_T (Number, Num, NumK, NumDoc, Amount, Note) VALUES (0, 0, 8, '', 0, 'No onions'), (0, 0, 8, '', 0, 'Well done')")
            Dim Offered As String() = Nothing
            EatIn.OnTable(C, lang, 1, Sub() EatIn.OnScreen(lang, Sub(F)
                                                             EatIn.Scan(F, EatIn.BurgerBarCode)
                                                             EatIn.Press(F, "CmdUp")
                                                             Key(F, 15, Keys.F4)
                                                             Dim Box As ComboBox = EatIn.Field(F, "ACombo1")
                                                             Offered = Box.Items.Cast(Of Object).Select(Function(x) CStr(x)).ToArray()
                                                             Box.SelectedIndex = Array.IndexOf(Offered, "Well done")
                                                             EatIn.Invoke(F, "ACombo1_KeyDown", Box, New KeyEventArgs(Keys.Enter))
                                                             EatIn.Press(F, "CmdDraftSave")
                                                             EatIn.Press(F, "CmdExit")
                                                         End Sub))
            Assert.Equal({"No onions", "Well done"}, Offered.OrderBy(Function(x) x).ToArray())
            Assert.Equal("Well done", C.Scalar("SELECT Note FROM Stock_G"))
        End Using
    End Sub

    ''' <summary>
    ''' The second kitchen button sends tickets only for the sections whose printer is
    ''' Printer 3 (the Bar prints elsewhere), marks those lines sent and holds the order.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub PrinterThreeSendsItsSectionsAndHolds(ByVal lang As Integer)
        Using C = EatIn.Open(lang, "UPDATE Others SET Text02 = 'Bar printer', Text03 = 'PDF'; UPDATE ACC_Z SET UserName = 'Bar printer' WHERE Ras = 'Bar'")
            Dim P0 = EatIn.Printed(C)
            EatIn.OnTable(C, lang, 1, Sub() EatIn.OnScreen(lang, Sub(F)
                                                             EatIn.Scan(F, EatIn.BurgerBarCode)
                                                             EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                                             EatIn.Press(F, "CmdPrint3")
                                                             EatIn.Press(F, "CmdExit")
                                                         End Sub))
            Assert.Equal("Draft", C.Scalar("SELECT SSendE FROM Stock_F"))
            Dim G = C.Query("SELECT Name, Serial FROM Stock_G ORDER BY Name")
            Assert.Equal("Burger P|Cola ", String.Join("|", G.Rows.Cast(Of DataRow).Select(Function(r) r("Name") & " " & r("Serial"))))
            Assert.Equal(P0 + 1, EatIn.Pages(C, P0 + 1))
        End Using
    End Sub
End Class
