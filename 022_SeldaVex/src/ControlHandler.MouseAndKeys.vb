' Handles a screen's editing input: keyboard shortcuts, plain, Ctrl and Shift-rubber-band
' selection, right-click context menus, and drag-moving of selected DisplayObjects. Every handler
' shares the selection state: CaptureControlList, whose last item is the leader; ShadowHolder, the
' container the selection lives in; and bDragEnabled. A drag starts in ProcessMouseMove, which
' moves the selected controls into a temporary shadow panel and lets the window's caption-drag
' move it, or its own follow branch under Mono. ProcessMouseUp then returns each control to the
' ShadowHolder's DisplayObject at the shadow's offset, snapped to the grid. Undo reloads cached
' DataSet snapshots, and SetToUnEdit detaches the key handlers again.
Imports System
Imports System.Data
Imports System.IO

Imports System.Threading.Tasks
Imports System.Threading
Imports Timer = System.Threading.Timer
Imports System.ComponentModel

Imports MeldeNor
Imports BeltadorData
Imports BeltadorTag
Imports FontAwesome.Sharp
Imports TormeMex
Imports BeltadorLog
Imports System.Collections.Concurrent

Partial Public Class ControlHandler

    Private Sub SetToUnEdit()
        ' Takes the screen out of edit mode by detaching the key handlers that ProcessKeyDown,
        ' ProcessKeyUp and ControlHandler_KeyDown depend on, so shortcuts such as Ctrl+Z and D
        ' stop acting.
        RemoveEditEvents(Me.frmMasterForm)
        RemoveHandler frmMasterForm.KeyDown, AddressOf ProcessKeyDown
        RemoveHandler frmMainScreen.getInstance.KeyDown, AddressOf ControlHandler_KeyDown
        RemoveHandler frmMasterForm.KeyUp, AddressOf ProcessKeyUp

        For Each objDispObj As DisplayObject In ManagedControls.Values
            RemoveEditEvents(objDispObj)
            If objDispObj.IsHandleCreated Then
                If Not objDispObj.IsDisposed Then
                    If Not objDispObj.Disposing Then
                        ' RemoveEditEvents has already run on this thread. When the handle belongs
                        ' to another thread it is run again through Invoke. A control disposed
                        ' between the checks and the Invoke raises ObjectDisposedException, which
                        ' is swallowed so the loop goes on to the next control.
                        If objDispObj.InvokeRequired Then
                            Try
                                objDispObj.Invoke(Sub() RemoveEditEvents(objDispObj))
                            Catch e As ObjectDisposedException

                            End Try

                        Else
                            objDispObj.Refresh()
                        End If
                    End If
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Climbs the Parent chain until it reaches a DisplayObject, so a click on any inner control
    ''' resolves to the object that owns it. A TabPage starts from its first child instead. Reaching
    ''' a TabControl on the way up throws.
    ''' </summary>
    Private Function GetParentDisplayObject(con As Control) As DisplayObject
        If TypeOf con Is TabPage Then
            If con.HasChildren Then
                con = con.Controls(0)
            End If
        End If
        Do While Not TypeOf con Is DisplayObject
            con = con.Parent

            If TypeOf con Is TabControl Then
                Throw New Exception("We need to handle this!")

            End If
        Loop

        Return DirectCast(con, DisplayObject)

    End Function

    ''' <summary>
    ''' True when potentialParent is any ancestor of con, not con itself. The walk stops at
    ''' MasterForm, or when a control has no parent, so ancestors above MasterForm are never tested.
    ''' </summary>
    Private Function IsParentDisplayObject(con As Control, potentialParent As DisplayObject) As Boolean
        Dim bFound As Boolean = False

        Dim ctrl As Control = con
        Do While ctrl IsNot MasterForm
            If ctrl.Parent Is potentialParent Then
                bFound = True
                Return bFound
            End If

            If ctrl.Parent Is Nothing Then Exit Do
            ctrl = ctrl.Parent
        Loop


        Return bFound
    End Function


    ''' <summary>
    ''' Resets the Selected state of each member before emptying the list, so no control keeps
    ''' showing a leader or follower mark.
    ''' </summary>
    Private Sub ClearCaptureControlList()
        Dim disobj As DisplayObject

        For Each disobj In CaptureControlList
            disobj.Selected = DisplayObject.SelectedType.NotSelected
        Next
        CaptureControlList.Clear()
    End Sub

    ''' <summary>
    ''' Every existing member is demoted to follower and the new one becomes leader at the end of
    ''' the list, which is where MasterCaptureControl reads it. No duplicate check is made, which is
    ''' why callers Remove a control first when they only want to make it leader again. Listeners
    ''' receive a copy of the list.
    ''' </summary>
    Private Sub AddToCaptureControlList(disobj As DisplayObject)

        For Each obj As DisplayObject In CaptureControlList
            obj.Selected = DisplayObject.SelectedType.SelectedFollower
        Next

        CaptureControlList.Add(disobj)
        disobj.Selected = DisplayObject.SelectedType.SelectedLeader
        RaiseEvent CaptureListChanged(Me, New List(Of DisplayObject)(CaptureControlList.ToArray))


    End Sub

    ''' <summary>
    ''' Snaps a point to the grid by dividing, converting to Integer and multiplying back. CType
    ''' rounds to the nearest integer, with halves going to the even one. With a grid size of 10,
    ''' (23, 37) gives 2.3→2 and 3.7→4, so the result is (20, 40), and 25 gives 2.5→2, so 20.
    ''' </summary>
    Private Function PointToGrid(p As Point) As Point
        Dim WidthGrids As Integer
        Dim HeightGrids As Integer

        WidthGrids = CType(p.X / iGridSize, Integer)
        HeightGrids = CType(p.Y / iGridSize, Integer)
        WidthGrids = WidthGrids * iGridSize
        HeightGrids = HeightGrids * iGridSize

        Return New Point(WidthGrids, HeightGrids)


    End Function

    ''' <summary>
    ''' The leader, which is the last control added, or the master form when nothing is selected.
    ''' </summary>
    Private Function MasterCaptureControl() As DisplayObject
        If Me.CaptureControlList.Count > 0 Then
            Return CaptureControlList(Me.CaptureControlList.Count - 1)
        Else
            Return frmMasterForm
        End If
    End Function

    Public Sub ProcessKeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        ' Clears the arrow-key repeat flag that ProcessKeyDown sets, so the next arrow press is
        ' treated as a fresh first press.
        keyMovementStarted = False
        If e Is Nothing Then
            Exit Sub
        Else

            Select Case e.KeyCode

                ' Releasing D undoes what pressing D does in ProcessKeyDown, so debugging on
                ' editing controls lasts only while the key is held.
                Case Keys.D
                    For Each d In ManagedControls.Values
                        If d.Editing = True AndAlso d.Debugging = True Then
                            d.Debugging = False
                        End If
                    Next

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Async Sub: the event returns to its caller at the Await. Anything that must reach the
    ''' caller, such as SuppressKeyPress, is therefore set before the Await.
    ''' </summary>
    Public Async Sub ProcessKeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e Is Nothing Then
            Exit Sub
        Else

            Select Case e.KeyCode
                Case Keys.Down, Keys.Up, Keys.Right, Keys.Left
                    ' The first arrow press only sets the flag. Later presses while the flag is
                    ' set, such as auto-repeats, wait 250 ms on a pool thread and then clear it,
                    ' so the next press takes the first branch again.
                    If keyMovementStarted = False Then
                        keyMovementStarted = True
                        e.SuppressKeyPress = True
                    Else
                        keyMovementStarted = True
                        e.SuppressKeyPress = True
                        Dim TaskComplete As Boolean = Await Task.Run(Function()
                                                                         Thread.Sleep(250)
                                                                         Return True
                                                                     End Function)
                        If TaskComplete = True Then keyMovementStarted = False
                        Exit Sub
                    End If

                ' Escape drops the whole selection and its container, and re-enables dragging.
                Case Keys.Escape
                    ClearCaptureControlList()
                    ShadowHolder = Nothing
                    bDragEnabled = True

                    Exit Sub

                Case Keys.Z
                    ' Undo only on a plain Ctrl+Z. Z with Alt or Shift as well, or on its own,
                    ' leaves here without suppressing the key.
                    If My.Computer.Keyboard.CtrlKeyDown AndAlso Not My.Computer.Keyboard.AltKeyDown AndAlso Not My.Computer.Keyboard.ShiftKeyDown Then
                        UndoLastAction()
                        UserLog.CreateUserLog("Control track", "Undo State", "Undo last routine").LogUserChange()
                        e.SuppressKeyPress = True
                        Exit Sub
                    End If
                    Exit Sub

                ' Holding D turns on debugging for each control that is in editing mode;
                ' ProcessKeyUp turns it off again.
                Case Keys.D
                    For Each d In ManagedControls.Values
                        If d.Editing = True AndAlso d.Debugging = False Then
                            d.Debugging = True
                        End If
                    Next

            End Select


        End If
    End Sub


    ''' <summary>
    ''' Reloads the newest cached snapshot, which is Item2 of the last entry, and then drops that
    ''' entry, so repeated calls step back one state at a time. An empty cache does nothing.
    ''' </summary>
    Private Sub UndoLastAction()

        If CachedDataSet.Count > 0 Then
            LoadScreenFromDataSet(CachedDataSet.Last.Value.Item2, True, False, False)
            CachedDataSet.RemoveLast()
        End If

    End Sub

    Friend Sub UndoAction(dataSet As DataSet)
        If CachedDataSet.Count > 0 Then
            LoadScreenFromDataSet(dataSet, True, False, True)
            ' Snapshots are compared by reference. Everything newer than the given one is
            ' discarded, then the given one itself. A dataSet no longer in the cache (the load's
            ' Clear Screen state drops the oldest of five) leaves the list empty.
            Do While CachedDataSet.Count > 0 AndAlso CachedDataSet.ElementAt(CachedDataSet.Count - 1).Item2 IsNot dataSet
                CachedDataSet.RemoveLast()
            Loop
            If CachedDataSet.Count > 0 Then CachedDataSet.RemoveLast()
        End If
    End Sub


    Public Sub ProcessMouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        ' A reload (undo, paste) can take the focused control away; a click gives the keys back to this screen.
        If Not frmMasterForm.ContainsFocus Then frmMasterForm.Focus()

        ' Resolved before the early exits below, so a sender with no DisplayObject among its
        ' ancestors fails here first.
        Dim disobj As DisplayObject = GetParentDisplayObject(DirectCast(sender, Control))
        Dim selectionParent As DisplayObject

        ' A click on the shadow, on the master display panel, or on a DisplayObject whose name
        ' contains "PROGRAMMED_DO" deselects everything instead of selecting.
        If sender Is ShadowHolder OrElse sender Is frmMasterForm.GetDisplayPanel OrElse GetParentDisplayObject(DirectCast(sender, Control)).Name.Contains("PROGRAMMED_DO") Then
            ClearCaptureControlList()
            ShadowHolder = Nothing
            bDragEnabled = True

            Exit Sub
        End If


        If sender Is frmMasterForm.GetDisplayPanel Then Exit Sub
        If Not disobj.Movable Then Exit Sub
        If disobj.Name.Contains("PROGRAMMED_DO") Then Exit Sub

        ' Ctrl-click toggles membership. Removing a control can narrow a cross-container selection
        ' back to one container, and adding can widen it to the master form.
        If My.Computer.Keyboard.CtrlKeyDown Then  'Adding to the selected list of objects

            If CaptureControlList.Contains(disobj) Then
                disobj.Selected = DisplayObject.SelectedType.NotSelected
                CaptureControlList.Remove(disobj)
                'figure out the parent on the last control in the list and set the parent for it

                'Now to the dragged approach
                If bCrossSelectionEnabled AndAlso ShadowHolder Is frmMasterForm Then
                    ' Re-derives the shared container of what remains. If every member has the
                    ' same parent DisplayObject, its DisplayPanel becomes ShadowHolder and
                    ' dragging is allowed again; otherwise the master form's DisplayPanel is used
                    ' and dragging stays off.
                    selectionParent = GetParentDisplayObject(CaptureControlList(0).Parent)
                    bDragEnabled = True
                    For i As Integer = 1 To CaptureControlList.Count - 1
                        If GetParentDisplayObject(CaptureControlList.Item(i).Parent) IsNot selectionParent Then
                            selectionParent = frmMasterForm
                            bDragEnabled = False
                            Exit For
                        End If
                    Next

                    ShadowHolder = selectionParent.DisplayPanel

                End If

            Else
                '********************************************************************
                '* If the ShadowHolder has already been set then set the CaptureList
                '* to only the items in the current shadowHolder
                '********************************************************************
                If ShadowHolder Is Nothing Then
                    ' The first Ctrl-selected control fixes the container.
                    ShadowHolder = disobj.Parent


                ElseIf ShadowHolder IsNot Nothing And ShadowHolder IsNot disobj.Parent Then
                    ' A control from another container widens ShadowHolder to the master form and
                    ' disables dragging. This happens only with cross-selection enabled or an
                    ' empty list; otherwise the Ctrl-click is ignored.
                    If bCrossSelectionEnabled Or CaptureControlList.Count < 1 Then
                        ShadowHolder = frmMasterForm
                        bDragEnabled = False
                    Else
                        Exit Sub
                    End If

                End If
                AddToCaptureControlList(disobj)
            End If


        Else
            ' A plain click on an unselected control replaces the selection. On a selected
            ' control, it keeps the selection and makes that control the leader.
            If Not CaptureControlList.Contains(disobj) Then
                ClearCaptureControlList()
                ShadowHolder = disobj.Parent
                bDragEnabled = True
                AddToCaptureControlList(disobj)

            Else
                CaptureControlList.Remove(disobj)
                AddToCaptureControlList(disobj)
            End If

            '**************************************************************************
            '*
            '* Dragging multiples on the same screen is fine
            '*
            '**************************************************************************

        End If

    End Sub

    Public Sub ProcessMouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        ' shadowGrip is kept in screen coordinates here; ProcessMouseMove converts it to
        ' shadow-client coordinates only when a Mono drag begins.
        Dim disobj As DisplayObject = GetParentDisplayObject(DirectCast(sender, Control))
        ' The press on the screen: a drag under Mono (ProcessMouseMove) takes its grip here.
        If e.Button = MouseButtons.Left Then shadowGrip = DirectCast(sender, Control).PointToScreen(e.Location)

        If (e.Button And MouseButtons.Right) <> 0 Then
            ' Stored relative to the pressed control; Me_AddDataControl uses it as the location of
            ' a new control.
            LastContextMenuPoint = e.Location
            ' The master form builds its menu on first use. A "PROGRAMMED_DO" object shows its
            ' menu without that setup check and makes its own panel the container after clearing
            ' the selection.
            If disobj Is frmMasterForm Then
                If Not disobj.bContextMenuSetup Then
                    disobj.SetupContextMenu()
                End If
                disobj.mnuContext.Show(DirectCast(sender, Control), e.Location)
            ElseIf disobj.Name.Contains("PROGRAMMED_DO") Then
                ClearCaptureControlList()
                ShadowHolder = disobj.GetDisplayPanel
                disobj.mnuContext.Show(DirectCast(sender, Control), e.Location)
            Else
                '*******************************************************************
                '*
                '* add to the selection only when it doesn't exist yet.
                '*
                '*******************************************************************
                If Not CaptureControlList.Contains(disobj) Then
                    ClearCaptureControlList()
                    ShadowHolder = disobj.Parent
                    bDragEnabled = True
                    AddToCaptureControlList(disobj)

                Else
                    CaptureControlList.Remove(disobj)
                    AddToCaptureControlList(disobj)
                End If

                If disobj.Sizable Then
                    If Not disobj.bContextMenuSetup Then
                        disobj.SetupContextMenu()
                    End If
                    disobj.mnuContext.Show(DirectCast(sender, Control), e.Location)
                End If
            End If

        End If
    End Sub

    Public Sub ProcessMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Runs only after ProcessMouseMove has set MouseDragging, either by a Shift rubber band or
        ' by a shadow drag. ProcessMouseMove also calls it directly once the caption-drag returns.
        If MouseDragging Then

            'Get an idea where the control was dragged to and what it was dragged on top of
            'But Don't do it through the MouseMove event as it doesn't finish
            'if the user skips the mousemove.

            MouseDragging = False
            Dim disobj As DisplayObject
            Dim disobjParent As DisplayObject
            Dim ctlCtr As Control
            Dim bMovable As Boolean

            ' Shift+left release rebuilds the selection from the DisplayObjects on the sender's
            ' owning panel whose screen rectangle meets rSelectionArea. That area is already in
            ' screen coordinates, because ProcessMouseMove stores it that way. ShadowHolder
            ' changes only if at least one control is hit.
            If (e.Button And MouseButtons.Left) <> 0 AndAlso My.Computer.Keyboard.ShiftKeyDown Then
                ClearCaptureControlList()
                disobjParent = GetParentDisplayObject(CType(sender, Control))
                For Each ctlCtr In disobjParent.DisplayPanel.Controls
                    If TypeOf ctlCtr Is DisplayObject Then
                        If ctlCtr.RectangleToScreen(ctlCtr.ClientRectangle).IntersectsWith(rSelectionArea) Then
                            AddToCaptureControlList(CType(ctlCtr, DisplayObject))
                            ShadowHolder = disobjParent.DisplayPanel

                        End If
                    End If

                Next


            End If

            bMovable = GetParentDisplayObject(CType(sender, Control)).Movable

            ' Releasing over the master display panel only resets the drag points and repaints.
            If sender Is frmMasterForm.GetDisplayPanel Then
                pEndMove = New Point()
                pStartMove = New Point()
                rSelectionArea = New Rectangle
                frmMasterForm.Refresh()
                Exit Sub

            ElseIf e.Button = MouseButtons.Left AndAlso Not My.Computer.Keyboard.ShiftKeyDown Then  'Moving the Entire List of objects.
                ' The shadow's final location is the whole displacement, because ProcessMouseMove
                ' set pStartMove to (0, 0). Its children still hold their offsets inside the
                ' shadow. A single control dropped with the shadow at (95, 132) therefore lands at
                ' PointToGrid(95, 132), which is (100, 130) with a grid of 10.
                If bMovable AndAlso pShadow IsNot Nothing Then
                    Dim CaptureLeft As Integer
                    Dim CaptureTop As Integer

                    If pShadow IsNot Nothing Then
                        'set the EndMove

                        pEndMove = pShadow.Location
                        pShadow.Visible = False
                        ShadowHolder.Visible = False
                        ShadowHolder.Controls.Remove(pShadow)
                    End If

                    'Move the CaptureControl and all it's children by the difference between the pStartPoint and pEndPoint

                    '******************************  The Move *********************************
                    ' Calculate the difference between start and end point and adjust all
                    ' of the DisplayObjects in the capture list accordingly
                    '*****************************************************************************
                    CaptureLeft = pEndMove.X - pStartMove.X
                    CaptureTop = pEndMove.Y - pStartMove.Y


                    For Each disobj In CaptureControlList
                        Dim capWidth As Integer
                        Dim CapHeight As Integer

                        capWidth = disobj.Width
                        CapHeight = disobj.Height
                        ' Re-adding to ShadowHolder's DisplayObject takes the control out of the
                        ' shadow. Width and height are saved before the Add and relocation and
                        ' written back after, so each control keeps its size.
                        GetParentDisplayObject(ShadowHolder).Add(disobj)
                        disobj.Location = PointToGrid(New Point(disobj.Location.X + CaptureLeft, disobj.Location.Y + CaptureTop))
                        disobj.Width = capWidth
                        disobj.Height = CapHeight
                    Next

                    '*****************************************************************************
                    ' Reset the ZOrder so that after a move there are no serious conflicts
                    ' with a possible object being behind another
                    '*****************************************************************************
                    If CaptureControlList.Count = 1 Then
                        For Each d As DisplayObject In CaptureControlList
                            d.ZOrder = 0
                        Next
                    Else
                        For Each d As DisplayObject In CaptureControlList
                            d.ZOrder = d.PreviousZOrder
                        Next
                    End If

                    ShadowHolder.Visible = True
                    pShadow = Nothing
                    ' As a click does (ProcessMouseClick), the drop gives the keys back to this screen.
                    If Not frmMasterForm.ContainsFocus Then frmMasterForm.Focus()
                End If

            End If


            ' Cleared on every path that had MouseDragging set, so the next Shift drag picks a new
            ' start point.
            pEndMove = New Point()
            pStartMove = New Point()
            rSelectionArea = New Rectangle
        End If

    End Sub


    Public Sub ProcessMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim wMsg As Message

        ' No button is held, so plain hovering does nothing.
        If e.Button = Nothing Then
            Exit Sub
        End If
        ' A drag started under Mono (below) is still going: the shadow follows the pointer.
        If MouseDragging AndAlso pShadow IsNot Nothing AndAlso pShadow.Parent IsNot Nothing Then
            ' Keeps the grabbed point under the pointer: the pointer is converted to ShadowHolder
            ' client coordinates, then the grip offset inside the shadow is subtracted.
            pShadow.Location = ShadowHolder.PointToClient(DirectCast(sender, Control).PointToScreen(e.Location)) - New Size(shadowGrip)
            Exit Sub
        End If

        If My.Computer.Keyboard.ShiftKeyDown AndAlso (e.Button And MouseButtons.Left) <> 0 Then
            ' The start point is taken once per rubber band, in the parent's coordinates (pointer
            ' plus the sender's location), and stays until ProcessMouseUp resets it.
            If pStartMove = New Point Then
                pStartMove = e.Location + DirectCast(sender, Control).Location
            End If
            ' DrawReversibleFrame inverts the screen, so drawing the previous frame again erases
            ' it before the new one is drawn.
            If Not rSelectionArea = New Rectangle Then
                ControlPaint.DrawReversibleFrame(rSelectionArea, Color.Red, FrameStyle.Thick)
            End If
            Dim RegionOrigin As Point
            Dim RegionSize As Size

            MouseDragging = True

            Dim disobj As DisplayObject = GetParentDisplayObject(CType(sender, Control))
            Dim maxX As Integer = e.Location.X + DirectCast(sender, Control).Location.X
            Dim maxY As Integer = e.Location.Y + DirectCast(sender, Control).Location.Y

            ' The corner follows the pointer but is clamped to the owning DisplayObject's
            ' DisplayPanel.
            If maxX > disobj.DisplayPanel.Width Then maxX = disobj.DisplayPanel.Width
            If maxX < disobj.DisplayPanel.Location.X Then maxX = disobj.DisplayPanel.Location.X
            If maxY > disobj.DisplayPanel.Height Then maxY = disobj.DisplayPanel.Height
            If maxY < disobj.DisplayPanel.Location.Y Then maxY = disobj.DisplayPanel.Location.Y

            ' Picks the top-left corner and a positive size from the start and the clamped corner.
            ' For a start of (100, 80) and a corner of (60, 120), the fourth case gives origin
            ' (60, 80) and size (40, 40). If either axis is level with the start, no case matches
            ' and the rectangle stays empty.
            If pStartMove.X < maxX AndAlso pStartMove.Y < maxY Then
                RegionOrigin = pStartMove
                RegionSize = New Point(maxX - pStartMove.X, maxY - pStartMove.Y)
            ElseIf pStartMove.X < maxX AndAlso pStartMove.Y > maxY Then
                RegionOrigin = New Point(pStartMove.X, maxY)
                RegionSize = New Point(maxX - pStartMove.X, pStartMove.Y - maxY)
            ElseIf pStartMove.X > maxX AndAlso pStartMove.Y > maxY Then
                RegionOrigin = New Point(maxX, maxY)
                RegionSize = New Point(pStartMove.X - maxX, pStartMove.Y - maxY)
            ElseIf pStartMove.X > maxX AndAlso pStartMove.Y < maxY Then
                RegionOrigin = New Point(maxX, pStartMove.Y)
                RegionSize = New Point(pStartMove.X - maxX, maxY - pStartMove.Y)
            End If

            rSelectionArea = disobj.RectangleToScreen(New Rectangle(RegionOrigin, RegionSize))
            ControlPaint.DrawReversibleFrame(rSelectionArea, Color.Red, FrameStyle.Thick)

        ElseIf bDragEnabled _
                AndAlso Not sender Is frmMasterForm.GetDisplayPanel _
                AndAlso GetParentDisplayObject(CType(sender, Control)).Movable _
                AndAlso e.Button = MouseButtons.Left _
                AndAlso Not My.Computer.Keyboard.CtrlKeyDown Then

            ' Dragging an unselected control selects it alone; dragging a selected one makes it
            ' the leader and drags the whole selection.
            Dim disobj As DisplayObject = GetParentDisplayObject(CType(sender, Control))
            MouseDragging = True

            If Not CaptureControlList.Contains(disobj) Then
                ClearCaptureControlList()
                ShadowHolder = disobj.Parent

                AddToCaptureControlList(disobj)
            Else
                CaptureControlList.Remove(disobj)  'Move to the top of the list
                AddToCaptureControlList(disobj)

            End If

            ' Because the start is (0, 0), ProcessMouseUp reads the shadow's final location
            ' directly as the offset.
            pStartMove = New Point(0, 0)

            ' The shadow is filled to ShadowHolder and both are hidden while the controls are
            ' moved into it. This puts the shadow on top of the holder's other controls. The
            ' shadow's MouseUp goes to ProcessMouseUp, so a release over it ends the drag.
            pShadow = New DoubleBufferedPanel

            pShadow.BackColor = Color.SkyBlue
            AddHandler pShadow.MouseUp, AddressOf ProcessMouseUp
            ShadowHolder.Controls.Add(pShadow)
            pShadow.SetBounds(0, 0, ShadowHolder.Width, ShadowHolder.Height)
            pShadow.BringToFront()
            ShadowHolder.Visible = False
            pShadow.Visible = False

            '***************************************************************************************
            '*
            '* if only one control collect the width and height and reset it after the start drag
            '* occurs.  This fixes a problem with the cursor getting out of sync on a max sized 
            '* item.
            '*
            '*****************************************************************************************
            If CaptureControlList.Count = 1 Then
                Dim doCaptured As DisplayObject
                Dim capWidth As Integer
                Dim CapHeight As Integer

                doCaptured = CaptureControlList.Item(0)
                capWidth = doCaptured.Width
                CapHeight = doCaptured.Height

                pShadow.Controls.Add(CaptureControlList.Item(0))
                pShadow.Size = CaptureControlList.Item(0).Size
                pShadow.Location = CaptureControlList.Item(0).Location
                CaptureControlList.Item(0).Location = New Point(0, 0)
                CaptureControlList.Item(0).Width = capWidth
                CaptureControlList.Item(0).Height = CapHeight

                pShadow.BringToFront()

            Else

                '**************************************************
                '* setup the shadow to capture a multiple grouping
                '**************************************************

                Dim mnx As Integer = frmMasterForm.Width
                Dim mxx As Integer = 0
                Dim mny As Integer = frmMasterForm.Height
                Dim mxy As Integer = 0

                ' Bounding box of the selection in the holder's coordinates. For controls at (10,
                ' 20) sized 30×10 and at (50, 5) sized 20×40, the shadow is placed at (10, 5) with
                ' size 60×40, and the children move to (0, 15) and (40, 0).
                For Each d As DisplayObject In CaptureControlList
                    If d.Location.X < mnx Then mnx = d.Location.X
                    If (d.Location.X + d.Width) > mxx Then mxx = d.Location.X + d.Width
                    If d.Location.Y < mny Then mny = d.Location.Y
                    If (d.Location.Y + d.Height) > mxy Then mxy = d.Location.Y + d.Height
                Next

                pShadow.Location = New Point(mnx, mny)
                pShadow.Size = New Size((mxx - mnx), (mxy - mny))

                For Each d As DisplayObject In CaptureControlList
                    pShadow.Controls.Add(d)
                    d.Location = New Point(d.Location.X - mnx, d.Location.Y - mny)
                Next

                Dim path As New System.Drawing.Drawing2D.GraphicsPath
                ' Winding fill makes overlapping rectangles add together instead of cancelling.
                ' The shadow's region is then exactly the union of the controls, and the gaps
                ' between them are neither painted nor hit.
                path.FillMode = Drawing2D.FillMode.Winding

                '***************************************************************************************
                '*
                '* Setup the mouse pointer so that it's region is the same as the displayobjects
                '* that it represents.  This is needed to follow the drag properly.
                '*
                '*****************************************************************************************
                For Each c As Control In pShadow.Controls
                    path.AddRectangle(New Rectangle(c.Location, New Size(c.Width, c.Height)))

                Next
                pShadow.Region = New Region(path)

            End If

            ' Capture is set on the shadow and then released before the caption-drag message, so
            ' the shadow's handle exists and is visible when that message arrives.
            SetAndRelease.SetCapture(pShadow.Handle)
            pShadow.Visible = True
            ShadowHolder.Visible = True


            'Now fire the mouse Down Event
            pShadow.Capture = False

            ' WM_NCLBUTTONDOWN with hit-test 2 (HTCAPTION) makes the default window procedure move
            ' pShadow as if its caption were being dragged. Only frmMainScreen and BeltadorPanel
            ' parents are handled; any other container throws.
            wMsg = Message.Create(pShadow.Handle, WM_NCLBUTTONDOWN, New IntPtr(2), Nothing)
            ' Checked before the container types: under Mono the drag is finished by the follow
            ' branch at the top of this method and by the pressed control's mouse-up.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                ' Mono's default window procedure has no such move loop: the shadow, held where it was
                ' pressed, follows the mouse moves (above) and the mouse-up drops it; both come to the
                ' pressed control, which takes the capture back from the shadow (it still counts itself
                ' captured, so it lets go first).
                shadowGrip = pShadow.PointToClient(shadowGrip)
                DirectCast(sender, Control).Capture = False
                DirectCast(sender, Control).Capture = True
                ' The follow branch runs at once, so the shadow is placed under the pointer before
                ' the next mouse move arrives.
                ProcessMouseMove(sender, e)
                Exit Sub
            ElseIf TypeOf frmMasterForm.Parent Is frmMainScreen Then
                DirectCast(frmMasterForm.Parent, frmMainScreen).ProcessDefWndProc(wMsg)
            ElseIf TypeOf frmMasterForm.Parent Is BeltadorPanel Then
                DirectCast(frmMasterForm.Parent, BeltadorPanel).ProcessDefWndProc(wMsg)
            Else
                Throw New NotImplementedException("The Container Type '" & frmMasterForm.Parent.GetType.ToString & "' has not been implented in the ControlHandler class.")
            End If

            ' Runs only after the container's ProcessDefWndProc call returns; with MouseDragging
            ' still set, it drops the shadow where the caption-drag left it.
            ProcessMouseUp(sender, e)

        End If


    End Sub

    Public Event AddDataControl As AddDataControlEventHandler


    Public Event DeleteControl As DeleteControlEventHandler

    Public Event DropMigratingControl As DropMigratingControlEventHandler

    Public Event CopyDataControl As CopyDataControlEventHandler


    ''' <summary>
    ''' Prepares the shared add-control form with the target DisplayObject and the last right-click
    ''' point, then shows it modally. The selection is cleared first.
    ''' </summary>
    Public Sub Me_AddDataControl(sender As DisplayObject)
        Dim frmADC As frmAddDataControl = FormHandler.getInstance.AddControlForm

        frmADC.NewControlParent = sender
        frmADC.NewControlLocation = Me.LastContextMenuPoint


        '****************************************************************************************
        '* we know the control we are adding to so we can clear the capture control list.
        '****************************************************************************************
        ClearCaptureControlList()


        frmADC.ShowDialog()

    End Sub
    Public Sub Me_DeleteControl(sender As DisplayObject, Optional CreateUndoState As Boolean = False)
        Dim disobj As DisplayObject

        disobj = DirectCast(sender, DisplayObject)
        If disobj Is Nothing Then Exit Sub
        ' The snapshot runs on a pool thread and is not awaited, so the removal below goes on
        ' while the screen data is cached.
        If CreateUndoState Then Task.Run(Sub() CacheScreenData("Delete Control"))

        ' With more than one control selected, all of them are deleted, whatever the sender. The
        ' loop iterates a copied array, so it is unaffected if Remove changes CaptureControlList.
        ' With one or none selected, only the sender is deleted.
        If CaptureControlList.Count > 1 Then
            For Each d As DisplayObject In CaptureControlList.ToArray
                Remove(d)
            Next

        Else
            Remove(disobj)
        End If

        ' Dropping the container ensures the next selection starts afresh from the clicked
        ' control's parent.
        ShadowHolder = Nothing

    End Sub


End Class
