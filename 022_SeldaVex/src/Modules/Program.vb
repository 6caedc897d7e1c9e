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
