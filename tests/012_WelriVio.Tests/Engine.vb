Imports System.IO
Imports EngineStandIn

''' <summary>The engine stand-in, in this process on a free loopback port, serving a copy of its sample data and Data.</summary>
Public Class EngineFixture
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "WelriVio_" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
    Public ReadOnly Port As Integer

    Public Sub New()
        For Each sSource As String In {"SampleData", "Data"}
            For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sSource))
                Directory.CreateDirectory(Folder)
                File.Copy(f, Folder & Path.GetFileName(f), True)
            Next
        Next
        Port = New Engine(Folder).Listen(0)
    End Sub

    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & Port & "/"
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class
