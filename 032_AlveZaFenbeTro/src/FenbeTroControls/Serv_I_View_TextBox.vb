' A TextBox that paints its own text and a two-pixel frame, gold when Selected is True and the
' system Control color otherwise. WndProc lets the base control handle each message first. For
' three message numbers it then clears the window with BackColor and redraws the text and frame
' over the base drawing. Setting Selected draws the frame at once through a Graphics taken from
' the window handle. Both paths read the same bSelected flag and colors.
Namespace FenbeTroControls
Public Class Serv_I_View_TextBox
    Inherits System.Windows.Forms.TextBox

    Private clrBorderColor As Color = Color.FromName("Control")
    Private clrSelectedColor As Color = Color.Gold

    Public Declare Function GetWindowDC Lib "user32" (ByVal hwnd As IntPtr) As IntPtr

    'Use this function to release window device context
    Public Declare Function ReleaseDC Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer

    ''' <summary>
    ''' With AutoSize off, the control keeps whatever height a caller sets, and WndProc centers the
    ''' text vertically within that height.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.AutoSize = False
        Me.DoubleBuffered = True
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.Opaque, True)
    End Sub

    Private bSelected As Boolean = False
    Public Property Selected As Boolean

        Get
            Return bSelected
        End Get

        Set(value As Boolean)
            ' Holds objSyncLock while the flag is stored and the frame drawn. The Graphics is
            ' disposed after each draw.
            SyncLock objSyncLock
                bSelected = value
                Dim aRect As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
                Dim g As Graphics = Graphics.FromHwnd(Me.Handle)

                If bSelected = True Then
                    g.DrawRectangle(New Pen(clrSelectedColor, 2), New Rectangle(New Point(0, 0), Me.Size))
                Else
                    g.DrawRectangle(New Pen(clrBorderColor, 2), New Rectangle(New Point(0, 0), Me.Size))
                End If

                g.Dispose()
            End SyncLock
        End Set
    End Property

    Dim objSyncLock As New Object

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        Select Case m.Msg
            ' After the base handling of these messages, the whole window is cleared and
            ' repainted, which covers anything the base control drew.
            Case 7, 8, 15
                Dim aRect As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
                Dim g As Graphics = Graphics.FromHwnd(Me.Handle)

                Dim iTextTop As Integer = 0
                Dim iTextLeft As Integer = 0

                'Get the text size so that we can center the text
                Dim TextSize As Size
                ' Implicit conversion rounds the results of the divisions below to the nearest
                ' even integer on a tie. For example, Height 20 and text height 13 give (7 / 2) -
                ' 2 = 1.5, stored as 2.
                TextSize = TextRenderer.MeasureText(Me.Text, Me.Font)

                'Get the top of the text
                iTextTop = ((Me.Height - TextSize.Height) / 2) - 2


                ' Left alignment starts one pixel left of the edge. Right starts at Width -
                ' TextSize.Width + 2, so the measured text ends two pixels past the right edge.
                ' Center with Width 100 and text width 41 gives 29.5, stored as 30.
                If Me.TextAlign = System.Windows.Forms.HorizontalAlignment.Left Then
                    iTextLeft = -1
                ElseIf Me.TextAlign = HorizontalAlignment.Right Then
                    iTextLeft = Me.Width - TextSize.Width + 2
                ElseIf Me.TextAlign = HorizontalAlignment.Center Then
                    iTextLeft = (Me.Width - TextSize.Width) / 2
                End If


                'Paint it
                g.Clear(Me.BackColor)
                TextRenderer.DrawText(g, Me.Text, Me.Font, New Point(iTextLeft, iTextTop), Me.ForeColor)

                ' The frame is drawn last so that it lies over the text and the cleared
                ' background.
                If bSelected = True Then
                    g.DrawRectangle(New Pen(clrSelectedColor, 2), New Rectangle(New Point(0, 0), Me.Size))
                Else
                    g.DrawRectangle(New Pen(clrBorderColor, 2), New Rectangle(New Point(0, 0), Me.Size))
                End If

                g.Dispose()
        End Select
    End Sub

End Class
End Namespace
