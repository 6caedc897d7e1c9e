Imports System.Timers
Imports BeltadorDisplayObjects
Imports System.ComponentModel
Imports TorveTro
Imports System.Xml.Serialization
Imports SeldaVex.Styling
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports System.Reflection
Imports System.Collections.Concurrent
Imports SeldaVex.TagListSource
Imports System.Threading

Partial Public Class ControlHandler
    Inherits Object
#Region "Singleton Implementation"

    Private Shared _TheOneAndOnly As ControlHandler

    ''' <summary>
    ''' Only the first call creates the instance. Later calls ignore frmMaster and return the
    ''' existing handler.
    ''' </summary>
    Public Shared Function GetInstance(ByVal frmMaster As DisplayObject) As ControlHandler
        If _TheOneAndOnly Is Nothing Then
            _TheOneAndOnly = New ControlHandler(frmMaster)
        End If
        Return _TheOneAndOnly
    End Function

    ''' <summary>
    ''' Returns Nothing until the overload that takes a master form has run once.
    ''' </summary>
    Public Shared Function GetInstance() As ControlHandler
        Return _TheOneAndOnly
    End Function

    ''' <summary>
    ''' Holds undo snapshots, oldest first. Each one is tagged with the action that caused it.
    ''' </summary>
    Friend Shared CachedDataSet As New LinkedList(Of Tuple(Of String, DataSet))

    Public WithEvents RefreshTimer As Timers.Timer

#End Region

    ''' <summary>
    ''' Triggers when a control is added or removed to the CaptureControlList property.  This allows for the possibility that the MasterForm may process control changes to the capture list differently than that of it's parent controlHandler
    ''' </summary>
    Public Event CaptureListChanged As CaptureListChangedEventHandler

    Private assembly As Assembly
    Private methods As Dictionary(Of String, System.Reflection.MethodInfo)
    Private CreateDictionary As Dictionary(Of String, Func(Of DataTable, DisplayObject))

    'the actual MasterForm that holds this particular copy of the ControlHandler
    Private frmMasterForm As DisplayObject

    ''' <summary>
    ''' The original DOT.NET based screen save format
    ''' Binary not legacy...binary is for when performance matters most
    ''' </summary>
    Private Const sc_Screens_BinaryFormat As String = "*.screen"

    Private Const HTCAPTION As Integer = 2
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1

    Private bSafteyMode As Boolean = False

    Private MouseDragging As Boolean = False
    Private shadowGrip As Point
    Private keyMovementStarted As Boolean = False
    Private pStartMove As Point
    Private pEndMove As Point

    REM if this handler represents the MasterScreen, then these controls may be 'integrated' into the Design
    '''' <summary>
    '''' The Panel reference to the BeltadorOperatorBox instance
    '''' </summary>
    Private doOperatorBox As BeltadorOperatorBox = Nothing
    ''' <summary>
    ''' The Panel reference to the BeltadorScannerBox instance
    ''' </summary>
    Private doScannerBox As BeltadorScannerBox = Nothing
    ''' <summary>
    ''' Setting for what timer value (in seconds) to disable the scanner after
    ''' </summary>
    Private iScanner_DisableWaitTimer As Integer = 5

    REM this handler represents the MasterScreen, then these object are created to represent the ToolTips while in Edit Mode
    Private pShadow As DoubleBufferedPanel
    Private ShadowHolder As Control = Nothing

    Friend WithEvents TagHandler As TagHandler

    Private bCrossSelectionEnabled As Object = False
    Private bDragEnabled As Object = True
    Public Property CrossSelectionEnabled As Boolean
        Get
            Return bCrossSelectionEnabled
        End Get
        Set(value As Boolean)
            bCrossSelectionEnabled = value
        End Set
    End Property

    Private bEditMode As Object = False

    ''' <summary>
    ''' Leaving edit mode empties the capture list before SetToUnEdit runs.
    ''' </summary>
    Public Property EditMode As Boolean
        Get
            Return bEditMode
        End Get
        Set(value As Boolean)
            bEditMode = value

            If bEditMode Then
                Call SetToEdit()
            Else
                CaptureControlList.Clear()
                Call SetToUnEdit()
            End If
        End Set
    End Property

    Private LastContextMenuPoint As Point

    Private iNameNumber As Integer = 0

    Private rSelectionArea As New Rectangle()

    Friend ManagedControls As ConcurrentDictionary(Of String, DisplayObject)
    Private CaptureControlList As BindingList(Of DisplayObject)

    Public Property SafteyMode As Boolean
        Get
            Return bSafteyMode
        End Get
        Set(value As Boolean)
            bSafteyMode = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a new GUID string each time. It does not read or change iNameNumber.
    ''' </summary>
    Public ReadOnly Property NextNameNumber As String
        Get
            Return System.Guid.NewGuid.ToString
        End Get
    End Property

    Private CopyTable As New DataTable("DisplayObject")

    Private iGridSize As Integer = 10
    Public Property GridSize As Integer
        Get
            Return iGridSize
        End Get
        Set(value As Integer)
            iGridSize = value
        End Set
    End Property

    Public Property Scanner_DisableWaitTime As Integer
        Get
            Return iScanner_DisableWaitTimer
        End Get
        Set(value As Integer)
            iScanner_DisableWaitTimer = value
        End Set
    End Property

    Private ePasteStyle As Object = PasteStyle.Copy

    Private bPasteEnabled As Object = True
    Public Property MasterForm As DisplayObject
        Get
            Return frmMasterForm
        End Get
        Set(value As DisplayObject)
            ' value must not be Nothing, because the next line dereferences it to push the current
            ' paste state onto the new master form.
            frmMasterForm = value
            frmMasterForm.PasteToolStripMenuItem.Enabled = bPasteEnabled
        End Set
    End Property

    Public DrawGrid = False

    Private ScreensCache As Dictionary(Of String, List(Of String))

    Public Property OperatorBox As BeltadorOperatorBox
        Get
            Return doOperatorBox
        End Get
        Set(value As BeltadorOperatorBox)
            ' if there was another OperatorBox, remove it from the ControlHandler management list
            If Not doOperatorBox Is Nothing Then
                ' Remove disposes the current OperatorBox and sets the field to Nothing, so it
                ' must run before the field is reassigned.
                Me.Remove(doOperatorBox)
            End If

            doOperatorBox = value

            ' The box is added with no capture and no undo snapshot. value must not be Nothing,
            ' because Add reads its Location.
            Me.Add(doOperatorBox, False, False)
        End Set
    End Property

    Public Property ScannerBox As BeltadorScannerBox
        Get
            Return doScannerBox
        End Get
        Set(value As BeltadorScannerBox)
            ' if there was another ScannerBox, remove it from the ControlHandler management list
            If Not doScannerBox Is Nothing Then
                ' Remove disposes the current ScannerBox and sets the field to Nothing, so it must
                ' run before the field is reassigned.
                Me.Remove(doScannerBox)
            End If

            doScannerBox = value

            Me.Add(doScannerBox, False, False)
        End Set
    End Property

    Protected Sub New(ByVal frmMaster As DisplayObject)
        MyBase.New()

        Me.TagHandler = TagHandler.GetInstance

        'initialize all collections needed to manage Control's in this instance
        ManagedControls = New ConcurrentDictionary(Of String, DisplayObject)
        Me.CaptureControlList = New BindingList(Of DisplayObject)

        ' Assigned through the property so the paste menu state is applied to the master form.
        MasterForm = frmMaster

        Randomize()
        If frmMainScreen.Exists Then
            StyleManager.ReadStyleSheet()
        End If
        ' RefreshTimer is an instance field, so it is always Nothing at this point.
        If RefreshTimer Is Nothing Then
            ' Interval of 200 ms.
            RefreshTimer = New Timers.Timer(200)
            ' With no synchronizing object, Elapsed is raised on a thread-pool thread, not the UI
            ' thread.
            RefreshTimer.SynchronizingObject = Nothing
            AddHandler RefreshTimer.Elapsed, AddressOf TagHandler.GetInstance.OnTagRefreshTimer
            RefreshTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Get the list containing all instance the 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Set as Public ReadOnly</remarks>
    Public Function GetCaptureControlList() As BindingList(Of DisplayObject)
        Return CaptureControlList
    End Function

#Region "subs and functions"

    Public Sub Add(ByVal doNew As DisplayObject, Optional ByVal capture As Boolean = False, Optional ByVal CreateUndoState As Boolean = True)
        ' up some of the logic related to adding new items to the MasterForm

        If CreateUndoState Then
            ' The snapshot is not awaited. Add carries on while the DataSet is built.
            CacheScreenData($"Add {doNew.GetType().Name}")

        End If
        ' typically, when adding a new object, then adding it to the list of ManagedControls

        Dim iDepth As Integer = 0
        Dim doAncestor As DisplayObject = doNew

        ' Counts the parent levels up to the master form. A direct child of the master form gives
        ' 1. If the chain never reaches the master form, the count is the full chain length.
        While (Not doAncestor Is Nothing)
            doAncestor = doAncestor.ParentDisplayObject
            iDepth += 1

            If doAncestor Is frmMasterForm Then
                Exit While
            End If

        End While

        ' Objects nested deeper than 23 levels are dropped silently. No undo entry is removed and
        ' no event is raised.
        If iDepth > 23 Then
            Exit Sub
        End If


        ' need to snap the added item to the current grid point
        ' (basically, need to translate the cordinates of the display object to be upperleft corner of the grid cell that the
        ' display object is under)
        doNew.Location = PointToGrid(doNew.Location)

        ' ParentDisplayObject must already be set. It is the object that receives the new child.
        doNew.ParentDisplayObject.Add(doNew)

        doNew.PasteToolStripMenuItem.Enabled = bPasteEnabled

        'If capture additions are enabled, then add the controls to the list of CaptureControls to managed events
        ' if the parent of the DisplayObject is also Captured, then this can result in 2 events being processed for the same 
        '   original mouse click

        ' if a managed control event is being handling, then it should be ignored


        ManagedControls.TryAdd(doNew.Name, doNew)

        doNew.InFront = doNew.InFront
        doNew.Visible = True
        ' Gives the object its first values before tag update events start reaching it.
        doNew.UpdateValues(Nothing)

        doNew.Selected = DisplayObject.SelectedType.NotSelected

        'frmOwner may not be an actual MasterForm.  It may instead be a system form or a PrintForm (which may or may not be displayed)

        'create ToolTips for the new control, and other UI similar features like modify dialogs (if defined) and similar (on hover/click) items
        If bEditMode Then
            Call AddEditEvents(doNew)
        End If

        ' Remove takes this handler off again. An object added twice gets two subscriptions.
        AddHandler TagHandler.GetInstance.TagValueUpdatedEvent, AddressOf doNew.UpdateValues

        If capture = True Then
            ' If we want the controls added to automatically add the created item to the list of CapturedControls then do so here
            AddToCaptureControlList(doNew)
            ' Used as the shadow container for the parent panel of the newly captured object.
            ShadowHolder = doNew.ParentDisplayObject.DisplayPanel

        End If

    End Sub

    Public Sub Remove(ByVal doOld As DisplayObject)
        ' up some of the logic related to adding new items to the MasterForm
        ' the correct combination  form and RemoveHandler displayObject.UpdateTagValue
        ' need to remove from the ControlHandler.ManagedControl Panel collection
        ' the correct version of .TagValueUpdate tht from the m_frmOwner based class
        ' but need to also remove VALUE update handlers for ALL controls that are ONLY visible 
        ' when the actual control itself is selected
        ' so the tool tips for DisplayObjects need to be moved into Tag accessible properties
        ' or handled seperately, where its handlers are created and removed from here and the
        ' control is both added and removed from the appropriate containers in the MasterForm

        RemoveHandler TagHandler.GetInstance.TagValueUpdatedEvent, AddressOf doOld.UpdateValues


        'mainly used to update the UI to get rid of 'leftover' elements which have been disposed but still appear to be visible
        Application.DoEvents()

        ' Objects that are already disposed or being disposed are skipped. Their tag handler has
        ' still been removed above.
        If Not doOld Is Nothing AndAlso Not doOld.IsDisposed AndAlso Not doOld.Disposing Then
            Try

                'remove child display objects here (this is a kuldge...because of an apparent bug with the tags on the underlying obejct ....)
                Dim lchildren As New List(Of DisplayObject)

                ' Children are gathered first because Remove changes the Controls collection being
                ' enumerated. Only direct DisplayObjects, and those directly on a TabControl's
                ' pages, are collected.
                For Each itm As Control In doOld.DisplayPanel.Controls
                    If TypeOf itm Is DisplayObject Then
                        lchildren.Add(itm)
                    ElseIf TypeOf itm Is TabControl Then
                        For Each tbpg As TabPage In CType(itm, TabControl).TabPages
                            For Each child As Control In tbpg.Controls
                                If TypeOf child Is DisplayObject Then
                                    lchildren.Add(child)
                                End If
                            Next
                        Next
                    End If
                Next


                ' Each child is removed recursively, which disposes it, before it is taken out of
                ' the panel.
                For Each Child As Control In lchildren
                    Me.Remove(Child)
                    doOld.DisplayPanel.Controls.Remove(Child)
                Next
                lchildren.Clear()
                lchildren = Nothing

                doOld.Editing = False

                'remove control from its DisplayPanel property (in the case of DialogControl...the Form for the Dialog
                If Not doOld.ParentDisplayObject Is Nothing Then
                    doOld.ParentDisplayObject.DisplayPanel.Controls.Remove(doOld)
                End If

                ' first remove it from the capture controls list (if it happens to be selected for edit capture)
                Me.CaptureControlList.Remove(doOld)
                ' Repeats until no entry with this name remains.
                While Me.ManagedControls.Keys.Contains(doOld.Name)
                    Me.ManagedControls.TryRemove(doOld.Name, doOld)

                End While

                ' Disposes the box held in the field, which is the object being removed when the
                ' OperatorBox setter calls this.
                If TypeOf doOld Is BeltadorOperatorBox Then
                    Me.doOperatorBox.Dispose()
                    Me.doOperatorBox = Nothing
                End If

                If TypeOf doOld Is BeltadorScannerBox Then
                    Me.doScannerBox.Dispose()
                    Me.doScannerBox = Nothing
                End If

                ' iNameNumber is not used to build names. NextNameNumber returns GUIDs.
                iNameNumber -= 1

                ' Edit events are detached before Dispose so no handler outlives the control.
                Me.RemoveEditEvents(doOld)

                doOld.Dispose()
                doOld = Nothing
            Catch eX As Exception
                Dim lstrErr As String = eX.Message & ControlChars.NewLine & eX.StackTrace

            End Try

        End If

    End Sub

    Public Sub Clear(Optional CreateUndoState As Boolean = False)
        'need to remove ALL controls from the display panel INCLUDING child containers, remove events for each associated control and then finally remove
        '   the controls entirely from the ControlHandler

        'The suggested plan as of now is to 
        ' A. disable the timer that is resolving Tags
        ' B. Add events to remove items from the ManagedControls collection as they are removed from thier respective parent containers
        ' C. Remove child objects from parent's displaypanel property when the parent's displaypanel is NOT null (closed/disposed)
        '           - this is in case the parent is closed, the children may not be (incase there are external references to this control
        ' D. re-enable the Timer
        If Not Me.RefreshTimer Is Nothing Then
            ' Stopping the refresh keeps tag updates from reaching controls while they are being
            ' removed.
            Me.RefreshTimer.Stop()
            Application.DoEvents()
        End If

        If CreateUndoState Then
            ' Taken on this thread before the removal below, so it holds the whole screen.
            ControlHandler.CacheScreenData("Clear Screen")
        End If

        Try
            ' Exiting here skips the timer restart at the end, so the refresh timer stays stopped.
            If frmMasterForm Is Nothing OrElse frmMasterForm.GetDisplayPanel Is Nothing Then
                Exit Sub
            End If

            ' A VB array bound is the upper index, so 5 controls give 6 slots. The extra slot
            ' stays Nothing and fails the TypeOf test.
            Dim lctls(Me.frmMasterForm.GetDisplayPanel.Controls.Count) As Control

            ' Removal works from this copy because Remove changes the panel's Controls while it
            ' runs.
            frmMasterForm.GetDisplayPanel.Controls.CopyTo(lctls, 0)

            For Each ctl In lctls
                If TypeOf ctl Is DisplayObject Then
                    Remove(ctl)
                End If
            Next

            'Remove all managedcontrols (not sure this is required)
            Me.ManagedControls.Clear()

            'potential memory leak here...(if items that are not disposed are left outside of the MasterForm or Operator or Similar objects???
            frmMasterForm.GetDisplayPanel.Controls.Clear()

            'try to enable clean deallcaotion of objects to their managed caches...
            GC.Collect()

        Catch ex As Exception

        End Try

        'just before normally ending the sub, re-enable the timers
        If Not RefreshTimer Is Nothing Then
            ' Restarted after both normal completion and a caught exception.
            RefreshTimer.Start()
        End If

    End Sub

    ''' <summary>
    ''' Returns the object with the matching .Name property from the ManagedControls property of the ControlHandler class.  Returns 'nothing' if not found
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDisplayObject(name As String) As DisplayObject
        ' The master form is checked first. Matching ignores case using the current culture, which
        ' is why the dictionary is scanned instead of looked up by key.
        If frmMasterForm.Name.Equals(name, StringComparison.CurrentCultureIgnoreCase) Then
            Return frmMasterForm
        Else
            For Each objDo In Me.ManagedControls.Values
                If objDo.Name.Equals(name, StringComparison.CurrentCultureIgnoreCase) Then
                    Return objDo
                End If
            Next
        End If

        Return Nothing
    End Function

    Friend Shared CacheLock As Object = New Object()


#End Region

End Class
