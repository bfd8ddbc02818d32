Imports MySql.Data.MySqlClient
Imports POS

''' <summary>
''' Small helpers for the card tests: reach a form's controls and tool buttons by name (the Arabic
''' and English twins name them alike), and queue a step on the Arabic or the English form.
''' </summary>
Public Class Cards
    ''' <summary>A control or a tool-strip item of F with that name.</summary>
    Public Shared Function Item(ByVal F As Form, ByVal name As String) As Object
        Dim Found = F.Controls.Find(name, True)
        If Found.Length > 0 Then Return Found(0)
        For Each S In AllControls(F).OfType(Of ToolStrip)()
            Dim I = S.Items.Find(name, True)
            If I.Length > 0 Then Return I(0)
        Next
        Throw New Exception(F.Name & " has no " & name)
    End Function

    Private Shared Function AllControls(ByVal C As Control) As IEnumerable(Of Control)
        Dim L As New List(Of Control)
        For Each X As Control In C.Controls
            L.Add(X)
            L.AddRange(AllControls(X))
        Next
        Return L
    End Function

    Public Shared Sub Click(ByVal F As Form, ByVal name As String)
        Dim X = Item(F, name)
        If TypeOf X Is ToolStripItem Then
            Assert.True(DirectCast(X, ToolStripItem).Enabled, name & " of " & F.Name & " is disabled")
            DirectCast(X, ToolStripItem).PerformClick()
        Else
            DirectCast(X, Button).PerformClick()
        End If
    End Sub

    Public Shared Sub SetText(ByVal F As Form, ByVal name As String, ByVal value As String)
        DirectCast(Item(F, name), Control).Text = value
    End Sub

    ''' <summary>Raises KeyDown on the named control of F, as a key pressed in it does.</summary>
    Public Shared Sub Key(ByVal F As Form, ByVal name As String, ByVal k As Keys)
        Dim C = DirectCast(Item(F, name), Control)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(C, {New KeyEventArgs(k)})
    End Sub

    Public Shared Function Grid(ByVal F As Form) As DataGridView
        Return DirectCast(Item(F, "DG"), DataGridView)
    End Function

    ''' <summary>The texts of column col of the grid, row by row.</summary>
    Public Shared Function Column(ByVal F As Form, ByVal col As Integer) As List(Of String)
        Dim G = Grid(F)
        Dim L As New List(Of String)
        For I = 0 To G.RowCount - 1
            L.Add(CStr(G.Item(col, I).Value & ""))
        Next
        Return L
    End Function

    ''' <summary>Makes the row whose column col reads text the current and only selected row.</summary>
    Public Shared Sub SelectRow(ByVal F As Form, ByVal col As Integer, ByVal text As String)
        Dim G = Grid(F)
        For I = 0 To G.RowCount - 1
            If CStr(G.Item(col, I).Value & "") = text Then
                G.ClearSelection()
                G.CurrentCell = G.Item(col, I)
                G.Rows(I).Selected = True
                Return
            End If
        Next
        Throw New Exception(text & " is not in the list of " & F.Name & ": " & String.Join(", ", Column(F, col)))
    End Sub

    ''' <summary>
    ''' Queues act on the Arabic form TA (lang 0) or the English form TE, run once no dialog that
    ''' the form opened is still up (so a list step waits for the card it opened to close).
    ''' </summary>
    Public Shared Sub OnForm(Of TA As Form, TE As Form)(ByVal lang As Integer, ByVal act As Action(Of Form))
        If lang = 0 Then
            Ui.OnForm(Of TA)(Sub(F) WhenOnTop(F, act))
        Else
            Ui.OnForm(Of TE)(Sub(F) WhenOnTop(F, act))
        End If
    End Sub

    Private Shared Sub WhenOnTop(ByVal F As Form, ByVal act As Action(Of Form))
        Dim Top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible)
        If Top IsNot F Then
            Threading.Thread.Sleep(10)
            F.BeginInvoke(New Action(Sub() WhenOnTop(F, act)))
        Else
            Try
                act(F)
            Catch ex As Exception
                Failures.Add(ex)
            End Try
        End If
    End Sub

    Private Shared ReadOnly Failures As New List(Of Exception)

    ''' <summary>Ui.Run, failing also when a step queued by OnForm above threw.</summary>
    Public Shared Sub Run(ByVal act As Action, Optional ByVal seconds As Integer = 60)
        Failures.Clear()
        Try
            Ui.Run(act, seconds)
        Catch ex As Exception When Failures.Count > 0
            Throw New Exception("A card step failed", Failures(0))
        End Try
        If Failures.Count > 0 Then Throw New Exception("A card step failed", Failures(0))
    End Sub

    ''' <summary>Runs SQL that changes rows of the company's database, on a connection of the test's own.</summary>
    Public Shared Sub Exec(ByVal C As Company, ByVal sql As String)
        Using Con As New MySqlConnection("Server=127.0.0.1;Port=3306;User Id=pos;Pwd=pos;Database=" & C.File & ";")
            Con.Open()
            Using Cmd As New MySqlCommand(sql, Con)
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
