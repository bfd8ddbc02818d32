Imports POS

''' <summary>Files > New Database, Open Database and sign-in (issue "Company databases").</summary>
Public Class DatabaseTests

    ''' <summary>Files > Open Database: the company is picked from the list and its first user signs in.</summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub NewDatabaseOpensAndItsFirstUserSignsIn(ByVal lang As Integer)
        Using C As New Company(lang)
            Assert.True(Users_CheckL(0))
            Assert.Equal(Company.User, Users_UserName)
            Assert.True(Company.Main.MenuF1.Enabled)
            Assert.True(Company.Main.MenuC2.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Files > New Database: FrmNewA/E makes a company that is listed in the Open list, opens
    ''' and signs its first user in with every right.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub NewDatabaseFormMakesACompanyThatOpens(ByVal lang As Integer)
        Dim File = "T" & Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper()
        Try
            Using C As New Company(lang)
                Ui.Messages.Clear()
                If lang = 0 Then
                    Ui.OnForm(Of FrmNewA)(Sub(F) FillNew(F.SName, F.SFile, F.UserName, F.PassWord, F.CmdOk, "New " & File, File, "boss"))
                Else
                    Ui.OnForm(Of FrmNewE)(Sub(F) FillNew(F.SName, F.SFile, F.UserName, F.PassWord, F.CmdOk, "New " & File, File, "boss"))
                End If
                Ui.OnMessage(DialogResult.Yes)
                Ui.Run(Sub() Company.Main.MenuF1.PerformClick())
                Assert.Equal(LMessage(8), Ui.Messages.Single())
                Assert.Equal("", DataName)
                Assert.False(Company.Main.MenuC2.Enabled)

                If lang = 0 Then
                    Ui.OnForm(Of FrmOpenA)(Sub(F) PickAndOpen(F.DG, F.CmdOk, File))
                    Ui.OnForm(Of FrmPassA)(Sub(F) SignIn(F.UserName, F.PassWord, F.CmdOk, "boss", "9"))
                Else
                    Ui.OnForm(Of FrmOpenE)(Sub(F) PickAndOpen(F.DG, F.CmdOk, File))
                    Ui.OnForm(Of FrmPassE)(Sub(F) SignIn(F.UserName, F.PassWord, F.CmdOk, "boss", "9"))
                End If
                Ui.Run(Sub() Company.Main.MenuF2.PerformClick())
                Assert.Equal(File, DataName)
                Assert.Equal("boss", Users_UserName)
                Assert.True(Users_CheckL(0))
                Assert.True(Company.Main.MenuC2.Enabled)
                Assert.Equal("New " & File, FilesRows(File).Rows(0)("DataName"))
            End Using
        Finally
            DropCompany(File)
        End Try
    End Sub

    ''' <summary>
    ''' FrmNewA/E refuse an empty database name, file or user name, and a database that is
    ''' already there, and make nothing.
    ''' </summary>
    <Theory, InlineData(0), InlineData(1)>
    Public Sub NewDatabaseFormRefusesEmptyNamesAndAnExistingDatabase(ByVal lang As Integer)
        Using C As New Company(lang)
            Ui.Messages.Clear()
            OnNew(lang, Sub(F) Click(F, "CmdOk"))
            Ui.OnMessage()
            OnNew(lang, Sub(F)
                            Ctl(F, "SName").Text = "Again"
                            Click(F, "CmdOk")
                        End Sub)
            Ui.OnMessage()
            OnNew(lang, Sub(F)
                            Ctl(F, "SFile").Text = C.File
                            Click(F, "CmdOk")
                        End Sub)
            Ui.OnMessage()
            OnNew(lang, Sub(F)
                            Ctl(F, "UserName").Text = "x"
                            Click(F, "CmdOk")
                        End Sub)
            Ui.OnMessage(DialogResult.Yes)
            Ui.OnMessage()
            OnNew(lang, Sub(F) Click(F, "CmdCancel"))
            Ui.Run(Sub() Company.Main.MenuF1.PerformClick())
            Assert.Equal(5, Ui.Messages.Count)
            Assert.Equal({LMessage(8), LMessage(26)}, Ui.Messages.Skip(3))
            Assert.Equal(1, FilesRows(C.File).Rows.Count)
            Assert.Equal(1, CInt(C.Scalar("SELECT COUNT(*) FROM Users")))
        End Using
    End Sub

    Private Shared Sub OnNew(ByVal lang As Integer, ByVal act As Action(Of Form))
        If lang = 0 Then Ui.OnForm(Of FrmNewA)(act) Else Ui.OnForm(Of FrmNewE)(act)
    End Sub

    Private Shared Sub OnOpen(ByVal lang As Integer, ByVal act As Action(Of Form))
        If lang = 0 Then Ui.OnForm(Of FrmOpenA)(act) Else Ui.OnForm(Of FrmOpenE)(act)
    End Sub

    Private Shared Sub OnPass(ByVal lang As Integer, ByVal act As Action(Of Form))
        If lang = 0 Then Ui.OnForm(Of FrmPassA)(act) Else Ui.OnForm(Of FrmPassE)(act)
    End Sub

    Private Shared Function Ctl(ByVal F As Form, ByVal name As String) As Control
        Return F.Controls.Find(name, True).Single()
    End Function

    Private Shared Sub Click(ByVal F As Form, ByVal name As String)
        DirectCast(Ctl(F, name), Button).PerformClick()
    End Sub

    Private Shared Sub FillNew(ByVal SName As TextBox, ByVal SFile As TextBox, ByVal UserName As TextBox, ByVal PassWord As TextBox, ByVal Ok As Button,
                               ByVal name As String, ByVal file As String, ByVal user As String)
        SName.Text = name
        SFile.Text = file
        UserName.Text = user
        PassWord.Text = "9"
        Ok.PerformClick()
    End Sub

    Private Shared Sub PickAndOpen(ByVal DG As DataGridView, ByVal Ok As Button, ByVal file As String)
        Dim R = RowOf(DG, file)
        If R < 0 Then Throw New Exception(file & " is not in the Open list")
        DG.CurrentCell = DG.Item(1, R)
        Ok.PerformClick()
    End Sub

    Private Shared Sub SignIn(ByVal UserName As Control, ByVal PassWord As TextBox, ByVal Ok As Button, ByVal user As String, ByVal pass As String)
        UserName.Text = user
        PassWord.Text = pass
        Ok.PerformClick()
    End Sub
End Class
