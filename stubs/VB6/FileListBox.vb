' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.FileListBox, the VB6 file list box that FrmMain places on its window.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>
    ''' A ListBox that lists the names of the files in Path that match Pattern. Pattern may hold
    ''' several masks separated by ";" (for example "*.mdb;*.dat"). Refresh lists them again.
    ''' </summary>
    Public Class FileListBox
        Inherits System.Windows.Forms.ListBox

        Private mPath As String = System.IO.Directory.GetCurrentDirectory()
        Private mPattern As String = "*.*"

        Public Property Path() As String
            Get
                Return mPath
            End Get
            Set(ByVal value As String)
                mPath = value
                Fill_List()
            End Set
        End Property

        Public Property Pattern() As String
            Get
                Return mPattern
            End Get
            Set(ByVal value As String)
                mPattern = value
                Fill_List()
            End Set
        End Property

        Public Overrides Sub Refresh()
            Fill_List()
            MyBase.Refresh()
        End Sub

        Private Sub Fill_List()
            Me.Items.Clear()
            If mPath = "" OrElse Not System.IO.Directory.Exists(mPath) Then Exit Sub
            Dim Names As New List(Of String)
            For Each Mask As String In Split(mPattern, ";")
                If Trim(Mask) = "" Then Continue For
                For Each F As String In System.IO.Directory.GetFiles(mPath, Trim(Mask))
                    Dim N As String = System.IO.Path.GetFileName(F)
                    If Not Names.Contains(N) Then Names.Add(N)
                Next
            Next
            Names.Sort(StringComparer.OrdinalIgnoreCase)
            Me.Items.AddRange(Names.ToArray())
        End Sub
    End Class
End Namespace
