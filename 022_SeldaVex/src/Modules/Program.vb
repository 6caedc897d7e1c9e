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
            ' A control made on a pool thread (the refresh timer's handlers make some) installs WinForms' context on
            ' that thread, and Mono's pool keeps it there for later work. A synchronous web request (DataSet.ReadXml of
            ' a URL) that Mono starts on such a thread posts its answer to the UI thread it blocks, and waits for its
            ' 100 s timeout. The UI thread gets its context here, and no other thread installs one.
            Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
            WindowsFormsSynchronizationContext.AutoInstall = False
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
