' Shows a button whose text, colours and visibility follow a watched tag's value through a
' collection of display states, and which writes the current state's tag and value over HTTP when
' clicked. UpdateDisplay picks the state and caches it in currentState, and the click handler
' reads that cache, so a click uses the state from the last refresh. Save and Create turn the
' control into a one-row DataTable and back. CreationFields supplies that row's default values and
' column order.
Imports System.Text
Imports SeldaVex.Styling

Public Class BeltadorMultistateButton
    Inherits BeltadorButton

    Implements MultistateControlInterface

    'Member Variables
    Dim sWatchTag As Object = ""
    Dim cStates As New DisplayStateCollection
    ''' <summary>
    ''' Written only by UpdateDisplay and read by the click handler, so the handler relies on at
    ''' least one refresh having run.
    ''' </summary>
    Public currentState As DisplayState
    Protected seperator1 As System.Windows.Forms.ToolStripSeparator


    'Interface Properties
    ''' <summary>
    ''' Tag linked to the state mapping for this display object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WatchTag() As String Implements MultistateControlInterface.WatchTag
        Get
            Return sWatchTag
        End Get

        Set(ByVal Value As String)
            ' Drops the old tag before storing the new one, so a changed tag is not still mapped
            ' to this control. The setter does not refresh the display, which is why
            ' UpdateTagFields calls UpdateDisplay afterwards.
            TagMap.Remove(sWatchTag)
            sWatchTag = Value
            AddTag(sWatchTag)
        End Set
    End Property

    Public Property DisplayStates() As DisplayStateCollection Implements MultistateControlInterface.DisplayStates
        Get
            Return cStates
        End Get
        Set(ByVal Value As DisplayStateCollection)
            ' Assigning a collection refreshes the control at once, so the state dialog and Create
            ' show the new states without a separate redraw.
            cStates = Value
            UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Updates the visible state of the control
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub UpdateDisplay()

        Dim newState As DisplayState
        ' Looks up the state whose watch value matches the tag's current value. A Nothing or
        ' UnknownState result falls through to the fallback below.
        newState = cStates.StateFromWatchValue(TagHandler.GetInstance.GetValueForTag(sWatchTag))

        'Default to default state
        If newState Is Nothing OrElse newState Is DisplayState.UnknownState Then

            ' A state named "Default" catches every unmatched value. Without one, the button shows
            ' an error text that includes the tag name, so missing mappings are visible on screen.
            If DisplayStates.Contains("Default") Then
                newState = DisplayStates.Item("Default")
            Else
                newState = DisplayState.UnknownState
                newState.DisplayText = "No State for Value: %%" & sWatchTag & "%%"
            End If

        End If

        'Set current state
        currentState = newState

        ' Compares the raw DisplayText with the button's text, which holds the already parsed
        ' text. If parsing changes the text, changeText runs on every refresh.
        If btnDisplayButton.Text <> newState.DisplayText Then
            changeText(RegularExpression.ParseDisplayText(newState.DisplayText))
        End If

        ' State colours apply only when the style has no child style named after the state.
        ' Otherwise the style system is left to colour the button.
        If StyleManager.GetChildStyle(StyleName, currentState.StateName) Is Nothing Then
            If BackgroundColor <> newState.Background Then
                BackgroundColor = newState.Background
            End If
            If ForegroundColor <> newState.Foreground Then
                ForegroundColor = newState.Foreground
            End If
        End If

        ' A state marked HidesElement hides the button, except in edit mode (see SetVisible).
        SetVisible(Not newState.HidesElement)
    End Sub


    Public Overrides Function Save() As DataTable
        ' Starts from the default creation row and overwrites each field, so any column not set
        ' here keeps its CreationFields default.
        Dim table As DataTable = BeltadorMultistateButton.CreationFields

        table.Rows(0).SetField("controltype", "BeltadorMultistateButton")
        table.Rows(0).SetField("name", Me.Name)
        table.Rows(0).SetField("parent", ParentDisplayObject.Name)
        ' Reads ParentDisplayObject.Name without a check, so saving needs a parent to be set.
        table.Rows(0).SetField("x", Location.X)
        table.Rows(0).SetField("y", Location.Y)

        table.Rows(0).SetField("zorder", ZOrder)
        table.Rows(0).SetField("width", Width)
        table.Rows(0).SetField("height", Height)
        table.Rows(0).SetField("InFront", InFront)

        Dim tags As New StringBuilder()

        ' Joins the tag keys with a trailing separator, e.g. keys A and B become "A;B;". Create
        ' splits with RemoveEmptyEntries, which drops the empty last piece.
        For Each k As String In dTagMap.Keys.ToList
            tags.Append(k & ";")
        Next

        table.Rows(0).SetField("tags", tags.ToString)
        table.Rows(0).SetField("tagfor_WatchTag", WatchTag)

        table.Rows(0).SetField("displaystates", cStates.Save)
        table.Rows(0).SetField("font_family", DisplayButton.Font.FontFamily.Name)
        table.Rows(0).SetField("font_style", CInt(DisplayButton.Font.Style))
        ' The font size is stored as an integer, so a fractional size is rounded, e.g. 10.5 is
        ' saved as 10.
        table.Rows(0).SetField("font_size", CInt(DisplayButton.Font.Size))

        table.Rows(0).SetField("dangerous", Dangerous)


        table.Rows(0).SetField("borderstyle", CInt(DisplayBorderStyle))
        table.Rows(0).SetField("Alignment", CInt(Alignment))

        'NEW STYLE STUFF
        table.Rows(0).SetField("StyleName", StyleName)

        Return table
    End Function

    ''' <summary>
    ''' Columns are handled in table order, which for CreationFields puts the watch tag before the
    ''' display states. The DisplayStates setter's refresh then already uses the right tag. DBNull
    ''' cells are skipped and keep the new control's defaults.
    ''' </summary>
    Public Shared Shadows Function Create(ByVal values As DataTable) As DisplayObject
        Dim newBeltadorMultiStateButton As New BeltadorMultistateButton

        'get the style name from the database
        newBeltadorMultiStateButton.StyleName = values.Rows(0)("controltype")

        For Each c As DataColumn In values.Columns
            If Not TypeOf values.Rows(0).Item(c.ColumnName) Is DBNull Then
                Select Case c.ColumnName
                    Case "name"
                        newBeltadorMultiStateButton.Name = values.Rows(0)(c.ColumnName)

                    Case "parent"
                        newBeltadorMultiStateButton.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0)(c.ColumnName))

                    Case "x"
                        ' Each coordinate keeps the other one, so "x" and "y" can arrive in either
                        ' order.
                        newBeltadorMultiStateButton.Location = New Point(CInt(values.Rows(0)(c.ColumnName)), newBeltadorMultiStateButton.Location.Y)
                    Case "y"
                        newBeltadorMultiStateButton.Location = New Point(newBeltadorMultiStateButton.Location.X, CInt(values.Rows(0)(c.ColumnName)))
                    Case "zorder"
                        newBeltadorMultiStateButton.ZOrder = CInt(values.Rows(0)(c.ColumnName))
                    Case "width"
                        newBeltadorMultiStateButton.Width = CInt(values.Rows(0)(c.ColumnName))
                    Case "height"
                        newBeltadorMultiStateButton.Height = CInt(values.Rows(0)(c.ColumnName))
                    Case "InFront"
                        newBeltadorMultiStateButton.InFront = CBool(values.Rows(0)(c.ColumnName))
                    Case "tags"
                        ' Empty pieces from the trailing separator are dropped, so "A;B;" adds
                        ' only A and B.
                        Dim parts As String() = CType(values.Rows(0)(c.ColumnName), String).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                        For Each t As String In parts
                            newBeltadorMultiStateButton.AddTag(t)
                        Next

                    Case "font_family"
                        ' Reads font_size and font_style straight from the row whenever
                        ' font_family is present, so those two columns must exist and hold values.
                        newBeltadorMultiStateButton.DisplayButton.Font = New System.Drawing.Font(values.Rows(0)("font_family").ToString, CType(values.Rows(0)("font_size"), Single), CType(values.Rows(0)("font_style"), System.Drawing.FontStyle))

                    Case "tagfor_WatchTag"
                        newBeltadorMultiStateButton.WatchTag = CType(values.Rows(0)(c.ColumnName), String)

                    Case "displaystates"
                        Dim newstates As New DisplayStateCollection
                        newstates.Load(CType(values.Rows(0)(c.ColumnName), String))
                        newBeltadorMultiStateButton.DisplayStates = newstates

                    Case "dangerous"
                        newBeltadorMultiStateButton.Dangerous = CBool(values.Rows(0)(c.ColumnName))

                    Case "Alignment"
                        newBeltadorMultiStateButton.Alignment = CInt(values.Rows(0)(c.ColumnName))

                    Case "borderstyle"
                        newBeltadorMultiStateButton.DisplayBorderStyle = CInt(values.Rows(0)(c.ColumnName))
                        ' Any saved border style also switches the button to flat with no built-in
                        ' border, so the control's own border setting takes over.
                        newBeltadorMultiStateButton.btnDisplayButton.FlatStyle = Windows.Forms.FlatStyle.Flat
                        newBeltadorMultiStateButton.btnDisplayButton.FlatAppearance.BorderSize = 0

                    Case "StyleName"
                        If Not IsDBNull(values.Rows(0)("StyleName")) Then
                            newBeltadorMultiStateButton.StyleName = CStr(values.Rows(0)("StyleName"))
                        End If

                End Select
            End If

        Next

        Return newBeltadorMultiStateButton
    End Function

    ''' <summary>
    ''' This is used to update the data for multistate buttons when properties are changed
    ''' </summary>
    ''' <param name="values"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateTagFields(ByVal values As DataTable)
        'If this fails, we have a problem...
        dTagMap.Remove(Me.WatchTag)
        ' The setter also removes the old tag from TagMap and adds the new one. The explicit
        ' refresh afterwards shows the state for the new tag's value.
        Me.WatchTag = values.Rows(0)("tagfor_WatchTag")
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Gets the data Table for creating a new Object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Shadows Function CreationFields() As DataTable
        ' Columns are added without a type, so they hold strings. Create therefore converts
        ' numbers and flags with CInt and CBool. The column order here sets the order Create
        ' applies the fields.
        Dim newMultistateCreation As New DataTable("DisplayObject")
        newMultistateCreation.Columns.Add("controltype")
        newMultistateCreation.Columns.Add("name")
        newMultistateCreation.Columns.Add("parent")
        newMultistateCreation.Columns.Add("x")
        newMultistateCreation.Columns.Add("y")
        newMultistateCreation.Columns.Add("zorder")
        newMultistateCreation.Columns.Add("width")
        newMultistateCreation.Columns.Add("height")
        newMultistateCreation.Columns.Add("InFront")
        newMultistateCreation.Columns.Add("tags")
        newMultistateCreation.Columns.Add("tagfor_WatchTag")
        newMultistateCreation.Columns.Add("displaystates")
        newMultistateCreation.Columns.Add("font_family")
        newMultistateCreation.Columns.Add("font_style")
        newMultistateCreation.Columns.Add("font_size")
        newMultistateCreation.Columns.Add("dangerous")
        newMultistateCreation.Columns.Add("Alignment")
        newMultistateCreation.Columns.Add("borderstyle")
        newMultistateCreation.Columns.Add("StyleName")
        ' Values are given in the same order as the columns above, one per column. Save replaces
        ' them, and Create relies on them only when a caller passes this table unchanged.
        newMultistateCreation.Rows.Add(
            "BeltadorMultistateButton", _
            "shouldhavethis", _
            "needthistoo", _
            1, _
            1, _
            0, _
            100, _
            100, _
            True, _
            "", _
            "", _
            "[]", _
            "Arial", _
            1, _
            12, _
            False, _
            32, _
            2, _
            "BeltadorMultistateButton")

        Return newMultistateCreation
    End Function

    Protected Overrides Sub DisplayButton_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' While safety mode is on, a click sends nothing at all.
        If Not ControlHandler.GetInstance.SafteyMode Then

            'If Dangerous isn't on OR the current state write value is 'False' or '0' then we can write immediately
            If Not Dangerous OrElse currentState.WriteValue.ToUpper.Trim = "False".ToUpper.Trim OrElse currentState.WriteValue = "0" Then
                ' A state with no write tag makes the click do nothing, with no message.
                If Not String.IsNullOrEmpty(currentState.WriteTag) Then
                    'Call the DSE directly with http to set the value
                    ' Sends the state's tag and value as one key pair, e.g. "GET
                    ' /Write?WriteStyle=KEYPAIR&Pump1=1".
                    DSEConnectionHandler.getInstance("localhost", 19336).Write("GET /Write?WriteStyle=KEYPAIR&" & currentState.WriteTag & "=" & currentState.WriteValue)
                End If
            Else 'If Dangerous is on, then write only if 'OK' is pressed
                ' The prompt blocks until the user answers. Cancel or closing the prompt sends
                ' nothing.
                Dim result = New PromptForm().ShowPrompt("This Button Was Marked As Dangerous, Click 'OK' to Continue Executing.", "Dangerous Button Acknowledgement", PromptForm.PromptType.OK_Cancel, PromptForm.PromptThemes.Warning)
                If result.Result = DialogResult.OK Then

                    If Not String.IsNullOrEmpty(currentState.WriteTag) Then
                        'Call the DSE directly with http to set the value
                        DSEConnectionHandler.getInstance("localhost", 19336).Write("GET /Write?WriteStyle=KEYPAIR&" & currentState.WriteTag & "=" & currentState.WriteValue)
                    End If

                End If
            End If
        End If

    End Sub

    Public Overrides Sub SetupContextMenu()
        ' The base menu is built first, because the inserts below go to fixed positions 12 to 14
        ' in the base layout. The base menu must have at least 12 items.
        MyBase.SetupContextMenu()

        mnuDisplayStatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        '
        'mnuDisplayStatesToolStripMenuItem
        '
        Me.mnuDisplayStatesToolStripMenuItem.Name = "mnuDisplayStatesToolStripMenuItem"
        Me.mnuDisplayStatesToolStripMenuItem.Text = "Display States"
        mnuContext.Items.Insert(12, mnuDisplayStatesToolStripMenuItem)

        mnuCreatePointingShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem

        Me.mnuCreatePointingShapesToolStripMenuItem.Name = "mnuCreatePointingShapesToolStripMenuItem"
        Me.mnuCreatePointingShapesToolStripMenuItem.Text = "Create Related Shapes"
        mnuContext.Items.Insert(13, mnuCreatePointingShapesToolStripMenuItem)

        seperator1 = New System.Windows.Forms.ToolStripSeparator
        mnuContext.Items.Insert(14, seperator1)

        ' The removals come after the inserts, so the insert positions still refer to the base
        ' menu before any item is taken out.
        mnuContext.Items.Remove(Me.mnuBaseTextToolStripmenuItem)

        mnuContext.Items.Remove(mnuButtonTypeToolStripMenuItem)

    End Sub

    Private Sub changeText(ByVal str As String)
        ' Tag updates can come from another thread. BeginInvoke queues the same call on the UI
        ' thread and returns without waiting.
        If (Me.InvokeRequired) Then
            Me.BeginInvoke(Sub() changeText(str))
        Else
            btnDisplayButton.Text = str
        End If
    End Sub

    Private Sub SetVisible(ByVal visibility As Boolean)
        If (Me.InvokeRequired) Then
            Me.BeginInvoke(Sub() SetVisible(visibility))
        Else
            ' In edit mode a hidden state does not hide the control. It stays visible and turns
            ' magenta so it can still be selected and edited.
            If (ControlHandler.GetInstance.EditMode) Then 'Can still interact in edit mode.
                If Not visibility Then
                    Me.Visible = True
                    BackgroundColor = Color.Magenta
                End If
            Else
                Me.Visible = visibility
            End If
        End If
    End Sub

    Protected Overridable Sub mnuDisplayStatesToolStripMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisplayStatesToolStripMenuItem.Click
        ' The dialog opens with the current states. Only OK assigns the result, and that
        ' assignment refreshes the display through the setter.
        Dim result As DialogResult = FormHandler.getInstance().StateDialog.DisplayForm(DisplayStates)
        If result = Windows.Forms.DialogResult.OK Then
            DisplayStates = FormHandler.getInstance().StateDialog.ResultDisplayStateCollection
        End If
    End Sub

    Protected Overridable Sub mnuCreatePointingShapesToolStripMenuItem_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreatePointingShapesToolStripMenuItem.Click
        Dim newLine As BeltadorShapedStateDisplay = BeltadorShapedStateDisplay.Create(BeltadorShapedStateDisplay.CreationFields)
        Dim newCircle As BeltadorShapedStateDisplay = BeltadorShapedStateDisplay.Create(BeltadorShapedStateDisplay.CreationFields)

        ' Works on a clone so the button's own states are not changed. States watching "0" or
        ' "False" (exact case) get a black background, and all display text is cleared.
        Dim newCollection As DisplayStateCollection = CType(DisplayStates.Clone, DisplayStateCollection)
        For Each ds As DisplayState In newCollection

            ds.DisplayText = ""
            If ds.WatchValue.Equals("0") OrElse ds.WatchValue.Equals("False") Then
                ds.Background = Color.Black
            End If

        Next

        newLine.Name = "Auto Shaped Line For " & Me.Name & " - " & ControlHandler.GetInstance.NextNameNumber
        newLine.ParentDisplayObject = ParentDisplayObject
        newLine.Location = Me.Location
        newLine.ZOrder = 0
        ' The line takes the button's whole bounds, and the 35-by-35 circle below starts at the
        ' same top-left corner. Both watch the same tag as the button.
        newLine.Width = Me.Width
        newLine.Height = Me.Height
        newLine.WatchTag = WatchTag
        newLine.DisplayShape = BeltadorShapedStateDisplay.ShapeStyles.PositiveDiagnal
        newLine.ShapeWidth = 3
        ' Each shape gets its own clone, so editing one shape's states leaves the other shape and
        ' the button unchanged.
        newLine.DisplayStates = CType(newCollection.Clone, DisplayStateCollection)

        newCircle.Name = "Auto Shaped Circle For " & Me.Name & " - " & ControlHandler.GetInstance.NextNameNumber
        newCircle.ParentDisplayObject = ParentDisplayObject
        newCircle.Location = Me.Location
        newCircle.ZOrder = 0
        newCircle.Width = 35
        newCircle.Height = 35
        newCircle.WatchTag = WatchTag
        newCircle.DisplayShape = BeltadorShapedStateDisplay.ShapeStyles.Circle
        newCircle.ShapeWidth = 0
        newCircle.DisplayStates = CType(newCollection.Clone, DisplayStateCollection)

        ' Both shapes are created with ZOrder 0 and then registered with the control handler. The
        ' handler's flag arguments are passed as given.
        ControlHandler.GetInstance.Add(newLine, False, True)
        ControlHandler.GetInstance.Add(newCircle, False, True)

    End Sub

End Class
