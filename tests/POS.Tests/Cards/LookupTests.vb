Imports POS

''' <summary>
''' The account, customer and product lookups (FrmALA1/FrmALE1, FrmALA5/FrmALE5, FrmBLA1/FrmBLE1),
''' opened by F4 in a code box of a report screen (Reports > MenuS22): a new card and an edited
''' card show in the list, typing narrows it, and the picked row goes back to the box.
''' </summary>
Public Class LookupTests
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub AccountLookupAddsEditsSearchesAndPicks(ByVal lang As Integer)
        Using C As New Company(lang)
            Cards.Exec(C, "INSERT INTO ACC_A (Code, Name, CodeR, NoName, Gift, SP, Tools) VALUES ('1', 'Alpha', '', 0, 0, 0, 0)")
            ' Account cards: F4 goes in the report's SCode box, the name is SName on both the card
            ' and the lookup, and names sit in grid column 2.
            Dim R = Drive(Of FrmALA1, FrmALE1, FrmANA1, FrmANE1)(lang, "SCode", "SName", "SName", 2)
            ' The first list holds only the seeded Alpha, so the later lists show exactly what New
            ' and Edit changed.
            Assert.Equal(New List(Of String) From {"Alpha"}, R.First)
            Assert.Equal(New List(Of String) From {"Alpha", "Beta"}, R.Added)
            Assert.Equal(New List(Of String) From {"Alpha", "Beta Edited"}, R.Edited)
            ' Typing "Edited" in the search box narrows the list from two rows to the one matching
            ' row.
            Assert.Equal(New List(Of String) From {"Beta Edited"}, R.Found)
            ' For accounts the host box gets back the picked row's name.
            Assert.Equal("Beta Edited", R.Picked)
        End Using
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub CustomerLookupAddsEditsSearchesAndPicks(ByVal lang As Integer)
        Using C As New Company(lang)
            Cards.Exec(C, "INSERT INTO ACC_B (Code, Name, CodeR, Allow, NoName, SP) VALUES ('1', 'Alpha', '', 0, 0, 0)")
            ' Customer cards use the same steps as accounts, but the report box is CCode.
            Dim R = Drive(Of FrmALA5, FrmALE5, FrmANA5, FrmANE5)(lang, "CCode", "SName", "SName", 2)
            Assert.Equal(New List(Of String) From {"Alpha"}, R.First)
            Assert.Equal(New List(Of String) From {"Alpha", "Beta"}, R.Added)
            Assert.Equal(New List(Of String) From {"Alpha", "Beta Edited"}, R.Edited)
            Assert.Equal(New List(Of String) From {"Beta Edited"}, R.Found)
            Assert.Equal("Beta Edited", R.Picked)
        End Using
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ProductLookupAddsEditsSearchesAndPicks(ByVal lang As Integer)
        Using C As New Company(lang)
            Cards.Exec(C, "INSERT INTO Stock_A (Code, NameA, NameE, Quality, Gather, DefType, SP) VALUES ('1', 'Alpha', '', '', 0, 0, 0)")
            ' Products keep their name in NameA, so that box is both the card's name and the
            ' lookup's search box; the report box is F_Code.
            Dim R = Drive(Of FrmBLA1, FrmBLE1, FrmBNA1, FrmBNE1)(lang, "F_Code", "NameA", "NameA", 2)
            Assert.Equal(New List(Of String) From {"Alpha"}, R.First)
            Assert.Equal(New List(Of String) From {"Alpha", "Beta"}, R.Added)
            Assert.Equal(New List(Of String) From {"Alpha", "Beta Edited"}, R.Edited)
            Assert.Equal(New List(Of String) From {"Beta Edited"}, R.Found)
            ' The product box takes the code.
            Assert.Equal(CStr(C.Scalar("SELECT Code FROM Stock_A WHERE NameA = 'Beta Edited'")), R.Picked)
        End Using
    End Sub

    ''' <summary>
    ''' Holds what the lookup showed at each step. It is filled inside the form handlers and read by
    ''' the tests only after Drive returns.
    ''' </summary>
    Public Class Seen
        Public First, Added, Edited, Found As List(Of String)
        Public Picked As String
    End Class

    ''' <summary>
    ''' Opens the report screen, presses F4 in its box hostBox, makes a card "Beta" with the
    ''' lookup's New, renames it "Beta Edited" with Edit, types "Edited" in the lookup's search box
    ''' and picks the row. col is the grid column of the name.
    ''' </summary>
    Private Function Drive(Of LA As Form, LE As Form, CA As Form, CE As Form)(ByVal lang As Integer, ByVal hostBox As String, ByVal nameBox As String, ByVal searchBox As String, ByVal col As Integer) As Seen
        Dim R As New Seen
        ' F4 in the host box opens the lookup, LA or LE depending on lang.
        Cards.OnForm(Of FrmIAA22, FrmIAE22)(lang, Sub(F) Cards.Key(F, hostBox, Keys.F4))
        Cards.OnForm(Of LA, LE)(lang, Sub(F)
                                          R.First = Cards.Column(F, col)
                                          ' P05 is New and opens an empty card of type CA or CE.
                                          Cards.Click(F, "P05")
                                      End Sub)
        Cards.OnForm(Of CA, CE)(lang, Sub(F)
                                          Cards.SetText(F, nameBox, "Beta")
                                          Cards.Click(F, "CmdSave")
                                          Cards.Click(F, "CmdExit")
                                      End Sub)
        Cards.OnForm(Of LA, LE)(lang, Sub(F)
                                          R.Added = Cards.Column(F, col)
                                          Cards.SelectRow(F, col, "Beta")
                                          ' P04 opens the card of the selected row for editing.
                                          Cards.Click(F, "P04")
                                      End Sub)
        Cards.OnForm(Of CA, CE)(lang, Sub(F)
                                          Cards.SetText(F, nameBox, "Beta Edited")
                                          Cards.Click(F, "CmdSave")
                                          Cards.Click(F, "CmdExit")
                                      End Sub)
        Cards.OnForm(Of LA, LE)(lang, Sub(F)
                                          R.Edited = Cards.Column(F, col)
                                          Cards.SetText(F, searchBox, "Edited")
                                          ' Found is read right after typing, so it holds the list
                                          ' as the search narrowed it.
                                          R.Found = Cards.Column(F, col)
                                          Cards.SelectRow(F, col, "Beta Edited")
                                          ' In a lookup P03 returns the selected row to the
                                          ' report's box, unlike the card tables, where P03
                                          ' deletes.
                                          Cards.Click(F, "P03")
                                      End Sub)
        Cards.OnForm(Of FrmIAA22, FrmIAE22)(lang, Sub(F)
                                                      R.Picked = Cards.Item(F, hostBox).Text
                                                      ' P01 closes the report screen once the picked text
                                                      ' has been read.
                                                      Cards.Click(F, "P01")
                                                  End Sub)
        ' Nothing runs before this. The menu click opens the report screen, and the handlers above
        ' act on the forms in turn, which fills R.
        Cards.Run(Sub() Company.Main.MenuS22.PerformClick())
        Return R
    End Function
End Class
