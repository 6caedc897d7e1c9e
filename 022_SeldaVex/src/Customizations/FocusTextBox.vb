' Draws a dark blue frame around the whole window of a focused text box each time the non-client
' area is repainted.
Namespace Customizations
Public Class FocusTextBox
    Inherits TextBox

    Private Const WM_NCPAINT As Integer = &H85

    <System.Runtime.InteropServices.DllImport("user32")>
    Private Shared Function GetWindowDC(ByVal hwnd As IntPtr) As IntPtr
    End Function

    Protected Overloads Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = WM_NCPAINT AndAlso Focused Then
            Try
                Using g = Graphics.FromHdc(GetWindowDC(Handle))
                    ' Width - 1 and Height - 1 keep the right and bottom edges inside the window,
                    ' so a 100-pixel-wide box ends its frame at x = 99.
                    g.DrawRectangle(Pens.DarkBlue, 0, 0, Width - 1, Height - 1)
                End Using
            Catch ex As TypeLoadException
                ' Without user32's entry (Mono on Linux) the focused box keeps its plain frame.
            End Try
        End If
    End Sub

End Class
End Namespace
