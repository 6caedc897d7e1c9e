Imports System.Collections.Concurrent
Imports System.Text

''' <summary>
''' A working folder per run (mail failures, configuration), the engine stand-in started in-process on a copy
''' of its sample data, and a loopback SMTP server that keeps each message it is given.
''' </summary>
Friend Module Helpers

    Friend ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "DrameLixTests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>Makes the working folder the current one and the configuration folder.</summary>
    Sub UseWorkFolder()
        Directory.CreateDirectory(Path.Combine(Work, "Config"))
        Environment.CurrentDirectory = Work
        AlveZa.Global.Args.Mappings("XMLPATH") = Path.Combine(Work, "Config")
        AlveZa.Global.Configuration.ClearDataPath()
    End Sub

    ''' <summary>Starts the engine stand-in on a copy of its sample data (in data); returns its port.</summary>
    Function StartEngine(Optional ByRef data As String = Nothing) As Integer
        Dim sample As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData")
        data = Path.Combine(Work, "Engine_" & Guid.NewGuid().ToString("N"))
        For Each f As String In Directory.GetFiles(sample, "*", SearchOption.AllDirectories)
            Dim copy As String = Path.Combine(data, f.Substring(sample.Length).TrimStart("/"c, "\"c))
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            File.Copy(f, copy)
        Next
        Return New EngineStandIn.Engine(data).Listen(0)
    End Function

    ''' <summary>Logs in the local store's administrator, as the forms' permission checks expect before they open.</summary>
    Sub LogInAdministrator()
        Dim sm As TormeMex.SecurityManager = TormeMex.SecurityManager.getInstance()
        sm.Mode = TormeMex.SecurityManager.Location_Mode.Local
        sm.SetLoggedInUser(sm.GetUser("cyretor"))
    End Sub

    Function Find(Of T As Control)(form As Control, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Clicks the button after bringing its tab page to the front, as a user would.</summary>
    Sub Click(form As Control, name As String)
        Dim button As Button = Find(Of Button)(form, name)
        Dim page As TabPage = TryCast(button.Parent, TabPage)
        If page IsNot Nothing Then DirectCast(page.Parent, TabControl).SelectedTab = page
        button.PerformClick()
    End Sub

    Sub PumpUntil(done As Func(Of Boolean), Optional ms As Integer = 20000)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not done() AndAlso sw.ElapsedMilliseconds < ms
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub
End Module

''' <summary>
''' Enough of an SMTP server on 127.0.0.1 for System.Net.Mail.SmtpClient: each message's DATA text is kept in Messages.
''' </summary>
Friend Class SmtpSink
    Implements IDisposable

    Public ReadOnly Messages As New ConcurrentQueue(Of String)
    Private ReadOnly listener As New TcpListener(Net.IPAddress.Loopback, 0)

    Public Sub New()
        listener.Start()
        Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        End Get
    End Property

    Private Sub AcceptLoop()
        Try
            While True
                Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream(),
                      reader As New StreamReader(stream, Encoding.ASCII), writer As New StreamWriter(stream, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                    writer.WriteLine("220 localhost SMTP ready")
                    Dim line As String = reader.ReadLine()
                    While line IsNot Nothing
                        Select Case line.Split(" "c)(0).ToUpperInvariant()
                            Case "DATA"
                                writer.WriteLine("354 end with .")
                                Dim sb As New StringBuilder
                                line = reader.ReadLine()
                                While line <> "."
                                    sb.AppendLine(line)
                                    line = reader.ReadLine()
                                End While
                                Messages.Enqueue(sb.ToString())
                                writer.WriteLine("250 queued")
                            Case "QUIT"
                                writer.WriteLine("221 bye")
                                Exit While
                            Case Else
                                writer.WriteLine("250 OK")
                        End Select
                        line = reader.ReadLine()
                    End While
                End Using
            End While
        Catch ex As Exception
            ' The listener was stopped.
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class
