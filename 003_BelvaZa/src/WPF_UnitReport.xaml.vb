''' <summary>The WPF view UnitReport hosts in its ElementHost.</summary>
Public Class WPF_UnitReport
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
