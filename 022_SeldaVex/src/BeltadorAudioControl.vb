''' <summary>
''' Constructs the control by running InitializeComponent and adds no behavior of its own.
''' </summary>
Public Class BeltadorAudioControl

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
