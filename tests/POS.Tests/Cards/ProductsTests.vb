Imports POS

''' <summary>Cards > Products (MenuB1): the products table FrmBAA1/FrmBAE1 and the product card FrmBNA1/FrmBNE1.</summary>
Public Class ProductsTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ProductsAreSavedListedEditedAndDeleted(ByVal lang As Integer)
        ' A fresh company in language lang, dropped at End Using; the table may already hold rows,
        ' which Before accounts for.
        Using C As New Company(lang)
            Dim Before, Saved, Edited, After As List(Of String)
            Dim Loaded As String = Nothing
            ' Two messages are expected: the refused empty name and the refused delete.
            Ui.Messages.Clear()
            ' The table opens on right U20; New opens an empty card with a proposed code.
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        ' Column 2 of the products table is the name.
                                                        Before = Cards.Column(F, 2)
                                                        Cards.Click(F, "P05")
                                                    End Sub)
            ' Saving without a name is refused with a message; the first one is saved with an empty code.
            Cards.OnForm(Of FrmBNA1, FrmBNE1)(lang, Sub(F)
                                                        Cards.SetText(F, "NameA", "")
                                                        Cards.Click(F, "CmdSave")
                                                    End Sub)
            ' Answers the refusal for the empty name; the same card then takes the next steps.
            Ui.OnMessage()
            Cards.OnForm(Of FrmBNA1, FrmBNE1)(lang, Sub(F)
                                                        Cards.SetText(F, "NameA", "Product One")
                                                        ' Clearing the proposed code makes this save use an
                                                        ' empty code, which the last assert checks was
                                                        ' replaced.
                                                        Cards.SetText(F, "SCode", "")
                                                        Cards.Click(F, "CmdSave")
                                                        ' CmdNew clears the card in place, so both products
                                                        ' are saved from one card.
                                                        Cards.Click(F, "CmdNew")
                                                        Cards.SetText(F, "NameA", "Product Two")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdExit")
                                                    End Sub)
            ' Both are listed; the first is opened again and renamed.
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        Saved = Cards.Column(F, 2)
                                                        Cards.SelectRow(F, 2, "Product One")
                                                        Cards.Click(F, "P04")
                                                    End Sub)
            Cards.OnForm(Of FrmBNA1, FrmBNE1)(lang, Sub(F)
                                                        ' Loaded must read "Product One" back, which shows
                                                        ' that Edit reloads the selected row.
                                                        Loaded = Cards.Item(F, "NameA").Text
                                                        Cards.SetText(F, "NameA", "Product One Edited")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdExit")
                                                    End Sub)
            ' A product on an invoice line is not deleted; the other one is.
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        Edited = Cards.Column(F, 2)
                                                        ' Puts an invoice line on Product Two through its
                                                        ' generated code, so the delete that follows is
                                                        ' refused.
                                                        Dim Code = C.Scalar("SELECT Code FROM Stock_A WHERE NameA = 'Product Two'")
                                                        Cards.Exec(C, "INSERT INTO Stock_G (Number, Code, Name, Gather) VALUES (1, '" & Code & "', 'Product Two', 0)")
                                                        Cards.SelectRow(F, 2, "Product Two")
                                                        Cards.Click(F, "P03")
                                                    End Sub)
            ' Answers the delete refusal, the second counted message.
            Ui.OnMessage()
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        Cards.SelectRow(F, 2, "Product One Edited")
                                                        Cards.Click(F, "P03")
                                                        ' After is read once the delete is done, so the
                                                        ' edited product must be missing from it.
                                                        After = Cards.Column(F, 2)
                                                        Cards.Click(F, "P01")
                                                    End Sub)
            ' The menu click opens the table, and the handlers above act on the forms in turn; the
            ' asserts read what they captured.
            Cards.Run(Sub() Company.Main.MenuB1.PerformClick())

            Assert.Equal(2, Ui.Messages.Count)
            Assert.Equal(Before.Count + 2, Saved.Count)
            Assert.Contains("Product One", Saved)
            Assert.Contains("Product Two", Saved)
            Assert.Equal("Product One", Loaded)
            Assert.Contains("Product One Edited", Edited)
            Assert.DoesNotContain("Product One", Edited)
            Assert.DoesNotContain("Product One Edited", After)
            Assert.Contains("Product Two", After)
            ' The LIKE pattern matches both the old and the edited name, so 0 shows the deleted
            ' row is gone under either.
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_A WHERE NameA LIKE 'Product One%'")))
            Assert.Equal(1L, CLng(C.Scalar("SELECT Count(*) FROM Stock_A WHERE NameA = 'Product Two'")))
            ' No row with an empty name means the refused save wrote nothing.
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_A WHERE NameA = ''")))
            ' The one saved with an empty code got a code of its own.
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_A WHERE Code = '' OR Code IS NULL")))
        End Using
    End Sub
    ''' <summary>Three teas and a coffee, with eat-in prices (Sale01) and takeaway prices (Sale02).</summary>
    Private Shared Sub Seed(ByVal C As Company)
        ' Tea C has 0 in both prices, to check that a raise leaves a zero price at 0; Coffee is
        ' left out by the "Tea" filter.
        For Each P In {New With {.Code = "1", .Name = "Tea A", .P1 = 10, .P2 = 12}, New With {.Code = "2", .Name = "Tea B", .P1 = 20, .P2 = 22},
                       New With {.Code = "3", .Name = "Tea C", .P1 = 0, .P2 = 0}, New With {.Code = "4", .Name = "Coffee", .P1 = 50, .P2 = 55}}
            ' All four go in group Drinks, so only the name filter separates the teas from the
            ' coffee.
            Cards.Exec(C, "INSERT INTO Stock_A (Code, NameA, NameE, Quality, Type1, Type2, Serial1, Serial2, SGroup, Sale01, Sale02, Gather, DefType, SP) " &
                          "VALUES ('" & P.Code & "', '" & P.Name & "', '', '', '', '', '', '', 'Drinks', " & P.P1 & ", " & P.P2 & ", 0, 0, 0)")
        Next
    End Sub

    ''' <summary>Change prices (P13, FrmChangeA/FrmChangeE) raises by 10 % the price of the products the table lists, not the others nor a price of 0.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ChangePricesRaisesTheListedProducts(ByVal lang As Integer)
        Using C As New Company(lang)
            ' Seeds the four products before the table opens, so the filter has known rows to work
            ' on.
            Seed(C)
            Dim Prices As List(Of String) = Nothing
            ' One message is expected, the confirmation before prices change.
            Ui.Messages.Clear()
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        Cards.SetText(F, "SName", "Tea")
                                                        ' Enter applies the "Tea" filter, so the table lists
                                                        ' Tea A, Tea B and Tea C, and P13 acts on those
                                                        ' three.
                                                        Cards.Key(F, "SName", Keys.Enter)
                                                        Cards.Click(F, "P13")
                                                    End Sub)
            ' The change dialog has an Arabic form and an English form, so the handler follows
            ' lang.
            If lang = 0 Then
                Ui.OnForm(Of FrmChangeA)(Sub(F)
                                             ' A value of 10 means a 10 % raise: 10 becomes 11, 20
                                             ' becomes 22, and 0 stays 0.
                                             F.Value.Text = "10"
                                             F.CmdOk.PerformClick()
                                         End Sub)
            Else
                Ui.OnForm(Of FrmChangeE)(Sub(F)
                                             F.Value.Text = "10"
                                             F.CmdOk.PerformClick()
                                         End Sub)
            End If
            ' Confirms the change with Yes, the one counted message.
            Ui.OnMessage(DialogResult.Yes)
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        ' Column 7 holds the price shown in the table, read
                                                        ' after the raise.
                                                        Prices = Cards.Column(F, 7)
                                                        Cards.Click(F, "P01")
                                                    End Sub)
            Cards.Run(Sub() Company.Main.MenuB1.PerformClick())

            Assert.Equal(1, Ui.Messages.Count)
            ' Only the three listed teas appear, with the raised prices 11, 22 and 0.
            Assert.Equal(New List(Of String) From {"11", "22", "0"}, Prices)
            ' Coffee keeps 50 because the filter left it out; ordering by Code gives a fixed order
            ' for the joined text.
            Assert.Equal("11,22,0,50", CStr(C.Scalar("SELECT group_concat(Sale01 ORDER BY Code) FROM Stock_A")))
            ' Sale02 is unchanged, so the raise touched only the price the table showed.
            Assert.Equal("12,22,0,55", CStr(C.Scalar("SELECT group_concat(Sale02 ORDER BY Code) FROM Stock_A")))
        End Using
    End Sub

    ''' <summary>The price list (P12) reports the listed products for the sale price chosen in the table, and the user's setting is put back after.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub PriceListReportsTheChosenSalePrice(ByVal lang As Integer)
        Using C As New Company(lang)
            Seed(C)
            ' Keeps the stored sale-price setting to check that it is back to this value after the
            ' report.
            Dim Before = CStr(C.Scalar("SELECT SalePriceE FROM Constants"))
            Dim Prices As List(Of String) = Nothing, Reported As List(Of String) = Nothing
            Dim Chosen As String = Nothing, During As String = Nothing
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        Dim S = DirectCast(Cards.Item(F, "SalePrice"), ComboBox)
                                                        ' Index 1 makes the table show the takeaway prices,
                                                        ' which is why Prices reads 12, 22 and 0.
                                                        S.SelectedIndex = 1
                                                        Chosen = S.Text
                                                        Cards.SetText(F, "SName", "Tea")
                                                        Cards.Key(F, "SName", Keys.Enter)
                                                        Prices = Cards.Column(F, 7)
                                                        Cards.Click(F, "P12")
                                                    End Sub)
            Ui.OnForm(Of FrmReport)(Sub(F)
                                        ' Reads the rows the report was given to print, not what
                                        ' the viewer draws.
                                        Dim D = DirectCast(F.CrystalReportViewer1.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument).DataSource
                                        Reported = D.Tables("Stock_A").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NameA"))).ToList()
                                        ' Read while the report is open, to check that the chosen
                                        ' price is in force during printing.
                                        During = CStr(C.Scalar("SELECT SalePriceE FROM Constants"))
                                        ' Closing the report lets the table receive its P01.
                                        F.Close()
                                    End Sub)
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F) Cards.Click(F, "P01"))
            Cards.Run(Sub() Company.Main.MenuB1.PerformClick())

            Assert.Equal(New List(Of String) From {"12", "22", "0"}, Prices)
            Assert.Equal(New List(Of String) From {"Tea A", "Tea B", "Tea C"}, Reported)
            ' During the report the setting holds the combo's chosen text.
            Assert.Equal(Chosen, During)
            ' After the report the user's setting is back to what it was before.
            Assert.Equal(Before, CStr(C.Scalar("SELECT SalePriceE FROM Constants")))
        End Using
    End Sub
End Class
