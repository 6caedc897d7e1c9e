' ProcessThread accepts one control connection, replies 220, then reads lines in a loop. It splits
' each line at its first space into an upper-cased command and an argument for ProcessCommand.
' PASV opens a data listener kept in m_dataListener. LIST, NLST and RETR hand their bytes to
' SendData, which waits for the caller on that listener and drops it after one transfer. Every
' path the caller names is resolved against sCurrent by VirtualPath and mapped under sRoot by
' LocalPath.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' One FTP session for TestFTPServer: takes the next caller on the listener, serves it from the
''' folder that was current when the session was created (any user name and password are let in;
''' passive data connections only), and stops the listener when the caller quits or drops.
''' </summary>
Public Class FTPSession

    ''' <summary>
    ''' It is stopped in the Finally block of ProcessThread, so after one session the listener no
    ''' longer accepts callers.
    ''' </summary>
    Private m_listener As TcpListener
    Private m_dataListener As TcpListener
    ''' <summary>
    ''' ProcessThread creates this writer, and Reply depends on it, so ProcessCommand and SendData
    ''' work only after a connection is accepted.
    ''' </summary>
    Private m_writer As StreamWriter
    ''' <summary>
    ''' The root has no trailing separator, so LocalPath can append a virtual path that begins with
    ''' "/".
    ''' </summary>
    Private sRoot As String
    ' The working folder as the caller sees it, always starting with "/".
    Private sCurrent As String = "/"

    Public Sub New(ByVal listener As TcpListener)
        m_listener = listener
        sRoot = Path.GetFullPath(Environment.CurrentDirectory).TrimEnd(Path.DirectorySeparatorChar)
    End Sub

    Public Sub ProcessThread()
        Try
            Using client As TcpClient = m_listener.AcceptTcpClient()
                Dim reader As New StreamReader(client.GetStream(), Encoding.UTF8)
                ' UTF8Encoding(False) writes no byte-order mark, which would otherwise precede the
                ' 220 reply.
                m_writer = New StreamWriter(client.GetStream(), New UTF8Encoding(False))
                ' FTP replies end in CR LF whatever the platform's line ending is; AutoFlush sends
                ' each reply at once.
                m_writer.NewLine = vbCrLf
                m_writer.AutoFlush = True
                Reply("220 Service ready")
                Dim sLine As String = reader.ReadLine()
                Do While sLine IsNot Nothing
                    Dim iSpace As Integer = sLine.IndexOf(" "c)
                    ' "user anonymous" gives command "USER" and argument "anonymous"; "QUIT" has
                    ' no space, so its argument is empty.
                    Dim sCommand As String = If(iSpace = -1, sLine, sLine.Substring(0, iSpace)).ToUpperInvariant()
                    Dim sArgument As String = If(iSpace = -1, "", sLine.Substring(iSpace + 1))
                    ' The loop also ends when ReadLine returns Nothing, which happens when the
                    ' caller closes the connection.
                    If ProcessCommand(sCommand, sArgument, client) = False Then Exit Do
                    sLine = reader.ReadLine()
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            ' A data listener left open by an unused PASV is stopped too.
            If m_dataListener IsNot Nothing Then m_dataListener.Stop()
            m_listener.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Answers one command; returns False once the caller has quit.
    ''' </summary>
    Private Function ProcessCommand(ByVal sCommand As String, ByVal sArgument As String, ByVal client As TcpClient) As Boolean
        Select Case sCommand
            Case "USER"
                Reply("331 User name okay, need password")
            Case "PASS"
                Reply("230 User logged in")
            Case "SYST"
                Reply("215 UNIX Type: L8")
            Case "PWD"
                Reply("257 """ & sCurrent & """ is the current directory")
            Case "CWD", "CDUP"
                ' CDUP is treated as CWD "..". At the top folder VirtualPath returns Nothing, and
                ' the reply is 550.
                Dim sFolder As String = VirtualPath(If(sCommand = "CDUP", "..", sArgument))
                If sFolder IsNot Nothing AndAlso Directory.Exists(LocalPath(sFolder)) Then
                    sCurrent = sFolder
                    Reply("250 Directory changed to " & sCurrent)
                Else
                    Reply("550 No such directory")
                End If
            Case "TYPE"
                Reply("200 Type set to " & sArgument)
            Case "PASV"
                ' The data listener binds to the address the caller reached, and that same address
                ' goes into the 227 reply.
                Dim ipLocal As IPAddress = CType(client.Client.LocalEndPoint, IPEndPoint).Address
                If m_dataListener IsNot Nothing Then m_dataListener.Stop()
                ' Port 0 lets the system choose a free port, which the next line reads back.
                m_dataListener = New TcpListener(ipLocal, 0)
                m_dataListener.Start()
                Dim iPort As Integer = CType(m_dataListener.LocalEndpoint, IPEndPoint).Port
                ' The port goes out as two numbers: port 50123 gives 50123 \ 256 = 195 and 50123
                ' Mod 256 = 203, so the reply ends "...,195,203)" and the caller rebuilds 195 *
                ' 256 + 203.
                Reply("227 Entering Passive Mode (" & String.Join(",", ipLocal.GetAddressBytes()) & "," & (iPort \ 256) & "," & (iPort Mod 256) & ")")
            Case "LIST", "NLST"
                ' Options such as "-a" are ignored.
                Dim sFolder As String = VirtualPath(If(sArgument.StartsWith("-"), "", sArgument))
                If sFolder Is Nothing OrElse Directory.Exists(LocalPath(sFolder)) = False Then
                    Reply("550 No such directory")
                Else
                    Dim sbList As New StringBuilder()
                    Dim di As New DirectoryInfo(LocalPath(sFolder))
                    For Each fsi As FileSystemInfo In di.GetFileSystemInfos()
                        If sCommand = "NLST" Then
                            sbList.Append(fsi.Name & vbCrLf)
                        ElseIf TypeOf fsi Is DirectoryInfo Then
                            ' Directories show size 0 and files show their length, in a Unix ls -l
                            ' style line; the invariant culture keeps month names in English.
                            sbList.Append(String.Format("drwxr-xr-x 1 owner group {0,12} {1} {2}" & vbCrLf, 0, fsi.LastWriteTime.ToString("MMM dd HH:mm", Globalization.CultureInfo.InvariantCulture), fsi.Name))
                        Else
                            sbList.Append(String.Format("-rw-r--r-- 1 owner group {0,12} {1} {2}" & vbCrLf, CType(fsi, FileInfo).Length, fsi.LastWriteTime.ToString("MMM dd HH:mm", Globalization.CultureInfo.InvariantCulture), fsi.Name))
                        End If
                    Next
                    ' LIST and NLST send through the same data path as RETR, so they also need a
                    ' PASV first.
                    SendData(Encoding.UTF8.GetBytes(sbList.ToString()))
                End If
            Case "RETR"
                Dim sFile As String = VirtualPath(sArgument)
                If sFile Is Nothing OrElse File.Exists(LocalPath(sFile)) = False Then
                    Reply("550 No such file")
                Else
                    ' The whole file is read into memory before sending.
                    SendData(File.ReadAllBytes(LocalPath(sFile)))
                End If
            Case "QUIT"
                Reply("221 Goodbye")
                ' Returning False ends the read loop in ProcessThread, whose Finally block then
                ' stops the listeners.
                Return False
            Case Else
                Reply("502 Command not implemented")
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Sends bytes over the passive data connection that the caller opened after PASV.
    ''' </summary>
    Private Sub SendData(ByVal btData() As Byte)
        ' Without PASV there is no data listener; the command fails with 425, and the control
        ' connection stays open.
        If m_dataListener Is Nothing Then
            Reply("425 Use PASV first")
            Exit Sub
        End If
        Reply("150 Opening data connection")
        ' This call blocks until the caller connects to the port given in the 227 reply. Disposing
        ' the client closes the data connection, which tells the caller the transfer has ended.
        Using dataClient As TcpClient = m_dataListener.AcceptTcpClient()
            dataClient.GetStream().Write(btData, 0, btData.Length)
        End Using
        ' The listener is dropped after every transfer, so each LIST, NLST or RETR needs its own
        ' PASV.
        m_dataListener.Stop()
        m_dataListener = Nothing
        Reply("226 Transfer complete")
    End Sub

    Private Sub Reply(ByVal sLine As String)
        m_writer.WriteLine(sLine)
    End Sub

    ''' <summary>
    ''' The caller's path (absolute, or relative to the working folder) as a clean path under the
    ''' served folder, or Nothing where ".." would leave it.
    ''' </summary>
    Private Function VirtualPath(ByVal sPath As String) As String
        Dim liParts As New List(Of String)
        ' A relative path starts from the parts of sCurrent; an absolute one starts empty.
        If Not sPath.StartsWith("/") Then liParts.AddRange(sCurrent.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries))
        For Each sPart As String In sPath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            If sPart = ".." Then
                ' With sCurrent "/a", the path "../.." first removes "a", then finds no part left
                ' and returns Nothing, so a path never climbs above the served folder.
                If liParts.Count = 0 Then Return Nothing
                liParts.RemoveAt(liParts.Count - 1)
            ElseIf sPart <> "." Then
                liParts.Add(sPart)
            End If
        Next
        ' An empty list gives "/", the served folder itself; "b/./c" from "/a" gives "/a/b/c".
        Return "/" & String.Join("/", liParts)
    End Function

    Private Function LocalPath(ByVal sVirtual As String) As String
        ' With root C:\srv on Windows, "/docs/a.txt" becomes C:\srv\docs\a.txt.
        Return sRoot & sVirtual.Replace("/"c, Path.DirectorySeparatorChar)
    End Function

End Class
