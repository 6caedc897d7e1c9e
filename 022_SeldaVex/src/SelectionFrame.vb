' Draws a selection outline inside a parent control, with a border and eight square resize
' handles, and lets the user drag those handles to resize and move the parent. ReDraw is the entry
' point: it sizes this panel to the parent and calls DrawBorder, which calls updateRects to place
' the handles. ReDraw then sets the bitmap as the background and clips the panel to a 3-pixel
' ring. Mouse moves hit-test the handle rectangles and, while the left button is held, change the
' parent's size and location; mouse up snaps the parent to the grid and clears the drag state.
' WndProc passes mouse messages outside the ring to the control beneath, and click timing raises a
' double-click on the parent.
Imports System.Drawing.Drawing2D

Public Class SelectionFrame : Inherits System.Windows.Forms.Panel
    Public Enum SelectionBorderStyle
        Dark = 0
        Light = 1
    End Enum

    ''' <summary>
    ''' Time of the most recent click. It starts at Date.MinValue, so the first click can never fall
    ''' within the double-click interval.
    ''' </summary>
    Public Property LastClick As Date = Date.MinValue

    'Our Contructor to setup double buffering
    Public Sub New()
        'Mouse Evnets We want to continue to work
        AddHandler Me.MouseClick, AddressOf HandleMouseClick
        AddHandler Me.MouseMove, AddressOf HandleMouseMove
        AddHandler Me.MouseUp, AddressOf HandleMouseUp
        'make it look good
        Me.DoubleBuffered = True
        'do not change our size :-)
        Me.AutoSize = False
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Only the managed path releases the border bitmap and unhooks the three mouse handlers
        ' added in the constructor. The base Dispose sits in Finally, so it still runs if this
        ' cleanup throws.
        Try
            If disposing Then
                'Dispose Managed
                sbs = SelectionBorderStyle.Dark
                If (bmpBorder IsNot Nothing) Then
                    bmpBorder.Dispose()
                    bmpBorder = Nothing
                End If


                squareSize = Nothing
                topleft = Nothing
                topmiddle = Nothing
                topright = Nothing
                middleleft = Nothing
                middleright = Nothing
                bottomleft = Nothing
                bottommiddle = Nothing
                bottomright = Nothing
                SizeRects = Nothing
                SizeRectsPos(8) = Nothing
                ResizeState = Nothing
                ResizePreviousLocation = Nothing
                ResizeDeltaWidth = Nothing
                ResizeDeltaHeight = Nothing

                'Unbind Events
                RemoveHandler Me.MouseClick, AddressOf HandleMouseClick
                RemoveHandler Me.MouseMove, AddressOf HandleMouseMove
                RemoveHandler Me.MouseUp, AddressOf HandleMouseUp
            End If

            'Dispose Unmanaged
        Finally
            'Call Paren

            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' The style the current bitmap was drawn with. ReDraw compares its argument against this value
    ''' to decide whether to repaint, and changes it only when it repaints.
    ''' </summary>
    Public sbs As SelectionBorderStyle = SelectionBorderStyle.Light
    'Handle for a new bitmap for drawing the border on
    Dim bmpBorder As Bitmap
    'Size and Position of the rectangles
    Dim squareSize As New Size(20, 20)
    Dim topleft, topmiddle, topright As Point
    Dim middleleft, middleright As Point
    Dim bottomleft, bottommiddle, bottomright As Point
    ''' <summary>
    ''' Both arrays are declared with upper bound 8, so each holds nine elements. updateRects fills
    ''' indexes 0 to 7, one per SizeRectangles value, and index 8 keeps an empty rectangle.
    ''' </summary>
    Dim SizeRects(8) As Rectangle
    Dim SizeRectsPos(8) As Point
    'Resize a control bits
    Dim ResizeState As SizeRectangles = SizeRectangles.None
    ''' <summary>
    ''' Last mouse position in the parent's container coordinates, the client point plus
    ''' Parent.Location. This keeps consecutive readings comparable while the parent moves under the
    ''' cursor.
    ''' </summary>
    Dim ResizePreviousLocation As Point
    ''' <summary>
    ''' Per-move change, computed as previous minus current, so a positive value means the mouse
    ''' moved left or up.
    ''' </summary>
    Dim ResizeDeltaWidth As Integer = 0
    Dim ResizeDeltaHeight As Integer = 0

    'Set of rectangles to let the user know they can resize the form. :)
    Private Enum SizeRectangles
        ''' <summary>
        ''' None marks that no drag is in progress. The other values double as indexes into
        ''' SizeRects and SizeRectsPos.
        ''' </summary>
        None = -1
        TopLeft = 0
        TopMiddle = 1
        TopRight = 2
        MiddleLeft = 3
        MiddleRight = 4
        BottomLeft = 5
        BottomMiddle = 6
        BottomRight = 7
    End Enum

    'Used to draw our border on the form
    Private Sub DrawBorder(type As SelectionBorderStyle)
        ' A Bitmap needs positive dimensions, so a zero-sized panel skips drawing and leaves
        ' bmpBorder as it was.
        If Width >= 1 And Height >= 1 Then
            bmpBorder = New Bitmap(Width, Height)
            Dim g = Graphics.FromImage(bmpBorder)
            g.Clear(Color.Transparent)

            Dim rect As New Rectangle(0, 0, Width, Height)
            Dim br As Brush = SystemBrushes.ActiveBorder
            ' The 10-pixel pen is centred on the bitmap's edge, so about half of its width falls
            ' outside the image and only the inner half is painted.
            g.DrawRectangle(New Pen(br, 10), rect)

            ' Handle positions are recalculated only here, so the hit rectangles used by
            ' HandleMouseMove match the size at which the border was last drawn.
            updateRects()

            'Draw Corner Boxes around the corners
            For Each SizeRect As Rectangle In SizeRects
                ' Any other style value leaves the handle squares unfilled.
                Select Case type
                    Case SelectionBorderStyle.Dark
                        g.FillRectangle(Brushes.DarkSlateGray, SizeRect)
                    Case SelectionBorderStyle.Light
                        g.FillRectangle(Brushes.LightSlateGray, SizeRect)
                End Select
            Next
        End If
    End Sub

    'Update are rectangles positions base on the parent size
    Private Sub updateRects()
        'Cycle through are rectangels and position them
        SizeRectsPos(CInt(SizeRectangles.TopLeft)) = New Point(0, 0)
        ' Example for a 200 by 100 panel with 20-pixel squares: TopMiddle x is 200/2 - 10 = 90,
        ' MiddleLeft y is 100/2 - 10 = 40, and BottomRight sits at (180, 80).
        SizeRectsPos(CInt(SizeRectangles.TopMiddle)) = New Point(CInt(Width / 2 - squareSize.Width / 2), 0)
        SizeRectsPos(CInt(SizeRectangles.TopRight)) = New Point(Width - squareSize.Width, 0)
        SizeRectsPos(CInt(SizeRectangles.MiddleLeft)) = New Point(0, CInt(Height / 2 - squareSize.Height / 2))
        SizeRectsPos(CInt(SizeRectangles.MiddleRight)) = New Point(Width - squareSize.Width, CInt(Height / 2 - squareSize.Height / 2))
        SizeRectsPos(CInt(SizeRectangles.BottomLeft)) = New Point(0, Height - squareSize.Height)
        SizeRectsPos(CInt(SizeRectangles.BottomMiddle)) = New Point(CInt(Width / 2 - squareSize.Width / 2), Height - squareSize.Height)
        SizeRectsPos(CInt(SizeRectangles.BottomRight)) = New Point(Width - squareSize.Width, Height - squareSize.Height)
        For idx = 0 To 7
            SizeRects(idx) = New Rectangle(SizeRectsPos(idx), squareSize)
        Next
    End Sub

    'We use this instead on the resize event because the size may be set off to the parent
    'Which does not allow us to run our check for a size change. Also we do not want to 
    'recreate our border on every little resize event
    Public Sub ReDraw(Optional type As SelectionBorderStyle = SelectionBorderStyle.Light)
        Dim doRedraw As Boolean = False

        ' A redraw happens on a style change, when no border has been drawn yet, or when the
        ' bitmap no longer matches the parent's size.
        If sbs <> type Then
            doRedraw = True
        End If
        If bmpBorder Is Nothing Then doRedraw = True

        ' The bitmap is compared against the parent's size, so any resize of the parent triggers a
        ' redraw on the next call.
        If bmpBorder IsNot Nothing AndAlso Parent IsNot Nothing Then
            If bmpBorder.Width <> Parent.Width Then doRedraw = True
            If bmpBorder.Height <> Parent.Height Then doRedraw = True
        End If

        If doRedraw Then
            sbs = type
            'keep from dividing by zero
            If Parent Is Nothing Then
                ' Without a parent, the panel falls back to 100 by 100.
                Width = 100
                Height = 100
            Else
                Width = Parent.Width
                Height = Parent.Height
            End If
            ' DrawBorder must run after the size is set, because it reads Width and Height for
            ' both the bitmap and the handle positions.
            DrawBorder(sbs)

            'Set the image as the background image
            BackgroundImage = bmpBorder

            'Used to make the draggable line thinner and not interfere with much
            Dim OldPath As New GraphicsPath
            Dim NewPath As New GraphicsPath

            OldPath.AddRectangle(New Rectangle(0, 0, Width, Height))
            ' The outer rectangle minus one inset by 3 pixels on each side leaves a ring. For 200
            ' by 100 the hole is (3, 3, 194, 94), so only a 3-pixel strip paints and takes the
            ' mouse, and each handle is reachable only where it overlaps that strip.
            NewPath.AddRectangle(New Rectangle(3, 3, Width - 6, Height - 6))

            Dim OldRegion As New Region(OldPath)
            Dim NewRegion As New Region(NewPath)

            OldRegion.Exclude(NewRegion)
            Region = OldRegion
        End If
    End Sub

    ''' <summary>
    ''' Under Mono the region shapes only the painting, not where the mouse lands: a mouse message
    ''' outside the region, with no resize held, goes on to the control under it, as on Windows.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Messages &H200 to &H209 are the client-area mouse messages, and lParam packs x in the
        ' low 16 bits and y in the high 16. Forwarding is skipped while Capture is set, so a drag
        ' that is in progress keeps its messages.
        If m.Msg >= &H200 AndAlso m.Msg <= &H209 AndAlso Not Capture AndAlso Region IsNot Nothing AndAlso TypeOf Parent Is DisplayObject _
                AndAlso Not Region.IsVisible(m.LParam.ToInt32 And &HFFFF, m.LParam.ToInt32 >> 16) Then
            Dim at As Point = PointToScreen(New Point(m.LParam.ToInt32 And &HFFFF, m.LParam.ToInt32 >> 16))
            Dim below As Control = DirectCast(Parent, DisplayObject).GetDisplayPanel
            ' Walks down from the display panel to the deepest visible child under the screen
            ' point.
            Do While below.GetChildAtPoint(below.PointToClient(at), GetChildAtPointSkip.Invisible) IsNot Nothing
                below = below.GetChildAtPoint(below.PointToClient(at), GetChildAtPointSkip.Invisible)
            Loop
            at = below.PointToClient(at)
            ' Control.WndProc is protected, so it is invoked through reflection on the target.
            ' lParam is rebuilt from the point in that control's client coordinates.
            GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(below, {Message.Create(below.Handle, m.Msg, m.WParam, New IntPtr((at.Y << 16) Or (at.X And &HFFFF)))})
            Exit Sub
        End If
        MyBase.WndProc(m)
    End Sub

#Region "Resize Control"
    Private Sub HandleMouseMove(sender As Object, e As MouseEventArgs)
        ' Resizing is allowed when the parent is not a DisplayObject, or is one with Sizable set.
        If Not TypeOf Parent Is DisplayObject OrElse DirectCast(Parent, DisplayObject).Sizable Then 'We only want to allow this if the control is sizable
            ' Hit testing runs only while no drag is active, so once a handle is taken the drag
            ' continues even if the cursor leaves its square. A drag begins on a move with the
            ' left button held over a handle, not on mouse down.
            If ResizeState = SizeRectangles.None Then
                If SizeRects(SizeRectangles.TopLeft).Contains(e.Location) Then
                    Cursor = Cursors.SizeNWSE
                    If (e.Button And MouseButtons.Left) <> 0 Then
                        ResizePreviousLocation = (e.Location + CType(Parent.Location, Size))
                        ResizeState = SizeRectangles.TopLeft
                    End If
                ElseIf SizeRects(SizeRectangles.TopMiddle).Contains(e.Location) Then
                    Cursor = Cursors.SizeNS
                    If (e.Button And MouseButtons.Left) <> 0 Then
                        ResizePreviousLocation = (e.Location + CType(Parent.Location, Size))
                        ResizeState = SizeRectangles.TopMiddle
                    End If
                ElseIf SizeRects(SizeRectangles.TopRight).Contains(e.Location) Then
                    Cursor = Cursors.SizeNESW
                    If (e.Button And MouseButtons.Left) <> 0 Then
                        ResizePreviousLocation = (e.Location + CType(Parent.Location, Size))
                        ResizeState = SizeRectangles.TopRight
                    End If
                ElseIf SizeRects(SizeRectangles.MiddleLeft).Contains(e.Location) Then
                    Cursor = Cursors.SizeWE
                    If (e.Button And MouseButtons.Left) <> 0 Then
                        ResizePreviousLocation = (e.Location + CType(Parent.Location, Size))
                        ResizeState = SizeRectangles.MiddleLeft
                    End If
                ElseIf SizeRects(SizeRectangles.MiddleRight).Contains(e.Location) Then
                    Cursor = Cursors.SizeWE
                    If (e.Button And MouseButtons.Left) <> 0 Then
                        ResizePreviousLocation = (e.Location + CType(Parent.Location, Size))
                        ResizeState = SizeRectangles.MiddleRight
                    End If
                ElseIf SizeRects(SizeRectangles.BottomLeft).Contains(e.Location) Then
                    Cursor = Cursors.SizeNESW
                    If (e.Button And MouseButtons.Left) <> 0 Then
                        ResizePreviousLocation = (e.Location + CType(Parent.Location, Size))
                        ResizeState = SizeRectangles.BottomLeft
                    End If
                ElseIf SizeRects(SizeRectangles.BottomMiddle).Contains(e.Location) Then
                    Cursor = Cursors.SizeNS
                    If (e.Button And MouseButtons.Left) <> 0 Then
                        ResizePreviousLocation = (e.Location + CType(Parent.Location, Size))
                        ResizeState = SizeRectangles.BottomMiddle
                    End If
                ElseIf SizeRects(SizeRectangles.BottomRight).Contains(e.Location) Then
                    Cursor = Cursors.SizeNWSE
                    If (e.Button And MouseButtons.Left) <> 0 Then
                        ResizePreviousLocation = (e.Location + CType(Parent.Location, Size))
                        ResizeState = SizeRectangles.BottomRight
                    End If
                Else
                    Cursor = Cursors.Default
                End If
            End If

            ' True only while the left button is down and a handle is held. On the move that
            ' starts a drag the delta is zero, because the previous location was just set.
            If CBool((e.Button And MouseButtons.Left) And ResizeState <> SizeRectangles.None) Then
                'Setup Delta
                ResizeDeltaHeight = ResizePreviousLocation.Y - (e.Location + CType(Parent.Location, Size)).Y
                ' Example: dragging TopLeft from (110, 60) to (105, 58) in container coordinates
                ' gives ResizeDeltaWidth 5 and ResizeDeltaHeight 2. The parent grows by 5 by 2 and
                ' moves 5 left and 2 up.
                ResizeDeltaWidth = ResizePreviousLocation.X - (e.Location + CType(Parent.Location, Size)).X
                'Set PreviousLocation
                ResizePreviousLocation = (e.Location + CType(Parent.Location, Size))
                'Handle Resizes
                Select Case ResizeState
                    Case SizeRectangles.TopLeft
                        Parent.Size = New Size(Parent.Size.Width + ResizeDeltaWidth, Parent.Size.Height + ResizeDeltaHeight)
                        Parent.Location -= New Point(ResizeDeltaWidth, ResizeDeltaHeight)
                    Case SizeRectangles.TopMiddle
                        Parent.Size = New Size(Parent.Size.Width, Parent.Size.Height + ResizeDeltaHeight)
                        Parent.Location -= New Point(0, ResizeDeltaHeight)
                    Case SizeRectangles.TopRight
                        Parent.Size = New Size(Parent.Size.Width - ResizeDeltaWidth, Parent.Size.Height + ResizeDeltaHeight)
                        ' The location term adds this frame's width and subtracts the parent's new
                        ' width, so the parent's x shifts by whatever gap lies between those two
                        ' widths.
                        Parent.Location = Parent.Location - New Point(0, ResizeDeltaHeight) + New Point(Width, 0) - New Point(Parent.Width, 0)
                    Case SizeRectangles.MiddleLeft
                        Parent.Size = New Size(Parent.Size.Width + ResizeDeltaWidth, Parent.Size.Height)
                        Parent.Location -= New Point(ResizeDeltaWidth, 0)
                    Case SizeRectangles.MiddleRight
                        ' The right and bottom edges change size without touching the parent's
                        ' location.
                        Parent.Size = New Size(Parent.Size.Width - ResizeDeltaWidth, Parent.Size.Height)
                    Case SizeRectangles.BottomLeft
                        Parent.Size = New Size(Parent.Size.Width + ResizeDeltaWidth, Parent.Size.Height - ResizeDeltaHeight)
                        Parent.Location = Parent.Location - New Point(ResizeDeltaWidth, 0) + New Point(0, Height) - New Point(0, Parent.Height)
                    Case SizeRectangles.BottomMiddle
                        Parent.Size = New Size(Parent.Size.Width, Parent.Size.Height - ResizeDeltaHeight)
                    Case SizeRectangles.BottomRight
                        Parent.Size = New Size(Parent.Size.Width - ResizeDeltaWidth, Parent.Size.Height - ResizeDeltaHeight)
                        ' Like TopRight, but in both axes: the parent shifts by the gap between
                        ' this frame's size and the parent's new size.
                        Parent.Location = New Point(Width, Height) + Parent.Location - New Point(Parent.Width, Parent.Height)
                End Select
            End If
        End If
    End Sub

    Private Sub HandleMouseUp(sender As Object, e As MouseEventArgs)
        If Not TypeOf Parent Is DisplayObject OrElse DirectCast(Parent, DisplayObject).Sizable Then 'We only want to allow this if the control is sizable
            'Keep us inline with our grid
            Parent.Width = CInt(Parent.Width / ControlHandler.GetInstance.GridSize) * ControlHandler.GetInstance.GridSize
            Parent.Height = CInt(Parent.Height / ControlHandler.GetInstance.GridSize) * ControlHandler.GetInstance.GridSize

            'Keeps the IDE stuff from screwing up
            ResizeDeltaHeight = 0
            ResizeDeltaWidth = 0
            Cursor = Cursors.Default
            ' Clearing the state makes the next move start with a fresh hit test instead of
            ' continuing the old drag.
            ResizeState = SizeRectangles.None
        End If
    End Sub

    Private Sub HandleMouseClick(sender As Object, e As MouseEventArgs)
        ' Double-clicks are detected by timing consecutive MouseClick events against the system
        ' double-click time. LastClick is updated on every click, so a third quick click also
        ' counts as a double-click.
        If (Date.Now - LastClick).TotalMilliseconds <= SystemInformation.DoubleClickTime Then
            If TypeOf Parent Is DisplayObject Then
                ' Raised only when the parent is a DisplayObject; otherwise the click is just
                ' recorded.
                DirectCast(Parent, DisplayObject).RaiseMouseDoubleClickEvent(e)
            End If
        End If
        LastClick = Date.Now
    End Sub
#End Region
End Class
