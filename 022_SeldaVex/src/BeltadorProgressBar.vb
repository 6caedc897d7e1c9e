' Shows a numeric value as a filled bar on a display panel, either as a linear fraction between a
' minimum and a maximum or, in vacuum mode, on a log10 scale beside a strip sized by the maximum.
' Three tag names are set through the tag properties, the tag picker, the streams menu or Create.
' Each time DrawBackground runs, UpdateTagValues looks these names up in dTagMap, and numeric
' entries replace the cached min, max and current values. DrawBackground drops unforced redraws
' within 100 ms of the last one and skips them when values and panel size match the last draw.
' Otherwise it paints through DrawBar into a bitmap handed to SetBackgroundImage. Setters that
' change the look force a redraw, while Save and Create carry every setting through a one-row
' DataTable whose columns CreationFields defines.
Imports System.Math
Imports MeldeNor
Imports BeltadorMessaging
Imports System.Threading
Partial Public Class BeltadorProgressBar
    Inherits ReadDisplayObject
#Region "Properties"
    ''' <summary>
    ''' Save stores the value as its integer and Create reads it back, so these numbers belong to
    ''' the saved layout. Vertical fills from the bottom up and Horizontal from left to right.
    ''' </summary>
    Public Enum ProgressBarOrientation
        Vertical = 1
        Horizontal = 2
    End Enum
    ''' <summary>
    ''' Progress draws one bar scaled linearly between min and max. Vacuum draws a log10 bar against
    ''' a fixed top of 1,000,000, plus a strip for the maximum. The value is saved as an integer.
    ''' </summary>
    Public Enum ProgressBarDisplayMode
        Progress = 1
        Vacuum = 2
    End Enum
    ''' <summary>
    ''' These cached numbers feed DrawBar. Each is overwritten only when its tag is in dTagMap with
    ''' a numeric entry, so with no tags the bar shows 75 on a 0 to 100 span.
    ''' </summary>
    Private dMaxValue As Single = 100
    Private dMinValue As Single = 0
    ''' <summary>
    ''' When no tag is chosen, the empty string is the value that gets saved.
    ''' </summary>
    Private tagMaxValue As String = ""
    Private tagMinValue As String = ""
    Private dCurrentValue As Single = 75
    Private tagCurrentValue As String = ""

    Private eOrientation As ProgressBarOrientation = ProgressBarOrientation.Horizontal
    Private eDisplayMode As ProgressBarDisplayMode = ProgressBarDisplayMode.Progress
    ''' <summary>
    ''' Starting at Integer.MinValue means the first RequiresReDraw check differs from any real
    ''' panel size.
    ''' </summary>
    Private LastDrawWidth As Integer = Integer.MinValue
    Private LastDrawHeight As Integer = Integer.MinValue
    Private iPadding As Integer = 0
    ''' <summary>
    ''' Share of the cross axis given to the maximum strip in vacuum mode. On a 90-pixel-high
    ''' horizontal bar the strip takes about 30 pixels and the value bar the remaining 60.
    ''' </summary>
    Private PresetScalingFactor As Decimal = 0.333333333333333D

    ''' <summary>
    ''' DrawBackground takes this with Monitor.TryEnter, so a draw requested while another holds it
    ''' is dropped rather than queued.
    ''' </summary>
    Private DrawLock As New Object
    ''' <summary>
    ''' Matches the VacuumColor default written by CreationFields.
    ''' </summary>
    Private cVacuumColor As Color = Color.Yellow

    Public Property MaxTag() As String
        Get
            Return tagMaxValue
        End Get
        Set(ByVal value As String)
            ' The old name is removed from dTagMap (unless another tag property still uses it)
            ' before the field is overwritten, since afterwards it is no longer known here. The
            ' redraw is not forced, so the 100 ms throttle can drop it.
            RemoveUnsharedTag(tagMaxValue)
            tagMaxValue = value
            AddTag(tagMaxValue)
            DrawBackground()
        End Set
    End Property
    ''' <summary>
    ''' Follows the same swap as MaxTag: the old name leaves the tag set, the new one joins it, then
    ''' an unforced redraw runs.
    ''' </summary>
    Public Property MinTag() As String
        Get
            Return tagMinValue
        End Get
        Set(ByVal value As String)
            RemoveUnsharedTag(tagMinValue)
            tagMinValue = value
            AddTag(tagMinValue)
            DrawBackground()
        End Set
    End Property
    Public Property ValueTag() As String
        Get
            Return tagCurrentValue
        End Get
        Set(ByVal value As String)
            RemoveUnsharedTag(tagCurrentValue)
            tagCurrentValue = value
            AddTag(tagCurrentValue)
            DrawBackground()
        End Set
    End Property
    ''' <summary>
    ''' Returns the three current tag names in max, min, current order. A new array is built on each
    ''' read, so changing it leaves the fields alone.
    ''' </summary>
    Protected Overrides ReadOnly Property TagFields As String()
        Get
            Return {tagMaxValue, tagMinValue, tagCurrentValue}
        End Get
    End Property
    Public Property Orientation() As ProgressBarOrientation
        Get
            Return eOrientation
        End Get
        Set(ByVal value As ProgressBarOrientation)
            eOrientation = value
            ' The menu ticks are touched only once bContextMenuSetup is set. Any exception from
            ' them is swallowed, so the field change and the forced redraw still happen.
            Try
                If bContextMenuSetup Then
                    If value = ProgressBarOrientation.Horizontal Then
                        VerticalMenuItem.Checked = False
                        HorizontalMenuItem.Checked = True
                    Else
                        VerticalMenuItem.Checked = True
                        HorizontalMenuItem.Checked = False
                    End If
                End If
            Catch ex As Exception

            End Try
            ' The redraw is forced because orientation changes the picture without changing values
            ' or size, which are all that RequiresReDraw compares.
            DrawBackground(True)
        End Set
    End Property
    Public Property DisplayMode() As ProgressBarDisplayMode
        Get
            Return eDisplayMode
        End Get
        Set(ByVal value As ProgressBarDisplayMode)
            eDisplayMode = value

            ' The tick follows the mode only after the context menu has been built. Before that it
            ' is set from eDisplayMode when SetupContextMenu creates the item.
            If bContextMenuSetup Then
                If eDisplayMode = ProgressBarDisplayMode.Vacuum Then
                    IsVacuumToolStripMenuItem.Checked = True
                Else
                    IsVacuumToolStripMenuItem.Checked = False
                End If
            End If

            DrawBackground(True)
        End Set
    End Property
    Public Property VacuumColor() As Color
        Get
            Return cVacuumColor
        End Get
        Set(ByVal value As Color)
            cVacuumColor = value
            DrawBackground(True)
        End Set
    End Property
    Public Overrides Property BackgroundColor() As Color
        Get
            Return MyBase.BackgroundColor

        End Get
        Set(ByVal value As Color)
            MyBase.BackgroundColor = value
            ' Any exception from the forced redraw is discarded, so assigning the colour still
            ' takes effect.
            Try
                DrawBackground(True)
            Catch ex As Exception

            End Try

        End Set
    End Property
    Public Overrides Property ForegroundColor() As Color
        Get
            Return MyBase.ForegroundColor
        End Get
        Set(ByVal value As Color)
            MyBase.ForegroundColor = value
            Try
                DrawBackground(True)
            Catch ex As Exception

            End Try
        End Set
    End Property
#End Region
#Region "Custom Context Menus"
    Public WithEvents VacuumColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents IsVacuumToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents OrientationMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents VerticalMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents HorizontalMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents PullStreamsMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Builds on the base menu by dropping the add-control and paste entries and renaming the
    ''' foreground item to Bar Color. It then adds items for vacuum colour, orientation, the vacuum
    ''' toggle and stream association. The fixed insert positions 2, 4, 5 and 12 to 16 depend on
    ''' where the base menu leaves its items after the three removals.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        mnuContext.Items.Remove(ToolStripSeparator4)
        mnuContext.Items.Remove(AddNewControlToolStripMenuItem)
        mnuContext.Items.Remove(PasteToolStripMenuItem)

        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked
        ForegroundColorToolStripMenuItem1.Text = "Bar Color"
        VacuumColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Vacuum Bar Color")
        ' The separators go in first, so after the inserts at 2 and 4 the new vacuum colour item
        ' lands at 5, right after the second separator.
        ColorToolStripMenuItem.DropDownItems.Insert(2, New System.Windows.Forms.ToolStripSeparator)
        ColorToolStripMenuItem.DropDownItems.Insert(4, New System.Windows.Forms.ToolStripSeparator)
        ColorToolStripMenuItem.DropDownItems.Insert(5, VacuumColorToolStripMenuItem)
        
        IsVacuumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Is Vacuum Bar?")
        If eDisplayMode = ProgressBarDisplayMode.Vacuum Then
            IsVacuumToolStripMenuItem.Checked = True
        Else
            IsVacuumToolStripMenuItem.Checked = False
        End If

        OrientationMenuItem = New System.Windows.Forms.ToolStripMenuItem("Orientation")
        VerticalMenuItem = New System.Windows.Forms.ToolStripMenuItem("Vertical")
        HorizontalMenuItem = New System.Windows.Forms.ToolStripMenuItem("Horizontal")
        OrientationMenuItem.DropDownItems.Add(VerticalMenuItem)
        OrientationMenuItem.DropDownItems.Add(HorizontalMenuItem)
        ' This self-assignment runs the Orientation setter, which ticks Vertical or Horizontal to
        ' match the current value and forces a redraw. The ticks are set only if bContextMenuSetup
        ' is already true at this point.
        Orientation = Orientation

        mnuContext.Items.Insert(12, OrientationMenuItem)
        mnuContext.Items.Insert(13, IsVacuumToolStripMenuItem)
        mnuContext.Items.Insert(14, New System.Windows.Forms.ToolStripSeparator)
        PullStreamsMenuItem = New ToolStripMenuItem("Associate with Streams")
        mnuContext.Items.Insert(15, PullStreamsMenuItem)
        mnuContext.Items.Insert(16, New System.Windows.Forms.ToolStripSeparator)
    End Sub
    ''' <summary>
    ''' Opens the shared tag picker in specific mode. On OK, UpdateTagFields copies the three
    ''' tagfor_ columns of its result row into the tag properties.
    ''' </summary>
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        If FormHandler.GetInstance().TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = Windows.Forms.DialogResult.OK Then
            UpdateTagFields(FormHandler.GetInstance().TagPickerForm.SpecificsResult)
        End If
    End Sub

    ''' <summary>
    ''' The ticks are also set here directly, so they change even when bContextMenuSetup is false
    ''' and the setter skips them.
    ''' </summary>
    Protected Sub VerticalMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VerticalMenuItem.Click
        Me.Orientation = ProgressBarOrientation.Vertical
        VerticalMenuItem.Checked = True
        HorizontalMenuItem.Checked = False
    End Sub
    Protected Sub HorizontalMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HorizontalMenuItem.Click
        Me.Orientation = ProgressBarOrientation.Horizontal
        VerticalMenuItem.Checked = False
        HorizontalMenuItem.Checked = True
    End Sub
    ''' <summary>
    ''' Flips between the two modes. The DisplayMode setter updates the tick and forces a redraw.
    ''' </summary>
    Protected Sub IsVacuumToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IsVacuumToolStripMenuItem.Click
        If Me.DisplayMode = ProgressBarDisplayMode.Progress Then
            Me.DisplayMode = ProgressBarDisplayMode.Vacuum
        Else
            Me.DisplayMode = ProgressBarDisplayMode.Progress
        End If
    End Sub
    Protected Sub VacuumColorToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles VacuumColorToolStripMenuItem.Click
        ' PickColor gets the current colour and a lambda that assigns VacuumColor, and that
        ' assignment forces a redraw.
        PickColor(Me.VacuumColor, Sub(c) Me.VacuumColor = c)
    End Sub
    ''' <summary>
    ''' Takes the value and preset tags from labels in the capture control list, which must hold
    ''' exactly three controls. Each BeltadorLabel among them contributes the first %%-delimited
    ''' name in its BaseText. Exactly two names must result: a name containing "preset" becomes
    ''' MaxTag and the other ValueTag, and otherwise the user is asked.
    ''' </summary>
    Protected Sub PullStreamsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PullStreamsMenuItem.Click
        Dim ctrlList As New List(Of DisplayObject)(ControlHandler.GetInstance().GetCaptureControlList().ToArray)
        Dim streamList As New List(Of String)
        Dim PresetTag As String = ""
        Dim valueTag As String = ""

        If ctrlList.Count <> 3 Then
            MsgBox("Too Many Elements In Capture Control List")
            Return
        End If

        For Each ctrl As DisplayObject In ctrlList
            If TypeOf ctrl Is BeltadorLabel Then
                ' For example, BaseText "Flow %%Line1.Rate|0.00%% gpm" splits on %% into three
                ' parts, so parsedText(1) is "Line1.Rate|0.00". Fewer than three parts means there
                ' is no complete %%name%% pair.
                Dim parsedText As String() = CType(ctrl, BeltadorLabel).BaseText.Split(New String() {"%%"}, StringSplitOptions.None)

                If parsedText.Count < 3 Then
                    MsgBox("Not Enough Tags Referenced In Selected BeltadorLabel")
                    Return
                End If

                Dim tagName As String = parsedText(1)
                Dim tagFormat As String = "{0}"

                ' Any |format suffix is split off, so only the name before the bar is kept:
                ' Line1.Rate in the example above.
                If tagName.Contains("|") Then
                    Dim tagAndFormat As String() = tagName.Split("|")
                    tagName = tagAndFormat(0)
                    tagFormat = "{0:" + tagAndFormat(1) + "}"
                End If

                streamList.Add(tagName)
            End If
        Next

        ' Only BeltadorLabels add names, so the three captured controls must include exactly two
        ' of them to pass this check.
        If Not (streamList.Count = 2) Then
            Dim m As New MessageDisplay("Number of Tags Parsed From Selected Controls Incorrect", Theme.Themes.Caution, ButtonType.Okay, Nothing)
            Return
        End If

        ' The comparison ignores case, so a name such as LINE1_PRESET counts. The first name is
        ' checked before the second.
        If streamList(0).ToUpper.Contains("Preset".ToUpper) Then
            PresetTag = streamList(0)
            valueTag = streamList(1)
        ElseIf streamList(1).ToUpper.Contains("Preset".ToUpper) Then
            PresetTag = streamList(1)
            valueTag = streamList(0)
        Else
            ' When neither name mentions preset, Yes makes the shown first name the preset and No
            ' makes the second one the preset. Any other result returns without changing either
            ' tag.
            Dim resultMessage = New MessageDisplay("Is the following tag the preset tag?", streamList(0), Theme.Themes.Question, ButtonType.YesNo, Nothing)
            Select Case resultMessage.DialogResult
                Case Windows.Forms.DialogResult.Yes
                    PresetTag = streamList(0)
                    valueTag = streamList(1)
                Case Windows.Forms.DialogResult.No
                    PresetTag = streamList(1)
                    valueTag = streamList(0)
                Case Else
                    Return
            End Select
        End If

        ' The preset becomes the maximum, so the bar shows the value as a share of the preset.
        ' MinTag keeps whatever it held.
        MaxTag = PresetTag
        Me.ValueTag = valueTag
    End Sub
#End Region
#Region "Saving/Creation"
    ''' <summary>
    ''' The call is unforced, so frequent updates are held to one draw per 100 ms and skipped when
    ''' nothing changed.
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        DrawBackground()
    End Sub
    ''' <summary>
    ''' Expects row 0 of values to carry the three tagfor_ columns. Each assignment runs the tag
    ''' swap, and the final UpdateDisplay is unforced, so it can be dropped if it comes within 100
    ''' ms of the last draw.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(ByVal values As System.Data.DataTable)
        Me.MaxTag = values.Rows(0)("tagfor_TagMaxValue")
        Me.MinTag = values.Rows(0)("tagfor_TagMinValue")
        Me.ValueTag = values.Rows(0)("tagfor_TagCurrentValue")
        UpdateDisplay()

    End Sub
    ''' <summary>
    ''' Starts from the CreationFields template so every column exists, then overwrites row 0 with
    ''' the live settings. Colours go in as ARGB integers and the enums as their numeric values.
    ''' ParentDisplayObject must be set, because its Name is read.
    ''' </summary>
    Public Overrides Function Save() As System.Data.DataTable
        Dim toreturn As DataTable = CreationFields()
        toreturn.Rows(0).SetField(Of String)("controltype", "BeltadorProgressBar")

        'Do Basic Save Of DisplayObject Fields
        toreturn.Rows(0).SetField(Of String)("name", Me.Name)
        toreturn.Rows(0).SetField(Of String)("parent", Me.ParentDisplayObject.Name)
        toreturn.Rows(0).SetField(Of Integer)("x", Me.Location.X)
        toreturn.Rows(0).SetField(Of Integer)("y", Me.Location.Y)
        toreturn.Rows(0).SetField(Of Integer)("zorder", Me.ZOrder)
        toreturn.Rows(0).SetField(Of Integer)("width", Me.Width)
        toreturn.Rows(0).SetField(Of Integer)("height", Me.Height)
        toreturn.Rows(0).SetField(Of Boolean)("InFront", Me.InFront)
        toreturn.Rows(0).SetField(Of Integer)("BorderStyle", Me.DisplayBorderStyle)

        'Save ProgressBar Fields
        toreturn.Rows(0).SetField(Of String)("tagfor_TagMaxValue", tagMaxValue)
        toreturn.Rows(0).SetField(Of String)("tagfor_TagMinValue", tagMinValue)
        toreturn.Rows(0).SetField(Of String)("tagfor_TagCurrentValue", tagCurrentValue)

        toreturn.Rows(0).SetField(Of Integer)("BackgroundColor", Me.BackgroundColor.ToArgb)
        toreturn.Rows(0).SetField(Of Integer)("ForegroundColor", Me.ForegroundColor.ToArgb)
        toreturn.Rows(0).SetField(Of Integer)("VacuumColor", Me.VacuumColor.ToArgb)
        toreturn.Rows(0).SetField(Of Boolean)("TakeParentColors", Me.TakeParentColors)

        toreturn.Rows(0).SetField(Of Integer)("Orientation", CType(eOrientation, Integer))
        toreturn.Rows(0).SetField(Of Integer)("DisplayMode", CType(eDisplayMode, Integer))

        toreturn.Rows(0).SetField(Of String)("StyleName", Me.StyleName)

        Return toreturn
    End Function

    ''' <summary>
    ''' Applies row 0 column by column, in table order, each inside its own Try. A bad or DBNull
    ''' value therefore skips just that setting and leaves the default. With the CreationFields
    ''' layout, colours are applied before the tags, and the tags before orientation and mode.
    ''' </summary>
    Public Overloads Shared Function Create(ByVal values As DataTable) As DisplayObject
        Dim newControl As New BeltadorProgressBar
        ' controltype seeds StyleName. A non-null StyleName column later in the loop replaces it.
        newControl.StyleName = values.Rows(0)("controltype")

        'Do DisplayObject Creation
        For Each fields As DataColumn In values.Columns
            Try
                Select Case fields.ColumnName
                    Case "name"
                        newControl.Name = values.Rows(0)(fields.ColumnName)
                    Case "parent"
                        newControl.ParentDisplayObject = ControlHandler.GetInstance().GetDisplayObject(values.Rows(0)(fields.ColumnName))
                    Case "x"
                        ' x and y are applied separately, each keeping the other coordinate of the
                        ' current Location.
                        newControl.Location = New Point(values.Rows(0)(fields.ColumnName), newControl.Location.Y)
                    Case "y"
                        newControl.Location = New Point(newControl.Location.X, values.Rows(0)(fields.ColumnName))
                    Case "zorder"
                        newControl.ZOrder = values.Rows(0)(fields.ColumnName)
                    Case "width"
                        newControl.Width = values.Rows(0)(fields.ColumnName)
                    Case "height"
                        newControl.Height = values.Rows(0)(fields.ColumnName)
                    Case "InFront"
                        newControl.InFront = values.Rows(0)(fields.ColumnName)
                    Case "tagfor_TagMaxValue"
                        newControl.MaxTag = values.Rows(0)(fields.ColumnName)
                    Case "tagfor_TagMinValue"
                        newControl.MinTag = values.Rows(0)(fields.ColumnName)
                    Case "tagfor_TagCurrentValue"
                        newControl.ValueTag = values.Rows(0)(fields.ColumnName)
                    Case "Orientation"
                        newControl.Orientation = values.Rows(0)(fields.ColumnName)
                    Case "DisplayMode"
                        newControl.DisplayMode = values.Rows(0)(fields.ColumnName)
                    Case "BorderStyle"
                        newControl.DisplayBorderStyle = values.Rows(0)(fields.ColumnName)
                    Case "BackgroundColor"
                        ' Color.FromArgb turns the integer that Save wrote with ToArgb back into a
                        ' colour, alpha included.
                        newControl.BackgroundColor = Color.FromArgb(values.Rows(0)(fields.ColumnName))
                    Case "ForegroundColor"
                        newControl.ForegroundColor = Color.FromArgb(values.Rows(0)(fields.ColumnName))
                    Case "VacuumColor"
                        newControl.VacuumColor = Color.FromArgb(values.Rows(0)(fields.ColumnName))
                    Case "TakeParentColors"
                        newControl.TakeParentColors = values.Rows(0)(fields.ColumnName)
                    Case "StyleName"
                        If Not IsDBNull(values.Rows(0)("StyleName")) Then
                            newControl.StyleName = values.Rows(0)("StyleName")
                        End If

                End Select
            Catch ex As Exception

            End Try
        Next

        Return newControl
    End Function
    ''' <summary>
    ''' Defines the saved columns and one default row. The object array below is matched to the
    ''' columns by position, so it must stay in step with the Columns.Add calls.
    ''' </summary>
    Public Shared Function CreationFields() As System.Data.DataTable
        Dim toreturn As New DataTable("DisplayObject")

        toreturn.Columns.Add("controltype")
        toreturn.Columns.Add("name")
        toreturn.Columns.Add("parent")
        toreturn.Columns.Add("x")
        toreturn.Columns.Add("y")
        toreturn.Columns.Add("zorder")
        toreturn.Columns.Add("width")
        toreturn.Columns.Add("height")
        toreturn.Columns.Add("InFront")
        toreturn.Columns.Add("BorderStyle")
        toreturn.Columns.Add("BackgroundColor")
        toreturn.Columns.Add("ForegroundColor")
        toreturn.Columns.Add("VacuumColor")
        toreturn.Columns.Add("TakeParentColors")
        toreturn.Columns.Add("tagfor_TagMaxValue")
        toreturn.Columns.Add("tagfor_TagMinValue")
        toreturn.Columns.Add("tagfor_TagCurrentValue")
        toreturn.Columns.Add("Orientation")
        toreturn.Columns.Add("DisplayMode")
        toreturn.Columns.Add("StyleName")

        ' Defaults are a 100 by 100 control at (1,1), a blue bar, a yellow vacuum strip and no
        ' tags. Orientation and DisplayMode are both 1, which means Vertical and Progress.
        toreturn.Rows.Add(New Object() {"BeltadorProgressBar", "shouldhavethis", "needthistoo", _
                                        1, _
                                        1, _
                                        0, _
                                        100, _
                                        100, _
                                        True, _
                                        1, _
                                        Windows.Forms.Control.DefaultBackColor.ToArgb, _
                                        Color.Blue.ToArgb, _
                                        Color.Yellow.ToArgb, _
                                        False, _
                                        "", _
                                        "", _
                                        "", _
                                        1, _
                                        1, _
                                        "BeltadorProgressBar"})
        Return toreturn

    End Function
#End Region
#Region "Drawing"
    ''' <summary>
    ''' Redraws The Progress Bar
    ''' </summary>
    Private Sub RedrawOnResize()
        DrawBackground()
    End Sub
    ''' <summary>
    ''' Copies a tag's dTagMap entry into its cached number only when the name is present and the
    ''' entry is numeric. Otherwise the previous number stays, so a missing or non-numeric reading
    ''' leaves the bar where it was.
    ''' </summary>
    Private Sub UpdateTagValues()
        If tagCurrentValue IsNot Nothing AndAlso dTagMap.Keys.Contains(tagCurrentValue) AndAlso IsNumeric(dTagMap(tagCurrentValue)) Then
            dCurrentValue = dTagMap(tagCurrentValue)
        End If
        If tagMaxValue IsNot Nothing AndAlso dTagMap.Keys.Contains(tagMaxValue) AndAlso IsNumeric(dTagMap(tagMaxValue)) Then
            dMaxValue = dTagMap(tagMaxValue)
        End If
        If tagMinValue IsNot Nothing AndAlso dTagMap.Keys.Contains(tagMinValue) AndAlso IsNumeric(dTagMap(tagMinValue)) Then
            dMinValue = dTagMap(tagMinValue)
        End If
    End Sub
    Private LastDrawTime As DateTime
    Private PreviousCurrentValue As Single = Single.MinValue
    Private PreviousMaxValue As Single = Single.MinValue
    Private PreviousMinValue As Single = Single.MinValue

    Private Sub DrawBackground(Optional ByVal force As Boolean = False)
        ' Unforced calls within 100 ms of LastDrawTime are dropped outright. LastDrawTime starts
        ' at DateTime's default value, so the first call always gets past this check.
        If force OrElse Not (Now - LastDrawTime).TotalMilliseconds < 100 Then
            ' TryEnter does not wait, so if another draw holds DrawLock this call does nothing.
            If Not Disposing AndAlso Not DisplayPanel Is Nothing AndAlso Monitor.TryEnter(DrawLock) Then
                Try
                    Dim tempWidth As Integer
                    Dim tempHeight As Integer
                    UpdateTagValues()
                    ' A zero or negative panel size is raised to 1 by 1, so the Bitmap created
                    ' below always gets positive dimensions.
                    If DisplayPanel.Width <= 0 Or DisplayPanel.Height <= 0 Then
                        DisplayPanel.Width = 1
                        DisplayPanel.Height = 1
                    End If
                    ' The comparison runs after UpdateTagValues, so fresh tag values are checked
                    ' against those of the last draw. Exit Sub still passes through the Finally
                    ' that releases the lock.
                    If Not force AndAlso Not RequiresReDraw() Then Exit Sub
                    ' The size is captured here so the posted draw uses the dimensions that were
                    ' checked, even if the panel resizes before it runs.
                    tempWidth = DisplayPanel.Width
                    tempHeight = DisplayPanel.Height
                    ' Off the UI thread the drawing is posted with BeginInvoke, and the lock is
                    ' released before it runs. The Previous values, LastDrawTime and the last size
                    ' are updated only when the posted draw executes.
                    If Me.InvokeRequired Then
                        Me.BeginInvoke(Sub()
                                           Dim bmp As New Bitmap(tempWidth, tempHeight)
                                           Dim graph As Graphics = Graphics.FromImage(bmp)
                                           DrawBar(graph, tempWidth, tempHeight)
                                           graph.Dispose()
                                           SetBackgroundImage(bmp)
                                           PreviousCurrentValue = dCurrentValue
                                           PreviousMaxValue = dMaxValue
                                           PreviousMinValue = dMinValue
                                           LastDrawTime = Now
                                           LastDrawWidth = tempWidth
                                           LastDrawHeight = tempHeight
                                       End Sub)
                    Else
                        ' On the UI thread the bitmap is drawn and set at once. An
                        ' OverflowException while drawing leaves the old image and the Previous
                        ' values in place, so a later call sees the change again.
                        Dim bmp As New Bitmap(tempWidth, tempHeight)
                        Dim graph As Graphics = Graphics.FromImage(bmp)
                        Try
                            DrawBar(graph, tempWidth, tempHeight)
                            SetBackgroundImage(bmp)
                            PreviousCurrentValue = dCurrentValue
                            PreviousMaxValue = dMaxValue
                            PreviousMinValue = dMinValue
                            LastDrawTime = Now
                            LastDrawWidth = tempWidth
                            LastDrawHeight = tempHeight
                        Catch ex As OverflowException
                        Finally
                            graph.Dispose()
                        End Try
                    End If
                Catch ex As Exception
                Finally
                    ' Pulse wakes any thread waiting on DrawLock, and it is legal here because
                    ' TryEnter succeeded. Exit balances that same TryEnter.
                    Monitor.Pulse(DrawLock)
                    Monitor.Exit(DrawLock)
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when any cached number differs from the value drawn last, or the panel size
    ''' differs from LastDrawWidth and LastDrawHeight. A missing panel also counts as a change.
    ''' </summary>
    Private Function RequiresReDraw() As Boolean
        RequiresReDraw = False
        If Not PreviousCurrentValue.Equals(dCurrentValue) Then
            RequiresReDraw = True
        End If
        If Not PreviousMaxValue.Equals(dMaxValue) Then
            RequiresReDraw = True
        End If
        If Not PreviousMinValue.Equals(dMinValue) Then
            RequiresReDraw = True
        End If
        If DisplayPanel Is Nothing OrElse Not DisplayPanel.Width.Equals(LastDrawWidth) Then
            RequiresReDraw = True
        End If
        If DisplayPanel Is Nothing OrElse Not DisplayPanel.Height.Equals(LastDrawHeight) Then
            RequiresReDraw = True
        End If
    End Function
    ''' <summary>
    ''' Zero or negative inputs map to 0, the same result as log10 of 1. For example, 1000 gives 3
    ''' and 0.01 gives -2.
    ''' </summary>
    Private Function ConvertLog(ByVal v As Single) As Single
        If v <= 0 Then
            Return 0

        Else
            Try
                Return Log10(v)
            Catch ex As Exception
                Return 0
            End Try
        End If
    End Function
    ''' <summary>
    ''' Draws the bar for the given size onto graph: the parent's colour, the background, then the
    ''' vacuum strip and value bar or the progress bar.
    ''' </summary>
    Private Sub DrawBar(ByVal graph As Graphics, ByVal tempWidth As Integer, ByVal tempHeight As Integer)
        Try
            ' The area is first cleared to the parent's background. If there is no parent, or
            ' reading its colour throws, the system Control colour is used instead.
            graph.Clear(ParentDisplayObject.BackgroundColor)
        Catch ex As Exception
            graph.Clear(Color.FromName("Control"))
        End Try
        ' The bar's own background then covers the whole area, hiding the parent colour unless
        ' BackgroundColor has transparency.
        FillWithBrush(graph, BackgroundColor, 0, 0, tempWidth, tempHeight)
        If DisplayMode = ProgressBarDisplayMode.Vacuum Then
            Dim LogCurrent As Single = ConvertLog(dCurrentValue)
            Dim LogMax As Single = ConvertLog(dMaxValue)
            Dim LogMin As Single = ConvertLog(dMinValue)
            ' The scale is log10 of the value minus log10 of the
            ' minimum, divided by (6 - log10 of the minimum),
            ' with 1,000,000 as a fixed
            ' top. With min 0 (ConvertLog gives 0) and current
            ' 1000, this is 3 / 6 = 0.5. dMaxValue does not set
            ' the top; it only sizes the vacuum-colour strip.
            Dim LogPercentage As Single = (LogCurrent - LogMin) / (ConvertLog(1000 * 1000) - LogMin)
            ' With min 0 the divisor is log10 of 1,000,000, which is 6, and it reaches zero only
            ' when the minimum is 1,000,000. The check follows the division, which in Single
            ' yields infinity or NaN rather than throwing, and then replaces the result with 0.
            If ConvertLog(1000 * 1000) - LogMin = 0 Then
                LogPercentage = 0
            End If
            Dim maxLogPercentage As Single = (LogMax - LogMin) / (ConvertLog(1000 * 1000) - LogMin)
            If ConvertLog(1000 * 1000) - LogMin = 0 Then
                maxLogPercentage = 0
            End If
            If Me.Orientation = ProgressBarOrientation.Vertical Then
                ' In vertical vacuum mode the left third holds the max strip, growing up from the
                ' bottom, and the right two thirds hold the value bar. Example: on a 90 by 300
                ' panel with max 10,000 and min 0, maxLogPercentage is 4/6, so the strip is 30
                ' wide and 200 high starting at y 100.
                FillWithBrush(graph, VacuumColor, 0, tempHeight - tempHeight * maxLogPercentage, CType(tempWidth * PresetScalingFactor, Single), tempHeight * maxLogPercentage)
                FillWithBrush(graph, ForegroundColor, CType(tempWidth * PresetScalingFactor, Single), tempHeight - tempHeight * LogPercentage, tempWidth - tempWidth * PresetScalingFactor, tempHeight * LogPercentage)
            ElseIf Me.Orientation = ProgressBarOrientation.Horizontal Then
                ' In horizontal vacuum mode the top third is the max strip growing from the left,
                ' and the lower two thirds hold the value bar. Current 1000 with min 0 fills 150
                ' of 300 pixels.
                FillWithBrush(graph, VacuumColor, 0, 0, tempWidth * maxLogPercentage, CType(tempHeight * PresetScalingFactor, Single))
                FillWithBrush(graph, ForegroundColor, 0, CType(tempHeight * PresetScalingFactor, Single), tempWidth * LogPercentage, tempHeight - tempHeight * PresetScalingFactor)
            End If
        ElseIf DisplayMode = ProgressBarDisplayMode.Progress Then
            ' The ratio is the current value above the minimum
            ' over the span. Max 100, min 0 and current 75 give
            ' 0.75.
            Dim percentage As Single = (dCurrentValue - dMinValue) / (dMaxValue - dMinValue)
            If percentage > 1.5 Then
                percentage = 1
            End If

            ' A zero span draws an empty bar. The check follows the division, which in Single
            ' gives infinity or NaN rather than an exception.
            If dMaxValue - dMinValue = 0 Then
                percentage = 0
            End If

            If Me.Orientation = ProgressBarOrientation.Vertical Then
                ' Vertical bars fill from the bottom. At 0.75 on a 200-high panel the rectangle
                ' starts at y 50 and is 150 high.
                FillWithBrush(graph, ForegroundColor, 0, tempHeight - tempHeight * percentage, tempWidth, tempHeight * percentage)
            ElseIf Me.Orientation = ProgressBarOrientation.Horizontal Then
                FillWithBrush(graph, ForegroundColor, 0, 0, tempWidth * percentage, tempHeight)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A new brush is created and disposed for each rectangle. The Single coordinates pass
    ''' fractional sizes from the ratios straight to FillRectangle.
    ''' </summary>
    Private Sub FillWithBrush(ByVal graph As Graphics, ByVal c As Color, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single)
        Using brush As New SolidBrush(c)
            graph.FillRectangle(brush, x, y, w, h)
        End Using
    End Sub
#End Region
    ''' <summary>
    ''' Marks the control as not pasteable and redraws on every resize. A size change makes
    ''' RequiresReDraw true, but a resize within 100 ms of the last draw is still dropped by the
    ''' throttle.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        bPasteable = False
        AddHandler Me.Resize, AddressOf RedrawOnResize
    End Sub
End Class
