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
            ' Saving without a name is refused with a message; the first account is saved with an empty code.
            Cards.OnForm(Of FrmANA1, FrmANE1)(lang, Sub(F)
                                                        Cards.SetText(F, "SName", "")
                                                        Cards.Click(F, "CmdSave")
                                                    End Sub)
            Ui.OnMessage()
            Cards.OnForm(Of FrmANA1, FrmANE1)(lang, Sub(F)
                                                        Cards.SetText(F, "SName", "Account One")
                                                        Cards.SetText(F, "SCode", "")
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
            ' The one saved with an empty code got a code of its own.
            Assert.Equal(0L, CLng(C.Scalar("SELECT Count(*) FROM ACC_A WHERE Code = '' OR Code IS NULL")))
        End Using
    End Sub
    ''' <summary>
    ''' A code that another account has is refused and replaced by a free one; renaming an account
    ''' carries its new code and name to the invoices and price history that name it.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub DuplicateCodeIsRefusedAndARenameReachesTheInvoices(ByVal lang As Integer)
        Using C As New Company(lang)
            Cards.Exec(C, "INSERT INTO ACC_A (Code, Name, CodeR, NoName, Gift, SP, Tools) VALUES ('1', 'Cash', '', 0, 0, 0, 0), ('2', 'Bank', '', 0, 0, 0, 0)")
            Dim Cash = CLng(C.Scalar("SELECT Number FROM ACC_A WHERE Code = '1'"))
            Cards.Exec(C, "INSERT INTO Stock_F (Number, CodeInv, NumCode, Code, Name, Audit, Send, SP) VALUES (1, 9, " & Cash & ", '1', 'Cash', 0, 1, 0)")
            Cards.Exec(C, "INSERT INTO Stock_D (NumInv, CodeA, CodeB, UPrice) VALUES (1, '1', 'P1', 5)")
            Dim Proposed As String = Nothing
            Ui.Messages.Clear()
            Cards.OnForm(Of FrmAAA1, FrmAAE1)(lang, Sub(F)
                                                        Cards.SelectRow(F, 2, "Cash")
                                                        Cards.Click(F, "P04")
                                                    End Sub)
            Cards.OnForm(Of FrmANA1, FrmANE1)(lang, Sub(F)
                                                        Cards.SetText(F, "SCode", "2")
                                                        Cards.Click(F, "CmdSave")
                                                    End Sub)
            Ui.OnMessage()
            Cards.OnForm(Of FrmANA1, FrmANE1)(lang, Sub(F)
                                                        Proposed = Cards.Item(F, "SCode").Text
                                                        Cards.SetText(F, "SCode", "7")
                                                        Cards.SetText(F, "SName", "Cash Box")
                                                        Cards.Click(F, "CmdSave")
                                                        Cards.Click(F, "CmdExit")
                                                    End Sub)
            Cards.OnForm(Of FrmAAA1, FrmAAE1)(lang, Sub(F) Cards.Click(F, "P01"))
            Cards.Run(Sub() Company.Main.MenuA1.PerformClick())

            Assert.Equal(1, Ui.Messages.Count)
            Assert.NotEqual("2", Proposed)
            Assert.Equal("Bank", CStr(C.Scalar("SELECT Name FROM ACC_A WHERE Code = '2'")))
            Assert.Equal("Cash Box", CStr(C.Scalar("SELECT Name FROM ACC_A WHERE Number = " & Cash)))
            Assert.Equal("7|Cash Box", CStr(C.Scalar("SELECT concat(Code, '|', Name) FROM Stock_F")))
            Assert.Equal("7", CStr(C.Scalar("SELECT CodeA FROM Stock_D")))
        End Using
    End Sub

    ''' <summary>
    ''' F10 presses Save by sending Enter (SendKeys) to the focused control. After the empty-name
    ''' message is closed with Enter, the window manager of tests/run gives the X input focus back to
    ''' the card, so that F10 saves the name typed then. The keys are pressed on the keyboard (xdotool).
    ''' </summary>
    <Fact>
    Public Sub F10SavesAfterTheEmptyNameMessage()
        Using C As New Company(1)
            Ui.Messages.Clear()
            ' The pointer rests on the accounts table, as after a click on its New.
            Cards.OnForm(Of FrmAAA1, FrmAAE1)(1, Sub(F)
                                                     Process.Start("xdotool", "mousemove 100 100").WaitForExit()
                                                     Cards.Click(F, "P05")
                                                 End Sub)
            Cards.OnForm(Of FrmANA1, FrmANE1)(1, Sub(F)
                                                     Cards.SetText(F, "SName", "")
                                                     Process.Start("xdotool", "key F10").WaitForExit()
                                                 End Sub)
            Ui.OnMessage(key:="Return")
            Cards.OnForm(Of FrmANA1, FrmANE1)(1, Sub(F)
                                                     Cards.SetText(F, "SName", "Typed After The Message")
                                                     Process.Start("xdotool", "key F10").WaitForExit()
                                                 End Sub)
            ' The card is left once the keys have saved it: an Exit clicked sooner would close it first.
            Cards.OnForm(Of FrmANA1, FrmANE1)(1, Sub(F) Rpt.When_(Function() Is_Save(0), Sub() Cards.Click(F, "CmdExit")))
            Cards.OnForm(Of FrmAAA1, FrmAAE1)(1, Sub(F) Cards.Click(F, "P01"))
            Cards.Run(Sub() Company.Main.MenuA1.PerformClick())
            Assert.Equal(1, Ui.Messages.Count)
            Assert.Equal(1L, CLng(C.Scalar("SELECT Count(*) FROM ACC_A WHERE Name = 'Typed After The Message'")))
        End Using
    End Sub
End Class
