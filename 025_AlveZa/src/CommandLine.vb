''' <summary>
''' The CommandLine task's panel: the command run and its arguments.
''' </summary>
Public Class CommandLine
    Inherits TaskRowPanel

    Public Sub New()
        MyBase.New("Command", "Arguments")
    End Sub
End Class
