' Shows one of several configured looks depending on the live value of a single watched tag, and
' saves itself to and rebuilds itself from a one-row DataTable. UpdateDisplay reads the tag value
' through TagHandler, picks a DisplayState, applies its colors to the panel and to child controls,
' then shows or hides the panel. Setting WatchTag or DisplayStates, loading through Create, and
' the two context-menu dialogs all end in UpdateDisplay. CreationFields supplies the column layout
' and default row that Save fills and Create reads, so the three must keep the same column names.
Imports System.Threading

Public Class BeltadorMultiStatePanel
    Inherits ReadDisplayObject
    Implements MultistateControlInterface

    Private Delegate Sub UpdateObjectHandler()

    Protected cStates As DisplayStateCollection = New DisplayStateCollection
    Protected sWatchTag As String = ""
    Public currentState As DisplayState
    Protected seperator1 As ToolStripSeparator


    ''' <summary>
    ''' The setter drops the old tag from TagMap before registering the new one, so a changed watch
    ''' tag stops driving this panel.
    ''' </summary>
    Public Property WatchTag As String Implements MultistateControlInterface.WatchTag
        Get
            Return sWatchTag
        End Get
        Set(value As String)
            TagMap.Remove(sWatchTag)
            sWatchTag = value
            AddTag(sWatchTag)
        End Set
    End Property

    ''' <summary>
    ''' The setter redraws at once, so assigning a new collection shows its state for the current
    ''' tag value without waiting for a tag change.
    ''' </summary>
    Public Property DisplayStates As DisplayStateCollection Implements MultistateControlInterface.DisplayStates
        Get
            Return cStates
        End Get
        Set(value As DisplayStateCollection)
            cStates = value
            UpdateDisplay()
        End Set
    End Property


    Public Sub New()
        ' Set both before and after InitializeComponent, so AutoScaleMode is None once
        ' construction finishes whatever the designer code sets.
        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.None

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.None
    End Sub

    ''' <summary>
    ''' Per-instance lock for UpdateDisplay; TryEnter means a call from another thread while an
    ''' update runs returns at once and is skipped, not queued.
    ''' </summary>
    Dim UpdateLock As Object = New Object()

    Protected Overrides Sub UpdateDisplay()
        If (Monitor.TryEnter(UpdateLock)) Then

            Try

                ' If no state matches the value, the "Default" state is used when the collection
                ' has one; otherwise the shared UnknownState is shown with text naming the tag.
                Dim dStateFromTag As DisplayState = cStates.StateFromWatchValue(TagHandler.GetInstance().GetValueForTag(sWatchTag))

                If dStateFromTag Is Nothing OrElse dStateFromTag Is DisplayState.UnknownState Then
                    If (DisplayStates.Contains("Default")) Then
                        dStateFromTag = DisplayStates("Default")
                    Else
                        dStateFromTag = DisplayState.UnknownState
                        dStateFromTag.DisplayText = "No State for Value: %%" & sWatchTag & "%%"
                    End If
                End If

                currentState = dStateFromTag

                If Not DisplayPanel Is Nothing Then
                    ' Colors are only pushed when the chosen state differs from the current
                    ' colors, which keeps repeated updates with the same value cheap.
                    If Not BackgroundColor.Equals(dStateFromTag.Background) OrElse Not ForegroundColor.Equals(dStateFromTag.Foreground) Then
                        ' When a child style exists for this StyleName and state name, the panel's
                        ' own colors are left untouched; children below still copy whatever colors
                        ' the panel currently has.
                        If Styling.StyleManager.GetChildStyle(StyleName, currentState.StateName) Is Nothing Then
                            BackgroundColor = dStateFromTag.Background
                            ForegroundColor = dStateFromTag.Foreground
                        End If
                        For Each cControl As Control In DisplayPanel.Controls
                            If TypeOf (cControl) Is DisplayObject Then
                                If DirectCast(cControl, DisplayObject).TakeParentColors Then
                                    DirectCast(cControl, DisplayObject).ForegroundColor = ForegroundColor
                                    DirectCast(cControl, DisplayObject).BackgroundColor = BackgroundColor
                                End If
                            End If
                            ' Shadowed step panels are repainted synchronously on their own UI
                            ' thread through Invoke; any failure there is dropped so other
                            ' children still update.
                            If TypeOf (cControl) Is BeltadorStepPanel Then
                                If DirectCast(cControl, BeltadorStepPanel).Shadow Then
                                    If Not cControl.IsDisposed OrElse Not cControl.Disposing Then
                                        Try
                                            DirectCast(cControl, BeltadorStepPanel).Invoke(New UpdateObjectHandler(
                                                   Sub()
                                                       DirectCast(cControl, BeltadorStepPanel).Invalidate()
                                                       DirectCast(cControl, BeltadorStepPanel).Update()
                                                   End Sub))
                                        Catch ex As Exception

                                        End Try

                                    End If

                                End If
                            End If

                        Next
                    End If
                End If

                ' Runs even when the colors did not change, so a state that hides the element
                ' takes effect regardless.
                SetVisible(Not dStateFromTag.HidesElement)

            Catch ex As Exception
                System.Diagnostics.Trace.TraceError("BeltadorMultiStatePanel '" & Name & "' display update failed: " & ex.ToString())
            Finally
                ' Pulse has to happen while the lock is still held, so it comes before Exit; it
                ' wakes any thread waiting on UpdateLock.
                Monitor.Pulse(UpdateLock)
                Monitor.Exit(UpdateLock)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Uses BeginInvoke, so a call from a worker thread returns before the visibility actually
    ''' changes.
    ''' </summary>
    Private Sub SetVisible(visibility As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New UpdateObjectHandler(
            Sub()
                SetVisible(visibility)
            End Sub))
        Else
            ' In edit mode a hidden state keeps the panel visible and paints it magenta so it can
            ' still be found and edited; a visible state in edit mode changes nothing, so the
            ' magenta remains until another color is set.
            If ControlHandler.GetInstance.EditMode Then
                If visibility = False Then
                    Me.Visible = True
                    BackgroundColor = Color.Magenta
                End If
            Else
                Me.Visible = visibility
            End If
        End If
    End Sub

    Public Overrides Function Save() As DataTable
        ' Starts from the CreationFields default row, so columns not set here, such as the font
        ' columns, keep their template values.
        Dim dtTable As DataTable = CreationFields()

        dtTable.Rows(0).SetField("controltype", "BeltadorMultiStatePanel")
        dtTable.Rows(0).SetField("name", Name)
        dtTable.Rows(0).SetField("parent", ParentDisplayObject.Name)
        dtTable.Rows(0).SetField("x", Location.X)
        dtTable.Rows(0).SetField("y", Location.Y)
        dtTable.Rows(0).SetField("zorder", ZOrder)
        dtTable.Rows(0).SetField("width", Width)
        dtTable.Rows(0).SetField("height", Height)
        dtTable.Rows(0).SetField("InFront", InFront)
        dtTable.Rows(0).SetField("BorderStyle", CInt(DisplayBorderStyle))

        Dim stTags As New Text.StringBuilder()
        ' Each tag gets a trailing ";", so tags A and B are saved as "A;B;"; Create splits with
        ' RemoveEmptyEntries, which drops the empty piece after the last ";".
        For Each sTag In dTagMap.Keys.ToList()
            stTags.Append(sTag & ";")
        Next
        dtTable.Rows(0).SetField("tags", stTags.ToString)
        dtTable.Rows(0).SetField("tagfor_WatchTag", WatchTag)

        Dim dshld As String = DisplayStates.Save()

        dtTable.Rows(0).SetField("displaystates", dshld)
        dtTable.Rows(0).SetField("StyleName", StyleName)
        Return dtTable
    End Function

    Public Shared Function Create(values As DataTable) As DisplayObject
        Dim newControl As BeltadorMultiStatePanel = New BeltadorMultiStatePanel

        ' StyleName starts as the control type and is replaced only if a non-null StyleName column
        ' is present later.
        newControl.StyleName = CType(values.Rows(0)("controltype"), String)

        ' Columns are applied in table order and DBNull values are skipped, so missing fields keep
        ' the constructor defaults; "x" and "y" each replace only their own coordinate.
        For Each column As DataColumn In values.Columns

            If TypeOf (values.Rows(0)(column.ColumnName)) Is DBNull Then

            Else

                Select Case column.ColumnName

                    Case "name" : newControl.Name = CType(values.Rows(0)(column.ColumnName), String)
                    Case "parent" : newControl.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0)(column.ColumnName))
                    Case "x" : newControl.Location = New Point(CInt(values.Rows(0)(column.ColumnName)), newControl.Location.Y)
                    Case "y" : newControl.Location = New Point(newControl.Location.X, CInt(values.Rows(0)(column.ColumnName)))
                    Case "zorder" : newControl.ZOrder = CInt(values.Rows(0)(column.ColumnName))
                    Case "width" : newControl.Width = CInt(values.Rows(0)(column.ColumnName))
                    Case "height" : newControl.Height = CInt(values.Rows(0)(column.ColumnName))
                    Case "InFront" : newControl.InFront = CBool(values.Rows(0)(column.ColumnName))
                    Case "tags"
                        Dim sTagString As String = CType(values.Rows(0)(column.ColumnName), String)
                        Dim sTags() As String = sTagString.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                        For Each sTag In sTags
                            newControl.AddTag(sTag)
                        Next
                    Case "tagfor_WatchTag" : newControl.WatchTag = CType(values.Rows(0)(column.ColumnName), String)
                    Case "displaystates"

                        ' A "Default" state (black background, default fore color) is added before
                        ' the saved text is loaded, so the panel has a fallback when the loaded
                        ' states do not match the tag value.
                        Dim dhs As DisplayStateCollection = New DisplayStateCollection

                        If Not dhs.Contains("Default") Then
                            Dim dsDefault As DisplayState = New DisplayState("Default", "", "", "", "", "", Color.Black.ToArgb, Control.DefaultForeColor.ToArgb, False)
                            dhs.Add(dsDefault)
                        End If

                        dhs.Load(CType(values.Rows(0)(column.ColumnName), String))

                        ' Assigning through the property triggers UpdateDisplay with the loaded
                        ' states.
                        newControl.DisplayStates = dhs


                    Case "BorderStyle" : newControl.DisplayPanel.BorderStyle = CInt(values.Rows(0)(column.ColumnName))
                    Case "StyleName"
                        If Not IsDBNull(values.Rows(0)("StyleName")) Then
                            newControl.StyleName = CType(values.Rows(0)("StyleName"), String)
                        End If
                End Select
            End If
        Next
        Return newControl
    End Function

    ''' <summary>
    ''' The tag table must hold a non-null "tagfor_WatchTag", because converting DBNull to String
    ''' with CType throws.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(values As DataTable)
        MyBase.UpdateTagFields(values)

        ' Removes the old watch tag from dTagMap after the base update, then the WatchTag setter
        ' removes it from TagMap as well and registers the new one.
        dTagMap.Remove(WatchTag)
        WatchTag = CType(values.Rows(0)("tagfor_WatchTag"), String)

        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Every column is untyped, so the numbers and flags in the default row are stored as strings
    ''' and read back through CInt and CBool in Create.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim retTable As DataTable = New DataTable("DisplayObject")

        retTable.Columns.Add("controltype")
        retTable.Columns.Add("name")
        retTable.Columns.Add("parent")
        retTable.Columns.Add("x")
        retTable.Columns.Add("y")
        retTable.Columns.Add("zorder")
        retTable.Columns.Add("width")
        retTable.Columns.Add("height")
        retTable.Columns.Add("InFront")
        retTable.Columns.Add("BorderStyle")
        retTable.Columns.Add("tags")
        retTable.Columns.Add("tagfor_WatchTag")
        retTable.Columns.Add("displaystates")
        retTable.Columns.Add("font_family")
        retTable.Columns.Add("font_style")
        retTable.Columns.Add("font_size")
        retTable.Columns.Add("Alignment")
        retTable.Columns.Add("StyleName")

        ' The row holds one value per column in column order (18 in all): placeholder name and
        ' parent, position 1,1, size 100x100, a Fixed3D border, one Default state string and
        ' DBNull for the font and alignment columns.
        retTable.Rows.Add(New Object() {"BeltadorMultiStatePanel", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, CInt(BorderStyle.Fixed3D), "", "", "[STATENAME=Default,WATCHTAG=,WATCHVALUE=,DISPLAYTEXT=,WRITETAG=,WRITEVALUE=,BACKGROUNDTAG=" & Color.Black.ToArgb & ",FOREGROUNDTAG=" & Control.DefaultForeColor.ToArgb & "]", DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, "BeltadorMultiStatePanel"})

        Return retTable
    End Function

    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        ' Detaches the tag picker Click handler once after the base menu setup.
        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked


        ' Assigning into the field lets the Handles clauses below hook this item's Click event.
        mnuDisplayStatesToolStripMenuItem = New ToolStripMenuItem()
        mnuDisplayStatesToolStripMenuItem.Name = "mnuDisplayStatesToolStripMenuItem"
        mnuDisplayStatesToolStripMenuItem.Text = "Display States"
        ' The fixed positions 12 to 14 assume the base menu already has at least 12 items; Insert
        ' throws an out-of-range exception otherwise.
        mnuContext.Items.Insert(12, mnuDisplayStatesToolStripMenuItem)

        mnuCreatePointingShapesToolStripMenuItem = New ToolStripMenuItem()
        mnuCreatePointingShapesToolStripMenuItem.Name = "mnuCreatePointingShapesToolStripMenuItem"
        mnuCreatePointingShapesToolStripMenuItem.Text = "Create Related Shapes"
        mnuContext.Items.Insert(13, mnuCreatePointingShapesToolStripMenuItem)

        seperator1 = New ToolStripSeparator()
        mnuContext.Items.Insert(14, seperator1)

        ' Removed because colors on this panel come from the display states.
        mnuContext.Items.Remove(ColorToolStripMenuItem)
    End Sub
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        ' Specific mode returns a table whose "tagfor_WatchTag" field is applied through
        ' UpdateTagFields, which also redraws.
        If FormHandler.getInstance().TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = Windows.Forms.DialogResult.OK Then
            UpdateTagFields(FormHandler.getInstance().TagPickerForm.SpecificsResult)
        End If
    End Sub

    Protected Overridable Sub mnuDisplayStatesToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuDisplayStatesToolStripMenuItem.Click
        ' On OK the whole collection is replaced; the property setter then redraws with the edited
        ' states.
        If FormHandler.getInstance().StateDialog.DisplayForm(DisplayStates) = Windows.Forms.DialogResult.OK Then
            DisplayStates = FormHandler.getInstance().StateDialog.ResultDisplayStateCollection
        End If
    End Sub

    ''' <summary>
    ''' Builds a diagonal line and a small circle that watch the same tag and follow the same
    ''' states, and registers both with ControlHandler.
    ''' </summary>
    Protected Overridable Sub mnuCreatePointingShapesToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuCreatePointingShapesToolStripMenuItem.Click
        Dim shapedLine As BeltadorShapedStateDisplay = Nothing
        Dim shapedCircle As BeltadorShapedStateDisplay = Nothing

        shapedLine = BeltadorShapedStateDisplay.Create(BeltadorShapedStateDisplay.CreationFields)
        shapedCircle = BeltadorShapedStateDisplay.Create(BeltadorShapedStateDisplay.CreationFields)


        Dim dsc As DisplayStateCollection = Me.DisplayStates.Clone()
        ' Text is cleared from every copied state; when there are exactly two states, the one
        ' whose watch value is "0" or "False" gets a black background, so a two-state tag shows
        ' black for its off value.
        For Each ds As DisplayState In dsc
            ds.DisplayText = ""
            If dsc.Count = 2 Then
                If ds.WatchValue.Equals("0") OrElse ds.WatchValue.Equals("False") Then
                    ds.Background = Color.Black
                End If
            End If
        Next


        shapedLine.Name = "Auto Shaped Line For " & Me.Name & " - " & ControlHandler.GetInstance.NextNameNumber
        shapedLine.ParentDisplayObject = Me.ParentDisplayObject
        shapedLine.Location = Me.Location
        shapedLine.ZOrder = 0
        shapedLine.Width = Me.Width
        shapedLine.Height = Me.Height
        shapedLine.WatchTag = Me.WatchTag
        ' The line covers the panel's full width and height at the same location, giving a
        ' diagonal across the panel's area, drawn 3 wide.
        shapedLine.DisplayShape = BeltadorShapedStateDisplay.ShapeStyles.PositiveDiagnal
        shapedLine.ShapeWidth = 3
        ' Each shape receives the result of its own Clone call instead of sharing dsc.
        shapedLine.DisplayStates = dsc.Clone()

        shapedCircle.Name = "Auto Shaped Circle For " & Me.Name & " - " & ControlHandler.GetInstance.NextNameNumber
        shapedCircle.ParentDisplayObject = Me.ParentDisplayObject
        shapedCircle.Location = Me.Location
        shapedCircle.ZOrder = 0
        ' The circle is a fixed 35x35 at the panel's top-left corner, whatever the panel's size.
        shapedCircle.Width = 35
        shapedCircle.Height = 35
        shapedCircle.WatchTag = Me.WatchTag
        shapedCircle.DisplayShape = BeltadorShapedStateDisplay.ShapeStyles.Circle
        shapedCircle.ShapeWidth = 0
        shapedCircle.DisplayStates = dsc.Clone()

        ControlHandler.GetInstance.Add(shapedLine, False, True)
        ControlHandler.GetInstance.Add(shapedCircle, False, True)

    End Sub

End Class
