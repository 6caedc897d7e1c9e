' Starts a TCP listener on the configured address and port, then runs an FTPSession's
' ProcessThread on a new thread.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Public Class TestFTPServer
    Public Shared Sub Main()
        Try
            ' Start up the TCP based works
            ' An FTPAddress setting (such as 127.0.0.1) takes the place of the host's first address.
            Dim hostAddress As IPAddress = If(My.Settings.FTPAddress = "", Dns.GetHostEntry(Dns.GetHostName()).AddressList(0), IPAddress.Parse(My.Settings.FTPAddress))
            Dim port As String = My.Settings.FTPPort
            Dim endPoint As IPEndPoint = New IPEndPoint(hostAddress, Int32.Parse(port))
            Dim listener As TcpListener = New TcpListener(hostAddress, Int32.Parse(port))
            listener.Start()
            Console.WriteLine("FTP Server started at: " & hostAddress.ToString() & ":" & port)
            Dim sess As FTPSession = New FTPSession(listener)
            ' Main returns right after Start; the new foreground thread keeps the process running.
            Dim sessionThread As Thread = New Thread(AddressOf sess.ProcessThread)
            sessionThread.Start()
        Catch ex As Exception
            ' Failures print only the stack trace, not the exception message.
            Console.WriteLine(ex.StackTrace.ToString())
        End Try
    End Sub
End Class
