Public Class FrmChangeA

    ''' <summary>
    ''' Hands back the shared command of the open database with this text and no parameters left
    ''' over. Values go in as parameters, added in the order they appear in the text.
    ''' </summary>
    Private Function Get_Cmd(ByVal Sql As String) As Object
        If DatabaseType = 0 Then
            GSQLCmd.CommandText = Sql
            GSQLCmd.Parameters.Clear()
            Return GSQLCmd
        ElseIf DatabaseType = 1 Then
            AccessCmd.CommandText = Sql
            AccessCmd.Parameters.Clear()
            Return AccessCmd
        Else
            MySQLCmd.CommandText = Replace_MySql(Sql)
            MySQLCmd.Parameters.Clear()
            Return MySQLCmd
        End If
    End Function

    ''' <summary>
    ''' Changes the chosen sale price (both units' columns, as Get_Prices names them) of every
    ''' product the Products Table lists: SFilter is that list's " Where ..." clause. A percent
    ''' multiplies the price, an amount is added to it; a negative value lowers it. Prices of 0
    ''' are left alone, so a unit without a price does not get one.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        On Error Resume Next
        Dim Cmd As Object
        Dim Factor As Double = 1
        Dim Amount As Double = 0
        If SalePrice.Text = "" Then
            SalePrice.Focus()
            Exit Sub
        End If
        If Val(Value.Text) = 0 Then
            Value.Focus()
            Value.SelectAll()
            Exit Sub
        End If
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub

        If Opt1.Checked = True Then
            Factor = 1 + Val(Value.Text) / 100
        Else
            Amount = Val(Value.Text)
        End If

        Me.Cursor = Cursors.WaitCursor
        Get_Prices(SalePrice.Text)
        Open_Net()
        For Each C As String In New String() {SPrice1, SPrice2}
            If C <> "" Then
                Cmd = Get_Cmd("UPDATE [Stock_A] SET [" & C & "] = Round([" & C & "] * @Factor + @Amount, @Digits), [UserName] = @UserName, [LastDate] = @LastDate" & SFilter & " And [" & C & "] <> 0")
                Cmd.Parameters.AddWithValue("@Factor", Factor)
                Cmd.Parameters.AddWithValue("@Amount", Amount)
                Cmd.Parameters.AddWithValue("@Digits", Users_Digits)
                Cmd.Parameters.AddWithValue("@UserName", Users_UserName)
                Cmd.Parameters.AddWithValue("@LastDate", Now.Date)
                Cmd.ExecuteNonQuery()
                Cmd.Parameters.Clear()
            End If
        Next
        Close_Net()
        Me.Cursor = Cursors.Default

        ' Yes tells the Products Table to reload its grid.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Value_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Value.KeyDown
        If e.KeyCode = Keys.Enter Then CmdOk.PerformClick()
    End Sub

    Private Sub FrmChangeA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_TSale(SalePrice)
        SalePrice.Text = Users_SalePrice
        Opt1.Checked = True
        Value.Text = ""
    End Sub

End Class
