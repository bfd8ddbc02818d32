''' <summary>
''' A serial device for the eat-in tests: a socat pty pair whose end Link the program opens as
''' its port, and whose other end (Link-peer) the test reads.
''' </summary>
Public Class Pty
    Implements IDisposable
    ''' <summary>
    ''' Path the program opens as its serial port; socat creates it as a symlink to one pty, and
    ''' Link &amp; "-peer" to the other.
    ''' </summary>
    Public ReadOnly Link As String
    Private ReadOnly Socat As Process
    Private ReadOnly Got As New System.Text.StringBuilder

    Public Sub New(ByVal Link As String)
        Me.Link = Link
        ' raw,echo=0 on both ends passes bytes through unchanged and sends nothing back, so the
        ' peer sees exactly what the program writes; stderr is redirected so socat's -d -d logging
        ' stays off the test output.
        Socat = Process.Start(New ProcessStartInfo("socat", "-d -d pty,raw,echo=0,link=" & Link & " pty,raw,echo=0,link=" & Link & "-peer") With {.UseShellExecute = False, .RedirectStandardError = True})
        Dim Until = DateTime.Now.AddSeconds(10)
        ' socat creates the two links asynchronously, so this polls for up to 10 seconds; if they
        ' never appear, opening the peer below throws.
        Do While Not (IO.File.Exists(Link) And IO.File.Exists(Link & "-peer")) And DateTime.Now < Until
            Threading.Thread.Sleep(100)
        Loop
        Dim Peer As New IO.FileStream(Link & "-peer", IO.FileMode.Open, IO.FileAccess.Read)
        ' Drains the peer on its own thread until Read returns 0 or throws, which happens once
        ' socat is killed; being a background thread, it cannot hold the test process open.
        Dim Reader As New Threading.Thread(Sub()
                                               Dim Buf(255) As Byte
                                               Try
                                                   Do
                                                       Dim N = Peer.Read(Buf, 0, Buf.Length)
                                                       If N <= 0 Then Exit Do
                                                       ' The lock pairs with the one in Text, because the
                                                       ' test thread reads Got while this thread appends to
                                                       ' it.
                                                       SyncLock Got
                                                           Got.Append(System.Text.Encoding.ASCII.GetString(Buf, 0, N))
                                                       End SyncLock
                                                   Loop
                                               Catch
                                               End Try
                                           End Sub) With {.IsBackground = True}
        Reader.Start()
    End Sub

    ''' <summary>What the program has written to the device so far.</summary>
    Public ReadOnly Property Text As String
        Get
            ' The half-second pause gives the reader thread time to append what the program has
            ' just written; it is a delay, not a guarantee that every byte has arrived.
            Threading.Thread.Sleep(500)
            SyncLock Got
                Return Got.ToString()
            End SyncLock
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' kill sends its default signal to socat, which closes both ptys and ends the reader's
        ' Read; the second wait then allows socat up to 5 seconds to exit.
        Process.Start("kill", Socat.Id.ToString()).WaitForExit()
        Socat.WaitForExit(5000)
    End Sub
End Class
