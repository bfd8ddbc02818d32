Imports POS

''' <summary>Services > Telephone book (MenuZ4): the list FrmZAA4/FrmZAE4 and its card FrmZNA4/FrmZNE4.</summary>
Public Class PhoneBookTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub PhonesAreSavedListedEditedAndDeleted(ByVal lang As Integer)
        ' A fresh company in language lang holds no phone entries, so the lists below can be
        ' compared whole.
        Using C As New Company(lang)
            Dim Saved, Edited, After As List(Of String)
            Dim Loaded As String = Nothing
            ' Clears earlier messages, since exactly two are expected: the empty first name and
            ' the duplicate.
            Ui.Messages.Clear()
            ' The list goes straight to New; its rows are read only later, after the saves.
            Cards.OnForm(Of FrmZAA4, FrmZAE4)(lang, Sub(F) Cards.Click(F, "P05"))
            ' Saving without a first name is refused with a message.
            Cards.OnForm(Of FrmZNA4, FrmZNE4)(lang, Sub(F)
                                                        Cards.SetText(F, "FirstName", "")
                                                        Cards.Click(F, "CmdSave")
                                                    End Sub)
            ' Answers the refusal for the empty first name, the first counted message.
            Ui.OnMessage()
            Cards.OnForm(Of FrmZNA4, FrmZNE4)(lang, Sub(F)
                                                        Cards.SetText(F, "FirstName", "Person One")
                                                        ' Phone3 gets a value so that the reload after Edit
                                                        ' can be checked on a field other than the name.
                                                        Cards.SetText(F, "Phone3", "0991")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdNew")
                                                        Cards.SetText(F, "FirstName", "Person Two")
                                                        Cards.Click(F, "CmdSave")
                                                        ' A third card with the same first name as the
                                                        ' second must be refused as a duplicate.
                                                        Cards.Click(F, "CmdNew")
                                                        Cards.SetText(F, "FirstName", "Person Two")
                                                        Cards.Click(F, "CmdSave")
                                                    End Sub)
            ' The same person a second time is refused.
            Ui.OnMessage()
            ' Exits the card left open after the refused duplicate save.
            Cards.OnForm(Of FrmZNA4, FrmZNE4)(lang, Sub(F) Cards.Click(F, "CmdExit"))
            Cards.OnForm(Of FrmZAA4, FrmZAE4)(lang, Sub(F)
                                                        ' In the phone list the first name is column 1.
                                                        Saved = Cards.Column(F, 1)
                                                        Cards.SelectRow(F, 1, "Person One")
                                                        Cards.Click(F, "P04")
                                                    End Sub)
            Cards.OnForm(Of FrmZNA4, FrmZNE4)(lang, Sub(F)
                                                        ' Loaded checks that Edit reloads the stored phone,
                                                        ' not only the name.
                                                        Loaded = Cards.Item(F, "Phone3").Text
                                                        Cards.SetText(F, "FirstName", "Person One Edited")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdExit")
                                                    End Sub)
            Cards.OnForm(Of FrmZAA4, FrmZAE4)(lang, Sub(F)
                                                        Edited = Cards.Column(F, 1)
                                                        Cards.SelectRow(F, 1, "Person One Edited")
                                                        Cards.Click(F, "P03")
                                                        After = Cards.Column(F, 1)
                                                        Cards.Click(F, "P01")
                                                    End Sub)
            ' The menu click opens the list, and the handlers above run on the forms in turn,
            ' which fills the captured lists.
            Cards.Run(Sub() Company.Main.MenuZ4.PerformClick())

            Assert.Equal(2, Ui.Messages.Count)
            Assert.Equal(New List(Of String) From {"Person One", "Person Two"}, Saved)
            Assert.Equal("0991", Loaded)
            Assert.Equal(New List(Of String) From {"Person One Edited", "Person Two"}, Edited)
            Assert.Equal(New List(Of String) From {"Person Two"}, After)
            ' group_concat over all rows gives only "Person Two" if the duplicate was never stored
            ' and the edited person was deleted.
            Assert.Equal("Person Two", CStr(C.Scalar("SELECT group_concat(FirstName) FROM Phones")))
        End Using
    End Sub
End Class
