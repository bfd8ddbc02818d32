' Stands in for System.IO.Ports.SerialPort (cash drawer, pole display), whose Mono build cannot open a pseudo-terminal: the port named by PortName is opened as a device file and written to.
Namespace Global.System.IO.Ports

    ''' <summary>
    ''' A serial port that sends text to the device file PortName (for example the link of a
    ''' socat pty pair). Mono's own SerialPort sets the DTR line when it opens, which a pty
    ''' refuses, so it never opens one. The line settings are kept for the callers; a pty has
    ''' none to apply.
    ''' </summary>
    Public Class SerialPort
        Implements IDisposable

        Private mStream As FileStream
        Private mPortName As String = "COM1"
        Private mBaudRate As Integer = 9600

        Public Property PortName() As String
            Get
                Return mPortName
            End Get
            Set(ByVal value As String)
                If value Is Nothing OrElse value = "" Then Throw New ArgumentException("PortName")
                If IsOpen Then Throw New InvalidOperationException("The port is open.")
                mPortName = value
            End Set
        End Property

        Public Property BaudRate() As Integer
            Get
                Return mBaudRate
            End Get
            Set(ByVal value As Integer)
                If value <= 0 Then Throw New ArgumentOutOfRangeException("BaudRate")
                mBaudRate = value
            End Set
        End Property

        Public Property Parity As Parity = Parity.None
        Public Property DataBits As Integer = 8
        Public Property StopBits As StopBits = StopBits.One

        Public ReadOnly Property IsOpen() As Boolean
            Get
                Return mStream IsNot Nothing
            End Get
        End Property

        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            mStream = New FileStream(mPortName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        End Sub

        ''' <summary>Sends text as ASCII, as SerialPort's default encoding does.</summary>
        Public Sub Write(ByVal text As String)
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
            Dim Bytes() As Byte = Global.System.Text.Encoding.ASCII.GetBytes(text)
            mStream.Write(Bytes, 0, Bytes.Length)
            mStream.Flush()
        End Sub

        Public Sub Close()
            If mStream IsNot Nothing Then
                mStream.Dispose()
                mStream = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class
End Namespace
