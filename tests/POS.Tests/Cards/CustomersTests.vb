Imports POS

''' <summary>Cards > Customers (MenuA5): the customers table FrmAAA5/FrmAAE5 and its card FrmANA5/FrmANE5.</summary>
Public Class CustomersTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub CustomersAreSavedListedEditedAndDeleted(ByVal lang As Integer)
        ' Each run gets a fresh company database in language lang (0 Arabic, 1 English) and drops
        ' it at End Using, so the table starts with only what a new company holds.
        Using C As New Company(lang)
            Dim Before, Saved, Edited, After As List(Of String)
            Dim Loaded As String = Nothing
            ' The asserts count the messages shown during the run, so earlier ones are cleared
            ' first. Exactly two are expected: the refused empty name and the refused delete.
            Ui.Messages.Clear()
            ' The table opens on right U8; New opens an empty card with a proposed code.
            Cards.OnForm(Of FrmAAA5, FrmAAE5)(lang, Sub(F)
                                                        ' Column 2 of the table is the name. Before lets the
                                                        ' count check allow for any rows the new company
                                                        ' already has.
                                                        Before = Cards.Column(F, 2)
                                                        Cards.Click(F, "P05")
                                                    End Sub)
            ' Saving without a name is refused with a message; the first one is saved with an empty code.
            Cards.OnForm(Of FrmANA5, FrmANE5)(lang, Sub(F)
                                                        Cards.SetText(F, "SName", "")
                                                        Cards.Click(F, "CmdSave")
                                                    End Sub)
            ' Answers the refusal for the empty name, the first counted message; the same card
            ' then takes the next steps.
            Ui.OnMessage()
            Cards.OnForm(Of FrmANA5, FrmANE5)(lang, Sub(F)
                                                        Cards.SetText(F, "SName", "Customer One")
                                                        ' Clearing the proposed code makes this save use an
                                                        ' empty code, which the last assert checks was
                                                        ' replaced by a code of its own.
                                                        Cards.SetText(F, "SCode", "")
                                                        Cards.Click(F, "CmdSave")
                                                        ' CmdNew clears the card in place for the second
                                                        ' customer, so both saves go through one card before
                                                        ' it exits.
                                                        Cards.Click(F, "CmdNew")
                                                        Cards.SetText(F, "SName", "Customer Two")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdExit")
                                                    End Sub)
            ' Both are listed; the first is opened again and renamed.
            Cards.OnForm(Of FrmAAA5, FrmAAE5)(lang, Sub(F)
                                                        Saved = Cards.Column(F, 2)
                                                        Cards.SelectRow(F, 2, "Customer One")
                                                        Cards.Click(F, "P04")
                                                    End Sub)
            Cards.OnForm(Of FrmANA5, FrmANE5)(lang, Sub(F)
                                                        ' Loaded must read the saved name back, which shows
                                                        ' that Edit reloads the row selected in the table.
                                                        Loaded = Cards.Item(F, "SName").Text
                                                        Cards.SetText(F, "SName", "Customer One Edited")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdExit")
                                                    End Sub)
            ' A customer with a voucher line is not deleted; the other one is.
            Cards.OnForm(Of FrmAAA5, FrmAAE5)(lang, Sub(F)
                                                        Edited = Cards.Column(F, 2)
                                                        ' Puts a voucher line on Customer Two through its
                                                        ' generated code, so the delete that follows must be
                                                        ' refused.
                                                        Dim Code = C.Scalar("SELECT Code FROM ACC_B WHERE Name = 'Customer Two'")
                                                        Cards.Exec(C, "INSERT INTO ACC_E (Number, CCode, Customer, Abeer) VALUES (1, '" & Code & "', 'Customer Two', 0)")
                                                        Cards.SelectRow(F, 2, "Customer Two")
                                                        Cards.Click(F, "P03")
                                                    End Sub)
            ' Answers the delete refusal, the second counted message; the table stays open for the
            ' next delete.
            Ui.OnMessage()
            Cards.OnForm(Of FrmAAA5, FrmAAE5)(lang, Sub(F)
                                                        Cards.SelectRow(F, 2, "Customer One Edited")
                                                        Cards.Click(F, "P03")
                                                        ' After is read once the delete is done, so it must
                                                        ' no longer list the edited customer.
                                                        After = Cards.Column(F, 2)
                                                        Cards.Click(F, "P01")
                                                    End Sub)
            ' The steps above are only set up for their forms. This menu click opens the table,
            ' and they run as the forms appear, so the captured lists are filled only once it
            ' returns.
            Cards.Run(Sub() Company.Main.MenuA5.PerformClick())

            Assert.Equal(2, Ui.Messages.Count)
            Assert.Equal(Before.Count + 2, Saved.Count)
            Assert.Contains("Customer One", Saved)
            Assert.Contains("Customer Two", Saved)
            Assert.Equal("Customer One", Loaded)
            Assert.Contains("Customer One Edited", Edited)
            Assert.DoesNotContain("Customer One", Edited)
            Assert.DoesNotContain("Customer One Edited", After)
            Assert.Contains("Customer Two", After)
            ' The LIKE pattern matches both the old and the edited name, so 0 shows the deleted
            ' row is gone under either.
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM ACC_B WHERE Name LIKE 'Customer One%'")))
            Assert.Equal(1L, CLng(C.Scalar("SELECT Count(*) FROM ACC_B WHERE Name = 'Customer Two'")))
            ' No row with an empty name means the refused save wrote nothing.
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM ACC_B WHERE Name = ''")))
            ' The one saved with an empty code got a code of its own.
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM ACC_B WHERE Code = '' OR Code IS NULL")))
        End Using
    End Sub
End Class
