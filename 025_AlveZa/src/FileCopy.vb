''' <summary>
''' The ClearCopy task's panel: the folder copied from and the folder copied to.
''' </summary>
Public Class FileCopy
    Inherits TaskRowPanel

    Public Sub New()
        MyBase.New("SourcePath", "DestinationPath")
    End Sub
End Class
