''' <summary>
''' Desk calculator of the POS screens (CmdCalc). The result stands in LBlDisplay; OK finishes a
''' pending operation first, and the caller reads LBlDisplay.Text after DialogResult.OK.
''' </summary>
Public Class Calculator
    ' Acc holds the left operand, Op the pending operation ("" = none). Fresh is True when the next
    ' digit starts a new number in the display.
    Private Acc As Double = 0
    Private Op As String = ""
    Private Fresh As Boolean = True

    Private Sub Calculator_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If xLang = 0 Then
            Me.Text = "الآلة الحاسبة"
            CmdOk.Text = "موافق"
            CmdCancel.Text = "إلغاء"
        Else
            Me.Text = "Calculator"
            CmdOk.Text = "OK"
            CmdCancel.Text = "Cancel"
        End If
    End Sub

    Private Sub Add_Key(ByVal Key As String)
        If Fresh Then LBlDisplay.Text = "0" : Fresh = False
        If Key = "." Then
            If InStr(LBlDisplay.Text, ".") = 0 Then LBlDisplay.Text = LBlDisplay.Text & "."
        ElseIf LBlDisplay.Text = "0" Then
            LBlDisplay.Text = Key
        Else
            LBlDisplay.Text = LBlDisplay.Text & Key
        End If
    End Sub

    ''' <summary>
    ''' Applies the pending operation to Acc and the display, then keeps NewOp pending. Pressing
    ''' another operation before any digit only replaces the pending one.
    ''' </summary>
    Private Sub Do_Op(ByVal NewOp As String)
        If Not (Fresh And Op <> "") Then
            Dim V As Double = Val(LBlDisplay.Text)
            Select Case Op
                Case "+" : Acc = Acc + V
                Case "-" : Acc = Acc - V
                Case "*" : Acc = Acc * V
                Case "/" : Acc = Acc / V
                Case Else : Acc = V
            End Select
            ' Invariant culture keeps "." as the decimal point, which Val reads back.
            LBlDisplay.Text = Acc.ToString("G15", System.Globalization.CultureInfo.InvariantCulture)
        End If
        Op = NewOp
        Fresh = True
    End Sub

    Private Sub Cmd0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd0.Click, Cmd1.Click, Cmd2.Click, Cmd3.Click, Cmd4.Click, Cmd5.Click, Cmd6.Click, Cmd7.Click, Cmd8.Click, Cmd9.Click, CmdDot.Click
        Add_Key(sender.Text)
    End Sub

    Private Sub CmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAdd.Click, CmdSub.Click, CmdMul.Click, CmdDiv.Click
        Do_Op(sender.Text)
    End Sub

    Private Sub CmdEqual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdEqual.Click
        Do_Op("")
    End Sub

    Private Sub CmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClear.Click
        Acc = 0 : Op = "" : Fresh = True
        LBlDisplay.Text = "0"
    End Sub

    Private Sub CmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBack.Click
        If Fresh Then Exit Sub
        If Len(LBlDisplay.Text) > 1 Then
            LBlDisplay.Text = LBlDisplay.Text.Substring(0, LBlDisplay.Text.Length - 1)
        Else
            LBlDisplay.Text = "0"
        End If
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' "5 + 3" then OK returns 8, as "=" would.
        Do_Op("")
    End Sub

    Private Sub Calculator_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPreview is True, so typed keys work like the buttons whichever button has the focus.
        Select Case e.KeyChar
            Case "0"c To "9"c, "."c
                Add_Key(e.KeyChar)
            Case "+"c, "-"c, "*"c, "/"c
                Do_Op(e.KeyChar)
            Case "="c
                Do_Op("")
            Case ChrW(8)
                CmdBack.PerformClick()
            Case Else
                Exit Sub
        End Select
        e.Handled = True
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Enter means OK even while one of the key buttons has the focus.
        If keyData = Keys.Enter Then
            CmdOk.PerformClick()
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
