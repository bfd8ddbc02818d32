Imports System.Reflection

''' <summary>
''' A form of the program seen by its control names, so that one test drives the Arabic and the
''' English twin (their designers name the controls alike): S("Money").Text = "x", S("P04").PerformClick().
''' </summary>
Public Class Screen
    Public ReadOnly Form As Form

    Public Sub New(ByVal F As Form)
        Form = F
    End Sub

    Default Public ReadOnly Property Item(ByVal Name As String) As Object
        Get
            Dim P = Form.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            If P Is Nothing Then Throw New Exception(Form.Name & " has no " & Name)
            Return P.GetValue(Form)
        End Get
    End Property

    ' Ui's queue of steps.
    Private Shared ReadOnly Property Steps As Queue(Of Func(Of Boolean))
        Get
            Return CType(GetType(Ui).GetField("Steps", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Queue(Of Func(Of Boolean)))
        End Get
    End Property

    ''' <summary>Ui.OnForm for the form type named A (lang 0) or E (lang 1).</summary>
    Public Shared Sub OnForm(ByVal lang As Integer, ByVal A As String, ByVal E As String, ByVal act As Action(Of Screen))
        Dim T = GetType(POS.FrmMain).Assembly.GetType("POS." & If(lang = 0, A, E), True)
        GetType(Ui).GetMethod("OnForm").MakeGenericMethod(T).Invoke(Nothing, New Object() {New Action(Of Form)(
            Sub(F)
                Try
                    act(New Screen(F))
                Catch
                    ' The steps after a failed one would wait for screens that never come: drop
                    ' them, so that Ui.Run closes what is open and reports the failure.
                    Steps.Clear()
                    Throw
                End Try
            End Sub)})
    End Sub

    ''' <summary>Waits for a Visual Basic InputBox (a plain Form with a TextBox), types answer and presses OK.</summary>
    Public Shared Sub OnInput(ByVal answer As String)
        Steps.Enqueue(Function()
                          Dim F = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.GetType() Is GetType(Form))
                          If F Is Nothing Then Return False
                          F.Controls.OfType(Of TextBox)().First().Text = answer
                          F.DialogResult = DialogResult.OK
                          Return True
                      End Function)
    End Sub

    ''' <summary>The rows of a grid as the values of column Col.</summary>
    Public Shared Function Column(ByVal DG As DataGridView, ByVal Col As Integer) As List(Of String)
        Dim L As New List(Of String)
        For I = 0 To DG.RowCount - 1
            If Not DG.Rows(I).IsNewRow Then L.Add(CStr(If(IsDBNull(DG.Item(Col, I).Value), "", DG.Item(Col, I).Value)))
        Next
        Return L
    End Function

    ''' <summary>Makes row I of the grid the current and only selected one, as a click does.</summary>
    Public Shared Sub Pick(ByVal DG As DataGridView, ByVal I As Integer)
        DG.ClearSelection()
        DG.CurrentCell = DG.Item(DG.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.Visible).Index, I)
        DG.Rows(I).Selected = True
    End Sub
End Class
