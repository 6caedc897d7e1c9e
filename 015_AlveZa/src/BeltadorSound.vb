''' <summary>
''' Sound file held as a BeltaDorFile, loaded by the same constructor.
''' </summary>
<System.Serializable()> Public Class BeltadorSound
    Inherits BeltaDorFile
    Public Sub New(ByVal FilePath As String)
        MyBase.New(FilePath)
    End Sub
End Class
