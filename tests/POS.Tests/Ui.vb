Imports System.Reflection

''' <summary>
''' Drives the program's modal dialogs and message boxes the way a user would: steps queued here
''' run from a timer on the test thread while a ShowDialog or MsgBox of the code under test waits.
''' </summary>
Public Class Ui
    Private Shared ReadOnly Steps As New Queue(Of Func(Of Boolean))
    Public Shared ReadOnly Messages As New List(Of String)
    Private Shared ReadOnly Failures As New List(Of Exception)
    Private Shared ReadOnly Touched As New List(Of Form)

    ''' <summary>
    ''' Disposes the screens the steps acted on, latest first, once closed. A screen shown with
    ''' ShowDialog is closed but not disposed; left to the finalizer, it lays out its owner after
    ''' that owner is gone, which throws under Mono and ends the run. What the program itself left
    ''' undisposed is finalized here too, between runs: Mono's Form.Dispose(False) takes a form out
    ''' of Application.OpenForms and its owner's forms on the finalizer thread, which must not
    ''' happen while a later run's dialogs open.
    ''' </summary>
    Public Shared Sub Dispose_Shown()
        For I = Touched.Count - 1 To 0 Step -1
            If Not Touched(I).Visible Then
                If Not Touched(I).IsDisposed Then Touched(I).Dispose()
                Touched.RemoveAt(I)
            End If
        Next
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Waits for a visible form of type T that no dialog covers (Mono's ShowDialog disables the
    ''' other forms until it returns) and for the handler that opened a closed dialog to go on,
    ''' then runs act on it.
    ''' </summary>
    Public Shared Sub OnForm(Of T As Form)(ByVal act As Action(Of T))
        Steps.Enqueue(Function()
                          Dim F = Application.OpenForms.OfType(Of T)().LastOrDefault(Function(x) x.Visible AndAlso x.Enabled)
                          If F Is Nothing OrElse ClosedDialogLoopRuns() Then Return False
                          If Not Touched.Contains(F) Then Touched.Add(F)
                          ' Posted, so that a dialog the action opens does not stop this timer.
                          F.BeginInvoke(New Action(Sub()
                                                       Try
                                                           act(F)
                                                       Catch ex As Exception
                                                           Failures.Add(ex)
                                                       End Try
                                                   End Sub))
                          Return True
                      End Function)
    End Sub

    ''' <summary>
    ''' True while the innermost modal loop is that of a dialog already closed: Mono takes a closed
    ''' dialog out of the open forms and enables the forms under it at once, but its loop runs the
    ''' queued messages before ShowDialog returns to the handler that opened it.
    ''' </summary>
    Private Shared Function ClosedDialogLoopRuns() As Boolean
        Dim Flags = BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim T = GetType(Application).GetNestedType("MWFThread", BindingFlags.NonPublic)
        Dim Context = DirectCast(T.GetProperty("Context", Flags).GetValue(T.GetProperty("Current", Flags).GetValue(Nothing)), ApplicationContext)
        Return Context IsNot Nothing AndAlso Context.MainForm IsNot Nothing AndAlso Not Application.OpenForms.Cast(Of Form)().Contains(Context.MainForm)
    End Function

    ''' <summary>
    ''' Waits for a message box, keeps its text in Messages and answers it, or presses key on the
    ''' keyboard (xdotool) when one is given.
    ''' </summary>
    Public Shared Sub OnMessage(Optional ByVal answer As DialogResult = DialogResult.OK, Optional ByVal key As String = Nothing)
        Steps.Enqueue(Function()
                          Dim F = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "MessageBoxForm")
                          If F Is Nothing Then Return False
                          Messages.Add(MessageText(F))
                          If key Is Nothing Then F.DialogResult = answer Else Process.Start("xdotool", "key " & key).WaitForExit()
                          Touched.Add(F)
                          Return True
                      End Function)
    End Sub

    Private Shared Function MessageText(ByVal F As Form) As String
        For Each Fi In F.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            If Fi.FieldType Is GetType(String) AndAlso Fi.Name.ToLower().Contains("text") Then Return CStr(Fi.GetValue(F))
        Next
        Return F.Text
    End Function

    ''' <summary>
    ''' Runs act, which may open modal dialogs, with the queued steps answering them. Fails when a
    ''' step is left over or the dialogs do not close within the time.
    ''' </summary>
    Public Shared Sub Run(ByVal act As Action, Optional ByVal seconds As Integer = 60)
        Dim Started = DateTime.Now
        Dim Tick As New Timer With {.Interval = 50}
        AddHandler Tick.Tick, Sub()
                                  If Steps.Count > 0 Then
                                      Try
                                          If Steps.Peek()() Then Steps.Dequeue()
                                      Catch ex As Exception
                                          Steps.Clear()
                                          Throw
                                      End Try
                                  End If
                                  If (DateTime.Now - Started).TotalSeconds > seconds Then
                                      ' Out of time, whether a step still waits for a dialog that never comes or
                                      ' nothing is left to answer: close what still waits, so the test fails
                                      ' instead of hanging.
                                      For Each F In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                          F.DialogResult = DialogResult.Cancel
                                      Next
                                  End If
                              End Sub
        Failures.Clear()
        Tick.Start()
        Try
            act()
            Pump()
            Dim Left = Steps.Count
            Steps.Clear()
            If Failures.Count > 0 Then Throw New Exception("A dialog step failed", Failures(0))
            Assert.True(Left = 0, Left & " dialog step(s) never ran")
        Finally
            Tick.Stop()
            Tick.Dispose()
            Dispose_Shown()
        End Try
    End Sub

    ''' <summary>Lets queued window messages run, for forms shown without a modal loop.</summary>
    Public Shared Sub Pump(Optional ByVal times As Integer = 5)
        For I = 1 To times
            Application.DoEvents()
        Next
    End Sub
End Class
