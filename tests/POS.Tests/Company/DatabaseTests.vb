Imports POS

''' <summary>Files > New Database, Open Database and sign-in (issue "Company databases").</summary>
Public Class DatabaseTests
    <Fact>
    Public Sub NewDatabaseOpensAndItsFirstUserSignsIn()
        Using C As New Company(1)
            Assert.True(Users_CheckL(0))
            Assert.Equal(Company.User, Users_UserName)
            Assert.True(Company.Main.MenuF1.Enabled)
        End Using
    End Sub
End Class
