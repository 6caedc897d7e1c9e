''' <summary>
''' A view that asks the user for files, starting in DefaultPath, and raises FilesFromUser_Selected
''' with the files chosen.
''' </summary>
Public Interface IFileRequestView
    Event FilesFromUser_Selected(files() As String)
    Sub GetFilesFromUser(ByVal DefaultPath As String)
End Interface
