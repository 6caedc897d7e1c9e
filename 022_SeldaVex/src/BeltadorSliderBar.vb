' Draws a scale for a process value as a bitmap: a bar shaded bad, ok, good, good, ok, bad from
' top to bottom around a good band, tick labels to its left, and a marker at the current value,
' turned 90 degrees when horizontal and grayed when disabled. Each redraw goes through
' drawBackgroundSlider, which calls UpdateTagValues to read the good limits, current value and
' enable flag from their tag strings, then calcValues to size the layout from DisplayPanel and
' read the scale limits, which may be formulas over the good limits evaluated by FormulaResult.
' Both keep previous-value caches so that an unchanged scale is not repainted, and drawLock with
' TryEnter keeps two redraws from running at once. The full redraw caches two backgrounds, and
' markValueSlider reuses them to move only the marker. Save, Create and CreationFields carry the
' settings through a one-row DataTable whose column names match the Select Case in Create.
Imports System.Drawing.Drawing2D
Imports MeldeNor.HMI
Imports BeltadorData
Imports BeltadorLog
Imports BeltadorLookup
Imports TorveTro.GraphicsGlobal

''' <summary>
''' Everything is laid out as if vertical, with the maximum value at the top and the labels left of
''' the bar; horizontal mode only rotates the finished bitmap, so the layout math never needs a
''' second case.
''' </summary>
Public Class BeltadorSliderBar

#Region "Slider bar Specific properties"
    'maximum value that the slide represents
    Private dMaxValue As Double = 1350
    'minimum value that the slider represents
    Private dMinValue As Double = 550
    'the value beyond which the slider is in the good region (+)
    Private dMaxGood As Double = 1000
    'the value beyond which the slider is in the good region (-)
    Private dMinGood As Double = 750
    'the value this slider is currently set to
    Private dCurrentValue As Double = 850

    ''' <summary>
    ''' Set from the enable tag in UpdateTagValues; when False, ShowSliderImage shows a grayscale
    ''' copy instead of the colored image.
    ''' </summary>
    Private bEnable As Boolean = True
    ''' <summary>
    ''' Raised when the enable tag switches the control off, so that the next pass still reaches the
    ''' drawing code and paints the gray image; each completed draw clears it again.
    ''' </summary>
    Private bFirstPass As Boolean = True

    ''' <summary>
    ''' Tag strings read by calcValues and UpdateTagValues; the max and min tags may instead hold a
    ''' formula containing '=' that FormulaResult evaluates.
    ''' </summary>
    Private tagMaxValue As String = ""
    Private tagMinValue As String = ""
    Private tagValue As String = ""
    Private tagGoodMax As String = ""
    Private tagGoodMin As String = ""
    ''' <summary>
    ''' Unlike the five tags above, this one is not in TagFields and its setter never passes it to
    ''' AddTag.
    ''' </summary>
    Private tagEnable As String = ""

#End Region
    'should the background be horizontal or vertical
#Region "Slider Bar Specific Variables"
    ''' <summary>
    ''' Holds the number of intervals, one less than the number of labels drawn; NumberOfLabels adds
    ''' and subtracts the 1, so the default 9 gives ten labels.
    ''' </summary>
    Dim iNumberOfLabels As Integer = 9
    ''' <summary>
    ''' Right-hand gap that calcValues subtracts from the bar width.
    ''' </summary>
    Dim iXPad As Integer = 10
    ''' <summary>
    ''' Gap above and below the bar; YTrans adds it, so the maximum sits iYPad pixels below the top
    ''' edge.
    ''' </summary>
    Dim iYPad As Integer = 20
    ''' <summary>
    ''' Bar size and label column width start with these values, but calcValues recomputes them from
    ''' the panel size on every redraw pass.
    ''' </summary>
    Dim iBarHeight As Integer = 235
    Dim iBarWidth As Integer = 75
    Dim iLabelHeight As Integer = CInt(iBarHeight / iNumberOfLabels)
    Dim iLabelWidth As Integer = 50

    ''' <summary>
    ''' Gradient colors: clrBad at both ends of the bar, clrAvg between, clrGood across the good
    ''' band.
    ''' </summary>
    Dim clrGood As Color = Color.Green
    Dim clrAvg As Color = Color.Yellow
    Dim clrBad As Color = Color.Red

    ''' <summary>
    ''' Default label font; Create replaces it only when font_family, font_size and font_style can
    ''' all be read.
    ''' </summary>
    Dim sFont As New Font("Arial", 11.0!, FontStyle.Bold)

    'we re DONE initializing
    Dim bInitialized As Boolean = False

    'are we in the green?
    Dim bPassing As Boolean = True
    ''' <summary>
    ''' Holds the passing state from before the most recent CurrentValue assignment.
    ''' </summary>
    Dim bLastPassing As Boolean = False

    'was the error condition true last update??
    Dim bWasError As Boolean = False

    'are we currently running a proc
    Dim bActive As Boolean = False

    'we re DONE running the current proc
    Dim bDone As Boolean = False

    Dim bHorizontal As Boolean = False

    ''' <summary>
    ''' Cached full backgrounds (bar, good-limit lines, labels, ticks) without the marker, kept
    ''' between redraws so markValueSlider can move the marker without repainting them.
    ''' </summary>
    Dim bmpBackgroundPassing As Bitmap
    Dim bmpBackgroundNotPassing As Bitmap
    Dim bmpValue As Bitmap
    ''' <summary>
    ''' Guards the cached bitmaps; both drawing paths use Monitor.TryEnter, so a call that finds it
    ''' held skips its draw instead of waiting.
    ''' </summary>
    Private drawLock As Object = New Object
#End Region

#Region "Slider Bar Specific Properties"
    ''' <summary>
    ''' Exposes the label count while the field stores intervals: setting 7 stores 6 and draws ticks
    ''' for i = 0 to 6. Setting 1 stores 0, which the draw loop treats as no labels, and 0 or less
    ''' stores a negative count so the loop never runs.
    ''' </summary>
    Public Property NumberOfLabels As Integer
        Get
            Return iNumberOfLabels + 1
        End Get
        Set(value As Integer)
            iNumberOfLabels = value - 1
            ' Not forced, so the redraw goes through the usual throttle and change checks in
            ' drawBackgroundSlider.
            drawBackgroundSlider()
        End Set
    End Property

    Public Property XPad As Decimal
        Get
            Return iXPad
        End Get
        Set(value As Decimal)
            ' CType to Integer rounds fractional padding to the nearest whole pixel, ties to even,
            ' so 10.5 becomes 10.
            iXPad = CType(value, Integer)
            drawBackgroundSlider()
        End Set
    End Property

    Public Property YPad As Decimal
        Get
            Return iYPad
        End Get
        Set(value As Decimal)
            iYPad = CType(value, Integer)
            drawBackgroundSlider()
        End Set
    End Property

    Public Property Horizontal As Boolean
        Get
            Return bHorizontal
        End Get
        Set(value As Boolean)
            ' The menu items exist only after SetupContextMenu, hence the bContextMenuSetup check;
            ' SetupContextMenu calls this setter again afterwards to sync them.
            If bContextMenuSetup Then
                VerticalMenuItem.Checked = Not value
                HorizontalMenuItem.Checked = value
            End If

            bHorizontal = value
            Me.Height = Me.Height
            drawBackgroundSlider()
        End Set
    End Property
#End Region

#Region "Slider Max/Min, setup/current values"
    ''' <summary>
    ''' Overwritten by calcValues on every redraw pass from tagMaxValue, so a direct assignment
    ''' lasts only until the next pass; the same holds for MinimumValue, and for GoodMax and GoodMin
    ''' through UpdateTagValues.
    ''' </summary>
    Public Property MaximumValue As Double
        Get
            Return dMaxValue
        End Get
        Set(value As Double)
            dMaxValue = value
        End Set
    End Property
    Public Property MinimumValue As Double
        Get
            Return dMinValue
        End Get
        Set(value As Double)
            dMinValue = value
        End Set
    End Property
    Public Property GoodMax As Double
        Get
            Return dMaxGood
        End Get
        Set(value As Double)
            dMaxGood = value
        End Set
    End Property
    Public Property GoodMin As Double
        Get
            Return dMinGood
        End Get
        Set(value As Double)
            dMinGood = value
        End Set
    End Property
    Public Property CurrentValue As Double
        Get
            Return dCurrentValue
        End Get
        Set(value As Double)

            ' Clamps into the MinimumValue to MaximumValue range. During a redraw UpdateTagValues
            ' sets this before calcValues refreshes the limits, so the clamp uses the limits from
            ' the previous pass.
            If value >= MaximumValue Then
                value = MaximumValue
            ElseIf value <= MinimumValue Then
                value = MinimumValue
            End If

            dCurrentValue = value
            bLastPassing = bPassing
            ' The good band is open at both ends: with GoodMin 750 and GoodMax 1000, 900 passes
            ' but 750 and 1000 do not; a reading of 2000 is first clamped to a maximum of 1350 and
            ' then fails.
            If dCurrentValue > GoodMin And dCurrentValue < GoodMax Then
                bPassing = True
            Else
                bPassing = False
            End If
        End Set
    End Property
#End Region

#Region "Slider Tag setters/getters"


    Public Property MaxValueTag As String
        Get
            Return tagMaxValue
        End Get
        Set(value As String)
            ' The old tag is removed from dTagMap (unless another tag property still uses it)
            ' before the field is overwritten, since its key is lost afterwards.
            RemoveUnsharedTag(tagMaxValue)
            tagMaxValue = value
            AddTag(tagMaxValue)
            drawBackgroundSlider()
        End Set
    End Property
    Public Property MinValueTag As String
        Get
            Return tagMinValue
        End Get
        Set(value As String)
            RemoveUnsharedTag(tagMinValue)
            tagMinValue = value
            AddTag(tagMinValue)
            drawBackgroundSlider()
        End Set
    End Property
    Public Property ValueTag As String
        Get
            Return tagValue

        End Get
        Set(value As String)
            RemoveUnsharedTag(tagValue)
            tagValue = value

            AddTag(tagValue)
            drawBackgroundSlider()
        End Set
    End Property
    Public Property GoodMinTag As String
        Get
            Return tagGoodMin
        End Get
        Set(value As String)
            RemoveUnsharedTag(tagGoodMin)
            tagGoodMin = value
            AddTag(tagGoodMin)
            drawBackgroundSlider()
        End Set
    End Property
    Public Property GoodMaxTag As String
        Get
            Return tagGoodMax
        End Get
        Set(value As String)
            RemoveUnsharedTag(tagGoodMax)
            tagGoodMax = value
            AddTag(tagGoodMax)
            drawBackgroundSlider()

        End Set
    End Property
    ''' <summary>
    ''' Lists the five tag strings in the fixed order max, min, value, good min, good max; tagEnable
    ''' is not included.
    ''' </summary>
    Protected Overrides ReadOnly Property TagFields As String()
        Get
            Return {tagMaxValue, tagMinValue, tagValue, tagGoodMin, tagGoodMax}
        End Get
    End Property

#End Region
#Region "Color setters/getters"

    Public Property GoodColor As Color
        Get
            Return clrGood
        End Get
        Set(value As Color)
            ' Not forced, so the new color shows on the next pass in which a tag value or the
            ' layout has changed; BackgroundColor and ForegroundColor pass force instead.
            clrGood = value
            drawBackgroundSlider()
        End Set
    End Property
    Public Property BadColor As Color
        Get
            Return clrBad
        End Get
        Set(value As Color)
            clrBad = value
            drawBackgroundSlider()
        End Set
    End Property
    Public Property OkColor As Color
        Get
            Return clrAvg
        End Get
        Set(value As Color)
            clrAvg = value
            drawBackgroundSlider()
        End Set
    End Property

    Public Property LabelFont As Font
        Get
            Return sFont
        End Get
        Set(value As Font)
            sFont = value
            drawBackgroundSlider()
        End Set
    End Property

    Public Overrides Property BackgroundColor As Color
        Get
            Return MyBase.BackgroundColor
        End Get
        Set(value As Color)
            MyBase.BackgroundColor = value
            ' force skips both the time throttle and the change checks, which only look at values
            ' and layout and cannot see a color change.
            Me.drawBackgroundSlider(True)
        End Set
    End Property

    Public Overrides Property ForegroundColor As Color
        Get
            Return MyBase.ForegroundColor
        End Get
        Set(value As Color)
            MyBase.ForegroundColor = value
            Me.drawBackgroundSlider(True)
        End Set
    End Property

    Public Property EnableTag As String
        Get
            Return tagEnable
        End Get
        Set(value As String)
            ' Only stores the string; it is read on the next UpdateTagValues call.
            tagEnable = value
            drawBackgroundSlider()
        End Set
    End Property
#End Region

    'constructor
    Public Sub New()
        InitializeComponent()
        ' Detaches UpdateValues from the tag handler's update event; redraws in this class are
        ' driven through UpdateDisplay, the property setters and panel resizes.
        bPasteable = False
        RemoveHandler TagHandler.GetInstance.TagValueUpdatedEvent, AddressOf UpdateValues
    End Sub

#Region "Context Menu Stuff"
    Public WithEvents GoodColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BadColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents OkColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents GenerateLabels As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents OrientationMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents VerticalMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents HorizontalMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    'automatically invoked... set up the right click menu
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        ' Removing these three items shifts the main menu, so the fixed indices 12 to 16 below
        ' count from the remaining items; Insert throws ArgumentOutOfRangeException if fewer than
        ' 12 remain.
        mnuContext.Items.Remove(ToolStripSeparator4)
        mnuContext.Items.Remove(AddNewControlToolStripMenuItem)
        mnuContext.Items.Remove(PasteToolStripMenuItem)

        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked

        GoodColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Good Region Color")

        ' Each insert shifts later items, so every index refers to the list as already changed. An
        ' original A, B, C becomes A, B, separator, C, separator, Good, Bad, Ok; the dropdown
        ' needs at least three items to start with.
        ColorToolStripMenuItem.DropDownItems.Insert(2, New ToolStripSeparator)
        ColorToolStripMenuItem.DropDownItems.Insert(4, New ToolStripSeparator)

        ColorToolStripMenuItem.DropDownItems.Insert(5, GoodColorToolStripMenuItem)

        BadColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Bad Region Color")

        ColorToolStripMenuItem.DropDownItems.Insert(6, BadColorToolStripMenuItem)

        OkColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Ok Region Color")

        ColorToolStripMenuItem.DropDownItems.Insert(7, OkColorToolStripMenuItem)

        OrientationMenuItem = New System.Windows.Forms.ToolStripMenuItem("Orientation")
        VerticalMenuItem = New System.Windows.Forms.ToolStripMenuItem("Vertical")
        HorizontalMenuItem = New System.Windows.Forms.ToolStripMenuItem("Horizontal")


        OrientationMenuItem.DropDownItems.Add(VerticalMenuItem)
        OrientationMenuItem.DropDownItems.Add(HorizontalMenuItem)
        mnuContext.Items.Insert(12, OrientationMenuItem)
        mnuContext.Items.Insert(13, New ToolStripSeparator())

        mnuFontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        mnuFontToolStripMenuItem.Name = "mnuFontToolStripMenuItem"
        mnuFontToolStripMenuItem.Text = "Label Font"
        mnuContext.Items.Insert(14, mnuFontToolStripMenuItem)
        mnuContext.Items.Insert(15, New ToolStripSeparator())

        GenerateLabels = New ToolStripMenuItem("Generate Labels")
        mnuContext.Items.Insert(16, GenerateLabels)

        ' Re-runs the Horizontal setter now that the menu items exist, so the Vertical and
        ' Horizontal check marks match the current orientation.
        Me.Horizontal = Me.Horizontal
    End Sub
    ''' <summary>
    ''' Adds three labels stacked 55 pixels apart under the slider's left edge: good max at Bottom +
    ''' 10, current value at Bottom + 65 and good min at Bottom + 120. Each takes the next name
    ''' number from ControlHandler and a text template built from a tag string and the format
    ''' ###,##0.0.
    ''' </summary>
    Private Sub GenerateLabelsClick(sender As Object, e As EventArgs) Handles GenerateLabels.Click
        Using dtLbl As DataTable = BeltadorLabel.CreationFields
            dtLbl.Rows(0)("name") = "BeltadorLabel-" + ControlHandler.GetInstance.NextNameNumber
            dtLbl.Rows(0)("parent") = Me.ParentDisplayObject.Name
            dtLbl.Rows(0)("x") = Me.Left
            dtLbl.Rows(0)("y") = Me.Bottom + 10
            dtLbl.Rows(0)("width") = 125
            dtLbl.Rows(0)("height") = 55
            dtLbl.Rows(0)("basetextstring") = String.Format("%%{0}|###,##0.0%%", GoodMaxTag)
            ' Only the good max and good min labels set a background color; the value label keeps
            ' whatever BeltadorLabel.CreationFields supplies.
            dtLbl.Rows(0)("backgroundcolor") = -128
            Dim lblMax As BeltadorLabel = BeltadorLabel.Create(dtLbl)
            ControlHandler.GetInstance.Add(lblMax, True, True)
        End Using

        Using dtLbl As DataTable = BeltadorLabel.CreationFields
            dtLbl.Rows(0)("name") = "BeltadorLabel-" + ControlHandler.GetInstance.NextNameNumber
            dtLbl.Rows(0)("parent") = Me.ParentDisplayObject.Name
            dtLbl.Rows(0)("x") = Me.Left
            dtLbl.Rows(0)("y") = Me.Bottom + 65
            dtLbl.Rows(0)("width") = 125
            dtLbl.Rows(0)("height") = 55
            dtLbl.Rows(0)("basetextstring") = String.Format("%%{0}|###,##0.0%%", tagValue)
            Dim lblValue As BeltadorLabel = BeltadorLabel.Create(dtLbl)
            ControlHandler.GetInstance.Add(lblValue, True, True)
        End Using

        Using dtLbl As DataTable = BeltadorLabel.CreationFields
            dtLbl.Rows(0)("name") = "BeltadorLabel-" + ControlHandler.GetInstance.NextNameNumber
            dtLbl.Rows(0)("parent") = Me.ParentDisplayObject.Name
            dtLbl.Rows(0)("x") = Me.Left
            dtLbl.Rows(0)("y") = Me.Bottom + 120
            dtLbl.Rows(0)("width") = 125
            dtLbl.Rows(0)("height") = 55
            dtLbl.Rows(0)("basetextstring") = String.Format("%%{0}|###,##0.0%%", GoodMinTag)
            dtLbl.Rows(0)("backgroundcolor") = -128
            Dim lblMin As BeltadorLabel = BeltadorLabel.Create(dtLbl)
            ControlHandler.GetInstance.Add(lblMin, True, True)
        End Using
    End Sub

    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        'clicked on the tag selection menu this tags the tags
        If FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
            ' SpecificsResult goes to UpdateTagFields, which reads the tagfor_ columns from its
            ' first row.
            Me.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
        End If
    End Sub

    Private Sub OkColorToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles OkColorToolStripMenuItem.Click
        ' PickColor gets the current color and a lambda that applies the chosen one through the
        ' property setter, which also requests a redraw.
        PickColor(OkColor, Sub(c) OkColor = c)
    End Sub
    Private Sub GoodColorToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles GoodColorToolStripMenuItem.Click
        PickColor(GoodColor, Sub(c) GoodColor = c)
    End Sub
    Private Sub BadColorToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BadColorToolStripMenuItem.Click
        PickColor(BadColor, Sub(c) BadColor = c)
    End Sub
    Private Sub HorizontalMenuItem_Click(sender As Object, e As EventArgs) Handles HorizontalMenuItem.Click
        Horizontal = True
    End Sub

    Private Sub VerticalMenuItem_Click(sender As Object, e As EventArgs) Handles VerticalMenuItem.Click
        Horizontal = False
    End Sub
    Protected dlgFont As FontDialog = New FontDialog
    Private Sub mnuFontToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuFontToolStripMenuItem.Click
        ' Seeding the dialog with the current font means a cancelled dialog leaves the label font
        ' as it was.
        dlgFont.Font = Me.LabelFont

        If dlgFont.ShowDialog() = DialogResult.OK Then
            Me.LabelFont = dlgFont.Font
        End If
    End Sub
#End Region

#Region "Global functions for slider bar specific work"

    ''' <summary>
    ''' Not forced, so it repaints only if the throttle allows it and UpdateTagValues or calcValues
    ''' report a change.
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()

        'grab all the values for the slider bar 
        drawBackgroundSlider()
    End Sub

    ''' <summary>
    ''' Max, min, good max and good min are written straight into their fields, so unlike ValueTag
    ''' and NumberOfLabels they skip RemoveUnsharedTag, AddTag and the setter redraw. The table
    ''' needs a first row holding every tagfor_ column read here, since no read is guarded.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(values As DataTable)
        'update all the tags for the slider bar
        AddTag("TAGGROUP::SeldaVex::TAG::Last Response Process Time")
        tagMaxValue = values.Rows(0)("tagfor_TagMaxValue")
        tagMinValue = values.Rows(0)("tagfor_TagMinValue")
        ValueTag = values.Rows(0)("tagfor_TagCurrentValue")
        tagGoodMax = values.Rows(0)("tagfor_TagGoodMax")
        tagGoodMin = values.Rows(0)("tagfor_TagGoodMin")

        NumberOfLabels = values.Rows(0)("tagfor_NumberOfLabels")

        tagEnable = values.Rows(0)("tagfor_Enable")

        ' Requests one redraw after all fields are set; the ValueTag and NumberOfLabels setters
        ' above may already have asked for one while only some fields were updated.
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Starts from the default row of CreationFields and overwrites each column, so the saved
    ''' columns always match what Create reads. NumberOfLabels is saved as the label count, which
    ''' its setter turns back into intervals on load.
    ''' </summary>
    Public Overrides Function Save() As DataTable

        Dim dt As DataTable = CreationFields()
        dt.Rows(0).SetField("controltype", "BeltadorSliderBar")
        dt.Rows(0).SetField("name", Me.Name)
        dt.Rows(0).SetField("parent", ParentDisplayObject.Name)
        dt.Rows(0).SetField("x", Me.Location.X)
        dt.Rows(0).SetField("y", Me.Location.Y)
        dt.Rows(0).SetField("zorder", ZOrder)
        dt.Rows(0).SetField("width", Me.Width)
        dt.Rows(0).SetField("height", Me.Height)
        dt.Rows(0).SetField("InFront", InFront)
        dt.Rows(0).SetField("BorderStyle", CType(Me.DisplayBorderStyle, Integer))
        dt.Rows(0).SetField("tagfor_TagMaxValue", tagMaxValue)
        dt.Rows(0).SetField("tagfor_TagMinValue", tagMinValue)
        dt.Rows(0).SetField("tagfor_TagCurrentValue", tagValue)
        dt.Rows(0).SetField("tagfor_TagGoodMax", tagGoodMax)
        dt.Rows(0).SetField("tagfor_TagGoodMin", tagGoodMin)
        dt.Rows(0).SetField("BackgroundColor", BackgroundColor.ToArgb())
        dt.Rows(0).SetField("ForegroundColor", ForegroundColor.ToArgb())
        dt.Rows(0).SetField("TakeParentColors", TakeParentColors)
        dt.Rows(0).SetField("Orientation", Horizontal)

        dt.Rows(0).SetField("OkColor", OkColor.ToArgb())
        dt.Rows(0).SetField("BadColor", BadColor.ToArgb())
        dt.Rows(0).SetField("GoodColor", GoodColor.ToArgb())

        dt.Rows(0).SetField("tagfor_NumberOfLabels", NumberOfLabels)
        dt.Rows(0).SetField("tagfor_Enable", tagEnable)

        dt.Rows(0).SetField("font_family", LabelFont.FontFamily.Name)
        dt.Rows(0).SetField("font_style", CType(LabelFont.Style, Integer))
        ' Casting to Integer rounds the font size, so 11.5 is saved as 12 and 10.5 as 10.
        dt.Rows(0).SetField("font_size", CType(LabelFont.Size, Integer))

        Return dt
    End Function

    ''' <summary>
    ''' Applies columns in the table's column order, each inside its own Try whose empty Catch drops
    ''' a bad value and keeps the constructor default for that field. Orientation, colors, the font
    ''' and NumberOfLabels go through their setters and may request redraws; the max, min and good
    ''' limit tags are written straight into the fields.
    ''' </summary>
    Public Shared Function Create(values As DataTable) As DisplayObject

        Dim sb As New BeltadorSliderBar

        For Each col As DataColumn In values.Columns
            Try
                Select Case col.ColumnName
                    Case "name"
                        sb.Name = CType(values.Rows(0)(col.ColumnName), String)
                    Case "parent"
                        sb.ParentDisplayObject =
                            ControlHandler.GetInstance.GetDisplayObject(
                                CType(values.Rows(0)(col.ColumnName), String))
                    Case "x"
                        sb.Location = New Point(CType(values.Rows(0)(col.ColumnName), Integer),
                                                sb.Location.Y)
                    Case "y"
                        sb.Location = New Point(sb.Location.X,
                                                CType(values.Rows(0)(col.ColumnName), Integer))
                    Case "zorder"
                        sb.ZOrder = CType(values.Rows(0)(col.ColumnName), Integer)
                    Case "width"
                        sb.Width = CType(values.Rows(0)(col.ColumnName), Integer)
                    Case "height"
                        sb.Height = CType(values.Rows(0)(col.ColumnName), Integer)
                    Case "InFront"
                        sb.InFront = CType(values.Rows(0)(col.ColumnName), Boolean)
                    Case "tagfor_TagMaxValue"
                        sb.tagMaxValue = CType(values.Rows(0)(col.ColumnName), String)
                    Case "tagfor_TagMinValue"
                        sb.tagMinValue = CType(values.Rows(0)(col.ColumnName), String)
                    Case "tagfor_TagCurrentValue"
                        ' The current value tag alone goes through its setter, so it is the only
                        ' tag here also registered with AddTag.
                        sb.ValueTag = CType(values.Rows(0)(col.ColumnName), String)
                    Case "tagfor_TagGoodMax"
                        sb.tagGoodMax = CType(values.Rows(0)(col.ColumnName), String)
                    Case "tagfor_TagGoodMin"
                        sb.tagGoodMin = CType(values.Rows(0)(col.ColumnName), String)
                    Case "Orientation"
                        sb.Horizontal = CType(values.Rows(0)(col.ColumnName), Boolean)
                    Case "BorderStyle"
                        sb.DisplayBorderStyle = CType(values.Rows(0)(col.ColumnName), BorderStyle)
                    Case "BackgroundColor"
                        sb.BackgroundColor = Color.FromArgb(CType(values.Rows(0)(col.ColumnName), Integer))
                    Case "ForegroundColor"
                        sb.ForegroundColor = Color.FromArgb(CType(values.Rows(0)(col.ColumnName), Integer))
                    Case "TakeParentColors"
                        sb.TakeParentColors = CType(values.Rows(0)(col.ColumnName), Boolean)
                    Case "OkColor"
                        sb.OkColor = Color.FromArgb(CType(values.Rows(0)(col.ColumnName), Integer))
                    Case "BadColor"
                        sb.BadColor = Color.FromArgb(CType(values.Rows(0)(col.ColumnName), Integer))
                    Case "GoodColor"
                        sb.GoodColor = Color.FromArgb(CType(values.Rows(0)(col.ColumnName), Integer))
                    ' font_size and font_style are read here rather than in cases of their own, so
                    ' all three columns must be present; if one is missing or invalid the
                    ' exception is swallowed and the font stays Arial 11 bold.
                    Case "font_family"
                        sb.LabelFont = New Font(values.Rows(0)("font_family").ToString,
                                                CType(values.Rows(0)("font_size"), Single),
                                                CType(values.Rows(0)("font_style"), FontStyle))
                    Case "tagfor_NumberOfLabels"
                        sb.NumberOfLabels = CType(values.Rows(0)(col.ColumnName), Integer)
                    Case "tagfor_Enable"
                        ' EnableTag's setter neither registers the tag nor forces a redraw.
                        sb.EnableTag = values.Rows(0)(col.ColumnName)
                End Select
            Catch e As Exception

            End Try
        Next
        Return sb
    End Function
    ''' <summary>
    ''' Returns a one-row table that serves both as the column schema for Save and as a set of
    ''' default values.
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
        dt.Columns.Add("BackgroundColor")
        dt.Columns.Add("ForegroundColor")
        dt.Columns.Add("TakeParentColors")
        dt.Columns.Add("tagfor_TagMaxValue")
        dt.Columns.Add("tagfor_TagMinValue")
        dt.Columns.Add("tagfor_TagCurrentValue")
        dt.Columns.Add("tagfor_TagGoodMax")
        dt.Columns.Add("tagfor_TagGoodMin")
        dt.Columns.Add("OkColor")
        dt.Columns.Add("BadColor")
        dt.Columns.Add("GoodColor")
        dt.Columns.Add("font_family")
        dt.Columns.Add("font_style")
        dt.Columns.Add("font_size")
        dt.Columns.Add("Orientation")
        dt.Columns.Add("tagfor_NumberOfLabels")
        dt.Columns.Add("tagfor_Enable")
        ' Values are positional and follow the column order above. The default max tag evaluates
        ' left to right as (gx - gn) + gx, so with good limits 750 and 1000 the scale runs from
        ' 500 to 1250, one good-band width beyond each limit; NumberOfLabels defaults to 7 labels,
        ' six intervals.
        dt.Rows.Add("BeltadorSliderBar",
                    "shouldhavethis",
                    "needthistoo",
                    1, 1, 0, 100, 100, True, 0, DefaultBackColor.ToArgb, DefaultForeColor.ToArgb, False,
                    "= gx - gn + gx", "= gn - gx + gn", "", "", "",
                    Color.Yellow.ToArgb, Color.Red.ToArgb, Color.Green.ToArgb,
                    "Arial", 1, 12,
                    False,
                    7, "")
        Return dt
    End Function

    Private LastDrawTime As DateTime
    ''' <summary>
    ''' Without force a call returns unless at least 1000 ms have passed since LastDrawTime or
    ''' nothing has been drawn yet; the 500 ms test only makes calls under 500 ms return before the
    ''' disposal checks. LastDrawTime moves only when a redraw finishes, so passes that found
    ''' nothing changed do not restart the wait.
    ''' </summary>
    Private Sub drawBackgroundSlider(Optional force As Boolean = False)
        If force OrElse (Now - LastDrawTime).TotalMilliseconds >= 500 Then
            ' Checked before the lock, so a disposing control or one without a panel never touches
            ' drawLock.
            If Me.Disposing OrElse DisplayPanel Is Nothing Then
                Exit Sub
            End If
            ' TryEnter comes last in the AndAlso chain, so the lock is taken only after every
            ' other check has passed, and the Finally below releases it on every path.
            If (force OrElse LastDrawTime = DateTime.MinValue OrElse (Now - LastDrawTime).TotalMilliseconds >= 1000) AndAlso
               Not Me.IsDisposed AndAlso DisplayPanel IsNot Nothing AndAlso DisplayPanel.IsHandleCreated AndAlso Not DisplayPanel.IsDisposed AndAlso
               Threading.Monitor.TryEnter(drawLock) Then
                ' VB Or does not short-circuit, so UpdateTagValues and calcValues both run on
                ' every pass, even when force is True, in that order; the order matters because
                ' formula limits in calcValues read the good limits UpdateTagValues has just set.
                Try

                    'get the variables needed to calculate the labels 
                    If force Or UpdateTagValues() Or calcValues() Then
                        'only do this, if we actually need to Redraw the thing
                        Dim iContainWidth As Integer = Me.DisplayPanel.ClientRectangle.Width
                        Dim iContainHeight As Integer = Me.DisplayPanel.ClientRectangle.Height
                        ' In horizontal mode width and height are swapped so the image is drawn
                        ' upright and rotated later in ShowSliderImage.
                        If bHorizontal Then
                            iContainWidth = Me.DisplayPanel.ClientRectangle.Height
                            iContainHeight = Me.DisplayPanel.ClientRectangle.Width
                        End If


                        ' A panel with no area would make the Bitmap constructor throw, so the
                        ' size falls back to 1 by 1.
                        If iContainWidth <= 0 Or iContainHeight <= 0 Then
                            iContainWidth = 1
                            iContainHeight = 1
                        End If

                        'the bitmap that we'll draw the stuff onto
                        If bmpBackgroundPassing Is Nothing Then
                            ' The passing background is reused while the panel size stays the same
                            ' and replaced, after disposing the old one, when it differs.
                            bmpBackgroundPassing = New Drawing.Bitmap(iContainWidth, iContainHeight)
                        ElseIf bmpBackgroundPassing.Width <> iContainWidth OrElse bmpBackgroundPassing.Height <> iContainHeight Then
                            bmpBackgroundPassing.Dispose()

                            bmpBackgroundPassing = New Drawing.Bitmap(iContainWidth, iContainHeight)
                        End If

                        'the drawing surface
                        Dim gBackgroundPassing As Drawing.Graphics = Graphics.FromImage(bmpBackgroundPassing)
                        ' Falls back to the system Control color if reading the parent's or the
                        ' control's own background color throws.
                        Try
                            If Me.ParentDisplayObject IsNot Nothing AndAlso TakeParentColors Then
                                gBackgroundPassing.Clear(Me.ParentDisplayObject.BackgroundColor)
                            Else
                                gBackgroundPassing.Clear(BackgroundColor)
                            End If
                        Catch ex As Exception
                            gBackgroundPassing.Clear(Color.FromName("Control"))
                        End Try


                        ' calcValues can produce zero or negative bar sizes on a small panel: a 15
                        ' pixel wide panel gives a label column of 8 and a bar width of 15 - 10 -
                        ' 8 = -3, so both are forced to 1 to keep the Rectangle and brush valid.
                        If iBarWidth <= 0 Or iBarHeight <= 0 Then
                            iBarWidth = 1
                            iBarHeight = 1
                        End If

                        ' The bar starts at x = iLabelWidth, right of the label column, and spans
                        ' iYPad to iYPad + iBarHeight, the same range YTrans maps values into.
                        Dim rectGoodSection As New Rectangle(iLabelWidth, iYPad, iBarWidth + 1, iBarHeight)
                        Dim lgbGoodSection As New Drawing2D.LinearGradientBrush(rectGoodSection, Color.Red, Color.Red, 90)
                        Dim cbGoodSection As New Drawing2D.ColorBlend
                        'make the gradient stuff in the color blend
                        Dim posArray(5) As Single
                        ' Positions are fractions of bar height from the top, which works out to
                        ' (MaximumValue - v) / (MaximumValue - MinimumValue). With 550 to 1350 and
                        ' a good band of 750 to 1000 they are 0, 0.21875, 0.4375, 0.75, 0.875 and
                        ' 1; GDI+ expects them to rise from 0 to 1, so this relies on MinimumValue
                        ' <= GoodMin <= GoodMax <= MaximumValue.
                        posArray(0) = 0
                        posArray(1) = (YTrans((dMaxValue + dMaxGood) / 2) - iYPad) / rectGoodSection.Height
                        posArray(2) = (YTrans(dMaxGood) - iYPad) / rectGoodSection.Height
                        posArray(3) = (YTrans(dMinGood) - iYPad) / rectGoodSection.Height
                        posArray(4) = (YTrans((dMinValue + dMinGood) / 2) - iYPad) / rectGoodSection.Height
                        posArray(5) = 1
                        'make the color array
                        cbGoodSection.Positions = posArray
                        ' Colors pair with the positions: bad at both ends, ok at the two
                        ' midpoints, and solid good between the two good limits.
                        cbGoodSection.Colors = New Color() {clrBad, clrAvg, clrGood, clrGood, clrAvg, clrBad}
                        lgbGoodSection.InterpolationColors = cbGoodSection
                        lgbGoodSection.GammaCorrection = True

                        'fill the box and draw in lines
                        gBackgroundPassing.FillRectangle(lgbGoodSection, rectGoodSection)
                        lgbGoodSection.Dispose()
                        ' A zero-width good band puts positions 2 and 3 on top of each other; the
                        ' two limits are then written to the console.
                        If Math.Abs(dMaxGood - dMinGood) = 0 Then
                            Console.WriteLine(String.Format("min good: {0}, max good: {1}", dMinGood, dMaxGood))
                        End If
                        ' Blue lines mark each good limit and stick out 3 pixels on either side of
                        ' the bar.
                        gBackgroundPassing.DrawLine(Pens.Blue, iLabelWidth - 3, YTrans(dMaxGood), iLabelWidth + iBarWidth + 3, YTrans(dMaxGood))
                        gBackgroundPassing.DrawLine(Pens.Blue, iLabelWidth - 3, YTrans(dMinGood), iLabelWidth + iBarWidth + 3, YTrans(dMinGood))

                        If bmpBackgroundNotPassing IsNot Nothing Then
                            bmpBackgroundNotPassing.Dispose()
                            bmpBackgroundNotPassing = Nothing
                        End If

                        ' The not-passing copy is taken after the bar and limit lines but before
                        ' the labels, so the two backgrounds differ only in the label colors
                        ' chosen below.
                        bmpBackgroundNotPassing = DirectCast(bmpBackgroundPassing.Clone(), Bitmap)

                        Dim gBackgroundNotPassing As Drawing.Graphics = Graphics.FromImage(bmpBackgroundNotPassing)

                        'loop each label and add it as a tick mark
                        For i As Integer = 0 To iNumberOfLabels
                            ' With zero intervals there is no step to divide by, so no labels are
                            ' drawn.
                            If iNumberOfLabels = 0 Then Exit For

                            ' Evenly spaced from MinimumValue upwards: 550 to 1350 over 8
                            ' intervals gives 550, 650 and so on up to 1350.
                            Dim ThisValue As Decimal = (((dMaxValue - dMinValue) / iNumberOfLabels) * i) + dMinValue

                            Dim labelText As String = ""

                            ' When the range exceeds the interval count, labels print as whole
                            ' numbers; the all-# custom format prints nothing for zero, which the
                            ' next line replaces with 0. Narrower ranges use the n format with the
                            ' culture's group separators and decimals.
                            If dMaxValue - dMinValue > iNumberOfLabels Then
                                labelText = String.Format("{0:########}", ThisValue)
                            Else
                                labelText = String.Format("{0:n}", ThisValue)
                            End If
                            If labelText = "" Then labelText = "0"
                            Dim sTextSize As Drawing.SizeF = gBackgroundPassing.MeasureString(labelText, sFont)
                            ' Each label is centered vertically on its tick and right-aligned
                            ' against the bar's left edge at iLabelWidth.
                            Dim yOffset As Decimal = CType(YTrans(ThisValue), Decimal) - (sTextSize.Height / 2)

                            ' Both label colors normally come from the same foreground; only when
                            ' that lookup throws do they split into black for passing and red for
                            ' not passing.
                            Dim drawColorpass As Color = Color.Black
                            Dim drawColorNoPass As Color = Color.Red
                            Try
                                If Me.ParentDisplayObject IsNot Nothing AndAlso TakeParentColors Then
                                    drawColorpass = Me.ParentDisplayObject.ForegroundColor
                                    drawColorNoPass = Me.ParentDisplayObject.ForegroundColor
                                Else
                                    drawColorpass = ForegroundColor
                                    drawColorNoPass = ForegroundColor
                                End If
                            Catch ex As Exception
                                drawColorpass = Color.Black
                                drawColorNoPass = Color.Red
                            End Try
                            Using brPass As New SolidBrush(drawColorpass), brNoPass As New SolidBrush(drawColorNoPass)
                                gBackgroundPassing.DrawString(labelText, sFont, brPass, New Point(
                                    iLabelWidth - sTextSize.Width, Convert.ToInt32(yOffset)))
                                gBackgroundNotPassing.DrawString(labelText, sFont, brNoPass, New Point(
                                    iLabelWidth - sTextSize.Width, Convert.ToInt32(yOffset)))
                            End Using
                            gBackgroundPassing.DrawLine(Pens.Black, iLabelWidth, YTrans(ThisValue), iLabelWidth + iBarWidth, YTrans(ThisValue))
                            gBackgroundNotPassing.DrawLine(Pens.Black, iLabelWidth, YTrans(ThisValue), iLabelWidth + iBarWidth, YTrans(ThisValue))
                        Next
                        gBackgroundNotPassing.Dispose()
                        gBackgroundPassing.Dispose()

                        ' The marker is drawn on a clone, so the cached backgrounds stay unmarked
                        ' for markValueSlider and the next pass.
                        Dim bmpBack As Bitmap
                        Dim markerColor As Color
                        If bPassing Then
                            bmpBack = DirectCast(bmpBackgroundPassing.Clone(), Bitmap)
                            markerColor = Color.Black
                        Else
                            bmpBack = DirectCast(bmpBackgroundNotPassing.Clone(), Bitmap)
                            markerColor = Color.Red
                        End If
                        DrawMarker(bmpBack, markerColor, dCurrentValue)
                        ' ShowSliderImage takes the bitmap over; without a window handle nothing
                        ' can show it, so it is disposed here instead.
                        If Me.IsHandleCreated Then
                            ShowSliderImage(bmpBack)
                        Else
                            bmpBack.Dispose()
                        End If
                        ' With bFirstPass cleared, UpdateTagValues returns False early while the
                        ' enable tag stays off.
                        bFirstPass = False
                        LastDrawTime = Now
                    End If
                Catch ex As Exception
                    ' Resetting the previous-value caches makes the next UpdateTagValues and
                    ' calcValues report a change, so the next allowed call retries the full
                    ' redraw; LastDrawTime is not moved on failure.
                    _GoodMaxPrevious = Double.MinValue
                    _GoodMinPrevious = Double.MinValue
                    _CurrentValuePrevious = Double.MinValue
                    _iLabelWidthPrevious = Integer.MinValue
                    _iBarWidthPrevious = Integer.MinValue
                    _iBarHeightPrevious = Integer.MinValue
                    _MeMaxPrevious = Double.MinValue
                    _MeMinPrevious = Double.MinValue
                Finally
                    ' Pulse wakes any thread waiting on drawLock; the lock is held here because
                    ' TryEnter succeeded above.
                    Threading.Monitor.Pulse(drawLock)
                    Threading.Monitor.Exit(drawLock)
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only moves the marker: it copies one of the cached backgrounds and draws the marker at
    ''' value, without rereading tags or recomputing layout. It does nothing until a full redraw has
    ''' built both backgrounds, and draws at most once per 17 ms.
    ''' </summary>
    Private Sub markValueSlider(value As Decimal)
        If Me.IsHandleCreated AndAlso bmpBackgroundNotPassing IsNot Nothing AndAlso bmpBackgroundPassing IsNot Nothing Then
            If (LastDrawTime = DateTime.MinValue OrElse (Now - LastDrawTime).TotalMilliseconds >= 17.0) AndAlso Threading.Monitor.TryEnter(drawLock) Then
                Dim bmpEditor As Bitmap
                Dim markerColor As Color
                If bPassing Then
                    bmpEditor = New Bitmap(bmpBackgroundPassing)
                    markerColor = Color.Black
                Else
                    bmpEditor = New Bitmap(bmpBackgroundNotPassing)
                    markerColor = Color.Red
                End If

                DrawMarker(bmpEditor, markerColor, value)
                ShowSliderImage(bmpEditor)

                bFirstPass = False
                Threading.Monitor.Pulse(drawLock)
                Threading.Monitor.Exit(drawLock)
                ' Setting LastDrawTime here also holds off the next unforced drawBackgroundSlider
                ' for 1000 ms.
                LastDrawTime = Now
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the value marker onto a background bitmap, centered on value.
    ''' </summary>
    Private Sub DrawMarker(bmp As Bitmap, markerColor As Color, value As Decimal)
        ' The marker is built in its own bitmap over a magenta fill that MakeTransparent later
        ' removes, then composited onto bmp, so only its frame, arrows and line cover the bar.
        Dim iMarkerGraphics As Graphics = Graphics.FromImage(bmp)
        iMarkerGraphics.SmoothingMode = SmoothingMode.AntiAlias
        iMarkerGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

        ' The marker is 6 pixels wider than the bar and 20 tall; drawn at x = iLabelWidth - 3 it
        ' overhangs the bar on both sides.
        Using bmpMarker As Bitmap = New Drawing.Bitmap(iBarWidth + 6, 20)
            Dim markerGraphics As Graphics = Graphics.FromImage(bmpMarker)
            Dim markerPen As New Pen(markerColor, 5.0F)
            Dim markerBrush As New SolidBrush(markerColor)
            Dim markerLinePen As New Pen(markerColor, 1.0F)
            markerGraphics.FillRectangle(Brushes.Magenta, New Rectangle(0, 0, iBarWidth, 20))
            markerGraphics.DrawPolygon(markerPen,
                                       New Point() {New Point(0, 0), New Point(bmpMarker.Width, 0),
                                                    New Point(bmpMarker.Width, bmpMarker.Height),
                                                    New Point(0, bmpMarker.Height)})
            ' Two triangles point inwards from the left and right edges over the middle half of
            ' the height: with height 20 they run from y = 5 to 15 and reach a quarter of the
            ' width in.
            markerGraphics.FillPolygon(markerBrush,
                                       New Point() {New Point(0, bmpMarker.Height / 4),
                                                    New Point(bmpMarker.Width / 4, bmpMarker.Height / 2),
                                                    New Point(0, 3 * bmpMarker.Height / 4)})
            markerGraphics.FillPolygon(markerBrush,
                                       New Point() {New Point(bmpMarker.Width, bmpMarker.Height / 4),
                                                    New Point(3 * bmpMarker.Width / 4,
                                                          bmpMarker.Height / 2),
                                                    New Point(bmpMarker.Width,
                                                          3 * bmpMarker.Height / 4)})
            markerGraphics.DrawLine(markerLinePen,
                                    New Point(0, bmpMarker.Height / 2),
                                    New Point(bmpMarker.Width, bmpMarker.Height / 2))
            markerLinePen.Dispose()
            markerBrush.Dispose()
            markerPen.Dispose()
            markerGraphics.Dispose()

            bmpMarker.MakeTransparent(Color.Magenta)
            ' Subtracting half the marker height centers it on YTrans(value); a YTrans of 166.875
            ' puts its top at 156.875, rounded to 157.
            iMarkerGraphics.DrawImage(bmpMarker, iLabelWidth - 3, CType(YTrans(value) - (bmpMarker.Height / 2), Integer))
        End Using
        iMarkerGraphics.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the drawn bitmap on the panel, rotated for horizontal, or a gray copy when disabled
    ''' (not rotated). The panel takes bmp over; the gray path disposes it.
    ''' </summary>
    Private Sub ShowSliderImage(bmp As Bitmap)
        If bEnable Then
            If bHorizontal Then
                ' Rotate90FlipNone turns the image clockwise, so the maximum, drawn at the top,
                ' ends up on the right and the labels end up above the bar.
                bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
            End If
            SetBackgroundImage(bmp)
        Else
            SetBackgroundImage(MakeGrayScale(bmp))
            bmp.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Maps a value linearly onto the bar: MaximumValue to iYPad and MinimumValue to iYPad +
    ''' iBarHeight. With 550 to 1350, bar height 235 and pad 20, 850 gives (1 - 300 / 800) * 235 +
    ''' 20 = 166.875; values beyond the limits land above or below the bar.
    ''' </summary>
    Private Function YTrans(value As Decimal) As Decimal
        'translate the MAX value to the TOP of the 'plot' 
        If dMaxValue - dMinValue = 0 Then
            ' A zero range would divide by zero, so the fields themselves are widened to -1 and 1,
            ' and stay so until calcValues sets them again.
            dMaxValue = 1
            dMinValue = -1
        End If

        Return CType(((1 - (Convert.ToDouble(value) - dMinValue) / (dMaxValue - dMinValue)) * iBarHeight) + iYPad, Decimal)  'and iYPad is the incremented starting value of the Y axis
    End Function

    Private _iLabelWidthPrevious As Object = Integer.MinValue
    Private _iBarWidthPrevious As Object = Integer.MinValue
    Private _iBarHeightPrevious As Object = Integer.MinValue
    Private _MeMaxPrevious As Object = Double.MinValue
    Private _MeMinPrevious As Object = Double.MinValue

    ''' <summary>
    ''' Recomputes the layout from the panel's client size, reads the scale limits, and returns True
    ''' if any of them differs from the last pass. A vertical 100 by 300 panel with default padding
    ''' gives a label column of 50, bar width 100 - 10 - 50 = 40 and bar height 300 - 40 = 260; a
    ''' panel 400 wide caps the label column at 125.
    ''' </summary>
    Private Function calcValues() As Boolean
        Dim bHasChanged As Boolean = True
        Dim iContainWidth As Integer = Me.DisplayPanel.ClientRectangle.Width
        Dim iContainHeight As Integer = Me.DisplayPanel.ClientRectangle.Height

        'decide whether or not to redraw by looking at the test values
        If bHorizontal Then
            iContainWidth = Me.DisplayPanel.ClientRectangle.Height
            iContainHeight = Me.DisplayPanel.ClientRectangle.Width
        End If

        iLabelWidth = CInt(iContainWidth / 2)
        If iLabelWidth >= 125 Then
            iLabelWidth = 125
        End If
        iBarWidth = iContainWidth - iXPad - iLabelWidth
        iBarHeight = iContainHeight - (2 * iYPad)

        ' A tag containing '=' anywhere is taken as a formula, and FormulaResult strips every '='
        ' before evaluating it.
        If tagMaxValue Is Nothing Then
            Me.MaximumValue = 999.99
        Else
            If tagMaxValue.Contains("=") Then
                Me.MaximumValue = CType(FormulaResult(tagMaxValue), Double)
            Else
                Me.MaximumValue = CType(RegularExpression.Parse(Me.MaxValueTag, 999.99), Double)
            End If
        End If
        If tagMinValue Is Nothing Then
            Me.MinimumValue = -999.99
        Else
            If tagMinValue.Contains("=") Then
                Me.MinimumValue = CType(FormulaResult(tagMinValue), Double)
            Else
                Me.MinimumValue = CType(RegularExpression.Parse(Me.MinValueTag, -998.99), Double)
            End If
        End If
        ' Equal limits would leave nothing to scale between, so the range falls back to -1 to 1.
        If Me.MinimumValue = Me.MaximumValue Then
            Me.MinimumValue = -1.0
            Me.MaximumValue = 1.0
        End If

        ' The caches are typed Object, so = here is a late-bound value comparison of the boxed
        ' numbers; they start at MinValue, so the first pass always reports a change.
        If _iLabelWidthPrevious = iLabelWidth AndAlso _iBarWidthPrevious = iBarWidth AndAlso _iBarHeightPrevious = iBarHeight AndAlso
            _MeMaxPrevious = Me.MaximumValue AndAlso
            _MeMinPrevious = Me.MinimumValue Then
            bHasChanged = False
        Else
            _iLabelWidthPrevious = iLabelWidth
            _iBarWidthPrevious = iBarWidth
            _iBarHeightPrevious = iBarHeight
            _MeMaxPrevious = Me.MaximumValue
            _MeMinPrevious = Me.MinimumValue
        End If
        Return bHasChanged
    End Function


    ''' <summary>
    ''' Evaluates space-separated tokens with no precedence: gx and gn stand for GoodMax and
    ''' GoodMin, numeric tokens are numbers, and anything else is an operator. Numbers and operators
    ''' are queued separately, and each operator in turn combines the first two numbers and puts the
    ''' result back in front, so '= 2 + 3 * 4' gives (2 + 3) * 4 = 20, as does '= 2 3 + 4 *'.
    ''' </summary>
    Private Function FormulaResult(formula As String) As Decimal
        Dim qNumbers As New ArrayList
        Dim qStrings As New Queue
        formula = formula.Replace("=", "")
        formula = formula.Trim
        ' The trailing space flushes the last token, since the loop only stores a token when it
        ' meets a space; runs of spaces are harmless because an empty holder is skipped.
        formula += " "

        Dim currentHolder As String = ""
        For Each c As Char In formula
            If c = " " Then
                If currentHolder <> "" Then
                    If currentHolder = "gx" Then
                        qNumbers.Add(dMaxGood)
                    ElseIf currentHolder = "gn" Then
                        qNumbers.Add(dMinGood)
                    ElseIf IsNumeric(currentHolder) Then
                        qNumbers.Add(CDec(currentHolder))
                    Else
                        qStrings.Enqueue(currentHolder)
                    End If
                    currentHolder = ""
                End If
            Else
                currentHolder += c
            End If
        Next
        While qStrings.Count > 0

            Dim thisop As String = qStrings.Dequeue
            Dim leftValue As Decimal = qNumbers(0)
            qNumbers.RemoveAt(0)
            ' An operator left with a single number, as in '= 5 +', ends evaluation with 1337 as
            ' the result.
            If qNumbers.Count = 0 Then
                qNumbers.Insert(0, 1337)
                Exit While
            Else
                Dim rightValue As Decimal = qNumbers(0)
                qNumbers.RemoveAt(0)
                ' An operator other than these four consumes both numbers and pushes nothing, so
                ' later operators work on the numbers after them.
                If thisop = "*" Then
                    qNumbers.Insert(0, Decimal.Multiply(leftValue, rightValue))
                ElseIf thisop = "+" Then
                    qNumbers.Insert(0, Decimal.Add(leftValue, rightValue))
                ElseIf thisop = "/" Then
                    qNumbers.Insert(0, Decimal.Divide(leftValue, rightValue))
                ElseIf thisop = "-" Then
                    qNumbers.Insert(0, Decimal.Subtract(leftValue, rightValue))
                End If
            End If

        End While
        ' With no number left, as for a formula of just '=', this indexing throws, and inside a
        ' redraw the catch in drawBackgroundSlider takes it. Numbers beyond what the operators use
        ' are ignored: '= 5 6' gives 5.
        Return qNumbers(0)
    End Function

    ''' <summary>
    ''' Requires Parent to be set; each call adds another subscription, so each parent color change
    ''' then runs SetTheColor once per call made.
    ''' </summary>
    Public Sub AddTheHandler()
        AddHandler Me.Parent.BackColorChanged, AddressOf SetTheColor
    End Sub

    Private Sub SetTheColor(sender As Object, e As EventArgs)
        drawBackgroundSlider()
        dCurrentValue = dCurrentValue
    End Sub
    Private _GoodMaxPrevious As Double = Double.MinValue
    Private _GoodMinPrevious As Double = Double.MinValue
    Private _CurrentValuePrevious As Double = Double.MinValue
    ''' <summary>
    ''' Reads the enable flag, good limits and current value from their tags and returns True when
    ''' the value or either good limit differs from the last pass. Once the control has been
    ''' disabled and drawn gray, it returns False before reading anything, so the values stay as
    ''' they were.
    ''' </summary>
    Private Function UpdateTagValues() As Boolean
        'update the values that make this thing draw right
        Dim bHasChanged As Boolean = True

        Try
            ' An empty or missing enable tag leaves bEnable unchanged.
            If tagEnable Is Nothing OrElse tagEnable.Trim = "" Then
                'nothing
            Else
                Dim tgVal As String = RegularExpression.Parse(tagEnable, 1)
                ' Accepts 1 or TRUE in any case; any other reading disables the control.
                If tgVal.Equals("1", StringComparison.CurrentCultureIgnoreCase) OrElse
                tgVal.ToUpper.Equals("TRUE", StringComparison.CurrentCultureIgnoreCase) Then
                    'enable
                    bEnable = True
                Else
                    ' On the switch from enabled to disabled bFirstPass is raised, so this call
                    ' continues and the gray image gets drawn; later disabled calls stop here.
                    If bEnable Then
                        bFirstPass = True
                    End If
                    bEnable = False
                    If Not bFirstPass Then
                        'do nothing cause its disabled
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Each read has its own fallback when it throws: GoodMax 1, GoodMin 0 and CurrentValue
            ' 0.5.
            Me.GoodMax = RegularExpression.Parse(Me.GoodMaxTag, -998.99)
        Catch ex As Exception
            GoodMax = 1.0
        End Try
        Try
            Me.GoodMin = CType(RegularExpression.Parse(Me.GoodMinTag, -999.99), Double)
        Catch ex As Exception
            GoodMin = 0.0
        End Try
        Try
            ' CurrentValue is set, and bPassing decided, before the equal-limit fix below: with
            ' both good limits at 0 a reading of 10 fails, though it would pass the -50 to 50 band
            ' that replaces them.
            CurrentValue = RegularExpression.Parse(tagValue, -999.99)
        Catch ex As Exception
            CurrentValue = 0.5
        End Try
        If Me.GoodMin = Me.GoodMax Then
            Me.GoodMin = -50.0
            Me.GoodMax = 50.0
        End If
        ' As in calcValues, caches seeded with MinValue make the first call report a change.
        If _CurrentValuePrevious = CurrentValue AndAlso _GoodMaxPrevious = GoodMax AndAlso _GoodMinPrevious = GoodMin Then
            bHasChanged = False
        Else
            _CurrentValuePrevious = Me.CurrentValue
            _GoodMaxPrevious = Me.GoodMax
            _GoodMinPrevious = Me.GoodMin
        End If
        Return bHasChanged
    End Function

    ''' <summary>
    ''' A resize changes the sizes calcValues compares, but the call is unforced, so it still waits
    ''' on the throttle in drawBackgroundSlider.
    ''' </summary>
    Private Sub UpdateOnClientRectangleChange() Handles DisplayPanel.ClientSizeChanged
        drawBackgroundSlider()
    End Sub
#End Region

End Class
