''' <summary>
''' Mouse capture by window handle: the window gets every mouse message until the button is released.
''' </summary>
Public NotInheritable Class SetAndRelease

    Public Shared Sub SetCapture(hWnd As IntPtr)
        Control.FromHandle(hWnd).Capture = True
    End Sub

End Class
