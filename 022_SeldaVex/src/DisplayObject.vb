' A user control that is the base element of an editable display surface. It hosts child display
' objects inside its DisplayPanel, saves its layout and colors to a one-row DataTable and rebuilds
' itself from one. Colors set on an object flow down to children that have TakeParentColors on,
' and z-order is read and written as the child index in the parent's panel. Edit mode swaps event
' handlers through the overridable ClearAllHandlers and AddAllHandlers, and a 100 ms timer turns
' bursts of size changes into panel resizes. Context-menu actions go to the ControlHandler
' singleton, and the Selected state controls the embedded selection frame.
#Region "Imports"

Imports System.ComponentModel

Imports MeldeNor.HMI

#End Region

Public Class DisplayObject
    Inherits UserControl

#Region "Constructor"

    ''' <summary>
    ''' Win32 SendMessage import. Here it only sends WM_SETREDRAW (&amp;HB): a wParam of 0 stops the
    ''' target window from repainting and 1 lets it repaint again.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Const WM_SETREDRAW As Integer = &HB

    'Added to allow temp pause on redrawing.
    Public Sub ResumeDrawing(ByVal Target As Control, ByVal Redraw As Boolean)
        ' Turns repainting back on. Paints were dropped while the window was suspended, so Redraw
        ' forces an immediate Refresh to bring the target up to date.
        SendMessage(Target.Handle, WM_SETREDRAW, 1, 0)
        If Redraw Then
            Target.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Pairs with ResumeDrawing(Target). Every call must be matched by a resume, or the target
    ''' stays frozen and ActivelyEditing stays True.
    ''' </summary>
    Public Sub SuspendDrawing(ByVal Target As Control)
        ActivelyEditing = True
        SendMessage(Target.Handle, WM_SETREDRAW, 0, 0)
    End Sub
    Public Sub ResumeDrawing(ByVal Target As Control)
        ResumeDrawing(Target, True)
        ' ActivelyEditing is cleared only after the refresh has painted, so it reads True for the
        ' whole suspended period, including the final repaint.
        ActivelyEditing = False
    End Sub

    ''' <summary>
    ''' Declares general properties for the layer.  
    ''' </summary>
    Sub New()
        'Make sure everything is brought into scale with the system's font by setting autoscaling off.
        AutoScaleMode = Windows.Forms.AutoScaleMode.None
        InitializeComponent()
        ' Set again after InitializeComponent so that any mode assigned by the designer setup is
        ' overridden and sizes stay unscaled.
        AutoScaleMode = Windows.Forms.AutoScaleMode.None
        ' The frame is a child of this control, not of DisplayPanel. Anchoring it to all four
        ' edges makes it follow every resize of the object.
        Me.Controls.Add(pSelectionFrame)
        pSelectionFrame.Anchor = AnchorStyles.Bottom + AnchorStyles.Top + AnchorStyles.Left + AnchorStyles.Right  'Causes our select frame to resize with tank.
        pSelectionFrame.ReDraw(SelectionFrame.SelectionBorderStyle.Light)
        Me.MinimumSize = New System.Drawing.Size(10, 10)
        pSelectionFrame.Visible = True

        ' The SupportsTransparentBackColor style must be on before Color.Transparent is assigned;
        ' without it, WinForms rejects a transparent BackColor.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent

        ' Double buffering plus UserPaint and AllPaintingInWmPaint cut flicker. UpdateStyles
        ' applies the changed styles to a handle that already exists.
        DoubleBuffered = True
        SetStyle(ControlStyles.UserPaint Or _
            ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.DoubleBuffer, True)
        UpdateStyles()

        ' Boundary is in local coordinates and covers the whole control. Me_Resize rebuilds it
        ' after each resize it handles.
        Boundary = New Rectangle(0, 0, Me.Width, Me.Height)
    End Sub

#End Region

#Region "Eventing"

#Region "Declarations"

    Public Property Sizable As Boolean
        Get
            Return bSizable
        End Get
        Set(ByVal value As Boolean)
            bSizable = value
        End Set
    End Property
    ''' <summary>
    ''' The backing fields for Pastable and Movable are Protected, so derived types can change them
    ''' without going through these properties.
    ''' </summary>
    Public Property Pastable As Boolean
        Get
            Return bPasteable
        End Get
        Set(ByVal value As Boolean)
            bPasteable = value
        End Set
    End Property
    Public Property Movable As Boolean
        Get
            Return bMoveable
        End Get
        Set(ByVal value As Boolean)
            bMoveable = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the live child index from the parent's panel and caches it in iZOrder. A setter call
    ''' that runs before the control is placed only stores the value, and Add applies it later.
    ''' </summary>
    Public Property ZOrder As Integer
        Get
            ' PreviousZOrder always holds the value cached by the last get or set, not the one
            ' being returned now. For example, cached 3 and now at index 1: PreviousZOrder becomes
            ' 3, and 1 is returned.
            iPreviousZOrder = iZOrder

            If ParentDisplayObject Is Nothing Then
                Return (PreviousZOrder)
            Else

                If Not ParentDisplayObject.DisplayPanel.Controls.Contains(Me) Then
                    ' Marks a control that is not in its parent's panel. This value compares
                    ' greater than any real child index.
                    Return (Integer.MaxValue)
                Else
                    iZOrder = ParentDisplayObject.DisplayPanel.Controls.GetChildIndex(Me)
                    Return (iZOrder)
                End If

            End If

        End Get
        Set(ByVal value As Integer)
            ' Integer.MinValue means "never set". The first assignment is latched into
            ' InitialZOrder, so later reorders don't change what it reports.
            If iIntialZOrder = Integer.MinValue Then
                iIntialZOrder = value
            End If
            iZOrder = value
            If Not ParentDisplayObject Is Nothing Then
                If ParentDisplayObject.DisplayPanel.Controls.Contains(Me) Then
                    ' Applied only when the control is already in the parent's panel. In WinForms,
                    ' index 0 is the front-most child.
                    ParentDisplayObject.DisplayPanel.Controls.SetChildIndex(Me, iZOrder)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' ZOrder value that is held once set on load.
    ''' Used in File Save since ZOrder can change as layers change.
    ''' </summary>
    Public ReadOnly Property InitialZOrder As Integer
        Get
            Return iIntialZOrder
        End Get
    End Property

    Public ReadOnly Property PreviousZOrder As Integer
        Get
            Return iPreviousZOrder
        End Get
    End Property

    ''' <summary>
    ''' The base version returns Nothing and ignores assignments; overriding types provide real font
    ''' storage.
    ''' </summary>
    Public Overridable Property TextFont As Font
        Get
            Return Nothing
        End Get

        Set(ByVal value As Font)

        End Set
    End Property

    Public Enum SelectedType
        'Object is not highlighted.
        NotSelected
        'Object is being selected via drag routine.
        SelectedLeader
        'Object is included in the selection of
        'other objects by a drag routine.
        SelectedFollower
    End Enum

    ''' <summary>
    ''' When True, both color setters return without doing anything, including inside delegates
    ''' already queued to the UI thread.
    ''' </summary>
    Public BeingRemoved As Boolean

    Private bEditing As Boolean = False
    Private doParent As DisplayObject = Nothing
    Private bInFront As Boolean = True
    Private bTakeParentColors As Boolean = False
    Private bSizable As Boolean = True
    Protected bPasteable As Boolean = True
    Protected bMoveable As Boolean = True
    Private iZOrder As Integer = 0
    Private iPreviousZOrder As Integer = 0
    'Used to determine what ZOrder the control was loaded with from the Schematic.
    Private iIntialZOrder As Integer = Integer.MinValue
    ''' <summary>
    ''' Set by SetupContextMenu, so callers can tell whether menu setup has already run for this
    ''' object.
    ''' </summary>
    Public bContextMenuSetup As Boolean = False

    Protected bDebugging As Boolean = False

    Protected Boundary As Rectangle
    Public StyleName As String = "N/A"
    ''' <summary>
    ''' Created once per instance and added to this control's own Controls in the constructor.
    ''' Selected changes its style and visibility.
    ''' </summary>
    Protected pSelectionFrame As New SelectionFrame
    Private bIsSelected As SelectedType = SelectedType.NotSelected
    Private bActivelyEditing As Boolean = False
    ''' <summary>
    ''' Exists only while Editing is True; otherwise it is Nothing and OnSizeChanged does nothing.
    ''' </summary>
    Private resizeTimer As Timer
#End Region

#Region "Subs/Functions"

    'This is intended to prevent most duplication.
    Protected AdditionalEventsAdded As Boolean = False
    Protected EventAddLock As New Object


    ''' <summary>
    ''' Shared fields are loaded once per type and used by every instance, so no single instance
    ''' owns these images.
    ''' </summary>
    Protected Shared shadowDownRight As Image = My.Resources.tshadowdownright
    Protected Shared shadowDownLeft As Image = My.Resources.tshadowdownleft
    Protected Shared shadowDown As Image = My.Resources.tshadowdown
    Protected Shared shadowRight As Image = My.Resources.tshadowright
    Protected Shared shadowTopRight As Image = My.Resources.tshadowtopright
    Protected disposeLock As New Object
    ''' <summary>
    ''' Subs to remove control handlers in this object that 
    ''' calls other DisplayObjects.  Must be overided.
    ''' </summary>
    Protected Overridable Sub ClearAllHandlers()
    End Sub


    ''' <summary>
    ''' Subs to add control handlers in this object.
    ''' </summary>
    Protected Overridable Sub AddAllHandlers()
    End Sub

    ''' <summary>
    ''' Disposes an image the display has just replaced, unless it is the new one. Tag updates draw
    ''' on a pool thread while the UI thread may still be painting the old image, so off the UI
    ''' thread it is disposed on it.
    ''' </summary>
    Protected Sub DisposeReplacedImage(ByVal oldImage As Image, ByVal newImage As Image)
        ' Returns early when the same image was assigned again, so a picture that is still on
        ' screen is never disposed.
        If oldImage Is Nothing OrElse oldImage Is newImage Then Return
        If DisplayPanel.InvokeRequired Then DisplayPanel.BeginInvoke(New MethodInvoker(AddressOf oldImage.Dispose)) Else oldImage.Dispose()
    End Sub

    ''' <summary>
    ''' Shows img as the panel's background image and disposes the image it replaces.
    ''' </summary>
    Protected Sub SetBackgroundImage(ByVal img As Image)
        ' The old image is read before the new one is assigned and disposed only after the panel
        ' points elsewhere, so a paint can never reach a disposed background.
        Dim oldImage As Image = DisplayPanel.BackgroundImage
        DisplayPanel.BackgroundImage = img
        DisposeReplacedImage(oldImage, img)
    End Sub

    ''' <summary>
    ''' Collapses each run of adjacent separators in the context menu down to its first one. For
    ''' example, [A, Sep1, Sep2, Sep3, B] collects Sep2 and Sep3 and leaves [A, Sep1, B]. Separators
    ''' at the start or end are kept.
    ''' </summary>
    Protected Sub CleanUpToolStripSeparators()
        Dim starterSeparators As New List(Of ToolStripSeparator)
        Dim index As Integer

        For Each singleSeparator As ToolStripSeparator In mnuContext.Items.OfType(Of ToolStripSeparator)()
            index = mnuContext.Items.IndexOf(singleSeparator)

            ' The type test is exact, so an item derived from ToolStripSeparator does not count as
            ' a following separator.
            If index + 1 < mnuContext.Items.Count AndAlso mnuContext.Items(index + 1).GetType Is GetType(ToolStripSeparator) Then
                starterSeparators.Add(mnuContext.Items(index + 1))
            End If
        Next

        ' Removal happens after the scan, because removing items while OfType enumerates the
        ' collection would disturb that enumeration.
        For Each subSeparator As ToolStripSeparator In starterSeparators
            mnuContext.Items.Remove(subSeparator)
        Next

    End Sub

    ''' <summary>
    ''' A no-op hook. Derived types override it to take new values.
    ''' </summary>
    Public Overridable Sub UpdateValues(ByVal tUpdated As Object)
    End Sub

    ''' <summary>
    ''' Starts from the single default row of CreationFields and overwrites each column, so the
    ''' schema always matches what Create reads. ParentDisplayObject must be set, because both its
    ''' name and the child index come from it.
    ''' </summary>
    Public Overridable Function Save() As DataTable
        Dim table As DataTable = CreationFields()

        table.Rows(0).SetField("controltype", "DisplayObject")

        'Database fields.
        table.Rows(0).SetField("name", Name)
        table.Rows(0).SetField("parent", ParentDisplayObject.Name)
        table.Rows(0).SetField("x", Location.X)
        table.Rows(0).SetField("y", Location.Y)

        'Note: This will fail if the layer doesn't exist.  This should only happen if 
        'it's been corrupted.
        table.Rows(0).SetField("zorder", ParentDisplayObject.DisplayPanel.Controls.GetChildIndex(Me))
        table.Rows(0).SetField("width", Width)
        table.Rows(0).SetField("height", Height)

        table.Rows(0).SetField("InFront", InFront)

        ' Colors are stored as ARGB integers; Create reverses them with Color.FromArgb.
        table.Rows(0).SetField(Of Integer)("backgroundcolor", BackgroundColor.ToArgb)
        table.Rows(0).SetField(Of Integer)("foregroundcolor", ForegroundColor.ToArgb)
        table.Rows(0).SetField(Of Boolean)("takeparentcolors", TakeParentColors)
        table.Rows(0).SetField(Of Integer)("borderstyle", DisplayBorderStyle)

        Return table
    End Function

    ''' <summary>
    ''' The inverse of Save. The parent is found by name through ControlHandler, so the parent must
    ''' already be registered there before its children are created.
    ''' </summary>
    Public Shared Function Create(ByVal values As DataTable) As DisplayObject
        Dim thisDisplayObject As New DisplayObject

        'Add general specs to the schematic.
        With values.Rows(0)
            ' CreationFields adds untyped (String) columns, so every value read here is converted
            ' implicitly on assignment.
            thisDisplayObject.Name = .Item("name")
            thisDisplayObject.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(.Item("parent"))

            thisDisplayObject.Location = New Point(.Item("x"), .Item("y"))
            ' No panel contains the object yet, so this only stores the index and latches
            ' InitialZOrder. The parent's Add applies it with SetChildIndex.
            thisDisplayObject.ZOrder = .Item("zorder")
            thisDisplayObject.Width = .Item("width")
            thisDisplayObject.Height = .Item("height")
            thisDisplayObject.InFront = .Item("InFront")

            ' Colors go straight onto the panel, bypassing the cascading setters; a new object has
            ' no children to update.
            thisDisplayObject.GetDisplayPanel.BackColor = System.Drawing.Color.FromArgb(.Item("backgroundcolor"))
            thisDisplayObject.GetDisplayPanel.ForeColor = System.Drawing.Color.FromArgb(.Item("foregroundcolor"))
            ' Applied after the stored colors. When True and a parent was found, the parent's
            ' colors replace the ones just loaded.
            thisDisplayObject.TakeParentColors = .Item("takeparentcolors")
            thisDisplayObject.DisplayBorderStyle = .Item("borderstyle")
        End With

        Return thisDisplayObject
    End Function

    ''' <summary>
    ''' Rows.Add fills columns by position, so the default values must stay in the same order as the
    ''' Columns.Add calls. Any new column needs a matching default at the same position.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim table As New DataTable("DisplayObject")

        table.Columns.Add("controltype")
        table.Columns.Add("name")
        table.Columns.Add("parent")
        table.Columns.Add("x")
        table.Columns.Add("y")
        table.Columns.Add("zorder")
        table.Columns.Add("width")
        table.Columns.Add("height")
        table.Columns.Add("InFront")
        table.Columns.Add("backgroundcolor")
        table.Columns.Add("foregroundcolor")
        table.Columns.Add("takeparentcolors")
        table.Columns.Add("borderstyle")

        'Row 0 serves as the best means
        'to prepopulate a generic set of values.
        table.Rows.Add("DisplayObject", "shouldhavethis", "needthistoo",
                       1, 1, 0, 100, 100, True, Windows.Forms.Control.DefaultBackColor.ToArgb,
                       Windows.Forms.Control.DefaultForeColor.ToArgb, False, CInt(BorderStyle.Fixed3D))

        Return table
    End Function

    ''' <summary>
    ''' Clamps the child into this panel before adding it. Say the panel is 200 wide and the child
    ''' 50 wide: x = 250 becomes 150 (flush right), x = -60 becomes 0, and x = -30 stays, because
    ''' the child is still partly visible. y is handled the same way.
    ''' </summary>
    Public Sub Add(ByVal disobj As DisplayObject)
        Dim x As Integer = disobj.Location.X
        Dim y As Integer = disobj.Location.Y

        If x < disobj.Width * -1 Then
            x = 0
        End If
        If x > Width Then
            x = Width - disobj.Width
        End If
        If y < disobj.Height * -1 Then
            y = 0
        End If
        If y > Height Then
            y = Height - disobj.Height
        End If

        ' Reads the field rather than the ZOrder getter. For a control not yet in this panel, the
        ' getter would report Integer.MaxValue, or its previous value if it has no parent.
        Dim z As Integer = disobj.iZOrder
        ' Kept as PreviousZOrder, as the ZOrder getter did; ControlHandler's group move restores it.
        disobj.iPreviousZOrder = z

        ' Adding, positioning and reordering run as one unit on the UI thread. Invoke blocks the
        ' caller until the child is placed, so code after Add can rely on it being in the panel.
        Dim place As Action =
            Sub()
                DisplayPanel.Controls.Add(disobj)

                disobj.Location = New Point(x, y)
                DisplayPanel.Controls.SetChildIndex(disobj, z)
            End Sub
        If DisplayPanel.InvokeRequired Then
            DisplayPanel.Invoke(place)
        Else
            place()
        End If
    End Sub

    ''' <summary>
    ''' Exposes the protected OnMouseDoubleClick, so other objects can raise a double-click as if
    ''' the user had made one.
    ''' </summary>
    Public Sub RaiseMouseDoubleClickEvent(ByVal e As MouseEventArgs)
        OnMouseDoubleClick(e)
    End Sub

    ''' <summary>
    ''' Entering edit mode detaches handlers through ClearAllHandlers and creates the resize timer
    ''' once. Leaving it reattaches handlers through AddAllHandlers and disposes the timer. Both
    ''' directions ask for the selection to be cleared.
    ''' </summary>
    Public Property Editing() As Boolean
        Get
            Return (bEditing)
        End Get
        Set(ByVal value As Boolean)
            bEditing = value
            Selected = SelectedType.NotSelected

            If bEditing Then
                ClearAllHandlers()
                If resizeTimer Is Nothing Then
                    resizeTimer = New Timer
                    resizeTimer.Interval = 100
                    ' The timer is created stopped. OnSizeChanged starts it, and each start
                    ' produces one Me_Resize tick.
                    AddHandler resizeTimer.Tick, AddressOf Me_Resize
                End If
            Else
                AddAllHandlers()
                If resizeTimer IsNot Nothing Then
                    ' Errors while stopping or disposing are ignored. The field is still cleared,
                    ' so OnSizeChanged stops starting a timer.
                    Try
                        resizeTimer.Enabled = False
                        resizeTimer.Dispose()
                        resizeTimer = Nothing
                    Catch ex As Exception

                    End Try
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the panel's live collection, so changes made through it affect the panel directly.
    ''' </summary>
    Public ReadOnly Property DisplayControls As Control.ControlCollection
        Get
            Return (DisplayPanel.Controls)
        End Get
    End Property

    ''' <summary>
    ''' Only stores the reference. Placing the control inside the parent's panel is done by the
    ''' parent's Add.
    ''' </summary>
    Public Overridable Property ParentDisplayObject() As DisplayObject
        Get
            Return (doParent)
        End Get
        Set(ByVal value As DisplayObject)
            doParent = value
        End Set
    End Property

    Public Overridable Property BackgroundColor As System.Drawing.Color
        Get
            ' Returns Color.Empty when the panel does not exist yet.
            If DisplayPanel Is Nothing Then
                Return (Color.Empty)
            Else
                Return (DisplayPanel.BackColor)
            End If
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Sets this panel's color only if it differs, then pushes the panel's resulting color
            ' to each direct child DisplayObject that takes parent colors. Each child's setter
            ' repeats this, so a color flows down every level whose objects take parent colors.
            If Not BeingRemoved Then
                If DisplayPanel IsNot Nothing Then
                    ' Off the UI thread, the work is marshalled with a blocking Invoke. There,
                    ' BeingRemoved is checked again, and both the assignment and the child cascade
                    ' run only while ControlHandler's RefreshTimer is enabled. The UI-thread
                    ' branch has no such condition.
                    If Me.InvokeRequired Then
                        Me.Invoke(Sub()
                                      If BeingRemoved Then Return
                                      If ControlHandler.GetInstance.RefreshTimer.Enabled Then
                                          If DisplayPanel IsNot Nothing AndAlso Not Me.IsDisposed AndAlso Not DisplayPanel.IsDisposed Then
                                              If DisplayPanel.BackColor <> value Then
                                                  DisplayPanel.BackColor = value
                                              End If
                                          End If

                                          For Each cntrl As Control In DisplayPanel.Controls
                                              If TypeOf cntrl Is DisplayObject Then
                                                  Dim child As DisplayObject = DirectCast(cntrl, DisplayObject)

                                                  ' Children are compared with the BackgroundColor
                                                  ' getter (the panel's actual color), not with value,
                                                  ' so they always follow what the panel really shows.
                                                  If child.TakeParentColors AndAlso child.BackgroundColor <> BackgroundColor Then
                                                      child.BackgroundColor = BackgroundColor
                                                  End If
                                              End If
                                          Next
                                      End If
                                  End Sub)

                    Else
                        If DisplayPanel.BackColor <> value Then
                            DisplayPanel.BackColor = value
                        End If

                        For Each cntrl As Control In DisplayPanel.Controls
                            If TypeOf cntrl Is DisplayObject Then
                                Dim child As DisplayObject = DirectCast(cntrl, DisplayObject)

                                If child.TakeParentColors AndAlso child.BackgroundColor <> BackgroundColor Then
                                    child.BackgroundColor = BackgroundColor
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cascade as BackgroundColor. Disposal is also checked before marshalling, because Invoke
    ''' on a disposed control throws ObjectDisposedException.
    ''' </summary>
    Public Overridable Property ForegroundColor As System.Drawing.Color
        Get
            If DisplayPanel Is Nothing Then
                Return (Color.Empty)
            Else
                Return (DisplayPanel.ForeColor)
            End If
        End Get
        Set(ByVal value As System.Drawing.Color)
            If Not BeingRemoved Then
                If DisplayPanel IsNot Nothing Then
                    If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                        If Me.InvokeRequired Then
                            Me.Invoke(Sub()
                                          If BeingRemoved Then Return
                                          If ControlHandler.GetInstance.RefreshTimer.Enabled Then
                                              If DisplayPanel IsNot Nothing AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing AndAlso
                                                  Not DisplayPanel.IsDisposed AndAlso Not DisplayPanel.Disposing Then
                                                  If DisplayPanel.ForeColor <> value Then
                                                      DisplayPanel.ForeColor = value

                                                  End If
                                              End If
                                              For Each cntrl As Control In DisplayPanel.Controls
                                                  If TypeOf cntrl Is DisplayObject Then
                                                      Dim child As DisplayObject = DirectCast(cntrl, DisplayObject)

                                                      If child.TakeParentColors AndAlso child.ForegroundColor <> ForegroundColor Then
                                                          child.ForegroundColor = ForegroundColor
                                                      End If
                                                  End If
                                              Next
                                          End If
                                      End Sub)
                        Else
                            If DisplayPanel.ForeColor <> value Then
                                DisplayPanel.ForeColor = value

                            End If
                            For Each cntrl As Control In DisplayPanel.Controls
                                If TypeOf cntrl Is DisplayObject Then
                                    Dim child As DisplayObject = DirectCast(cntrl, DisplayObject)

                                    If child.TakeParentColors AndAlso child.ForegroundColor <> ForegroundColor Then
                                        child.ForegroundColor = ForegroundColor
                                    End If
                                End If
                            Next
                        End If

                    End If
                End If
            End If
        End Set
    End Property
    Public Overridable Property DisplayBorderStyle() As BorderStyle
        Get
            ' The border style lives on the panel; this property only forwards to it and keeps the
            ' menu in step.
            Return (DisplayPanel.BorderStyle)
        End Get
        Set(ByVal value As BorderStyle)
            DisplayPanel.BorderStyle = value
            ' Reads the style back from the panel so that exactly one of the three border menu
            ' items is checked, matching what the panel holds.
            Select Case DisplayPanel.BorderStyle
                Case BorderStyle.None
                    NoneToolStripMenuItem.Checked = True
                    FixedSingleToolStripMenuItem.Checked = False
                    DToolStripMenuItem.Checked = False
                Case BorderStyle.FixedSingle
                    NoneToolStripMenuItem.Checked = False
                    FixedSingleToolStripMenuItem.Checked = True
                    DToolStripMenuItem.Checked = False
                Case BorderStyle.Fixed3D
                    NoneToolStripMenuItem.Checked = False
                    FixedSingleToolStripMenuItem.Checked = False
                    DToolStripMenuItem.Checked = True
            End Select
        End Set
    End Property
    Public Overridable Property Alignment() As ContentAlignment
        Get
            ' The base version is fixed at MiddleCenter and ignores assignments; overriding types
            ' supply real alignment.
            Return ContentAlignment.MiddleCenter
        End Get
        Set(ByVal value As ContentAlignment)

        End Set
    End Property

#End Region

#End Region

#Region "Properties"
    Public Overridable Property Debugging As Boolean
        Get
            Return bDebugging
        End Get
        Set(ByVal value As Boolean)
            If bDebugging <> value Then
                bDebugging = value
            End If
        End Set
    End Property

    Public Property ActivelyEditing() As Boolean
        Get
            Return bActivelyEditing
        End Get
        Set(ByVal Value As Boolean)
            ' Also written by SuspendDrawing and ResumeDrawing, which bracket their redraw pause
            ' with it.
            bActivelyEditing = Value
        End Set
    End Property


    Public Function GetDisplayPanel() As Panel
        ' Exposes the panel to Create, which sets its colors directly.
        Return (DisplayPanel)
    End Function


#End Region

#Region "Context Menu"

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        ' The context-menu actions pass this object to the ControlHandler singleton, which does
        ' the delete, add, copy and cut.
        ControlHandler.GetInstance.Me_DeleteControl(Me, True)
    End Sub

    Private Sub AddNewControlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNewControlToolStripMenuItem.Click
        ControlHandler.GetInstance.Me_AddDataControl(Me)
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ControlHandler.GetInstance.Me_CopyDataControl(Me)
    End Sub

    Private Sub MigrateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutStripMenuItem.Click
        ControlHandler.GetInstance.Me_CutDataControl(Me)
    End Sub

    Private Sub BackgroundColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ForegroundColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        'This code checks to see if the clipboard contains the name of a valid Tag.
        ' Thus, paste the entire tag label information.  Otherwise, it is a search for which
        ' Control is to be pasted.
        If TagHandler.GetInstance.TagExists(Clipboard.GetText()) Then
            ControlHandler.GetInstance.Me_PasteLabel(Clipboard.GetText(), Me)
        Else
            ControlHandler.GetInstance.Me_PasteDataControl(Me)
        End If
    End Sub

    Private Sub NoneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneToolStripMenuItem.Click
        ' The border menu items go through DisplayBorderStyle so the panel and the checkmarks
        ' update together.
        DisplayBorderStyle = BorderStyle.None
    End Sub

    Private Sub FixedSingleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixedSingleToolStripMenuItem.Click
        DisplayBorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub DToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DToolStripMenuItem.Click
        DisplayBorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub WidthToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthToolStripMenuItem.Click
        ' The current width is the default answer. An empty response (Cancel also returns "") or
        ' non-numeric text leaves it unchanged. A fractional entry is rounded on conversion, and
        ' values below MinimumSize (10) are raised to 10.
        Dim response As String = InputBox("Width", Name + ": Width", Width)
        If response <> "" Then
            If IsNumeric(response) Then
                Width = response
            End If
        End If
    End Sub

    Private Sub HeightToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeightToolStripMenuItem.Click
        Dim response As String = InputBox("Height", Name + ": Height", Height)
        If response <> "" Then
            If IsNumeric(response) Then
                Height = response
            End If
        End If
    End Sub

    Public Overridable Sub SetupContextMenu()
        ' The base version only records that setup ran.
        bContextMenuSetup = True
    End Sub

    ''' <summary>
    ''' A potential timer for use with object
    ''' resizing.
    ''' </summary>
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        ' Starts the timer only if it is not already running, so a burst of size changes produces
        ' one Me_Resize about 100 ms after the first change of the burst. Later changes start a
        ' new cycle.
        MyBase.OnSizeChanged(e)

        If resizeTimer IsNot Nothing AndAlso Not resizeTimer.Enabled Then
            resizeTimer.Start()
        End If

    End Sub

    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The timer is stopped first, so each start gives exactly one tick.
        If resizeTimer IsNot Nothing AndAlso resizeTimer.Enabled Then
            resizeTimer.Stop()
        End If

        Try
            ' Keeps the panel the same size as the control. Errors in this block are swallowed, so
            ' a failed resize does not escape the timer tick.
            If DisplayPanel.Width <> Me.Width Then
                DisplayPanel.Width = Me.Width
            End If

            If DisplayPanel.Height <> Me.Height Then
                DisplayPanel.Height = Me.Height
            End If

            If pSelectionFrame IsNot Nothing Then
                ' Redraws the frame at the new size in whatever style it currently has.
                pSelectionFrame.ReDraw(pSelectionFrame.sbs)
            End If

            Boundary = New Rectangle(0, 0, Me.Width, Me.Height)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BackgroundColorToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackgroundColorToolStripMenuItem1.Click
        ' The lambda sends the chosen color through the BackgroundColor setter, so it also
        ' cascades to children that take parent colors.
        PickColor(BackgroundColor, Sub(c) BackgroundColor = c)
    End Sub

    Private Sub ForegroundColorToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForegroundColorToolStripMenuItem1.Click
        PickColor(ForegroundColor, Sub(c) ForegroundColor = c)
    End Sub

    ''' <summary>
    ''' Used mostly for events, but TakeParentColors 
    ''' also ensures that the checked value has proper state.
    ''' </summary>
    Public Property TakeParentColors As Boolean
        Get
            Return bTakeParentColors
        End Get
        Set(ByVal value As Boolean)
            ' While on, the menu check is set and both manual color items are disabled. Turning it
            ' on copies the parent's colors at once through the setters, which also cascade to
            ' this object's own children. Turning it off keeps the current colors.
            bTakeParentColors = value
            TakeParentColorsToolStripMenuItem.Checked = bTakeParentColors
            BackgroundColorToolStripMenuItem1.Enabled = Not bTakeParentColors
            ForegroundColorToolStripMenuItem1.Enabled = Not bTakeParentColors

            If bTakeParentColors AndAlso ParentDisplayObject IsNot Nothing Then
                BackgroundColor = ParentDisplayObject.BackgroundColor
                ForegroundColor = ParentDisplayObject.ForegroundColor
            End If
        End Set
    End Property
    Private Sub TakeParentColorsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TakeParentColorsToolStripMenuItem.Click
        TakeParentColors = Not (TakeParentColors)
        TakeParentColorsToolStripMenuItem.Checked = TakeParentColors
    End Sub
    Private Sub BringToFrontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BringToFrontToolStripMenuItem.Click
        BringToFront()
    End Sub

    Private Sub SendToBackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendToBackToolStripMenuItem.Click
        SendToBack()
    End Sub

    Private Sub SetZOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetZOrderToolStripMenuItem.Click
        ' The prompt shows the valid range and the current index as its default. For example, a
        ' parent panel with 5 controls shows "(0 front; 4 back)". A parent is required, and empty
        ' or non-numeric input is ignored.
        Dim response As String = InputBox("Set Z-Index depth: " + vbCrLf + "(0 front; " + (ParentDisplayObject.DisplayPanel.Controls.Count - 1).ToString + " back)", Name + ": Z-Index", ParentDisplayObject.DisplayPanel.Controls.GetChildIndex(Me))
        If response <> "" Then
            If IsNumeric(response) Then
                ZOrder = response
            End If
        End If
    End Sub

    ''' <summary>
    ''' Determines if the object is being rendered in the front
    ''' of everything else.  Defaults to True.
    ''' </summary>
    Public Property InFront As Boolean
        Get
            Return (bInFront)
        End Get
        Set(ByVal value As Boolean)
            ' The flag picks BringToFront or SendToBack only when it is set. Later reorders do not
            ' update it, and Save writes the flag as stored.
            bInFront = value
            If bInFront Then
                BringToFront()
            Else
                SendToBack()
            End If
        End Set
    End Property
    Public Property Selected As SelectedType
        Get
            Return (bIsSelected)
        End Get
        Set(ByVal value As SelectedType)
            ' Acts only on an actual change. The leader gets a dark frame and a follower a light
            ' one; both are brought above the panel and stamped with the current time in
            ' LastClick.
            If bIsSelected <> value Then
                bIsSelected = value
                Select Case bIsSelected
                    Case SelectedType.NotSelected
                        pSelectionFrame.Visible = False
                    Case SelectedType.SelectedLeader
                        pSelectionFrame.ReDraw(SelectionFrame.SelectionBorderStyle.Dark)
                        pSelectionFrame.BringToFront()
                        pSelectionFrame.Visible = True
                        pSelectionFrame.LastClick = Date.Now
                    Case SelectedType.SelectedFollower
                        pSelectionFrame.ReDraw(SelectionFrame.SelectionBorderStyle.Light)
                        pSelectionFrame.BringToFront()
                        pSelectionFrame.Visible = True
                        pSelectionFrame.LastClick = Date.Now
                End Select

                ' Invalidate repaints the control so the new selection state shows at once.
                Me.Invalidate()
            End If
        End Set
    End Property

#End Region

End Class
