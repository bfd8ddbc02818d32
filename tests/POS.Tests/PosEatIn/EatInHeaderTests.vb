Imports POS

''' <summary>Point Of Sale > Eat in: the order's header fields and its VAT and other charge.</summary>
Public Class EatInHeaderTests
    ''' <summary>Queues the answer typed in FrmKey.</summary>
    Private Shared Function Key(ByVal Text As String) As Action
        Return Sub() Ui.OnForm(Of FrmKey)(Sub(F)
                                              F.Text1.Text = Text
                                              F.CmdOk.PerformClick()
                                          End Sub)
    End Function

    ''' <summary>Queues the answer typed in FrmCalc, as a percent when Percent.</summary>
    Private Shared Function Calc(ByVal Value As String, Optional ByVal Percent As Boolean = False) As Action
        Return Sub() Ui.OnForm(Of FrmCalc)(Sub(F)
                                               F.Text1.Text = Value
                                               If Percent Then F.CmdPercent.PerformClick()
                                               F.CmdOk.PerformClick()
                                           End Sub)
    End Function

    ''' <summary>Runs act; true when it showed a T (which is then cancelled).</summary>
    Private Shared Function Shows(Of T As Form)(ByVal act As Action) As Boolean
        Dim Seen = False
        Using Tick As New Timer With {.Interval = 50}
            AddHandler Tick.Tick, Sub()
                                      For Each F In Application.OpenForms.OfType(Of T)().Where(Function(x) x.Visible).ToList()
                                          Seen = True
                                          F.DialogResult = DialogResult.Cancel
                                      Next
                                  End Sub
            Tick.Start()
            act()
        End Using
        Return Seen
    End Function

    ''' <summary>Waiter and note (FrmKey) and persons (FrmCalc) are saved with the order and shown when it is reopened.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub HeaderFieldsAreSavedWithTheOrder(ByVal lang As Integer)
        Using C = EatIn.Open(lang)
            EatIn.OnTable(C, lang, 1,
                     Sub() EatIn.OnScreen(lang, Sub(F)
                                                    EatIn.Scan(F, EatIn.BurgerBarCode)
                                                    EatIn.Click(EatIn.Field(F, "Label18"))
                                                End Sub),
                     Key("Sam"),
                     Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Click(EatIn.Field(F, "Label17"))),
                     Key("no onions"),
                     Sub() EatIn.OnScreen(lang, Sub(F) EatIn.Click(EatIn.Field(F, "Label4"))),
                     Calc("4"),
                     Sub() EatIn.OnScreen(lang, Sub(F)
                                                    EatIn.Press(F, "CmdDraftSave")
                                                    EatIn.Press(F, "CmdExit")
                                                End Sub))
            Dim H = C.Query("SELECT SalesMan, Note, CCode FROM Stock_F").Rows(0)
            Assert.Equal("Sam|no onions|4", String.Join("|", H.ItemArray))
            Dim Shown = ""
            EatIn.OnTable(C, lang, 1, Sub() EatIn.OnScreen(lang, Sub(F)
                                                             Shown = String.Join("|", {"SalesMan", "Note", "CCode"}.Select(Function(x) EatIn.Field(F, x).Text))
                                                             EatIn.Press(F, "CmdExit")
                                                         End Sub))
            Assert.Equal("Sam|no onions|4", Shown)
        End Using
    End Sub

    ''' <summary>
    ''' With one eat-in VAT rate (option 26, ACC_T row 1 Amount 10%) and prices holding VAT (M95),
    ''' the VAT is shown but kept in the price until "Add VAT" (U106) adds it to the net; the other
    ''' charge (FrmCalc, M90) adds to the net; the VAT label opens FrmCalc (M90), though the totals
    ''' then work the VAT out again from the rate; Stock_F keeps what the screen shows.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub VatAndOtherChargeMakeTheNet(ByVal lang As Integer)
        Using C = EatIn.Open(lang, "UPDATE Constants SET Check26 = 1; UPDATE Emp_Users SET U95 = 1; UPDATE ACC_T SET Amount = 10 WHERE Number = 1")
            Dim Sums As New List(Of String)
            Dim Shot = Sub(F As Form) Sums.Add(String.Join(" ", {"Total", "MVAT", "SolOther", "SolNet"}.Select(Function(x) Val(EatIn.Field(F, x).Text))))
            EatIn.OnTable(C, lang, 1,
                     Sub() EatIn.OnScreen(lang, Sub(F)
                                                    EatIn.Scan(F, EatIn.BurgerBarCode)
                                                    Shot(F)
                                                    Dim Audit As CheckBox = EatIn.Field(F, "Audit")
                                                    Assert.True(Audit.Enabled)
                                                    EatIn.Click(Audit)
                                                    Shot(F)
                                                    EatIn.Click(EatIn.Field(F, "Label2"))
                                                End Sub),
                     Calc("2"),
                     Sub() EatIn.OnScreen(lang, Sub(F)
                                                    Shot(F)
                                                    EatIn.Click(EatIn.Field(F, "Label1"))
                                                End Sub),
                     Calc("10", True),
                     Sub() EatIn.OnScreen(lang, Sub(F)
                                                    Shot(F)
                                                    EatIn.Press(F, "CmdDraftSave")
                                                    EatIn.Press(F, "CmdExit")
                                                End Sub))
            Assert.Equal({"12.5 1.25 0 12.5", "12.5 1.25 0 13.75", "12.5 1.25 2 15.75", "12.5 1.25 2 15.75"}, Sums.ToArray())
            Dim H = C.Query("SELECT Total, MVAT, SolOther, SolNet, Audit FROM Stock_F").Rows(0)
            Assert.Equal("12.5 1.25 2 15.75 True", String.Join(" ", H.ItemArray.Select(Function(x) If(TypeOf x Is Boolean, x, Val(CStr(x))))))
        End Using
    End Sub

    ''' <summary>Without right M90 the discount, VAT and other-charge labels open no FrmCalc and their boxes are read-only.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub ChargesNeedRightM90(ByVal lang As Integer)
        Using C = EatIn.Open(lang, "UPDATE Emp_Users SET U90 = 0")
            Dim Boxes = "", Opened = True
            EatIn.OnTable(C, lang, 1, Sub() EatIn.OnScreen(lang, Sub(F)
                                                             EatIn.Scan(F, EatIn.BurgerBarCode)
                                                             Opened = Shows(Of FrmCalc)(Sub()
                                                                                             For Each L In {"Label20", "Label1", "Label2"}
                                                                                                 EatIn.Click(EatIn.Field(F, L))
                                                                                             Next
                                                                                         End Sub)
                                                             Boxes = String.Join(" ", {"SolH", "MVAT", "SolOther"}.Select(Function(x) CType(EatIn.Field(F, x), TextBox).ReadOnly))
                                                             EatIn.Press(F, "CmdExit")
                                                         End Sub))
            Assert.False(Opened)
            Assert.Equal("True True True", Boxes)
        End Using
    End Sub
End Class
