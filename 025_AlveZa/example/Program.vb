Imports System.IO

''' <summary>
''' AdministrationExample.exe [editor] [folder or engine URL]: opens the editor (default
''' AdministrationCircuit) on a configuration folder (default Config beside the program) or on the
''' engine's data URL, e.g. http://127.0.0.1:19336/%%SPECIAL::CONFIGURATIONDATAPATH%%.
''' </summary>
Module Program
    <STAThread>
    Sub Main(args As String())
        Dim sEditor As String = If(args.Length > 0, args(0), "AdministrationCircuit")
        Dim sPath As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config"))
        Application.EnableVisualStyles()
        Application.Run(New EditorHost(sEditor, sPath).Editor)
    End Sub
End Module
