' Handles the screen editor's keyboard shortcuts and the copy and cut steps behind them. The
' KeyDown handler caches the screen once when arrow-key movement starts, then acts on the key.
' Arrows move or resize every captured control by the grid size. Ctrl+A captures all display
' objects in a container, Delete, Ctrl+C and Ctrl+X act on the master capture control, Ctrl+V
' pastes a tag label or copied controls, Ctrl+Z undoes and Ctrl+D turns debugging on. Copy and cut
' both serialize the captured controls into the shared CopyTable, record the paste style for a
' later paste, and enable the Paste menu items on the main form and every managed control.
Imports System.Resources
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports BeltadorCommunications.ModbusTCP
Imports MeldeNor
Imports TelraNix
Imports CalveVel
Imports BeltadorGlobal
Imports TorveTro
Imports BelvaZa
Imports BeltadorLookup
Imports PriveTra
Imports MibeNix
Imports CytaLio
Imports TormeMex
Imports BeltadorTag
Imports FontAwesome.Sharp
Imports JumpListHelpers
Imports Microsoft.Web.WebView2.Core
Partial Public Class ControlHandler
    ''' <summary>
    ''' Modifier state is read from My.Computer.Keyboard, not from e.Modifiers. The key is marked
    ''' handled at the end, but branches that use Exit Sub return without setting e.Handled.
    ''' </summary>
    Private Async Sub ControlHandler_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Right, Keys.Down, Keys.Up, Keys.Left
                'Check to see if this is the start of the movement caching

                If Me.keyMovementStarted = False Then
                    ' The flag stays True after this, so repeated or held arrow keys cache the
                    ' screen only once. Nothing in this handler clears it.
                    keyMovementStarted = True
                    'Cache the screen data
                    CacheScreenData($"Keyboard Control Change - {e.KeyCode.ToString}")
                End If

        End Select
        ' Arrow keys are matched in both Select blocks, so the cache above is always taken before
        ' the first move or resize is applied.
        Select Case e.KeyCode
            Case Keys.Z
                If My.Computer.Keyboard.CtrlKeyDown Then
                    UndoLastAction()

                End If

            Case Keys.D
                If My.Computer.Keyboard.CtrlKeyDown Then
                    ' This only switches debugging on for controls being edited. There is no
                    ' branch here that switches it off again.
                    For Each ctlObject In ManagedControls.Values
                        If ctlObject.Editing = True AndAlso ctlObject.Debugging = False Then
                            ctlObject.Debugging = True

                        End If

                    Next

                End If

            Case Keys.A
                If Not My.Computer.Keyboard.CtrlKeyDown Then
                    Exit Select

                End If

                ' The container whose children get selected is the main form when nothing is
                ' captured, otherwise the master capture control. It is read before the list is
                ' cleared, so the old selection still decides the container.
                Dim objCapturedControl As DisplayObject

                'Use the first control on the list, if
                'there are controls on the list.
                'Use the form itself, if there are not
                'any controls on the list
                If Me.CaptureControlList.Count = 0 Then
                    objCapturedControl = frmMasterForm
                Else
                    objCapturedControl = Me.MasterCaptureControl

                End If

                Me.ClearCaptureControlList()

                'Add all objects on the form to the capture control list
                For Each objControl As Control In objCapturedControl.DisplayPanel.Controls
                    ' Only direct DisplayObject children of the panel are added. Other control
                    ' types are skipped, and objects nested deeper are not visited.
                    If TypeOf objControl Is DisplayObject Then Me.AddToCaptureControlList(objControl)
                Next

                ShadowHolder = objCapturedControl.DisplayPanel

            Case Keys.Up

                ' Shift+Up grows the control upward while its bottom edge stays put. With a grid
                ' of 10, Y 100 and height 50 become Y 90 and height 60, and the bottom stays at
                ' 150.
                If My.Computer.Keyboard.ShiftKeyDown AndAlso Not My.Computer.Keyboard.CtrlKeyDown Then
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Size = New Size(.Width, .Height + Me.iGridSize)
                            .Location -= New Point(0, Me.iGridSize)
                        End With
                    Next
                ElseIf My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown Then
                    ' Shift+Ctrl+Up keeps the top edge and pulls the bottom edge up. Height 50
                    ' becomes 40 with Y unchanged, so the bottom moves from 150 to 140.
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Size = New Size(.Width, .Height - Me.iGridSize)
                        End With
                    Next
                Else
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Location = New Point(.Location.X, .Location.Y - Me.iGridSize)

                        End With
                    Next
                End If

            Case Keys.Down
                ' Shift+Down grows the control at its bottom edge, leaving Location unchanged.
                If My.Computer.Keyboard.ShiftKeyDown AndAlso Not My.Computer.Keyboard.CtrlKeyDown Then
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Size = New Size(.Width, .Height + Me.iGridSize)
                        End With
                    Next
                ElseIf My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown Then
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            ' Shift+Ctrl+Down shrinks the control from the top, so the bottom edge
                            ' stays fixed. A control already at its minimum height ends the whole
                            ' handler at once, and any controls after it in the list are not
                            ' resized.
                            If .Height = .MinimumSize.Height Then Exit Sub
                            .Size = New Size(.Width, .Height - Me.iGridSize)
                            .Location += New Point(0, Me.iGridSize)
                        End With
                    Next
                Else
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Location = New Point(.Location.X, .Location.Y + Me.iGridSize)

                        End With
                    Next

                End If

            Case Keys.Left
                ' Shift+Left widens the control to the left while its right edge stays. X 200 and
                ' width 80 become X 190 and width 90, keeping the right edge at 280.
                If My.Computer.Keyboard.ShiftKeyDown AndAlso Not My.Computer.Keyboard.CtrlKeyDown Then
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Size = New Size(.Width + Me.iGridSize, .Height)
                            .Location -= New Point(Me.iGridSize, 0)
                        End With
                    Next
                ElseIf My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown Then
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Size = New Size(.Width - Me.iGridSize, .Height)
                        End With
                    Next
                Else
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Location = New Point(.Location.X - Me.iGridSize, .Location.Y)
                        End With
                    Next

                End If

                e.Handled = True

            Case Keys.Right
                If My.Computer.Keyboard.ShiftKeyDown AndAlso Not My.Computer.Keyboard.CtrlKeyDown Then
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Size = New Size(.Width + Me.iGridSize, .Height)
                        End With
                    Next
                ElseIf My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown Then
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            ' As with Down, a control at its minimum width stops the handler for
                            ' the rest of the selection. Otherwise width shrinks from the left and
                            ' the right edge stays fixed.
                            If .Width = .MinimumSize.Width Then Exit Sub
                            .Size = New Size(.Width - Me.iGridSize, .Height)
                            .Location += New Point(Me.iGridSize, 0)
                        End With
                    Next
                Else
                    For Each objCapturedControl In Me.CaptureControlList
                        With objCapturedControl
                            .Location = New Point(.Location.X + Me.iGridSize, .Location.Y)
                        End With
                    Next

                End If

                e.Handled = True

            Case Keys.Delete
                ' Only the master capture control is passed to the delete routine, together with
                ' the True flag.
                If CaptureControlList.Count = 0 Then Exit Sub
                Me_DeleteControl(MasterCaptureControl, True)

            Case Keys.C
                If My.Computer.Keyboard.CtrlKeyDown Then
                    If CaptureControlList.Count = 0 Then Exit Sub
                    Me_CopyDataControl(MasterCaptureControl)

                End If

            Case Keys.V
                If My.Computer.Keyboard.CtrlKeyDown Then
                    ' Pasting needs a single target: the form when nothing is captured, or the one
                    ' captured control. Any larger selection returns without pasting.
                    If CaptureControlList.Count > 1 Then Exit Sub

                    'Try pasting a label
                    If TagHandler.TagExists(Clipboard.GetText) = True Then
                        ' If the clipboard text names an existing tag, it becomes a label on the
                        ' form, or on the captured control when that control accepts pastes.
                        If CaptureControlList.Count = 0 Then
                            Me_PasteLabel(Clipboard.GetText, frmMasterForm)

                        ElseIf CaptureControlList(0).Pastable = True Then
                            Me_PasteLabel(Clipboard.GetText, CaptureControlList(0))

                        End If

                    End If

                    ' The label branch above does not leave the Select, so one Ctrl+V can paste
                    ' both a tag label and the copied controls.
                    If CopyTable.Rows.Count = 0 Then Exit Sub

                    LastContextMenuPoint = New Point(0, 0)

                    'Put a new object down
                    If CaptureControlList.Count = 0 Then
                        Me_PasteDataControl(frmMasterForm)
                    Else
                        ' A non-pastable target leaves with Exit Select rather than Exit Sub, so
                        ' the key is still marked handled below.
                        If CaptureControlList(0).Pastable = False Then Exit Select
                        Me_PasteDataControl(CaptureControlList(0))

                    End If

                End If

            Case Keys.X
                If My.Computer.Keyboard.CtrlKeyDown Then
                    If CaptureControlList.Count = 0 Then Exit Sub
                    Me_CutDataControl(MasterCaptureControl)

                End If

            ' Ctrl+S is the main window's SaveScreen (Form1_KeyDown), on the same KeyDown.

        End Select


        'Flag Event Handled
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Rebuilds CopyTable from the current capture list, not only from the control passed in. A
    ''' paste reads it later, together with ePasteStyle.
    ''' </summary>
    Public Async Sub Me_CopyDataControl(ctlState As DisplayObject)

        ePasteStyle = PasteStyle.Copy
        'Erase the pointer to the clipboard
        Clipboard.Clear()
        ' The system clipboard is cleared. The copied controls are held only in CopyTable, which
        ' the Ctrl+V branch checks for rows.
        CopyTable.Clear()

        'Fill the datatable with all of the other controls
        For Each capObject In CaptureControlList

            ' An object is left out when IsParentDisplayObject returns True for it against any
            ' other captured object. The outer loop then moves on without serializing it.
            Dim skip As Boolean = False
            For Each otherObject As DisplayObject In CaptureControlList
                If capObject Is otherObject Then Continue For

                If IsParentDisplayObject(capObject, otherObject) = True Then
                    skip = True
                    Exit For
                End If

            Next

            If skip Then Continue For

            Dim dt = Me.CopyTable
            ' Each object's generated data set supplies its DisplayObject table. Merge adds those
            ' rows to CopyTable, so the table collects every object that was not skipped.
            Dim dset = Await Me.GenerateScreenDataSet(capObject)
            dt.Merge(dset.Tables("DisplayObject"))
        Next

        ' Paste stays disabled until the first copy or cut. After that, bPasteEnabled keeps these
        ' menu updates from running again.
        If Not bPasteEnabled Then
            bPasteEnabled = True
            frmMasterForm.PasteToolStripMenuItem.Enabled = bPasteEnabled
            For Each ctlObject In ManagedControls.Values
                ctlObject.PasteToolStripMenuItem.Enabled = bPasteEnabled

            Next

        End If

    End Sub
    ''' <summary>
    ''' Serializes the selection exactly as copy does, but records PasteStyle.Cut. The captured
    ''' controls are not removed here.
    ''' </summary>
    Public Async Sub Me_CutDataControl(ctlState As DisplayObject)

        'Erase the pointer to the clipboard
        Clipboard.Clear()
        ' A later paste reads ePasteStyle to tell this cut apart from a copy, since both fill
        ' CopyTable the same way.
        ePasteStyle = PasteStyle.Cut
        CopyTable.Clear()

        'Fill the Datatable with all of the other controls
        For Each capObject In CaptureControlList

            Dim skip As Boolean = False
            For Each otherObject As DisplayObject In CaptureControlList
                If capObject Is otherObject Then Continue For

                If IsParentDisplayObject(capObject, otherObject) = True Then
                    skip = True
                    Exit For
                End If

            Next

            If skip Then Continue For

            Dim dt = Me.CopyTable
            Dim dset = Await Me.GenerateScreenDataSet(capObject)
            dt.Merge(dset.Tables("DisplayObject"))
        Next
        If Not bPasteEnabled Then
            bPasteEnabled = True
            frmMasterForm.PasteToolStripMenuItem.Enabled = bPasteEnabled
            frmMasterForm.PasteToolStripMenuItem.Enabled = bPasteEnabled
            For Each ctlObject In ManagedControls.Values
                ctlObject.PasteToolStripMenuItem.Enabled = bPasteEnabled

            Next

        End If

    End Sub
End Class
