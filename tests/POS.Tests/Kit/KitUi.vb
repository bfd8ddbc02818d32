Imports System.Reflection
Imports POS

''' <summary>
''' Steps for the accounts table (FrmAAA1 / FrmAAE1) and its card (FrmANA1 / FrmANE1) in either
''' language, found by control name since the twin forms are different classes. A step for a form
''' waits until no dialog stands over it, so a table step queued after a card step runs only once
''' the card has closed and the table has refreshed.
''' </summary>
Public Class KitUi
    Private Shared ReadOnly Failures As New List(Of Exception)
    Private Shared ReadOnly Touched As New List(Of Form)

    ''' <summary>Queues act for the visible form T, run once T is the topmost visible form.</summary>
    Public Shared Sub OnTop(Of T As Form)(ByVal act As Action(Of T))
        Ui.OnForm(Of T)(Sub(F)
                            If Not Touched.Contains(F) Then Touched.Add(F)
                            WhenTop(F, Sub() act(F))
                        End Sub)
    End Sub

    Private Shared Sub WhenTop(ByVal F As Form, ByVal act As Action)
        If Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible) Is F Then act() : Return
        Dim Tm As New Timer With {.Interval = 50}
        AddHandler Tm.Tick, Sub()
                                Tm.Stop() : Tm.Dispose()
                                Try
                                    WhenTop(F, act)
                                Catch ex As Exception
                                    Failures.Add(ex)
                                End Try
                            End Sub
        Tm.Start()
    End Sub

    ''' <summary>
    ''' Ui.Run, failing also when a step that waited for its turn threw. The closed dialogs the
    ''' steps worked on are disposed here, newest first: left to Mono's finalizers at the end of
    ''' the run, an owned form's finalizer lays out its owner after the owner's fonts are freed,
    ''' and the runner dies before it reports.
    ''' </summary>
    Public Shared Sub Run(ByVal act As Action)
        Failures.Clear()
        Touched.Clear()
        Try
            Ui.Run(act)
        Finally
            For I = Touched.Count - 1 To 0 Step -1
                If Not Touched(I).Visible Then Touched(I).Dispose()
            Next
            Touched.Clear()
        End Try
        If Failures.Count > 0 Then Throw New Exception("A dialog step failed", Failures(0))
    End Sub

    ''' <summary>Cards > Accounts, which opens the table for a user with right U8.</summary>
    Public Shared Sub OpenTable()
        Company.Main.MenuA1.PerformClick()
    End Sub

    Public Shared Sub OnTable(ByVal lang As Integer, ByVal act As Action(Of Form))
        If lang = 0 Then OnTop(Of FrmAAA1)(Sub(F) act(F)) Else OnTop(Of FrmAAE1)(Sub(F) act(F))
    End Sub

    Public Shared Sub OnCard(ByVal lang As Integer, ByVal act As Action(Of Form))
        If lang = 0 Then OnTop(Of FrmANA1)(Sub(F) act(F)) Else OnTop(Of FrmANE1)(Sub(F) act(F))
    End Sub

    ''' <summary>Queues the table's New button and a card that saves an account of that name.</summary>
    Public Shared Sub AddAccount(ByVal lang As Integer, ByVal name As String)
        OnTable(lang, Sub(F) Item(F, "P05").PerformClick())
        OnCard(lang, Sub(F)
                         Ctl(Of TextBox)(F, "SName").Text = name
                         Ctl(Of Button)(F, "CmdSave").PerformClick()
                         F.Close()
                     End Sub)
    End Sub

    Public Shared Function Item(ByVal F As Form, ByVal name As String) As ToolStripItem
        For Each S In F.Controls.Find("ToolStrip1", True).OfType(Of ToolStrip)()
            If S.Items.ContainsKey(name) Then Return S.Items(name)
        Next
        Throw New Exception(name & " is not on " & F.Name)
    End Function

    Public Shared Function Ctl(Of C As Control)(ByVal F As Control, ByVal name As String) As C
        Return CType(F.Controls.Find(name, True).First(), C)
    End Function

    ''' <summary>The first control of type C inside F, at any depth.</summary>
    Public Shared Function Inner(Of C As Control)(ByVal F As Control) As C
        For Each X As Control In F.Controls
            If TypeOf X Is C Then Return CType(X, C)
            Dim Y = Inner(Of C)(X)
            If Y IsNot Nothing Then Return Y
        Next
        Return Nothing
    End Function

    ''' <summary>A mouse click on a control that has no PerformClick, such as a caption label.</summary>
    Public Shared Sub Click(ByVal C As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(C, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The grid's values in the named column, one per row.</summary>
    Public Shared Function Column(ByVal DG As DataGridView, ByVal name As String) As List(Of String)
        Return DG.Rows.Cast(Of DataGridViewRow)().Where(Function(R) Not R.IsNewRow).Select(Function(R) CStr(R.Cells(name).Value & "")).ToList()
    End Function
End Class
