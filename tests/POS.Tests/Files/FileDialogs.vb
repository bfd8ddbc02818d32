Imports System.Reflection

''' <summary>
''' Answers the program's Open and Save file dialogs the way a user does: types the path into the
''' dialog's file name box and presses its Open/Save button. Mono's dialogs are forms of a type of
''' its own (CommonDialog+DialogForm), so they are found by that type's name; the answers run from a
''' timer of their own beside Ui's steps, in the order queued.
''' </summary>
Public Class FileDialogs
    Private Shared ReadOnly Answers As New Queue(Of KeyValuePair(Of String, Integer))
    Private Shared WithEvents Tick As Timer

    ''' <summary>
    ''' Queues a path to give the next file dialog (Nothing presses Cancel), picking first the
    ''' dialog's file type filterIndex (1-based, as FileDialog.FilterIndex) when it is given.
    ''' </summary>
    Public Shared Sub Answer(ByVal path As String, Optional ByVal filterIndex As Integer = 0)
        ' Mono's dialogs open in the folder the last one closed in; after a cancelled dialog that can
        ' be the virtual Desktop, where a typed path is not saved. Start them in a real folder.
        Type.GetType("System.Windows.Forms.MWFConfig, System.Windows.Forms").GetMethod("SetValue", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, New Object() {"FileDialog", "LastFolder", Application.StartupPath})
        Answers.Enqueue(New KeyValuePair(Of String, Integer)(path, filterIndex))
        If Tick Is Nothing Then Tick = New Timer With {.Interval = 50}
        Tick.Start()
    End Sub

    ''' <summary>How many queued answers no dialog has taken yet; clears them.</summary>
    Public Shared Function Left() As Integer
        Left = Answers.Count
        Answers.Clear()
    End Function

    Private Shared Sub Tick_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tick.Tick
        If Answers.Count = 0 Then Tick.Stop() : Return
        Dim F = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "DialogForm")
        If F Is Nothing Then Return
        Dim D As FileDialog = Nothing
        For Each Fi In F.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If GetType(FileDialog).IsAssignableFrom(Fi.FieldType) OrElse Fi.FieldType Is GetType(CommonDialog) Then D = TryCast(Fi.GetValue(F), FileDialog)
        Next
        Dim A = Answers.Dequeue()
        Dim Path = A.Key
        Dim Kind = GetType(FileDialog)
        If A.Value > 0 Then CType(Kind.GetField("fileTypeComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(D), ComboBox).SelectedIndex = A.Value - 1
        Dim Box = CType(Kind.GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(D), ComboBox)
        Dim Ok = CType(Kind.GetField(If(Path Is Nothing, "cancelButton", "openSaveButton"), BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(D), Button)
        If Path IsNot Nothing Then Box.Text = Path
        Ok.PerformClick()
    End Sub
End Class
