Imports POS

''' <summary>Point Of Sale > Eat in: the touch menu's button sizes, edited from the screen.</summary>
Public Class TouchMenuTests
    ''' <summary>
    ''' A double-click on the categories box opens FrmZNA1 / FrmZNE1; the saved sizes go to ACC_T
    ''' rows 17 (group buttons: width, height, font) and 18 (product buttons), and the screen rebuilds
    ''' its touch menu with them: groups wider than half the panel stand one a row.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub SavedButtonSizesRebuildTheTouchMenu(ByVal lang As Integer)
        ' A second main group, Sweets, beside Food.
        Using C = EatIn.Open(lang, "INSERT INTO Stock_W (Code, Name, Note, UserName, LastDate) VALUES ('3', 'Cakes', '', 'Sweets', CURDATE())")
            Dim Before As Button() = Nothing, After As Button() = Nothing, Cola As Button = Nothing, Width = 0
            EatIn.PickTable(lang, EatIn.Table(C, 1))
            EatIn.OnScreen(lang, Sub(F)
                                     Before = Buttons(F, "Panel2")
                                     Width = EatIn.Field(F, "Panel2").Width * 2 \ 3
                                     EatIn.Invoke(EatIn.Field(F, "GroupBox1"), "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 20, 20, 0))
                                 End Sub)
            EatIn.OnForm(Of FrmZNA1, FrmZNE1)(lang, Sub(F)
                                                        EatIn.Field(F, "ACC_T_NumDoc17").Value = Width
                                                        EatIn.Field(F, "ACC_T_Note17").Value = 90
                                                        EatIn.Field(F, "ACC_T_Num17").Value = 14
                                                        EatIn.Field(F, "ACC_T_Note18").Value = 70
                                                        EatIn.Field(F, "ACC_T_Num18").Value = 16
                                                        EatIn.Press(F, "CmdSave")
                                                    End Sub)
            EatIn.OnScreen(lang, Sub(F)
                                     After = Buttons(F, "Panel2")
                                     EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                     Cola = Buttons(F, "Panel1").Single()
                                     EatIn.Press(F, "CmdExit")
                                 End Sub)
            Ui.Run(Sub() Company.Main.MenuI1.PerformClick())

            Assert.Equal({"Food", "Sweets"}, Before.Select(Function(b) b.Text).ToArray())
            Assert.Equal(Before(0).Top, Before(1).Top)
            Assert.Equal({"Food", "Sweets"}, After.Select(Function(b) b.Text).ToArray())
            Assert.Equal(After(0).Top + 90, After(1).Top)
            Assert.Equal(90, After(0).Height)
            Assert.Equal(14.0F, After(0).Font.Size)
            Assert.Equal(70, Cola.Height)
            Assert.Equal(16.0F, Cola.Font.Size)
            Assert.Equal("14 90 " & Width & "|16 70 100", String.Join("|", C.Query("SELECT Num, Note, NumDoc FROM ACC_T WHERE Number IN (17, 18) ORDER BY Number").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))))
        End Using
    End Sub

    ''' <summary>The touch buttons the screen built in that panel.</summary>
    Private Shared Function Buttons(ByVal F As Form, ByVal Panel As String) As Button()
        ' Panel2 also holds the screen's own (hidden) CmdReturn.
        Return CType(EatIn.Field(F, Panel), Panel).Controls.OfType(Of Button)().Where(Function(b) b.Name.StartsWith("btn_")).ToArray()
    End Function
End Class
