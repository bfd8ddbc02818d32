Imports POS

''' <summary>Constants > Users Manager: FrmDORLEZO2/FrmCNE2 with FrmUserA/FrmUserE.</summary>
Public Class UsersTests
    ''' <summary>Files > Open Database on this company, signed in as UserName.</summary>
    Private Shared Sub SignInAs(ByVal C As Company, ByVal lang As Integer, ByVal UserName As String, ByVal Pass As String)
        ' Column 2 of the open-database grid is searched for C.File, and that row's cell in column
        ' 1 is made current before OK.
        Screen.OnForm(lang, "FrmOpenA", "FrmOpenE",
                      Sub(F)
                          Dim DG As DataGridView = F("DG")
                          DG.CurrentCell = DG.Item(1, Screen.Column(DG, 2).IndexOf(C.File))
                          F("CmdOk").PerformClick()
                      End Sub)
        Screen.OnForm(lang, "FrmPassA", "FrmPassE",
                      Sub(F)
                          F("UserName").Text = UserName
                          F("PassWord").Text = Pass
                          F("CmdOk").PerformClick()
                      End Sub)
        ' Both steps above act only once this Open Database click shows their forms.
        Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ANewUserSignsInWithOnlyTheRightsGiven(ByVal lang As Integer)
        Using C As New Company(lang)
            Screen.OnForm(lang, "FrmDORLEZO2", "FrmCNE2",
                          Sub(U)
                              ' cashier: no owner, may not add or delete categories nor see currencies.
                              U("CmdNew").PerformClick()
                              U("UserName").Text = "cashier" : U("NewPass").Text = "2"
                              ' Each Check change comes right after the List1 pick it belongs to;
                              ' cashier's rights are read back as flags at the end.
                              U("Check0").Checked = False
                              U("List1").SelectedIndex = 3
                              U("Check3").Checked = False : U("Check4").Checked = False
                              U("List1").SelectedIndex = 4
                              U("Check1").Checked = False
                              U("CmdSave").PerformClick()
                              ' clerk: the rights copied from cashier.
                              U("CmdNew").PerformClick()
                              U("UserName").Text = "clerk" : U("NewPass").Text = "3"
                              U("Check0").Checked = False
                              ' Clerk gets no rights by hand. Button1 fills them, and clerk's row
                              ' is expected to equal cashier's exactly.
                              U("Button1").PerformClick()
                              U("CmdSave").PerformClick()
                              ' temp, then deleted; the signed-in user is refused.
                              U("CmdNew").PerformClick()
                              ' Temp is saved and deleted at once, which leaves no row of its own
                              ' in Users, Constants or Emp_Users.
                              U("UserName").Text = "temp"
                              U("CmdSave").PerformClick()
                              U("Users_List").SelectedIndex = U("Users_List").Items.IndexOf("temp")
                              U("CmdDel").PerformClick()
                              ' Index 0 is the first user, the one signed in, so this delete is
                              ' refused with the message checked first.
                              U("Users_List").SelectedIndex = 0
                              U("CmdDel").PerformClick()
                              U("CmdExit").PerformClick()
                          End Sub)
            ' The user form queued after the manager is answered with cashier.
            Screen.OnForm(lang, "FrmUserA", "FrmUserE",
                          Sub(F)
                              F("List1").SelectedIndex = F("List1").Items.IndexOf("cashier")
                              F("CmdOk").PerformClick()
                          End Sub)
            Ui.OnMessage()
            Ui.Messages.Clear()
            Ui.Run(Sub() Company.Main.MenuC2.PerformClick())

            Assert.Contains(If(lang = 0, "لا تستطيع حذف", "You can't delete this user"), Ui.Messages(0))
            Assert.Equal({"admin", "cashier", "clerk"}, C.Query("SELECT UserName FROM Users ORDER BY Number").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            ' Constants and Emp_Users each hold one row per user: admin, cashier and clerk.
            Assert.Equal(3L, C.Scalar("SELECT COUNT(*) FROM Constants"))
            Assert.Equal(3L, C.Scalar("SELECT COUNT(*) FROM Emp_Users"))
            ' The + 0 turns each flag into a number; Number > 1 skips the first user, leaving
            ' cashier then clerk.
            Dim Rights = C.Query("SELECT UserName, Code + 0, U135 + 0, U136 + 0, U137 + 0, U138 + 0, U139 + 0, U143 + 0 FROM Users WHERE Number > 1 ORDER BY Number")
            Assert.Equal("cashier|0|1|1|0|0|0|1", String.Join("|", Rights.Rows(0).ItemArray))
            Assert.Equal("clerk|0|1|1|0|0|0|1", String.Join("|", Rights.Rows(1).ItemArray))
            ' The passwords are kept hashed, not as typed; cashier still signs in with "2" below.
            Dim Kept = C.Query("SELECT PassWord FROM Users WHERE Number > 1 ORDER BY Number")
            Assert.NotEqual("2", CStr(Kept.Rows(0)(0)))
            Assert.NotEqual("3", CStr(Kept.Rows(1)(0)))

            ' The stored value differs from "2", yet this sign-in with "2" must work, which shows
            ' the hash still matches.
            SignInAs(C, lang, "cashier", "2")
            Assert.Equal("cashier", Users_UserName)
            Assert.False(Company.Main.MenuC2.Enabled)
            Assert.False(Company.Main.MenuC4.Enabled)
            Assert.True(Company.Main.MenuC3.Enabled)
            ' CanAdd starts True, so the assert fails if the step never ran.
            Dim CanAdd As Boolean = True
            Screen.OnForm(lang, "FrmCAA3", "FrmCAE3",
                          Sub(L)
                              CanAdd = L("P05").Enabled
                              L("P01").PerformClick()
                          End Sub)
            Ui.Run(Sub() Company.Main.MenuC3.PerformClick())
            Assert.False(CanAdd)
        End Using
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ThePasswordChangesOnlyWithTheOldOneAndOwnRightsApplyWhenTheManagerCloses(ByVal lang As Integer)
        Using C As New Company(lang)
            Dim AfterWrongOld As String = ""
            Screen.OnForm(lang, "FrmDORLEZO2", "FrmCNE2",
                          Sub(U)
                              ' The wrong old password "x" must leave the stored hash unchanged.
                              ' It is read inside the step, right after that save.
                              U("OldPass").Text = "x" : U("NewPass").Text = "9"
                              U("CmdSave").PerformClick()
                              AfterWrongOld = C.Scalar("SELECT PassWord FROM Users WHERE Number = 1")
                              ' This is the same List1 4 / Check1 pair set for cashier, which the
                              ' asserts below tie to right 139 and MenuC4.
                              U("List1").SelectedIndex = 4
                              U("Check1").Checked = False
                              U("OldPass").Text = Company.Password : U("NewPass").Text = "7"
                              U("CmdSave").PerformClick()
                              U("CmdExit").PerformClick()
                          End Sub)
            Ui.Run(Sub() Company.Main.MenuC2.PerformClick())

            ' Pass_Check compares a typed password with the stored value. The first hash still
            ' matches the old password, and the second matches "7".
            Assert.True(Pass_Check(Company.Password, AfterWrongOld))
            Assert.True(Pass_Check("7", C.Scalar("SELECT PassWord FROM Users WHERE Number = 1")))
            ' MenuC4 is already disabled when the manager closes, with no new sign-in.
            Assert.False(Company.Main.MenuC4.Enabled)
            Assert.True(Company.Main.MenuC3.Enabled)
            ' Signing in again with "7" shows that the new password and the cleared right 139 were
            ' both kept.
            C.Open("7")
            Assert.False(Users_CheckL(139))
            Assert.False(Company.Main.MenuC4.Enabled)
        End Using
    End Sub
End Class
