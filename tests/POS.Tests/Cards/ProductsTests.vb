Imports POS

''' <summary>Cards > Products (MenuB1): the products table FrmBAA1/FrmBAE1 and the product card FrmBNA1/FrmBNE1.</summary>
Public Class ProductsTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ProductsAreSavedListedEditedAndDeleted(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim Before, Saved, Edited, After As List(Of String)
            Dim Loaded As String = Nothing
            Ui.Messages.Clear()
            ' The table opens on right U20; New opens an empty card with a proposed code.
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        Before = Cards.Column(F, 2)
                                                        Cards.Click(F, "P05")
                                                    End Sub)
            ' Saving without a name is refused with a message.
            Cards.OnForm(Of FrmBNA1, FrmBNE1)(lang, Sub(F)
                                                        Cards.SetText(F, "NameA", "")
                                                        Cards.Click(F, "CmdSave")
                                                    End Sub)
            Ui.OnMessage()
            Cards.OnForm(Of FrmBNA1, FrmBNE1)(lang, Sub(F)
                                                        Cards.SetText(F, "NameA", "Product One")
                                                        Cards.Click(F, "CmdSave")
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
                                                        Loaded = Cards.Item(F, "NameA").Text
                                                        Cards.SetText(F, "NameA", "Product One Edited")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdExit")
                                                    End Sub)
            ' A product on an invoice line is not deleted; the other one is.
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        Edited = Cards.Column(F, 2)
                                                        Dim Code = C.Scalar("SELECT Code FROM Stock_A WHERE NameA = 'Product Two'")
                                                        Cards.Exec(C, "INSERT INTO Stock_G (Number, Code, Name, Gather) VALUES (1, '" & Code & "', 'Product Two', 0)")
                                                        Cards.SelectRow(F, 2, "Product Two")
                                                        Cards.Click(F, "P03")
                                                    End Sub)
            Ui.OnMessage()
            Cards.OnForm(Of FrmBAA1, FrmBAE1)(lang, Sub(F)
                                                        Cards.SelectRow(F, 2, "Product One Edited")
                                                        Cards.Click(F, "P03")
                                                        After = Cards.Column(F, 2)
                                                        Cards.Click(F, "P01")
                                                    End Sub)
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
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_A WHERE NameA LIKE 'Product One%'")))
            Assert.Equal(1L, CLng(C.Scalar("SELECT Count(*) FROM Stock_A WHERE NameA = 'Product Two'")))
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM Stock_A WHERE NameA = ''")))
        End Using
    End Sub
End Class
