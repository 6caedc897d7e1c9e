Imports System.Windows.Forms.VisualStyles
Namespace FenbeTroControls
Public Class Serv_I_View_ComboBox
    Inherits System.Windows.Forms.ComboBox

    Private clrBorderColor As Color = Color.Beige
    Private clrSelectedColor As Color = Color.Gold

    Dim CurrentState As ComboBoxState = ComboBoxState.Normal

    Public Declare Function GetWindowDC Lib "user32" (ByVal hwnd As IntPtr) As IntPtr

    'Use this function to release window device context
    Public Declare Function ReleaseDC Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    End Sub

    Dim objSyncLock As New Object
    Dim bSelected As Boolean = False
    Dim ArrowRectangle As Rectangle
    Public Property Selected As Boolean

        Get
            Return bSelected
        End Get

        Set(value As Boolean)
            'Setting
            SyncLock objSyncLock
                bSelected = value
                Dim aRect As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
                Dim g As Graphics = Graphics.FromHwnd(Me.Handle)

                'Paint the border
                If bSelected = True Then
                    g.DrawRectangle(New Pen(clrSelectedColor, 2), New Rectangle(New Point(0, 0), Me.Size))
                Else
                    g.DrawRectangle(New Pen(clrBorderColor, 2), New Rectangle(New Point(0, 0), Me.Size))
                End If

                'Calculate the location for the scrollbar arrow
                Dim SBSize As Size = New Size(Me.Height, Me.Height)
                Dim SBPoint As Point = New Point(Me.Width - SBSize.Width, 0)

                'Paint the scrollbar arrow
                ArrowRectangle = New Rectangle(SBPoint.X, SBPoint.Y, SBSize.Width, SBSize.Height)
                DrawDropDownButton(g)


                g.Dispose()
            End SyncLock
        End Set

    End Property

    ''' <summary>
    ''' Draws the arrow button. Where visual styles are not available (as under Mono) ComboBoxRenderer
    ''' cannot draw, and the classic combo button is drawn instead.
    ''' </summary>
    Private Sub DrawDropDownButton(ByVal g As Graphics)
        If ComboBoxRenderer.IsSupported Then
            ComboBoxRenderer.DrawDropDownButton(g, ArrowRectangle, CurrentState)
        Else
            ControlPaint.DrawComboButton(g, ArrowRectangle, If(CurrentState = ComboBoxState.Pressed, ButtonState.Pushed, ButtonState.Normal))
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

        Select Case m.Msg

            Case 7, 8, &HF
                'Get device context
                Dim aRect As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
                Dim g As Graphics = Graphics.FromHwnd(Me.Handle)

                Dim iTextTop As Integer = 0
                Dim iTextLeft As Integer = 0

                'Get the text size so that we can center the text
                Dim TextSize As Size
                TextSize = TextRenderer.MeasureText(Me.Text, Me.Font)

                'Get the top of the text
                iTextTop = ((Me.Height - TextSize.Height) / 2) - 2
                iTextLeft = -1
                'Paint it
                g.Clear(Me.BackColor)
                TextRenderer.DrawText(g, Me.Text, Me.Font, New Point(iTextLeft, iTextTop), Me.ForeColor)

                If bSelected = True Then
                    g.DrawRectangle(New Pen(clrSelectedColor, 2), New Rectangle(New Point(0, 0), Me.Size))
                Else
                    g.DrawRectangle(New Pen(clrBorderColor, 2), New Rectangle(New Point(0, 0), Me.Size))
                End If


                'Calculate the size of one scroll bar button
                Dim SBSize As Size = New Size(Me.Height, Me.Height)

                'Calculate the location for the scrollbar arrow
                Dim SBPoint As Point = New Point(Me.Width - SBSize.Width, 0)

                'Paint the scrollbar arrow
                ArrowRectangle = New Rectangle(SBPoint.X, SBPoint.Y, SBSize.Width, SBSize.Height)
                DrawDropDownButton(g)

                g.Dispose()

            Case 512
                'Get device context
                Dim aRect As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
                Dim g As Graphics = Graphics.FromHwnd(Me.Handle)

                'Is the mouse over the button?
                If CurrentState <> ComboBoxState.Pressed Then

                    If ArrowRectangle.Contains(Me.PointToClient(Control.MousePosition)) Then
                        CurrentState = ComboBoxState.Hot
                    Else
                        CurrentState = ComboBoxState.Normal
                    End If
                    DrawDropDownButton(g)
                End If

                'Release device context
                g.Dispose()

            Case 513
                'Get device context
                Dim aRect As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
                Dim g As Graphics = Graphics.FromHwnd(Me.Handle)

                'Is the mouse over the button?
                If ArrowRectangle.Contains(Me.PointToClient(Control.MousePosition)) Then
                    CurrentState = ComboBoxState.Pressed
                    DrawDropDownButton(g)
                End If

                'Release device context
                g.Dispose()

            Case 514
                'Get device context
                Dim aRect As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
                Dim g As Graphics = Graphics.FromHwnd(Me.Handle)

                'Is the mouse over the button?
                If ArrowRectangle.Contains(Me.PointToClient(Control.MousePosition)) Then
                    CurrentState = ComboBoxState.Hot
                Else
                    CurrentState = ComboBoxState.Normal
                End If
                DrawDropDownButton(g)

                'Release device context
                g.Dispose()

        End Select
    End Sub

End Class
End Namespace
