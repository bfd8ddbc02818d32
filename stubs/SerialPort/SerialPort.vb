' Stands in for System.IO.Ports.SerialPort (pole display, cash drawer): Mono's Open sets the modem lines, which a pty refuses, so this one writes to the device as a file.
Imports System.ComponentModel
Imports System.IO

Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits Component

        Private _stream As FileStream

        Public Property PortName As String = "COM1"
        Public Property BaudRate As Integer = 9600
        Public Property Parity As Parity = Parity.None
        Public Property DataBits As Integer = 8
        Public Property StopBits As StopBits = StopBits.One

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return _stream IsNot Nothing
            End Get
        End Property

        ' The device named by PortName (here the pty of a socat pair) takes the bytes as they are.
        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            _stream = New FileStream(PortName, FileMode.Open, FileAccess.Write)
        End Sub

        ' The text goes out as ASCII, as the framework's port sends it by default.
        Public Sub Write(ByVal text As String)
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
            Dim Bytes() As Byte = Global.System.Text.Encoding.ASCII.GetBytes(text)
            _stream.Write(Bytes, 0, Bytes.Length)
            _stream.Flush()
        End Sub

        Public Sub Close()
            If _stream IsNot Nothing Then _stream.Dispose()
            _stream = Nothing
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
