' A label whose text, colours and visibility follow one watched tag through a collection of
' display states. UpdateDisplay reads the tag's current value, resolves it to a state (falling
' back to a "Default" state or the unknown state), writes the parsed text, then applies colours
' and visibility only when the state changes. Save, Create and CreationFields move the control's
' settings through a one-row DataTable whose columns CreationFields defines. The context menu adds
' a display state editor and a command that builds a line and a circle shape driven by the same
' tag and states.
Imports System.Threading, System.IO, System.Xml.Serialization, System.Text.RegularExpressions

Partial Public Class BeltadorMultistateLabel
    Inherits BeltadorLabel
    Implements MultistateControlInterface

    ''' <summary>
    ''' States keyed by watch value; UpdateDisplay resolves the tag value against this collection on
    ''' every refresh.
    ''' </summary>
    Protected cStates As New DisplayStateCollection
    Protected sWatchTag As String = ""
    ''' <summary>
    ''' Set on every refresh to the resolved state, even when the colour and visibility work is
    ''' skipped.
    ''' </summary>
    Public currentState As DisplayState

#Region "Context Menu"
    Friend WithEvents mnuDisplayStatesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuCreatePointingShapesToolStripMenuItem As ToolStripMenuItem
    Protected separator As ToolStripSeparator
#End Region

#Region "Properties"
    ''' <summary>
    ''' Setting the tag unregisters the previous tag from TagMap before registering the new one, so
    ''' the control keeps a single watch tag among its tags.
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
    ''' Replacing the collection redraws at once, so a value loaded or edited elsewhere shows
    ''' without waiting for the next tag change.
    ''' </summary>
    Public Property DisplayStates() As DisplayStateCollection Implements MultistateControlInterface.DisplayStates
        Get
            Return cStates
        End Get
        Set(value As DisplayStateCollection)
            cStates = value
            UpdateDisplay()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Guards UpdateDisplay; TryEnter means a refresh that arrives while another is running is
    ''' dropped, not queued.
    ''' </summary>
    Private UpdateLock As New Object
    ''' <summary>
    ''' The last state whose colours and visibility were applied, compared against on each refresh
    ''' to skip repeated work.
    ''' </summary>
    Private cachedState As DisplayState = Nothing
    Protected Overrides Sub UpdateDisplay()
        ' If the lock is already held, this call returns at once without updating anything.
        If Monitor.TryEnter(UpdateLock) Then
            Try
                Dim sState As DisplayState = cStates.StateFromWatchValue(TagHandler.GetInstance.GetValueForTag(sWatchTag))

                ' A value with no matching state prefers a state named "Default"; only without one
                ' does the unknown state appear, with text naming the watched tag.
                If sState Is Nothing OrElse sState Is DisplayState.UnknownState Then
                    If DisplayStates.Contains("Default") Then
                        sState = DisplayStates.Item("Default")
                    Else
                        sState = DisplayState.UnknownState
                        sState.DisplayText = "No State for Value: %%" & sWatchTag & "%%"
                    End If
                End If
                currentState = sState
                ' The text is parsed on every update, as it can show tag values that change
                ' while the state stays the same.
                changeText(RegularExpression.ParseDisplayText(sState.DisplayText))
                ' Returning here still runs the Finally block, so the lock is released; an
                ' unchanged state skips the colour and visibility work.
                If sState.Equals(cachedState) Then Return
                cachedState = sState
                ' Colours come from the state only when the style manager has no child style for
                ' this state name under the control's StyleName.
                If Styling.StyleManager.GetChildStyle(StyleName, currentState.StateName) Is Nothing Then
                    BackgroundColor = sState.Background
                    ForegroundColor = sState.Foreground
                End If
                SetVisible(Not sState.HidesElement)
            Catch ex As Exception

            Finally
                Monitor.Pulse(UpdateLock)
                Monitor.Exit(UpdateLock)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Calls from other threads are re-posted to the UI thread with BeginInvoke, so visibility is
    ''' only changed on the thread that owns the control.
    ''' </summary>
    Private Sub SetVisible(visibility As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Sub() SetVisible(visibility)))
        Else
            ' In edit mode a state that hides the element leaves the control visible but paints it
            ' magenta; a visible state changes nothing here.
            If ControlHandler.GetInstance.EditMode Then
                If Not visibility Then
                    Me.Visible = True
                    BackgroundColor = Color.Magenta
                End If
            Else
                Me.Visible = visibility
            End If
        End If
    End Sub

#Region "BeltadorSerializable"
    ''' <summary>
    ''' Fills the single default row from CreationFields, so the columns written match the columns
    ''' Create reads back.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim dt As DataTable = CreationFields()

        dt.Rows(0).SetField("controltype", "BeltadorMultistateLabel")
        dt.Rows(0).SetField("name", Me.Name)
        dt.Rows(0).SetField("parent", ParentDisplayObject.Name)
        dt.Rows(0).SetField("x", Me.Location.X)
        dt.Rows(0).SetField("y", Me.Location.Y)
        dt.Rows(0).SetField("zorder", ZOrder)
        dt.Rows(0).SetField("width", Me.Width)
        dt.Rows(0).SetField("height", Me.Height)
        dt.Rows(0).SetField("InFront", InFront)
        dt.Rows(0).SetField("BorderStyle", CInt(DisplayBorderStyle))

        Dim tags As New Text.StringBuilder
        ' Each tag is followed by a semicolon, so tags A and B give "A;B;"; Create splits with
        ' RemoveEmptyEntries and the trailing separator yields no empty tag.
        For Each tag As String In dTagMap.Keys.ToList
            tags.Append(tag & ";")
        Next
        dt.Rows(0).SetField("tags", tags.ToString)

        dt.Rows(0).SetField("tagfor_WatchTag", WatchTag)

        ' The whole state collection is stored as one field produced by
        ' DisplayStateCollection.Save and read back by its Load.
        dt.Rows(0).SetField("displaystates", DisplayStates.Save)

        dt.Rows(0).SetField("font_family", TextFont.FontFamily.Name)
        dt.Rows(0).SetField("font_style", CInt(TextFont.Style))
        dt.Rows(0).SetField("font_size", TextFont.Size)
        dt.Rows(0).SetField("Alignment", CInt(Alignment))

        'Need this for the BeltadorLabel
        dt.Rows(0).SetField("StyleName", StyleName)
        dt.Rows(0).SetField("AutoSizeFont", AutoSizeFont)

        Return dt
    End Function


    ''' <summary>
    ''' Builds a control from the first row, skipping DBNull fields. StyleName first takes the
    ''' control type and is replaced later if a StyleName column holds a value.
    ''' </summary>
    Public Shared Shadows Function Create(values As System.Data.DataTable) As DisplayObject
        Dim newControl As New BeltadorMultistateLabel()

        newControl.StyleName = values.Rows(0).Item("controltype")
        For Each column As DataColumn In values.Columns
            If TypeOf values.Rows(0)(column.ColumnName) Is DBNull Then Continue For

            Select Case column.ColumnName
                Case "name"
                    newControl.Name = values.Rows(0)(column.ColumnName)
                Case "parent"
                    newControl.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0)(column.ColumnName))
                Case "x"
                    ' x and y arrive in separate columns, so each keeps the other coordinate
                    ' already set; x=10 then y=20 gives (10, 20).
                    newControl.Location = New Point(CInt(values.Rows(0)(column.ColumnName)), newControl.Location.Y)
                Case "y"
                    newControl.Location = New Point(newControl.Location.X, CInt(values.Rows(0)(column.ColumnName)))
                Case "zorder"
                    newControl.ZOrder = values.Rows(0)(column.ColumnName)
                Case "width"
                    newControl.Width = values.Rows(0)(column.ColumnName)
                Case "height"
                    newControl.Height = values.Rows(0)(column.ColumnName)
                Case "InFront"
                    newControl.InFront = values.Rows(0)(column.ColumnName)
                Case "tags"
                    Dim sTags() As String = CStr(values.Rows(0)(column.ColumnName)).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sTag As String In sTags
                        newControl.AddTag(sTag)
                    Next
                Case "font_family"
                    ' The font is built when the family column is reached, reading size and style
                    ' from the same row, so all three are taken together regardless of the order
                    ' of the two other columns.
                    newControl.TextFont = New Font(values.Rows(0).Item("font_family").ToString, CSng(values.Rows(0).Item("font_size")), CType(CInt(values.Rows(0).Item("font_style")), FontStyle))
                Case "tagfor_WatchTag"
                    ' The watch tag must be set before "displaystates", since setting
                    ' DisplayStates runs UpdateDisplay against the watch tag; CreationFields
                    ' places the columns in that order.
                    newControl.WatchTag = values.Rows(0)(column.ColumnName)
                Case "displaystates"
                    Dim dsc As New DisplayStateCollection
                    dsc.Load(values.Rows(0)(column.ColumnName))
                    newControl.DisplayStates = dsc
                Case "BorderStyle"
                    newControl.DisplayPanel.BorderStyle = values.Rows(0)(column.ColumnName)
                Case "Alignment"
                    newControl.Alignment = values.Rows(0)(column.ColumnName)
                Case "StyleName"
                    If IsDBNull(values.Rows(0).Item("StyleName")) Then
                        Continue For
                    End If
                    newControl.StyleName = CStr(values.Rows(0).Item("StyleName"))
                Case "AutoSizeFont"
                    If values.Columns.Contains("AutoSizeFont") AndAlso Not IsDBNull(values.Rows(0).Item("AutoSizeFont")) Then
                        newControl.AutoSizeFont = CBool(values.Rows(0).Item("AutoSizeFont"))
                    End If
            End Select
        Next
        Return newControl
    End Function


    ''' <summary>
    ''' The base class applies its own tag fields first; the old watch tag is then dropped from
    ''' dTagMap, the new one assigned, and the display refreshed against it.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(values As System.Data.DataTable)
        MyBase.UpdateTagFields(values)

        dTagMap.Remove(Me.WatchTag)
        Me.WatchTag = values.Rows(0).Item("tagfor_WatchTag")
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Defines the column layout shared by Save and Create and adds one row of default values that
    ''' Save overwrites.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim dt As New DataTable("DisplayObject")
        dt.Columns.Add("controltype")
        dt.Columns.Add("name")
        dt.Columns.Add("parent")
        dt.Columns.Add("x")
        dt.Columns.Add("y")
        dt.Columns.Add("zorder")
        dt.Columns.Add("width")
        dt.Columns.Add("height")
        dt.Columns.Add("InFront")
        dt.Columns.Add("BorderStyle")
        dt.Columns.Add("tags")

        dt.Columns.Add("tagfor_WatchTag")

        dt.Columns.Add("displaystates")

        dt.Columns.Add("font_family")
        dt.Columns.Add("font_style")
        dt.Columns.Add("font_size")
        dt.Columns.Add("Alignment")

        dt.Columns.Add("StyleName")
        dt.Columns.Add("AutoSizeFont")

        dt.Rows.Add("BeltadorMultiStateLabel", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, 2, "", "", "[]", "Arial", 1, 12, 32, "BeltadorMultiStateLabel", False)
        Return dt
    End Function

#End Region

#Region "Context Menu"
    ''' <summary>
    ''' Builds on the base menu, then adds the state editor, the shape shortcut and a separator at
    ''' fixed positions 12 to 14, which requires the base menu to hold at least 12 items by then.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        '   Base Context menu has tag picker, text and color items; the text and color
        '   items are removed here and a display states menu item is added
        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked

        mnuDisplayStatesToolStripMenuItem = New ToolStripMenuItem
        mnuDisplayStatesToolStripMenuItem.Name = "mnuDisplayStatesToolStripMenuItem"
        mnuDisplayStatesToolStripMenuItem.Text = "Display States"
        mnuContext.Items.Insert(12, mnuDisplayStatesToolStripMenuItem)

        'Helpful shortcut for building quick dashboards
        mnuCreatePointingShapesToolStripMenuItem = New ToolStripMenuItem
        mnuCreatePointingShapesToolStripMenuItem.Name = "mnuCreatePointingShapesToolStripMenuItem"
        mnuCreatePointingShapesToolStripMenuItem.Text = "Create Related Shapes"
        mnuContext.Items.Insert(13, mnuCreatePointingShapesToolStripMenuItem)

        separator = New ToolStripSeparator
        mnuContext.Items.Insert(14, separator)

        mnuContext.Items.Remove(mnuBaseTextToolStripmenuItem)
        mnuContext.Items.Remove(ColorToolStripMenuItem)
    End Sub

    ''' <summary>
    ''' Opens the tag picker in Specific mode; on OK the chosen fields go through UpdateTagFields,
    ''' which also re-registers the watch tag.
    ''' </summary>
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        Dim dr As DialogResult = FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific)
        If dr = Windows.Forms.DialogResult.OK Then
            UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
        End If
    End Sub

    ''' <summary>
    ''' The editor starts from the current collection; on OK the result replaces it through the
    ''' DisplayStates setter, which redraws the label.
    ''' </summary>
    Protected Overridable Sub mnuDisplayStatesToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuDisplayStatesToolStripMenuItem.Click
        Dim result As DialogResult = FormHandler.getInstance.StateDialog.DisplayForm(DisplayStates)
        If result = Windows.Forms.DialogResult.OK Then
            DisplayStates = FormHandler.getInstance.StateDialog.ResultDisplayStateCollection
        End If
    End Sub

    ''' <summary>
    ''' Creates a diagonal line sized to the label and a 35 by 35 circle at its location, both
    ''' watching the same tag and using states cloned from this label with their text cleared.
    ''' </summary>
    Protected Overridable Sub mnuCreatePointingShapesToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuCreatePointingShapesToolStripMenuItem.Click
        Dim shape As BeltadorShapedStateDisplay = BeltadorShapedStateDisplay.Create(BeltadorShapedStateDisplay.CreationFields)
        Dim circle As BeltadorShapedStateDisplay = BeltadorShapedStateDisplay.Create(BeltadorShapedStateDisplay.CreationFields)

        'Turn on 'Highlighting' for the shape display
        Dim shapeDisplayStates As DisplayStateCollection = CType(Me.DisplayStates.Clone(), DisplayStateCollection)
        For Each state As DisplayState In shapeDisplayStates
            state.DisplayText = ""
            ' With exactly two states, the one whose watch value is "0" or "False" gets a black
            ' background; with one state or three or more, colours are left unchanged.
            If shapeDisplayStates.Count = 2 Then 'Only Do for Binary Conditions
                If state.WatchValue.Equals("0") OrElse state.WatchValue.Equals("False") Then
                    state.Background = Color.Black
                End If
            End If
        Next

        ' Each name takes its own NextNameNumber call, so the line and the circle get different
        ' numbers.
        shape.Name = "Auto Shaped Line For " & Me.Name & " - " & ControlHandler.GetInstance.NextNameNumber
        shape.ParentDisplayObject = Me.ParentDisplayObject
        shape.Location = Me.Location
        shape.ZOrder = 0
        shape.Width = Me.Width
        shape.Height = Me.Height
        shape.WatchTag = Me.WatchTag
        shape.DisplayShape = BeltadorShapedStateDisplay.ShapeStyles.PositiveDiagnal
        shape.ShapeWidth = 3
        ' Each shape is given the result of its own Clone call rather than the shared
        ' shapeDisplayStates instance.
        shape.DisplayStates = CType(shapeDisplayStates.Clone(), DisplayStateCollection)

        circle.Name = "Auto Shaped Circle For " & Me.Name & " - " & ControlHandler.GetInstance.NextNameNumber
        circle.ParentDisplayObject = Me.ParentDisplayObject
        circle.Location = Me.Location
        circle.ZOrder = 0
        circle.Width = 35
        circle.Height = 35
        circle.WatchTag = Me.WatchTag
        circle.DisplayShape = BeltadorShapedStateDisplay.ShapeStyles.Circle
        circle.ShapeWidth = 0
        circle.DisplayStates = CType(shapeDisplayStates.Clone(), DisplayStateCollection)

        ControlHandler.GetInstance.Add(shape, False, True)
        ControlHandler.GetInstance.Add(circle, False, True)

    End Sub
#End Region
End Class
