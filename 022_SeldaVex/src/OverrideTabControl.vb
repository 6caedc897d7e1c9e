''' <summary>
''' Mostly inert class to allow the TabControl to have shunted key events, otherwise BeltadorUI is functionally relegated to a tabs in tabs in tabs
''' </summary>
Public Class OverrideTabControl

    Public Sub New()
        InitializeComponent()
        ' Arrow keys marked handled no longer move between tabs.
        AddHandler Me.KeyDown, AddressOf DisableKeyEvents
        ' Tabs wrap into rows instead of scrolling.
        Me.Multiline = True
    End Sub

    Protected Sub DisableKeyEvents(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            e.Handled = True
        End If
    End Sub

End Class
