Imports POS

''' <summary>
''' The customer display on the second monitor. tests/run gives the whole run two monitors, so
''' FrmMain shows Second_Screen on the last one at start.
''' </summary>
Public Class SecondScreenTests
    ''' <summary>
    ''' What Second_Screen shows: whether it covers the last monitor, drawn enabled (readable), the
    ''' two top lines, the grid's lines and the totals ("-" for a part hidden).
    ''' </summary>
    Private Shared Function Shown() As String
        Dim S = POS.My.MyProject.Forms.Second_Screen
        Dim DG As DataGridView = EatIn.Field(S, "DG"), Panel As Panel = EatIn.Field(S, "PanelTotal")
        Dim Rows = DG.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value)))
        Return String.Join("|", S.Visible AndAlso S.Enabled AndAlso S.Bounds = System.Windows.Forms.Screen.AllScreens.Last().Bounds, EatIn.Field(S, "LblItem").Text, EatIn.Field(S, "LblPrice").Text,
                           If(DG.Visible, String.Join(";", Rows), "-"), If(Panel.Visible, EatIn.Field(S, "LblTotal").Text & ";" & EatIn.Field(S, "LblPaid").Text, "-"))
    End Function

    ''' <summary>
    ''' With ACC_T row 22 on, eat-in shows each added line and the total on the second monitor, the
    ''' cash dialog the amount received and the change, and leaving the screen the idle layout.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ShowsLinesTotalPaidAndChange(ByVal lang As Integer)
        Using C = EatIn.Open(lang, "UPDATE ACC_T SET Num = 1 WHERE Number = 22")
            Dim Sale = "", Paid = ""
            EatIn.PickTable(lang, EatIn.Table(C, 1))
            EatIn.OnScreen(lang, Sub(F)
                                     EatIn.Scan(F, EatIn.BurgerBarCode)
                                     EatIn.TouchItem(F, "Food", "Drinks", EatIn.Cola)
                                     Sale = Shown()
                                     EatIn.Press(F, "CmdCash")
                                 End Sub)
            EatIn.OnForm(Of FrmSEA2, FrmSEE2)(lang, Sub(F)
                                                        EatIn.Field(F, "SolD").Text = "20"
                                                        Paid = Shown()
                                                        EatIn.Press(F, "CmdPrint")
                                                    End Sub)
            Ui.Run(Sub() Company.Main.MenuI1.PerformClick())
            Dim Total = If(lang = 0, "المبلغ المطلوب : 15.75", "Total Due : 15.75")
            Assert.Equal("True|2|$ 3.25|Burger,,1,12.5,12.5,;Cola,,1,3.25,3.25,|" & Total & ";", Sale)
            Assert.Equal("True|2|$ 3.25|Burger,,1,12.5,12.5,;Cola,,1,3.25,3.25,|" & Total & ";" &
                         If(lang = 0, "المبلغ المقبوض : 20     المبلغ المرتجع : 4.25", "Received Value : 20     Change Value : 4.25"), Paid)
            Assert.Equal("True|||-|-", Shown())
        End Using
    End Sub
End Class
