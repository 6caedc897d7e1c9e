Imports System.IO
Imports AlveZa.FenbeTro

''' <summary>Opens FenbeTroViewer on a folder holding System.xml (the first argument, or Systems beside the program).</summary>
Module Program
    <STAThread>
    Sub Main(args As String())
        Dim folder As String = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Systems"))
        Application.EnableVisualStyles()
        Dim viewer As New FenbeTroViewer
        viewer.DisplayForm(folder.TrimEnd("/"c, "\"c) & Path.DirectorySeparatorChar)
        Application.Run(viewer)
    End Sub
End Module
