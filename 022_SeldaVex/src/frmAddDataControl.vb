' Lets the user pick a control type by name and builds a new control of that type at a chosen
' point on a chosen parent, then hands it to the shared ControlHandler. A caller sets
' NewControlParent and NewControlLocation, after which btnCreate_Click fills a one-row creation
' DataTable for the picked type, calls that type's Create, runs any setup dialog for tags, states,
' text or graph design, and registers the result. Choosing a manual operation instead swaps in a
' second list of user-initiated operations, and ManualOperationAdd_Click does the creation from
' there. The bInSecondary flag, set by DoSecondary and LeaveSecondary, decides which view is
' showing and what the Close button does.
Imports BeltadorManualOperations
Imports AlveZa
Imports MeldeNor
Imports BeltadorMessaging
Imports JumpListHelpers
Imports System.Windows.Forms

Public Class frmAddDataControl

    ''' <summary>
    ''' Top-left position copied into the "x" and "y" creation fields of each new control except the
    ''' OperatorBox; it must be set through NewControlLocation before the user creates anything.
    ''' </summary>
    Private pNewControlLocation As Point
    ''' <summary>
    ''' Parent whose Name goes into the "parent" creation field. Most creation paths read it with no
    ''' Nothing check, so a caller must assign NewControlParent before Create is clicked or the form
    ''' throws.
    ''' </summary>
    Private doNewControlParent As DisplayObject
    ''' <summary>
    ''' Second list, shown in place of lbAvaibleControls while the user picks a manual operation; it
    ''' is filled only in the BeltadorManualOperation case.
    ''' </summary>
    Private SecondaryListBox As New ListBox
    Private SecondaryCreateButton As New Button
    ''' <summary>
    ''' True while the secondary list and button are showing; btnClose_Click reads it to decide
    ''' between going back and closing the form. Only DoSecondary and LeaveSecondary change it.
    ''' </summary>
    Private bInSecondary As Boolean = False
    ''' <summary>
    ''' Shared ControlHandler that supplies name numbers and receives the created controls; it also
    ''' holds the single OperatorBox and ScannerBox.
    ''' </summary>
    Private ch As ControlHandler = ControlHandler.GetInstance

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PopulateListBox()
        ' The list must be filled before SelectedIndex is set to 0, because setting index 0 on an
        ' empty ListBox throws. Preselecting the first entry lets Create work without a click.
        lbAvaibleControls.SelectionMode = SelectionMode.One
        lbAvaibleControls.SelectedIndex = 0

        ' The secondary list and button take the same size and position as the primary ones, so
        ' they sit exactly on top of them and only visibility decides which pair the user sees.
        SecondaryListBox.Size = lbAvaibleControls.Size
        SecondaryListBox.Location = lbAvaibleControls.Location
        SecondaryCreateButton.Text = "Create"
        SecondaryCreateButton.Size = btnCreate.Size
        SecondaryCreateButton.Location = btnCreate.Location
        ' Added to the form's Controls so they are shown on the form and disposed with it.
        Me.Controls.Add(SecondaryListBox)
        Me.Controls.Add(SecondaryCreateButton)
        ' Starts in the primary view: hides the secondary pair and sets bInSecondary to False.
        LeaveSecondary()

    End Sub

    ''' <summary>
    ''' The strings added here are the keys matched by the Select Case in btnCreate_Click, so a new
    ''' entry needs a Case with the identical spelling or picking it does nothing. Some entries
    ''' differ from the class they build: "IOSwitch" creates a VirtualButton and
    ''' "BeltadorMultiStateAnimatedImage" creates a BeltadorAnimatedMultistateImage.
    ''' </summary>
    Private Sub PopulateListBox()
        lbAvaibleControls.Items.Add("BeltadorButton")
        lbAvaibleControls.Items.Add("BeltadorGauge")
        lbAvaibleControls.Items.Add("BeltadorGraphControl")
        lbAvaibleControls.Items.Add("BeltadorImage")
        lbAvaibleControls.Items.Add("IOSwitch")
        lbAvaibleControls.Items.Add("BeltadorLabel")
        lbAvaibleControls.Items.Add("BeltadorManualOperation")
        lbAvaibleControls.Items.Add("BeltadorMessage")
        lbAvaibleControls.Items.Add("BeltadorMultistateButton")
        lbAvaibleControls.Items.Add("BeltadorMultistateLabel")
        lbAvaibleControls.Items.Add("BeltadorMultiStateAnimatedImage")
        lbAvaibleControls.Items.Add("BeltadorMultiStatePanel")
        lbAvaibleControls.Items.Add("BeltadorOperatorBox")
        lbAvaibleControls.Items.Add("BeltadorProgressBar")
        lbAvaibleControls.Items.Add("BeltadorProgressCircle")
        lbAvaibleControls.Items.Add("BeltadorScannerBox")
        lbAvaibleControls.Items.Add("BeltadorShapedStateDisplay")
        lbAvaibleControls.Items.Add("BeltadorSliderBar")
        lbAvaibleControls.Items.Add("BeltadorStepPanel")
        lbAvaibleControls.Items.Add("BeltadorTabPanel")
        lbAvaibleControls.Items.Add("BeltadorTimeBar")
        lbAvaibleControls.Items.Add("BeltadorTrackBar")
        lbAvaibleControls.Items.Add("BeltadorWireTestMultiState")
        lbAvaibleControls.Items.Add("DisplayObject")
        lbAvaibleControls.Items.Add("ReadDisplayObject")
        lbAvaibleControls.Items.Add("BeltadorWorkOrderDisplay")
    End Sub

    ''' <summary>
    ''' Point where the new control should end up
    ''' </summary>
    Public Property NewControlLocation() As Point
        Get
            Return pNewControlLocation
        End Get
        Set(ByVal value As Point)
            pNewControlLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Control on which the new control will live
    ''' </summary>
    Public Property NewControlParent() As DisplayObject
        Get
            Return doNewControlParent
        End Get
        Set(ByVal value As DisplayObject)
            doNewControlParent = value
        End Set
    End Property

    ''' <summary>
    ''' Return to initial stage
    ''' </summary>
    ''' <remarks>Used to close secondary menus</remarks>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' In the secondary view Close returns to the control list instead of closing, so one
        ' button serves as both Back and Close. Leaving this way keeps the
        ' ManualOperationAdd_Click handlers attached, which the manual-operation case copes with
        ' by removing them before adding them again.
        If bInSecondary Then
            LeaveSecondary()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Create a new control
    ''' </summary>
    ''' <remarks>This is the standard way to add a new control on the fly.  Each time you add a new control an instance of that control type needs to be added in a case</remarks>
    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click, lbAvaibleControls.DoubleClick
        ' Also runs on a double-click of the list. Each case follows the same steps: take a
        ' one-row DataTable from the type's CreationFields, write controltype, name, parent, x and
        ' y into row 0, build the control with Create, run any setup dialog, then register it with
        ' ch. If no case matches the selected item, nothing happens.
        Select Case lbAvaibleControls.SelectedItem
            Case "DisplayObject"
                Dim dt As DataTable = DisplayObject.CreationFields
                dt.Rows(0).Item("controltype") = "DisplayObject"
                ' The name is the type text, a hyphen and the handler's next name number; for
                ' example, a number of 12 gives "DisplayObject-12".
                dt.Rows(0).Item("name") = "DisplayObject-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim dobj As DisplayObject = DisplayObject.Create(dt)
                ch.Add(dobj, True, True)
            Case "BeltadorMultiStateAnimatedImage"
                Dim dt As DataTable = BeltadorAnimatedMultistateImage.CreationFields
                ' The controltype and name use the class spelling BeltadorAnimatedMultistateImage,
                ' not the list text that selected this case.
                dt.Rows(0).Item("controltype") = "BeltadorAnimatedMultistateImage"
                dt.Rows(0).Item("name") = "BeltadorAnimatedMultistateImage-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim ami As BeltadorAnimatedMultistateImage = BeltadorAnimatedMultistateImage.Create(dt)
                ch.Add(ami, True, True)
            Case "BeltadorOperatorBox"
                ' Only one OperatorBox may exist. When ch already holds one, a MessageDisplay is
                ' built with the notice and the sub exits before any DataTable is filled.
                If Not ch.OperatorBox Is Nothing Then
                    Dim m As New MessageDisplay("Cannot create another OperatorBox", theme:=Theme.Themes.Informative, buttons:=ButtonType.Okay)
                    Exit Sub
                End If
                Dim dt As DataTable = BeltadorOperatorBox.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorOperatorBox"
                dt.Rows(0).Item("name") = "BeltadorOperatorBox-" & ch.NextNameNumber
                ' The OperatorBox ignores NewControlParent and NewControlLocation. It always goes
                ' on the master form at x 0, with y set so its bottom edge meets the form's
                ' bottom: a form height of 800 and a default height of 120 in the creation fields
                ' give a y of 680.
                dt.Rows(0).Item("parent") = ch.MasterForm.Name
                dt.Rows(0).Item("x") = 0
                dt.Rows(0).Item("y") = ch.MasterForm.Height - dt.Rows(0).Item("height")
                ' Stored in ch.OperatorBox rather than passed to ch.Add like the other types.
                ch.OperatorBox = BeltadorOperatorBox.Create(dt)

            Case "ReadDisplayObject"
                Dim dt As DataTable = ReadDisplayObject.CreationFields
                dt.Rows(0).Item("controltype") = "ReadDisplayObject"
                dt.Rows(0).Item("name") = "ReadDisplayObject-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim ro As ReadDisplayObject = ReadDisplayObject.Create(dt)
                ' Generic mode returns a plain list of tag names. On OK the tag map is cleared
                ' first so that only the picked tags remain; on any other result the control keeps
                ' whatever tags Create gave it.
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(ro, frmTagPicker.FormMode.Generic) = DialogResult.OK Then
                    ro.ClearTagMap()
                    For Each t As String In FormHandler.getInstance.TagPickerForm.GenericResult
                        ro.AddTag(t)
                    Next
                End If
                ch.Add(ro, True, True)
            Case "BeltadorLabel"
                Dim dt As DataTable = BeltadorLabel.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorLabel"
                dt.Rows(0).Item("name") = "BeltadorLabel-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim lbl As BeltadorLabel = BeltadorLabel.Create(dt)
                ' The parse-text dialog is primed with the label's default text from Create, and
                ' the edited text is copied back only on OK, so cancelling keeps the default.
                FormHandler.getInstance.ParseTextSelector.InputText.Text = lbl.BaseText
                If FormHandler.getInstance.ParseTextSelector.DisplayDialog(lbl) = DialogResult.OK Then
                    lbl.BaseText = FormHandler.getInstance.ParseTextSelector.InputText.Text
                End If
                ch.Add(lbl, True, True)
            Case "BeltadorStepPanel"
                Dim dt As DataTable = BeltadorStepPanel.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorStepPanel"
                dt.Rows(0).Item("name") = "BeltadorStepPanel-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim sp As BeltadorStepPanel = BeltadorStepPanel.Create(dt)
                ' Specific mode returns SpecificsResult, which UpdateTagFields applies to the
                ' control. The control is registered whether or not the dialog was accepted, and
                ' most later cases follow the same pattern.
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(sp, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    sp.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(sp, True, True)
            Case "BeltadorScannerBox"
                ' Same single-instance rule as the OperatorBox, checked against ch.ScannerBox;
                ' unlike the OperatorBox, it uses the chosen parent and location.
                If Not ch.ScannerBox Is Nothing Then
                    Dim m As New MessageDisplay("Cannot create another ScannerBox", theme:=Theme.Themes.Informative, buttons:=ButtonType.Okay)
                    Exit Sub
                End If
                Dim dt As DataTable = BeltadorScannerBox.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorScannerBox"
                dt.Rows(0).Item("name") = "BeltadorScannerBox-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim sb As BeltadorScannerBox = BeltadorScannerBox.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(sb, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    sb.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ' Kept in ch.ScannerBox instead of being handed to ch.Add.
                ch.ScannerBox = sb

            Case "BeltadorMessage"
                Dim dt As DataTable = BeltadorMessage.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorMessage"
                dt.Rows(0).Item("name") = "BeltadorMessage-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim msg As BeltadorMessage = BeltadorMessage.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(msg, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    msg.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(msg, True, True)
            Case "BeltadorTimeBar"
                Dim dt As DataTable = BeltadorTimeBar.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorTimeBar"
                dt.Rows(0).Item("name") = "BeltadorTimeBar-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim tbar As BeltadorTimeBar = BeltadorTimeBar.Create(dt)
                ch.Add(tbar, True, True)
            Case "BeltadorManualOperation"
                ' No control is created in this case. It fills the secondary list with operation
                ' names and switches the view, and creation happens later in
                ' ManualOperationAdd_Click. The list is cleared first so that reopening does not
                ' repeat names.
                SecondaryListBox.Items.Clear()
                For Each s As Sequence In ManualOperationHandler.getInstance.Sequences
                    For Each o As Operation In s.Operations
                        ' Only operations with one of the three user-initiated trigger types are
                        ' offered. A name is added once for each matching operation, so the same
                        ' name in two sequences appears twice.
                        If o.TriggerType = Operation.TriggerTypes.UserInitiated Or
                                o.TriggerType = Operation.TriggerTypes.UserInitiated_NoMenu Or
                                o.TriggerType = Operation.TriggerTypes.UserInitiated_PasswordProtected Then
                            SecondaryListBox.Items.Add(o.Name)
                        End If
                    Next
                Next

                DoSecondary()
                ' Removing before adding keeps exactly one subscription of each handler. Without
                ' it, coming back here after leaving by Close would attach the handler twice, and
                ' a single click would create two controls. RemoveHandler on a handler that is not
                ' attached does nothing.
                RemoveHandler SecondaryCreateButton.Click, AddressOf ManualOperationAdd_Click
                RemoveHandler SecondaryListBox.DoubleClick, AddressOf ManualOperationAdd_Click
                AddHandler SecondaryCreateButton.Click, AddressOf ManualOperationAdd_Click
                AddHandler SecondaryListBox.DoubleClick, AddressOf ManualOperationAdd_Click
            Case "BeltadorButton"
                Dim dt As DataTable = BeltadorButton.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorButton"
                dt.Rows(0).Item("name") = "BeltadorButton-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim btn As BeltadorButton = BeltadorButton.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(btn, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    btn.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(btn, True, True)
            Case "BeltadorMultistateLabel"
                Dim dt As DataTable = BeltadorMultistateLabel.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorMultistateLabel"
                dt.Rows(0).Item("name") = "BeltadorMultistateLabel-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim msl As BeltadorMultistateLabel = BeltadorMultistateLabel.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(msl, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    msl.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ' The state dialog runs after the tag picker and edits the control's
                ' DisplayStates; the returned collection replaces them only on OK.
                If FormHandler.getInstance.StateDialog.DisplayForm(msl.DisplayStates) = DialogResult.OK Then
                    msl.DisplayStates = FormHandler.getInstance.StateDialog.ResultDisplayStateCollection
                End If
                ch.Add(msl, True, True)
            Case "BeltadorMultistateButton"
                Dim dt As DataTable = BeltadorMultistateButton.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorMultistateButton"
                dt.Rows(0).Item("name") = "BeltadorMultistateButton-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim msb As BeltadorMultistateButton = BeltadorMultistateButton.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(msb, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    msb.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ' Same order as the multistate label: tags first, then display states, each
                ' applied only on OK.
                If FormHandler.getInstance.StateDialog.DisplayForm(msb.DisplayStates) = DialogResult.OK Then
                    msb.DisplayStates = FormHandler.getInstance.StateDialog.ResultDisplayStateCollection
                End If
                ch.Add(msb, True, True)
            Case "BeltadorProgressBar"
                Dim dt As DataTable = BeltadorProgressBar.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorProgressBar"
                dt.Rows(0).Item("name") = "BeltadorProgressBar-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim pb As BeltadorProgressBar = BeltadorProgressBar.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(pb, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    pb.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(pb, True, True)
            Case "BeltadorProgressCircle"
                Dim dt As DataTable = BeltadorProgressBar.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorProgressCircle"
                dt.Rows(0).Item("name") = "BeltadorProgressCircle" & "-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim pc As BeltadorProgressCircle = BeltadorProgressCircle.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(pc, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    pc.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(pc, True, True)
            Case "BeltadorTrackBar"
                Dim dt As DataTable = BeltadorTrackBar.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorTrackBar"
                dt.Rows(0).Item("name") = "BeltadorTrackBar-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim tb As BeltadorTrackBar = BeltadorTrackBar.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(tb, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    tb.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(tb, True, True)
            Case "BeltadorGraphControl"
                Dim dt As DataTable = BeltadorGraphControl.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorGraphControl"
                dt.Rows(0).Item("name") = "BeltadorGraphControl-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim gc As BeltadorGraphControl = BeltadorGraphControl.Create(dt)
                ' The graph designer is shown with the new control and its result is not checked;
                ' the control is registered afterwards either way.
                FormHandler.getInstance.GraphControlDesigner.Display(gc)
                ch.Add(gc, True, True)
            Case "BeltadorSliderBar"
                Dim dt As DataTable = BeltadorSliderBar.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorSliderBar"
                dt.Rows(0).Item("name") = "BeltadorSliderBar-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim sb As BeltadorSliderBar = BeltadorSliderBar.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(sb, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    sb.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(sb, True, True)
            Case "BeltadorImage"
                Dim dt As DataTable = BeltadorImage.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorImage"
                dt.Rows(0).Item("name") = "BeltadorImage-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim di As BeltadorImage = BeltadorImage.Create(dt)
                FormHandler.getInstance.TagPickerForm.DisplayDialog(di, frmTagPicker.FormMode.Generic)
                For Each s As String In FormHandler.getInstance.TagPickerForm.GenericResult
                    di.AddTag(s)
                Next
                ch.Add(di, True, True)
            Case "IOSwitch"
                ' The list entry "IOSwitch" builds a VirtualButton from VirtualButton's creation
                ' fields, while "IOSwitch" is recorded as the controltype and the name prefix.
                Dim dt As DataTable = VirtualButton.CreationFields
                dt.Rows(0).Item("controltype") = "IOSwitch"
                dt.Rows(0).Item("name") = "IOSwitch-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim sw As VirtualButton = VirtualButton.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(sw, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    sw.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(sw, True, True)
            Case "BeltadorTabPanel"
                Dim dt As DataTable = BeltadorTabPanel.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorTabPanel"
                dt.Rows(0).Item("name") = "BeltadorTabPanel-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim tp As BeltadorTabPanel = BeltadorTabPanel.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(tp, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    tp.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(tp, True, True)
            Case "BeltadorShapedStateDisplay"
                Dim dt As DataTable = BeltadorShapedStateDisplay.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorShapedStateDisplay"
                dt.Rows(0).Item("name") = "BeltadorShapedStateDisplay" & "-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim ssd As BeltadorShapedStateDisplay = BeltadorShapedStateDisplay.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(ssd, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    ssd.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ' Display states are edited after the tags, as for the other multistate types, and
                ' are replaced only on OK.
                If FormHandler.getInstance.StateDialog.DisplayForm(ssd.DisplayStates) = DialogResult.OK Then
                    ssd.DisplayStates = FormHandler.getInstance.StateDialog.ResultDisplayStateCollection
                End If
                ch.Add(ssd, True, True)
            Case "BeltadorGauge"
                Dim dt As DataTable = BeltadorGauge.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorGauge"
                dt.Rows(0).Item("name") = "BeltadorGauge-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim gg As BeltadorGauge = BeltadorGauge.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(gg, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    gg.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(gg, True, True)
            Case "BeltadorWireTestMultiState"
                Dim dt As DataTable = BeltadorWireTestMultiState.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorWireTestMultiState"
                dt.Rows(0).Item("name") = "BeltadorWireTestMultiState-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim wt As BeltadorWireTestMultiState = BeltadorWireTestMultiState.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(wt, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    wt.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(wt, True, True)
            Case "BeltadorMultiStatePanel"
                Dim dt As DataTable = BeltadorMultiStatePanel.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorMultiStatePanel"
                dt.Rows(0).Item("name") = "BeltadorMultiStatePanel-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim mp As BeltadorMultiStatePanel = BeltadorMultiStatePanel.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(mp, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    mp.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(mp, True, True)
            Case "BeltadorWorkOrderDisplay"
                Dim dt As DataTable = BeltadorWorkOrderDisplay.CreationFields
                dt.Rows(0).Item("controltype") = "BeltadorWorkOrderDisplay"
                dt.Rows(0).Item("name") = "BeltadorWorkOrderDisplay-" & ch.NextNameNumber
                dt.Rows(0).Item("parent") = NewControlParent.Name
                dt.Rows(0).Item("x") = NewControlLocation.X
                dt.Rows(0).Item("y") = NewControlLocation.Y
                Dim wo As BeltadorWorkOrderDisplay = BeltadorWorkOrderDisplay.Create(dt)
                If FormHandler.getInstance.TagPickerForm.DisplayDialog(wo, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
                    wo.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
                End If
                ch.Add(wo, True, True)
        End Select
    End Sub

    ''' <summary>
    ''' Restores the primary view by showing the type list and Create button and hiding the
    ''' secondary pair. It is called at construction, by Close in the secondary view and after a
    ''' manual operation is created.
    ''' </summary>
    Private Sub LeaveSecondary()
        bInSecondary = False
        SecondaryCreateButton.Visible = False
        SecondaryListBox.Visible = False
        lbAvaibleControls.Visible = True
        btnCreate.Visible = True
    End Sub

    ''' <summary>
    ''' Switches to the operation picker by reversing each visibility set in LeaveSecondary; the
    ''' caller attaches the click handlers afterwards.
    ''' </summary>
    Private Sub DoSecondary()
        bInSecondary = True
        SecondaryCreateButton.Visible = True
        SecondaryListBox.Visible = True
        lbAvaibleControls.Visible = False
        btnCreate.Visible = False
    End Sub

    ''' <summary>
    ''' Runs on a click of the secondary Create button or a double-click of the secondary list. It
    ''' builds a BeltadorManualOperation the same way as the cases in btnCreate_Click, with an extra
    ''' operationname field.
    ''' </summary>
    Private Sub ManualOperationAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As DataTable = BeltadorManualOperation.CreationFields
        dt.Rows(0).Item("controltype") = "BeltadorManualOperation"
        dt.Rows(0).Item("name") = "BeltadorManualOperation-" & ch.NextNameNumber
        dt.Rows(0).Item("parent") = NewControlParent.Name
        dt.Rows(0).Item("x") = NewControlLocation.X
        dt.Rows(0).Item("y") = NewControlLocation.Y
        ' The operation is identified only by the name selected in the secondary list, which came
        ' from the user-initiated operations gathered earlier.
        dt.Rows(0).Item("operationname") = SecondaryListBox.SelectedItem
        Dim mo As BeltadorManualOperation = BeltadorManualOperation.Create(dt)
        ch.Add(mo, True, True)
        ' The handlers are detached after one creation, so the secondary controls do nothing until
        ' the BeltadorManualOperation case attaches them again. The view then returns to the type
        ' list and the form stays open.
        RemoveHandler SecondaryCreateButton.Click, AddressOf ManualOperationAdd_Click
        RemoveHandler SecondaryListBox.DoubleClick, AddressOf ManualOperationAdd_Click
        LeaveSecondary()
    End Sub
End Class
