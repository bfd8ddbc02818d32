Imports POS

''' <summary>Cards > Accounts (MenuA1): the accounts table FrmAAA1/FrmAAE1 and its card FrmANA1/FrmANE1.</summary>
Public Class AccountsTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub AccountsAreSavedListedEditedAndDeleted(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim Before, Saved, Edited, After As List(Of String)
            Dim Loaded As String = Nothing
            Ui.Messages.Clear()
            ' The table opens on right U8; New opens an empty card with a proposed code.
            Cards.OnForm(Of FrmAAA1, FrmAAE1)(lang, Sub(F)
                                                        Before = Cards.Column(F, 2)
                                                        Cards.Click(F, "P05")
                                                    End Sub)
            ' Saving without a name is refused with a message.
            Cards.OnForm(Of FrmANA1, FrmANE1)(lang, Sub(F)
                                                        Cards.SetText(F, "SName", "")
                                                        Cards.Click(F, "CmdSave")
                                                    End Sub)
            Ui.OnMessage()
            Cards.OnForm(Of FrmANA1, FrmANE1)(lang, Sub(F)
                                                        Cards.SetText(F, "SName", "Account One")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdNew")
                                                        Cards.SetText(F, "SName", "Account Two")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdExit")
                                                    End Sub)
            ' Both are listed; the first is opened again and renamed.
            Cards.OnForm(Of FrmAAA1, FrmAAE1)(lang, Sub(F)
                                                        Saved = Cards.Column(F, 2)
                                                        Cards.SelectRow(F, 2, "Account One")
                                                        Cards.Click(F, "P04")
                                                    End Sub)
            Cards.OnForm(Of FrmANA1, FrmANE1)(lang, Sub(F)
                                                        Loaded = Cards.Item(F, "SName").Text
                                                        Cards.SetText(F, "SName", "Account One Edited")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdExit")
                                                    End Sub)
            ' An account with a journal entry is not deleted; the other one is.
            Cards.OnForm(Of FrmAAA1, FrmAAE1)(lang, Sub(F)
                                                        Edited = Cards.Column(F, 2)
                                                        Dim Code = C.Scalar("SELECT Code FROM ACC_A WHERE Name = 'Account Two'")
                                                        Cards.Exec(C, "INSERT INTO ACC_D (Number, Code, Abeer, SP, Audit, Send) VALUES (1, 1, 0, 0, 0, 0)")
                                                        Cards.Exec(C, "INSERT INTO ACC_E (Number, Code, Name, Abeer) VALUES (1, '" & Code & "', 'Account Two', 0)")
                                                        Cards.SelectRow(F, 2, "Account Two")
                                                        Cards.Click(F, "P03")
                                                    End Sub)
            Ui.OnMessage()
            Cards.OnForm(Of FrmAAA1, FrmAAE1)(lang, Sub(F)
                                                        Cards.SelectRow(F, 2, "Account One Edited")
                                                        Cards.Click(F, "P03")
                                                        After = Cards.Column(F, 2)
                                                        Cards.Click(F, "P01")
                                                    End Sub)
            Cards.Run(Sub() Company.Main.MenuA1.PerformClick())

            Assert.Equal(2, Ui.Messages.Count)
            Assert.Equal(Before.Count + 2, Saved.Count)
            Assert.Contains("Account One", Saved)
            Assert.Contains("Account Two", Saved)
            Assert.Equal("Account One", Loaded)
            Assert.Contains("Account One Edited", Edited)
            Assert.DoesNotContain("Account One", Edited)
            Assert.DoesNotContain("Account One Edited", After)
            Assert.Contains("Account Two", After)
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM ACC_A WHERE Name LIKE 'Account One%'")))
            Assert.Equal(1L, CLng(C.Scalar("SELECT Count(*) FROM ACC_A WHERE Name = 'Account Two'")))
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM ACC_A WHERE Name = ''")))
        End Using
    End Sub
End Class
