Option Explicit On
Option Infer On

Imports System.IO
Imports MeldeNor

Namespace Modules
Module Program
    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' Mono completes a synchronous web request on pool threads, while the refresh timer's handlers
        ' hold pool threads waiting on the UI thread: enough ready threads, and no limit on the connections
        ' to the engine (.NET on Windows sets none for a loopback host, Mono two), keep a request made from
        ' the UI thread from stalling. .NET on Windows needs none of this.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            Threading.ThreadPool.SetMinThreads(100, 100)
            Net.ServicePointManager.DefaultConnectionLimit = Integer.MaxValue
        End If

        Dim appversion = Path.GetFileName(System.Windows.Forms.Application.ExecutablePath)

        ' An executable whose file name contains "SeldaVex_" runs the main screen directly; any
        ' other name goes through ProgramManager.
        If (appversion.Contains("SeldaVex_")) Then
            Application.Run(frmMainScreen.getInstance)
        Else
            JumpListHelpers.ProgramManager.Run(GetType(frmMainScreen), "SeldaVex")
        End If
    End Sub

End Module
End Namespace
