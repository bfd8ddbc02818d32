' Build tool: makes the SQLite file that stands in for a Jet file (.mdb) from its SQL text, through the system's libsqlite3.
Imports System.Runtime.InteropServices
Imports System.Text

Module MakeJet

    Private Declare Function sqlite3_open Lib "libsqlite3.so.0" (ByVal filename As Byte(), ByRef db As IntPtr) As Integer
    Private Declare Function sqlite3_exec Lib "libsqlite3.so.0" (ByVal db As IntPtr, ByVal sql As Byte(), ByVal callback As IntPtr, ByVal arg As IntPtr, ByRef errmsg As IntPtr) As Integer
    Private Declare Function sqlite3_close Lib "libsqlite3.so.0" (ByVal db As IntPtr) As Integer

    ' MakeJet <file.sql> <database file>: the database file is made anew.
    Function Main(ByVal args As String()) As Integer
        Dim file As String = args(1).Replace("\", "/")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(file)))
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Dim db As IntPtr
        Dim message As IntPtr
        Dim rc As Integer = sqlite3_open(Encoding.UTF8.GetBytes(file & ChrW(0)), db)
        If rc = 0 Then rc = sqlite3_exec(db, Encoding.UTF8.GetBytes(IO.File.ReadAllText(args(0), Encoding.UTF8) & ChrW(0)), IntPtr.Zero, IntPtr.Zero, message)
        If rc <> 0 Then Console.Error.WriteLine(args(0) & ": error : SQLite " & rc & " " & Marshal.PtrToStringAnsi(message))
        sqlite3_close(db)
        If rc <> 0 AndAlso IO.File.Exists(file) Then IO.File.Delete(file)
        Return rc
    End Function

End Module
