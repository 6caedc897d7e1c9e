Imports System.Runtime.InteropServices

Module Helpers

    <DllImport("user32.dll")>
    Public Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean : End Function
    Public Sub Suspend(control As System.Windows.Forms.Control)
        LockWindowUpdate(control.Handle)
    End Sub

    Public Sub [Resume](control As System.Windows.Forms.Control)
        ' Passing zero unlocks the single window Windows allows to be locked at once.
        LockWindowUpdate(IntPtr.Zero)
    End Sub

End Module
