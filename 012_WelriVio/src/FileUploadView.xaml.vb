' Shows a multi-select open-file dialog starting at the given folder and, only when the user
' confirms, raises FilesFromUser_Selected with the chosen full paths.
Imports Microsoft.Win32

Public Class FileUploadView
    Implements IFileRequestView
    Public Event FilesFromUser_Selected(files() As String) Implements IFileRequestView.FilesFromUser_Selected
    Public Sub GetFilesFromUser(ByVal DefaultPath As String) Implements IFileRequestView.GetFilesFromUser
        Dim opf As New OpenFileDialog
        opf.Multiselect = True
        opf.InitialDirectory = DefaultPath
        If (opf.ShowDialog()) Then
            RaiseEvent FilesFromUser_Selected(opf.FileNames)
        End If
    End Sub
End Class
