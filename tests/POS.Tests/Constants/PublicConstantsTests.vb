Imports POS

''' <summary>Constants > Public Constants: FrmDORLEZO1/FrmCNE1 with FrmUserA/FrmUserE.</summary>
Public Class PublicConstantsTests
    ''' <summary>
    ''' Runs twice: lang 0 drives the form types named first and lang 1 their English twins, found
    ''' through the same control names.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub OptionsAndPrintersAreSavedCopiedToAnotherUserAndLoadedAtTheNextSignIn(ByVal lang As Integer)
        Using C As New Company(lang)
            ' A second user, made in the Users Manager.
            Screen.OnForm(lang, "FrmDORLEZO2", "FrmCNE2",
                          Sub(U)
                              ' The new user is made first, so that "waiter" is already in
                              ' Users_List when the constants card looks it up below.
                              U("CmdNew").PerformClick()
                              U("UserName").Text = "waiter" : U("NewPass").Text = "4"
                              U("CmdSave").PerformClick()
                              U("CmdExit").PerformClick()
                          End Sub)
            Ui.Run(Sub() Company.Main.MenuC2.PerformClick())

            ' The first user's options and printers, then the waiter's copied from them.
            Screen.OnForm(lang, "FrmDORLEZO1", "FrmCNE1",
                          Sub(K)
                              ' These five values are what the query at the end reads back from
                              ' Others (Text01 to Text03) and Constants (Check1, Title1).
                              K("Text01").Text = "PDF" : K("Text02").Text = "PDF" : K("Text03").Text = "PDF"
                              K("Check1").Checked = True
                              K("Title1").Text = "Cafe"
                              ' F10 saves: the form sends Enter to CmdSave through the X input focus.
                              K.Form.Activate()
                              PosKit.Press(K.Form, Keys.F10)
                          End Sub)
            ' The same card opens a second time. Waiter must be picked before Button1 and CmdSave,
            ' since waiter's row is then expected to equal admin's.
            Screen.OnForm(lang, "FrmDORLEZO1", "FrmCNE1",
                          Sub(K)
                              K("Users_List").SelectedIndex = K("Users_List").Items.IndexOf("waiter")
                              K("Button1").PerformClick()
                              K("CmdSave").PerformClick()
                              K("CmdExit").PerformClick()
                          End Sub)
            Screen.OnForm(lang, "FrmUserA", "FrmUserE",
                          Sub(F)
                              F("List1").SelectedIndex = F("List1").Items.IndexOf(Company.User)
                              F("CmdOk").PerformClick()
                          End Sub)
            Ui.Run(Sub() Company.Main.MenuC1.PerformClick())

            ' Check1 + 0 turns the stored check into a number, so a checked box joins as 1. ORDER
            ' BY U.Number puts admin in row 0 and waiter in row 1.
            Dim Saved = C.Query("SELECT U.UserName, O.Text01, O.Text02, O.Text03, K.Check1 + 0, K.Title1 FROM Users U, Others O, Constants K " &
                                "WHERE O.Number = U.Number AND K.Number = U.Number ORDER BY U.Number")
            ' Each row is six columns joined by "|", e.g. admin|PDF|PDF|PDF|1|Cafe.
            Assert.Equal("admin|PDF|PDF|PDF|1|Cafe", String.Join("|", Saved.Rows(0).ItemArray))
            Assert.Equal("waiter|PDF|PDF|PDF|1|Cafe", String.Join("|", Saved.Rows(1).ItemArray))

            ' The next sign-in loads them again.
            Users_Text01 = "" : Users_Check(1) = False : Users_Title1 = ""
            ' The globals were blanked just above, so these asserts pass only if C.Open reads the
            ' saved values back from the database.
            C.Open()
            Assert.Equal("PDF", Users_Text01)
            Assert.True(Users_Check(1))
            Assert.Equal("Cafe", Users_Title1)
            Dim Shown As String = "", Checked As Boolean = False
            ' The values are read into locals inside the step, because the step runs only during
            ' the menu click below and the asserts come after it.
            Screen.OnForm(lang, "FrmDORLEZO1", "FrmCNE1",
                          Sub(K)
                              Shown = K("Text01").Text : Checked = K("Check1").Checked
                              K("CmdExit").PerformClick()
                          End Sub)
            Ui.Run(Sub() Company.Main.MenuC1.PerformClick())
            Assert.Equal("PDF", Shown)
            Assert.True(Checked)
        End Using
    End Sub
End Class
