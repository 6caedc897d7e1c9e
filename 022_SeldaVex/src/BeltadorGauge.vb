' Draws a dial gauge: a minimum-to-maximum scale drawn either as a full 270° dial or as a half
' dial, a coloured band between the good limits, labelled ticks and a needle for the current
' value. Values arrive through UpdateDisplay, which has UpdateTagValues read the enable,
' good-limit and value tags and then calcValues rebuild the scale ends from a fixed default, a
' tag, or a small space-separated formula over the good limits. DrawBackground then renders the
' whole face into a bitmap and hands a copy to SetBackgroundImage, optionally shaping the
' control's Region to the dial outline. Appearance and tag setters redraw at once, while
' MaximumValue, MinimumValue, GoodMax, GoodMin and CurrentValue only store and wait for the next
' draw. Save, Create and CreationFields move every setting through a one-row DataTable, so the
' column names must agree across all three and with UpdateTagFields.
Imports System.Threading
Imports MeldeNor.HMI

Partial Public Class BeltadorGauge
    Inherits ReadDisplayObject

    ''' <summary>
    ''' Scale ends. calcValues overwrites both from MaxValueTag and MinValueTag whenever it gets
    ''' past its DisplayPanel check, so these starting numbers only last until the first resize, tag
    ''' change or update.
    ''' </summary>
    Private dMaxValue As Double = 1350
    Private dMinValue As Double = 550
    ''' <summary>
    ''' Good band limits. UpdateTagValues refreshes them from the good tags, and FormulaResult
    ''' substitutes them for the gx and gn tokens.
    ''' </summary>
    Private dMaxGood As Double = 1000
    Private dMinGood As Double = 750
    Private dCurrentValue As Double = 850
    ''' <summary>
    ''' bEnable and bFirstPass work together so that exactly one update still goes through after the
    ''' enable tag turns off; the logic is in UpdateTagValues.
    ''' </summary>
    Private bEnable As Boolean = True
    Private bFirstPass As Boolean = True
    ''' <summary>
    ''' Tag strings for the scale ends, the value and the good limits. TagFields returns these five,
    ''' while tagEnable is kept outside that list.
    ''' </summary>
    Private tagMaxValue As String = ""
    Private tagMinValue As String = ""
    Private tagValue As String = ""
    Private tagGoodMax As String = ""
    Private tagGoodMin As String = ""
    Private tagEnable As String = ""
    Private iNumberOfLabels As Integer = 9 '10 actual labels
    Private iXPad As Integer = 10
    Private iYPad As Integer = 20
    Private iBarHeight As Integer = 235
    Private iBarWidth As Integer = 75
    ''' <summary>
    ''' Evaluated once at construction from the starting values: 235 / 9 is about 26.1, which
    ''' converts to 26. Later changes to the bar height or label count don't update it.
    ''' </summary>
    Private iLabelHeight As Integer = iBarHeight / iNumberOfLabels
    Private iLabelWidth As Integer = 50
    Private clrGood As System.Drawing.Color = Drawing.Color.Green
    Private clrAvg As System.Drawing.Color = Drawing.Color.Yellow
    Private clrBad As System.Drawing.Color = Drawing.Color.Red
    Private sFont As New System.Drawing.Font("Arial", 11, Drawing.FontStyle.Bold)
    Private bInitialized As Boolean = False
    Private bPassing As Boolean = True
    Private bLastPassing As Boolean = False
    Private bWasError As Boolean = False
    Private bActive As Boolean = False
    Private bDone As Boolean = False
    Private bHorizontal As Boolean = False
    Private bmpBackgroundPassing As System.Drawing.Bitmap
    Private bmpBackgroundNotPassing As System.Drawing.Bitmap
    Private bmpValue As System.Drawing.Bitmap
    Private iPrecision As Integer = 0
    ''' <summary>
    ''' Being a string constant, this is the same interned object in every instance. TryEnter in
    ''' DrawBackground therefore lets only one gauge render at a time, and a gauge that finds it
    ''' held skips that redraw instead of waiting.
    ''' </summary>
    Private Const drawLock As String = "DrawLock"
    Private eCurrentGaugeStyle As GaugeStyle = GaugeStyle.Full
    ''' <summary>
    ''' Stroke width in pixels for the rim, ticks and needle. The geometry in DrawBackground is
    ''' scaled from it: the rim inset, the half-dial offsets and the hub diameters.
    ''' </summary>
    Private iDrawWidth As Integer = 6
    Private cLineColor As Color = Color.DarkGray
    Private cNeedleColor As Color = Color.FromArgb(55, 55, 55)
    Private cRegionColor As Color = Color.White  'this is what will actually be the good range in the gauge when set to blend colors
    Private bClipRegion As Boolean = False
    Friend WithEvents GoodColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GaugeFieldColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GaugeLineColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GaugeNeedleColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OrientationMenuItem As ToolStripMenuItem
    Friend WithEvents mnuFontToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuClipRegionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PrecisionToolStripMenuItem As ToolStripMenuItem
    Protected dlgFont As New FontDialog()
    Private LastDrawTime As Date
    ''' <summary>
    ''' Needle pivot and centre of the tick radii. DrawBackground recomputes it for each style
    ''' before the scale and needle are drawn.
    ''' </summary>
    Private needlePoint As Point = New Point(0, 0)

    ''' <summary>
    ''' Dial shape. Full sweeps 270° with the gap at the bottom, minimum at lower left and maximum
    ''' at lower right. Northern draws the upper half with its pivot near the bottom edge, and
    ''' Southern the lower half with its pivot near the top; both have the minimum on the left.
    ''' Western draws the right half with its pivot near the left edge, and Eastern the left half
    ''' with its pivot near the right edge; both have the minimum at the top.
    ''' </summary>
    Public Enum GaugeStyle As Integer
        Full = 1
        Northern = 2
        Southern = 3
        Western = 4
        Eastern = 5
    End Enum

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' AutoScaleMode None stops WinForms from rescaling the control, because every drawing size
        ' is computed in pixels from the client area.
        bPasteable = False
        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.None
    End Sub

#Region "Public Properties"

    ''' <summary>
    ''' Exposes the label count while the field holds one less. Setting 7 stores 6, and the draw
    ''' loop still produces 7 ticks from minimum to maximum.
    ''' </summary>
    Public Property NumberOfLabels() As Integer
        Get
            Return iNumberOfLabels + 1
        End Get
        Set(ByVal Value As Integer)
            iNumberOfLabels = Value - 1
            DrawBackground()
        End Set
    End Property

    ''' <summary>
    ''' Decimal pads are stored as Integer, so fractions round on set (10.5 becomes 10). calcValues
    ''' recomputes the bar sizes before the redraw.
    ''' </summary>
    Public Property XPad() As Decimal
        Get
            Return iXPad
        End Get
        Set(ByVal Value As Decimal)
            iXPad = Value
            calcValues()
            DrawBackground()
        End Set
    End Property

    Public Property YPad() As Decimal
        Get
            Return iYPad
        End Get
        Set(ByVal Value As Decimal)
            iYPad = Value
            calcValues()
            DrawBackground()
        End Set
    End Property

    ''' <summary>
    ''' Also ticks the matching Orientation menu entry by comparing the value with each item's Tag,
    ''' which SetupContextMenu sets to the enum value. The loop is skipped while the menu doesn't
    ''' exist yet, as during Create.
    ''' </summary>
    Public Property Style() As GaugeStyle
        Get
            Return eCurrentGaugeStyle
        End Get
        Set(value As GaugeStyle)
            eCurrentGaugeStyle = value

            If OrientationMenuItem IsNot Nothing Then
                For Each itm As ToolStripMenuItem In OrientationMenuItem.DropDownItems
                    itm.Checked = False
                    If value.Equals(itm.Tag) Then
                        itm.Checked = True
                    End If
                Next
            End If
            DrawBackground()
        End Set
    End Property

    ''' <summary>
    ''' Keeps the Clip Region menu check in step with the property, then redraws so the Region is
    ''' rebuilt or reset.
    ''' </summary>
    Public Property ClipRegion() As Boolean
        Get
            Return bClipRegion
        End Get
        Set(value As Boolean)
            bClipRegion = value
            If mnuClipRegionToolStripMenuItem IsNot Nothing Then
                mnuClipRegionToolStripMenuItem.Checked = value
            End If
            DrawBackground()
        End Set
    End Property

    ''' <summary>
    ''' Only stores the value. The new end appears at the next DrawBackground, and calcValues
    ''' replaces it from MaxValueTag whenever calcValues runs.
    ''' </summary>
    Public Property MaximumValue() As Double
        Get
            Return dMaxValue
        End Get
        Set(ByVal Value As Double)
            dMaxValue = Value
        End Set
    End Property

    Public Property MinimumValue() As Double
        Get
            Return dMinValue
        End Get
        Set(ByVal Value As Double)
            dMinValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the scale ends, the good limits only store; the band moves at the next draw and is
    ''' overwritten from the good tags by UpdateTagValues.
    ''' </summary>
    Public Property GoodMax() As Double
        Get
            Return dMaxGood
        End Get
        Set(ByVal Value As Double)
            dMaxGood = Value
        End Set
    End Property

    Public Property GoodMin() As Double
        Get
            Return dMinGood
        End Get
        Set(ByVal Value As Double)
            dMinGood = Value
        End Set
    End Property

    ''' <summary>
    ''' Clamps into the scale range before storing, so with 550–1350 an input of 2000 is kept as
    ''' 1350. bLastPassing keeps the previous verdict. A value passes only when it lies strictly
    ''' between GoodMin and GoodMax, so with 750–1000 a value of exactly 1000 fails.
    ''' </summary>
    Public Property CurrentValue() As Double
        Get
            Return dCurrentValue
        End Get
        Set(ByVal Value As Double)
            If Value >= MaximumValue Then
                Value = MaximumValue
            ElseIf Value <= MinimumValue Then
                Value = MinimumValue
            End If
            dCurrentValue = Value
            bLastPassing = bPassing
            If dCurrentValue > GoodMin And dCurrentValue < GoodMax Then
                bPassing = True
            Else
                bPassing = False
            End If
        End Set
    End Property

    Public Property MaxValueTag() As String
        Get
            Return tagMaxValue
        End Get
        Set(ByVal Value As String)
            ' The old tag is removed from dTagMap before the new one is added, unless another tag
            ' property still uses it, so only the current tags stay mapped.
            RemoveUnsharedTag(tagMaxValue)
            tagMaxValue = Value
            AddTag(tagMaxValue)
            ' The max and min tags feed calcValues, so the scale ends are recomputed before the
            ' redraw. The value and good tags below are only read at the next UpdateTagValues.
            calcValues()
            DrawBackground()
        End Set
    End Property

    Public Property MinValueTag() As String
        Get
            Return tagMinValue
        End Get
        Set(ByVal Value As String)
            RemoveUnsharedTag(tagMinValue)
            tagMinValue = Value
            AddTag(tagMinValue)
            calcValues()
            DrawBackground()
        End Set
    End Property

    Public Property ValueTag() As String
        Get
            Return tagValue
        End Get
        Set(ByVal Value As String)
            RemoveUnsharedTag(tagValue)
            tagValue = Value
            AddTag(tagValue)
            DrawBackground()
        End Set
    End Property

    Public Property GoodMinTag() As String
        Get
            Return tagGoodMin
        End Get
        Set(ByVal Value As String)
            RemoveUnsharedTag(tagGoodMin)
            tagGoodMin = Value
            AddTag(tagGoodMin)
            DrawBackground()
        End Set
    End Property

    Public Property GoodMaxTag() As String
        Get
            Return tagGoodMax
        End Get
        Set(ByVal Value As String)
            RemoveUnsharedTag(tagGoodMax)
            tagGoodMax = Value
            AddTag(tagGoodMax)
            DrawBackground()
        End Set
    End Property
    ''' <summary>
    ''' Lists the five tag strings in a fixed order. tagEnable is not part of it.
    ''' </summary>
    Protected Overrides ReadOnly Property TagFields As String()
        Get
            Return {tagMaxValue, tagMinValue, tagValue, tagGoodMin, tagGoodMax}
        End Get
    End Property

    ''' <summary>
    ''' The colour setters only redraw and do not reread the tags.
    ''' </summary>
    Public Property GoodColor() As System.Drawing.Color
        Get
            GoodColor = clrGood
        End Get
        Set(ByVal Value As System.Drawing.Color)
            clrGood = Value
            DrawBackground()
        End Set
    End Property

    Public Property GaugeLineColor() As System.Drawing.Color
        Get
            GaugeLineColor = cLineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            cLineColor = Value
            DrawBackground()
        End Set
    End Property

    Public Property GaugeNeedleColor() As System.Drawing.Color
        Get
            GaugeNeedleColor = cNeedleColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            cNeedleColor = Value
            DrawBackground()
        End Set
    End Property

    Public Property GaugeFieldColor() As System.Drawing.Color
        Get
            GaugeFieldColor = cRegionColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            cRegionColor = Value
            DrawBackground()
        End Set
    End Property

    Public Property LabelFont() As System.Drawing.Font
        Get
            LabelFont = sFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            sFont = Value
            DrawBackground()
        End Set
    End Property

    ''' <summary>
    ''' Base colour changes go through UpdateDisplay, which rereads every tag before redrawing.
    ''' </summary>
    Public Overrides Property BackgroundColor() As System.Drawing.Color
        Get
            Return MyBase.BackgroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackgroundColor = value
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Property ForegroundColor() As System.Drawing.Color
        Get
            Return MyBase.ForegroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.ForegroundColor = value
            UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, without AddTag or RemoveUnsharedTag. UpdateTagValues parses it on each
    ''' update.
    ''' </summary>
    Public Property EnableTag() As String
        Get
            Return tagEnable
        End Get
        Set(value As String)
            tagEnable = value
            UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Number of decimals on the tick labels. DrawBackground turns 2 into the format "0.00", and
    ''' zero or a negative value gives whole numbers.
    ''' </summary>
    Public Property Precision() As Integer
        Get
            Return iPrecision
        End Get
        Set(value As Integer)
            iPrecision = value
            UpdateDisplay()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds on the base menu, which must already hold enough entries for the fixed insert indices
    ''' used below.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        mnuContext.Items.Remove(ToolStripSeparator4)
        mnuContext.Items.Remove(AddNewControlToolStripMenuItem)
        mnuContext.Items.Remove(PasteToolStripMenuItem)

        ' Removes any AddHandler-attached copy of the tag picker handler. The override below stays
        ' wired through its Handles clause.
        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked

        GoodColorToolStripMenuItem = New ToolStripMenuItem("Good Region Color")
        ' The separators at 2 and 4 need at least three existing colour entries. Each later Insert
        ' at 5 pushes the previous one down, so the final order from index 5 is Line, Needle,
        ' Field, then Good Region colour.
        ColorToolStripMenuItem.DropDownItems.Insert(2, New ToolStripSeparator())
        ColorToolStripMenuItem.DropDownItems.Insert(4, New ToolStripSeparator())
        ColorToolStripMenuItem.DropDownItems.Insert(5, GoodColorToolStripMenuItem)
        
        GaugeFieldColorToolStripMenuItem = New ToolStripMenuItem("Gauge Field Color")
        ColorToolStripMenuItem.DropDownItems.Insert(5, GaugeFieldColorToolStripMenuItem)

        GaugeNeedleColorToolStripMenuItem = New ToolStripMenuItem("Gauge Needle Color")
        ColorToolStripMenuItem.DropDownItems.Insert(5, GaugeNeedleColorToolStripMenuItem)

        GaugeLineColorToolStripMenuItem = New ToolStripMenuItem("Gauge Line Color")
        ColorToolStripMenuItem.DropDownItems.Insert(5, GaugeLineColorToolStripMenuItem)


        ' One item per GaugeStyle, with the enum value in Tag so that StyleMenuItem_Clicked and
        ' the Style setter can match it.
        OrientationMenuItem = New ToolStripMenuItem("Orientation")
        For Each stl As GaugeStyle In [Enum].GetValues(GetType(GaugeStyle))
            Dim itm As New ToolStripMenuItem
            itm.Text = stl.ToString()
            itm.Tag = stl
            AddHandler itm.Click, AddressOf StyleMenuItem_Clicked
            OrientationMenuItem.DropDownItems.Add(itm)
        Next
        mnuContext.Items.Insert(12, OrientationMenuItem)
        mnuContext.Items.Insert(13, New ToolStripSeparator)

        ' Tracing the inserts at 14, 15 and 16 gives this final order after Orientation and its
        ' separator: Label Font, Label Precision, separator, Clip Region, separator.
        mnuClipRegionToolStripMenuItem = New ToolStripMenuItem("Clip Region")
        mnuContext.Items.Insert(14, mnuClipRegionToolStripMenuItem)
        mnuContext.Items.Insert(15, New ToolStripSeparator)

        mnuFontToolStripMenuItem = New ToolStripMenuItem()
        mnuFontToolStripMenuItem.Name = "mnuFontToolStripMenuItem"
        mnuFontToolStripMenuItem.Text = "Label Font"
        mnuContext.Items.Insert(14, mnuFontToolStripMenuItem)

        PrecisionToolStripMenuItem = New ToolStripMenuItem("Label Precision")
        mnuContext.Items.Insert(15, PrecisionToolStripMenuItem)
        mnuContext.Items.Insert(16, New ToolStripSeparator)
    End Sub

    Protected Overridable Sub mnuClipRegionToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles _
        mnuClipRegionToolStripMenuItem.Click
        ' Toggles through the property so that the menu check, the flag and the Region change
        ' together.
        ClipRegion = Not ClipRegion
    End Sub

    Protected Overridable Sub StyleMenuItem_Clicked(sender As ToolStripMenuItem, e As EventArgs)
        If sender IsNot Nothing Then
            ' The Tag holds the GaugeStyle boxed in SetupContextMenu, so assigning it selects that
            ' orientation and redraws.
            Style = sender.Tag
        End If
    End Sub

    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        ' Opens the shared tag picker in Specific mode. Only an OK result is applied, and its
        ' table must use the tagfor_ column names read by UpdateTagFields.
        Select Case FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific)
            Case DialogResult.OK
                UpdateTagFields(FormHandler.getInstance().TagPickerForm.SpecificsResult)
        End Select
    End Sub

    Private Sub GaugeFieldColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GaugeFieldColorToolStripMenuItem.Click
        ' PickColor receives the current colour and a setter lambda. The setter goes through the
        ' property so the face is redrawn.
        PickColor(GaugeFieldColor, Sub(c) GaugeFieldColor = c)
    End Sub

    Private Sub GaugeNeedleColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GaugeNeedleColorToolStripMenuItem.Click
        PickColor(GaugeNeedleColor, Sub(c) GaugeNeedleColor = c)
    End Sub

    Private Sub GaugeLineColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GaugeLineColorToolStripMenuItem.Click
        PickColor(GaugeLineColor, Sub(c) GaugeLineColor = c)
    End Sub

    Private Sub GoodColorToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles GoodColorToolStripMenuItem.Click
        PickColor(GoodColor, Sub(c) GoodColor = c)
    End Sub

    Private Sub mnuFontToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuFontToolStripMenuItem.Click
        ' Seeds the dialog with the current font. Cancel leaves LabelFont untouched.
        dlgFont.Font = LabelFont
        If dlgFont.ShowDialog() = Windows.Forms.DialogResult.OK Then
            LabelFont = dlgFont.Font
        End If
    End Sub

    Private Sub PrecisionToolSTripMenuItem_Click(sender As Object, e As EventArgs) Handles PrecisionToolStripMenuItem.Click
        ' A cancelled InputBox returns an empty string, which fails TryParse, so Precision changes
        ' only when a whole number is entered.
        Dim strPres As String = InputBox("How many decimal places should the pip labels have?", "Scale Precision", iPrecision)
        Dim newPres As Integer = iPrecision
        If Integer.TryParse(strPres, newPres) Then
            Precision = newPres
        End If
    End Sub

    ''' <summary>
    ''' A resize changes the label and bar sizes in calcValues and needs a bitmap of the new client
    ''' size.
    ''' </summary>
    Private Sub UpdateOnClientRectangleChange() Handles DisplayPanel.ClientSizeChanged
        calcValues()
        DrawBackground()
    End Sub

    Protected Overrides Sub UpdateDisplay()
        ' Tags are read before the redraw so that the new value, good band and scale ends are the
        ' ones drawn.
        UpdateTagValues()
        DrawBackground()
    End Sub


    ''' <summary>
    ''' Refreshes the good limits, the current value and the scale ends from their tags. When the
    ''' enable tag reads off, the method returns early and the last values stay frozen. Errors while
    ''' reading the enable tag are ignored and reading continues.
    ''' </summary>
    Private Sub UpdateTagValues()
        Try
            If tagEnable IsNot Nothing AndAlso tagEnable.Trim() <> "" Then
                Dim val As String = RegularExpression.Parse(tagEnable, 1)
                Dim sCompare As StringComparison = StringComparison.CurrentCultureIgnoreCase
                ' The parse default is 1, so a tag that yields nothing counts as enabled. "1" or
                ' "TRUE" in any case enables.
                If val.Equals("1", sCompare) OrElse val.ToUpper().Equals("TRUE", sCompare) Then
                    bEnable = True
                Else
                    ' On the step from enabled to disabled, bFirstPass is rearmed so this one
                    ' update still reads values. Every later disabled update exits below before
                    ' touching them.
                    If bEnable Then
                        bFirstPass = True
                    End If
                    bEnable = False
                    If Not bFirstPass Then
                        Exit Sub
                    End If
                    bFirstPass = False
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' The good limits are read before calcValues runs at the end, so formula tags for the
            ' scale ends use this update's gx and gn.
            GoodMax = RegularExpression.Parse(GoodMaxTag, -998.99)
        Catch ex As Exception
            ' Each read has its own fallback when parsing throws, so one bad tag doesn't stop the
            ' others.
            GoodMax = 1
        End Try

        Try
            GoodMin = RegularExpression.Parse(GoodMinTag, -999.99)
        Catch ex As Exception
            GoodMin = 0
        End Try
        Try
            ' CurrentValue is clamped and tested before calcValues refreshes the scale ends below.
            ' The clamp therefore uses the range left by the previous update.
            CurrentValue = RegularExpression.Parse(tagValue, -999.99)
        Catch ex As Exception
            CurrentValue = 0.5
        End Try
        calcValues()
    End Sub

    Public Overrides Sub UpdateTagFields(values As System.Data.DataTable)
        ' Registers one fixed tag on each call, whatever the table holds.
        AddTag("TAGGROUP::SeldaVex::TAG::Last Response Process Time")
        ' Only row 0 is read. ValueTag and NumberOfLabels go through their setters, while the
        ' other tag strings are stored directly, so their AddTag and redraw steps don't run here.
        ' UpdateDisplay at the end reads the tags and draws once.
        tagMaxValue = values.Rows(0).Item("tagfor_TagMaxValue")
        tagMinValue = values.Rows(0).Item("tagfor_TagMinValue")
        ValueTag = values.Rows(0).Item("tagfor_TagCurrentValue")
        tagGoodMax = values.Rows(0).Item("tagfor_TagGoodMax")
        tagGoodMin = values.Rows(0).Item("tagfor_TagGoodMin")
        NumberOfLabels = values.Rows(0).Item("tagfor_NumberOfLabels")
        tagEnable = values.Rows(0).Item("tagfor_Enable")
        UpdateDisplay()
    End Sub

    Public Overrides Function Save() As System.Data.DataTable
        ' Starts from the CreationFields row so that every column exists, then overwrites each one
        ' with the current setting. Colours are saved as ARGB integers, and NumberOfLabels as the
        ' full count that the setter expects back.
        Dim dtfields As DataTable = BeltadorGauge.CreationFields()
        dtfields.Rows(0).SetField("controltype", "BeltadorGauge")
        dtfields.Rows(0).SetField("name", Me.Name)
        dtfields.Rows(0).SetField("parent", ParentDisplayObject.Name)
        dtfields.Rows(0).SetField("x", Me.Location.X)
        dtfields.Rows(0).SetField("y", Me.Location.Y)
        dtfields.Rows(0).SetField("zorder", ZOrder)
        dtfields.Rows(0).SetField("width", Me.Width)
        dtfields.Rows(0).SetField("height", Me.Height)
        dtfields.Rows(0).SetField("InFront", InFront)

        dtfields.Rows(0).SetField("BorderStyle", CInt(DisplayBorderStyle))
        dtfields.Rows(0).SetField("tagfor_TagMaxValue", tagMaxValue)
        dtfields.Rows(0).SetField("tagfor_TagMinValue", tagMinValue)
        dtfields.Rows(0).SetField("tagfor_TagCurrentValue", tagValue)
        dtfields.Rows(0).SetField("tagfor_TagGoodMax", tagGoodMax)
        dtfields.Rows(0).SetField("tagfor_TagGoodMin", tagGoodMin)
        dtfields.Rows(0).SetField("BackgroundColor", BackgroundColor.ToArgb())
        dtfields.Rows(0).SetField("ForegroundColor", ForegroundColor.ToArgb())
        dtfields.Rows(0).SetField("TakeParentColors", TakeParentColors)
        dtfields.Rows(0).SetField("Style", CInt(Style))
        dtfields.Rows(0).SetField("GoodColor", GoodColor.ToArgb())
        dtfields.Rows(0).SetField("FieldColor", GaugeFieldColor.ToArgb())
        dtfields.Rows(0).SetField("NeedleColor", GaugeNeedleColor.ToArgb())
        dtfields.Rows(0).SetField("LineColor", GaugeLineColor.ToArgb())
        dtfields.Rows(0).SetField("tagfor_NumberOfLabels", NumberOfLabels)
        dtfields.Rows(0).SetField("tagfor_Enable", tagEnable)
        dtfields.Rows(0).SetField("font_family", LabelFont.FontFamily.Name)
        dtfields.Rows(0).SetField("font_style", CInt(LabelFont.Style))
        ' CInt rounds half to even, so an 11.5-point font saves as 12 and a 12.5-point font also
        ' saves as 12.
        dtfields.Rows(0).SetField("font_size", CInt(LabelFont.Size))
        dtfields.Rows(0).SetField("ClipRegion", ClipRegion)
        If dtfields.Columns.Contains("Precision") Then
            dtfields.Rows(0).SetField("Precision", Precision)
        End If
        Return dtfields
    End Function

    ''' <summary>
    ''' Each column is applied on its own, and a column whose conversion throws is skipped. A
    ''' partial table still yields a gauge that keeps its defaults for the rest. The setters called
    ''' here reach DrawBackground, which returns until the control has a handle, so nothing renders
    ''' while loading.
    ''' </summary>
    Public Shared Shadows Function Create(values As System.Data.DataTable) As DisplayObject
        Dim newGauge As New BeltadorGauge()
        For Each dcolumn As DataColumn In values.Columns
            Try
                Select Case dcolumn.ColumnName
                    Case "name" : newGauge.Name = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "parent" : newGauge.ParentDisplayObject = ControlHandler.GetInstance().GetDisplayObject(values.Rows(0).Item(dcolumn.ColumnName))
                    ' x and y each keep the other coordinate, so the order of the two columns
                    ' doesn't matter.
                    Case "x" : newGauge.Location = New System.Drawing.Point(values.Rows(0).Item(dcolumn.ColumnName), newGauge.Location.Y)
                    Case "y" : newGauge.Location = New System.Drawing.Point(newGauge.Location.X, values.Rows(0).Item(dcolumn.ColumnName))
                    Case "zorder" : newGauge.ZOrder = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "width" : newGauge.Width = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "height" : newGauge.Height = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "InFront" : newGauge.InFront = values.Rows(0).Item(dcolumn.ColumnName)
                    ' The scale and good tags go straight into fields. Only ValueTag uses its
                    ' setter here.
                    Case "tagfor_TagMaxValue" : newGauge.tagMaxValue = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "tagfor_TagMinValue" : newGauge.tagMinValue = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "tagfor_TagCurrentValue" : newGauge.ValueTag = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "tagfor_TagGoodMax" : newGauge.tagGoodMax = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "tagfor_TagGoodMin" : newGauge.tagGoodMin = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "Style" : newGauge.Style = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "BorderStyle" : newGauge.DisplayBorderStyle = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "BackgroundColor" : newGauge.BackgroundColor = System.Drawing.Color.FromArgb(values.Rows(0).Item(dcolumn.ColumnName))
                    Case "ForegroundColor" : newGauge.ForegroundColor = System.Drawing.Color.FromArgb(values.Rows(0).Item(dcolumn.ColumnName))
                    Case "TakeParentColors" : newGauge.TakeParentColors = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "FieldColor" : newGauge.GaugeFieldColor = System.Drawing.Color.FromArgb(values.Rows(0).Item(dcolumn.ColumnName))
                    Case "NeedleColor" : newGauge.GaugeNeedleColor = System.Drawing.Color.FromArgb(values.Rows(0).Item(dcolumn.ColumnName))
                    Case "LineColor" : newGauge.GaugeLineColor = System.Drawing.Color.FromArgb(values.Rows(0).Item(dcolumn.ColumnName))
                    Case "GoodColor" : newGauge.GoodColor = System.Drawing.Color.FromArgb(values.Rows(0).Item(dcolumn.ColumnName))
                    ' Triggered by font_family but also reads font_size and font_style. If either
                    ' is missing or can't be converted, the whole font is skipped and the default
                    ' stays.
                    Case "font_family" : newGauge.LabelFont = New System.Drawing.Font(values.Rows(0).Item("font_family").ToString(), values.Rows(0).Item("font_size"), CType(values.Rows(0).Item("font_style"), System.Drawing.FontStyle))
                    Case "tagfor_NumberOfLabels" : newGauge.NumberOfLabels = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "tagfor_Enable" : newGauge.EnableTag = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "ClipRegion" : newGauge.ClipRegion = values.Rows(0).Item(dcolumn.ColumnName)
                    Case "Precision"
                        Dim res As Integer = 0
                        ' Text that doesn't parse as a whole number resets Precision to zero.
                        If Integer.TryParse(values.Rows(0).Item(dcolumn.ColumnName), res) Then
                            newGauge.Precision = res
                        Else
                            newGauge.Precision = 0
                        End If
                End Select
            Catch ex As Exception
                Continue For
            End Try
        Next

        Return newGauge

    End Function

    ''' <summary>
    ''' Defines the saved schema and one default row. Save fills a copy of it, and Create reads back
    ''' the same column names.
    ''' </summary>
    Public Overloads Shared Function CreationFields() As System.Data.DataTable
        Dim ret As New DataTable("DisplayObject")
        ret.Columns.Add("controltype")
        ret.Columns.Add("name")
        ret.Columns.Add("parent")
        ret.Columns.Add("x")
        ret.Columns.Add("y")
        ret.Columns.Add("zorder")
        ret.Columns.Add("width")
        ret.Columns.Add("height")
        ret.Columns.Add("InFront")
        ret.Columns.Add("BorderStyle")
        ret.Columns.Add("BackgroundColor")
        ret.Columns.Add("ForegroundColor")
        ret.Columns.Add("TakeParentColors")
        ret.Columns.Add("tagfor_TagMaxValue")
        ret.Columns.Add("tagfor_TagMinValue")
        ret.Columns.Add("tagfor_TagCurrentValue")
        ret.Columns.Add("tagfor_TagGoodMax")
        ret.Columns.Add("tagfor_TagGoodMin")
        ret.Columns.Add("GoodColor")
        ret.Columns.Add("NeedleColor")
        ret.Columns.Add("FieldColor")
        ret.Columns.Add("LineColor")
        ret.Columns.Add("font_family")
        ret.Columns.Add("font_style")
        ret.Columns.Add("font_size")
        ret.Columns.Add("Style")
        ret.Columns.Add("tagfor_NumberOfLabels")
        ret.Columns.Add("tagfor_Enable")
        ret.Columns.Add("ClipRegion")
        ret.Columns.Add("Precision")
        ' Row values bind to columns by position, and there is one value fewer than columns, so
        ' Precision starts empty. The default scale tags are formulas over the good limits: with
        ' GoodMax 1000 and GoodMin 750, "= gx - gn + gx" gives 1250 and "= gn - gx + gn" gives
        ' 500.
        ret.Rows.Add(New Object() {"BeltadorGauge", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, 0, System.Windows.Forms.Control.DefaultBackColor.ToArgb(), System.Windows.Forms.Control.DefaultForeColor, False, "= gx - gn + gx", "= gn - gx + gn", "", "", "", Drawing.Color.Green.ToArgb(), Drawing.Color.DarkGray.ToArgb(), Drawing.Color.White.ToArgb(), Drawing.Color.DarkGray.ToArgb(), "Arial", 1, 12, False, 7, "", False})

        Return ret

    End Function

    ''' <summary>
    ''' Renders the full face (background, field, good band, rim, ticks, labels, needle and hub)
    ''' into bmpBackgroundPassing. It then sets the control Region and passes a clone to
    ''' SetBackgroundImage. It does nothing before the handle exists, nor when another draw holds
    ''' the lock.
    ''' </summary>
    Private Sub DrawBackground()
        If IsHandleCreated Then
            ' Calls within 16 ms of the last finished draw are dropped, not queued, which caps
            ' redraws at about 60 per second.
            If (Now - LastDrawTime).TotalMilliseconds < 16! Then Exit Sub

            If Monitor.TryEnter(drawLock) Then
                Try
                    Dim w As Integer = DisplayPanel.ClientRectangle.Width
                    Dim h As Integer = DisplayPanel.ClientRectangle.Height

                    ' When bHorizontal is set, the bitmap is allocated with width and height
                    ' swapped.
                    If bHorizontal Then
                        w = DisplayPanel.ClientRectangle.Height
                        h = DisplayPanel.ClientRectangle.Width
                    End If

                    ' Bitmap rejects zero or negative sizes, so a collapsed panel draws into a 1×1
                    ' image.
                    If w <= 0 Or h <= 0 Then
                        w = 1
                        h = 1
                    End If
                    ' Builds the tick label format: Precision 3 yields "0.000".
                    Dim numFormat As String = "0"
                    If Precision > 0 Then
                        Dim numBuild As New Text.StringBuilder()
                        numBuild.Append("0.")
                        For i As Integer = 0 To Precision - 1
                            numBuild.Append("0")
                        Next
                        numFormat = numBuild.ToString()
                    End If

                    ' The previous bitmap is disposed before a new one replaces it. The control
                    ' only ever receives clones, so this is the only reference to the old bitmap.
                    If bmpBackgroundPassing IsNot Nothing Then
                        bmpBackgroundPassing.Dispose()
                        bmpBackgroundPassing = Nothing
                    End If
                    bmpBackgroundPassing = New Bitmap(w, h)
                    Dim g As Graphics = Graphics.FromImage(bmpBackgroundPassing)
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                    Try
                        g.Clear(BackgroundColor)
                    Catch ex As Exception
                        g.Clear(Color.White)
                    End Try
                    ' rImage is the square bounding the whole circle. Half dials place that circle
                    ' partly outside the control, so only the visible half shows.
                    Dim rImage As Rectangle = ClientRectangle

                    Select Case eCurrentGaugeStyle
                        Case GaugeStyle.Full
                            ' The largest centred square fits, so a 300×200 client gives a
                            ' 200-pixel square at x 50, y 0.
                            rImage.Size = IIf(rImage.Width >= rImage.Height, _
                                              New Size(rImage.Height, rImage.Height), _
                                              New Size(rImage.Width, rImage.Width))
                            rImage.Location = New Point(ClientRectangle.X + ClientRectangle.Width / 2 - rImage.Width / 2, _
                                                        ClientRectangle.Y + ClientRectangle.Height / 2 - rImage.Height / 2)
                        Case GaugeStyle.Northern
                            ' The circle may be about twice the height, less the stroke allowance,
                            ' so its upper half fills the control. A 200×80 client with iDrawWidth
                            ' 6 gives 2·80 − 24 + 1 = 137, which is narrower than 200, so the
                            ' square side is 137 and the square starts just above the top.
                            If rImage.Width > rImage.Height * 2 - 4 * iDrawWidth + 1 Then
                                rImage.Size = New Size(rImage.Height * 2 - 4 * iDrawWidth + 1, _
                                                       rImage.Height * 2 - 4 * iDrawWidth + 1)
                            Else
                                rImage.Size = New Size(rImage.Width, rImage.Width)
                            End If
                            rImage.Location = New Point(ClientRectangle.X + ClientRectangle.Width / 2 - rImage.Width / 2, _
                                                        ClientRectangle.Top - 2)
                        Case GaugeStyle.Southern
                            If rImage.Width > rImage.Height * 2 - 4 * iDrawWidth + 1 Then
                                rImage.Size = New Size(rImage.Height * 2 - 4 * iDrawWidth + 1, _
                                                       rImage.Height * 2 - 4 * iDrawWidth + 1)
                            Else
                                rImage.Size = New Size(rImage.Width, rImage.Width)
                            End If
                            ' Shifts the circle up by half its size, minus 2·iDrawWidth − 1, so
                            ' the pivot sits just inside the top edge.
                            rImage.Location = New Point(ClientRectangle.X + ClientRectangle.Width / 2 - rImage.Width / 2, _
                                                        0 - rImage.Height / 2 + (2 * iDrawWidth - 1))
                        Case GaugeStyle.Western
                            ' This mirrors the Northern case on the other axis: the circle may be
                            ' about twice the width, and the pivot sits 2·iDrawWidth − 1 pixels in
                            ' from the left or right edge.
                            If ((rImage.Width * 2) - 4 * iDrawWidth + 1) > rImage.Height Then
                                rImage.Size = New Size(rImage.Height, rImage.Height)
                            Else
                                rImage.Size = New Size(rImage.Width * 2 - 4 * iDrawWidth + 1, rImage.Width * 2 - 4 * iDrawWidth + 1)
                            End If
                            rImage.Location = New Point(0 - rImage.Width / 2 + (2 * iDrawWidth - 1), _
                                                        ClientRectangle.Y + ClientRectangle.Height / 2 - rImage.Height / 2)
                        Case GaugeStyle.Eastern
                            If ((rImage.Width * 2) - 4 * iDrawWidth + 1) > rImage.Height Then
                                rImage.Size = New Size(rImage.Height, rImage.Height)
                            Else
                                rImage.Size = New Size(rImage.Width * 2 - 4 * iDrawWidth + 1, rImage.Width * 2 - 4 * iDrawWidth + 1)
                            End If
                            rImage.Location = New Point(ClientRectangle.Width - rImage.Width / 2 - (2 * iDrawWidth - 1), _
                                                        ClientRectangle.Y + ClientRectangle.Height / 2 - rImage.Height / 2)
                    End Select
                    ' The unshrunk square is kept for the Full clip ellipse, so the clip includes
                    ' the rim stroke.
                    Dim realRect As Rectangle = rImage 'save the outline of the gauge

                    Dim framePath As New Drawing2D.GraphicsPath
                    framePath.FillMode = Drawing2D.FillMode.Winding

                    'add in the scale line and start working on the path
                    Dim scalePen As New Pen(New SolidBrush(cLineColor))
                    scalePen.Width = iDrawWidth
                    scalePen.EndCap = Drawing2D.LineCap.Round

                    ' Shrinks by half the stroke plus one on each side so the rim pen stays inside
                    ' the square. With iDrawWidth 6 that is 4 pixels per side.
                    rImage = Rectangle.Inflate(rImage, -(iDrawWidth / 2) - 1, -(iDrawWidth / 2) - 1)
                    Dim fieldStart As Single = 0
                    Dim totalSweep As Single = 0
                    Dim drawField As Boolean = False
                    ' fieldStart and totalSweep are in GDI+ degrees (clockwise from the positive x
                    ' axis). GetAngleForValue maps MinimumValue to fieldStart − totalSweep and
                    ' MaximumValue to fieldStart.
                    Select Case eCurrentGaugeStyle
                        Case GaugeStyle.Full
                            fieldStart = 45
                            totalSweep = 270
                            needlePoint = New Point(rImage.Left + rImage.Width / 2, rImage.Top + rImage.Height / 2)
                            ' The clip outline for Full is the whole circle, while the field is
                            ' filled only inside the shrunk square.
                            framePath.AddEllipse(realRect)
                            g.FillEllipse(New SolidBrush(cRegionColor), rImage)
                            drawField = True
                        Case GaugeStyle.Northern
                            fieldStart = 0
                            totalSweep = 180
                            needlePoint = New Point(rImage.Left + rImage.Width / 2, rImage.Top + rImage.Height / 2)
                            g.FillPie(New SolidBrush(cRegionColor), rImage, fieldStart, -1 * totalSweep)
                            ' Half dials also fill a thin strip next to the diameter so the hub
                            ' area under the pivot stays field-coloured.
                            g.FillRectangle(New SolidBrush(cRegionColor), New Rectangle(New Point(rImage.Left, needlePoint.Y - 1),
                                                                                        New Size(rImage.Width, (2 * iDrawWidth) + 2)))
                            ' This pie is grown back by half a stroke, so the clipped outline
                            ' keeps the full rim width.
                            framePath.AddPie(Rectangle.Inflate(rImage, iDrawWidth / 2, iDrawWidth / 2), fieldStart, -1 * totalSweep)
                            framePath.AddRectangle(New Rectangle(New Point(rImage.Left, needlePoint.Y),
                                                                 New Size(rImage.Width, 2 * iDrawWidth)))
                        Case GaugeStyle.Southern
                            fieldStart = 0
                            totalSweep = -180
                            needlePoint = New Point(rImage.Left + rImage.Width / 2, rImage.Top + rImage.Height / 2)
                            g.FillPie(New SolidBrush(cRegionColor), rImage, fieldStart, -1 * totalSweep)
                            g.FillRectangle(New SolidBrush(cRegionColor), New Rectangle(New Point(rImage.Left, needlePoint.Y - (2 * iDrawWidth) - 1),
                                                                                        New Size(rImage.Width, (2 * iDrawWidth) + 3)))
                            framePath.AddPie(rImage, fieldStart, -1 * totalSweep)
                            framePath.AddRectangle(New Rectangle(New Point(rImage.Left, needlePoint.Y - (2 * iDrawWidth)),
                                                                 New Size(rImage.Width, needlePoint.Y - (needlePoint.Y - (2 * iDrawWidth)) + 3)))
                        Case GaugeStyle.Western
                            fieldStart = 90
                            totalSweep = 180
                            needlePoint = New Point(rImage.Left + rImage.Width / 2, rImage.Top + rImage.Height / 2)
                            g.FillPie(New SolidBrush(cRegionColor), rImage, fieldStart, -1 * totalSweep)
                            g.FillRectangle(New SolidBrush(cRegionColor), New Rectangle(New Point(rImage.Left, needlePoint.Y - (2 * iDrawWidth) - 1),
                                                                                        New Size(rImage.Width, 2 * iDrawWidth + 3)))
                            framePath.AddPie(rImage, fieldStart, -1 * totalSweep)
                            framePath.AddRectangle(New Rectangle(New Point(rImage.Left, needlePoint.Y - (2 * iDrawWidth)),
                                                                 New Size(rImage.Width, (2 * iDrawWidth) + 5)))
                        Case GaugeStyle.Eastern
                            fieldStart = 90
                            totalSweep = -180
                            needlePoint = New Point(rImage.Left + rImage.Width / 2, rImage.Top + rImage.Height / 2)
                            g.FillPie(New SolidBrush(cRegionColor), rImage, fieldStart, -1 * totalSweep)
                            g.FillRectangle(New SolidBrush(cRegionColor), New Rectangle(New Point(rImage.Left, needlePoint.Y - (2 * iDrawWidth) - 1),
                                                                                        New Size(rImage.Width, 2 * iDrawWidth + 3)))
                            framePath.AddPie(rImage, fieldStart, -1 * totalSweep)
                            framePath.AddRectangle(New Rectangle(New Point(rImage.Left, needlePoint.Y - (2 * iDrawWidth)),
                                                                 New Size(rImage.Width, (2 * iDrawWidth) + 5)))
                    End Select


                    'fill in the good region
                    Dim goodSpotStart As Double = GetAngleForValue(GoodMin, fieldStart, totalSweep)
                    Dim goodSpotEnd As Double = GetAngleForValue(GoodMax, fieldStart, totalSweep)

                    ' The pie starts at the GoodMax angle and sweeps back to the GoodMin angle.
                    ' With Full on 550–1350 and a 750–1000 band, that is from −73.125° sweeping
                    ' −84.375° to −157.5°.
                    g.FillPie(New SolidBrush(GoodColor), rImage, goodSpotEnd, (goodSpotEnd - goodSpotStart) * -1)

                    'draw the rim of the gauge
                    g.DrawArc(New Pen(cLineColor, iDrawWidth), rImage, fieldStart, -1 * totalSweep)

                    'draw the value scale
                    Dim labelStep As Double = (dMaxValue - dMinValue) / (NumberOfLabels - 1)
                    Dim theta As Double, pointA As Point, pointB As Point
                    For i As Integer = 0 To NumberOfLabels - 1 'NumberOfLabels Is already 1 more than number defined
                        'Create Line that points to current scale value
                        theta = GetAngleForValue(labelStep * i + dMinValue, fieldStart, totalSweep) * (Math.PI / 180)

                        ' Each tick runs from just outside the rim radius (half the height plus a
                        ' quarter stroke) in to 40 % of the height.
                        pointA = New Point(needlePoint.X + ((rImage.Height + iDrawWidth / 2) / 2) * Math.Cos(theta), needlePoint.Y + ((rImage.Height + (iDrawWidth / 2)) / 2) * Math.Sin(theta))

                        pointB = New Point(needlePoint.X + ((rImage.Height * 0.8) / 2) * Math.Cos(theta), needlePoint.Y + ((rImage.Height * 0.8) / 2) * Math.Sin(theta))


                        'Draw the scale line and point label
                        g.DrawLine(scalePen, pointA, pointB)

                        'draw the label
                        Dim valStr As String = (dMinValue + labelStep * i).ToString(numFormat)
                        Dim neededSpace As SizeF = g.MeasureString(valStr, LabelFont)
                        Dim labelTarget As New PointF(pointB.X - (((pointB.X - (rImage.Width * 0.8)) / (rImage.Width * 0.8))) * (neededSpace.Width / 2), pointB.Y)
                        Dim distance As Double = Math.Sqrt(Math.Pow(pointB.X - needlePoint.X, 2) + Math.Pow(pointB.Y - needlePoint.Y, 2))
                        ' The label's box is centred on pointB and then moved by half its width
                        ' and height against the tick direction. Labels therefore sit inside the
                        ' inner end of each tick on any side of the dial.
                        labelTarget = New PointF(pointB.X - (neededSpace.Width / 2) - ((Math.Cos(theta) * (neededSpace.Width / 2))), pointB.Y - (neededSpace.Height / 2) - (Math.Sin(theta) * (neededSpace.Height / 2)))
                        g.DrawString(valStr, LabelFont, New SolidBrush(ForegroundColor), labelTarget)
                    Next

                    'Draw the current value needle
                    Dim currentValueVector As Pen = New Pen(New SolidBrush(cNeedleColor), iDrawWidth)
                    currentValueVector.EndCap = Drawing2D.LineCap.Round
                    currentValueVector.StartCap = Drawing2D.LineCap.Round
                    ' The needle runs from 35 % of the height out from the pivot back to the
                    ' pivot. For Full it continues past the pivot by 20 % of the height, forming a
                    ' tail.
                    Dim currentValueDegrees As Double = GetAngleForValue(CurrentValue, fieldStart, totalSweep) * (Math.PI / 180)
                    Dim needlePointStart As Point = New Point(needlePoint.X + ((rImage.Height * 0.7) / 2) * Math.Cos(currentValueDegrees), needlePoint.Y + ((rImage.Height * 0.7) / 2) * Math.Sin(currentValueDegrees))
                    Dim needlePointEnd As Point = needlePoint
                    If drawField Then
                        needlePointEnd = New Point(needlePoint.X - ((rImage.Height * 0.2) * Math.Cos(currentValueDegrees)), needlePoint.Y - ((rImage.Height * 0.2) * Math.Sin(currentValueDegrees)))
                    End If
                    g.DrawLine(currentValueVector, needlePointStart, needlePointEnd)

                    'Draw the scale needle last so it's on top
                    g.FillEllipse(New SolidBrush(cNeedleColor), New RectangleF(needlePoint - New Point(iDrawWidth * 4 / 2, iDrawWidth * 4 / 2), New Size(iDrawWidth * 4, iDrawWidth * 4)))
                    g.FillEllipse(New SolidBrush(cLineColor), New RectangleF(needlePoint - New Point(iDrawWidth * 2 / 2, iDrawWidth * 2 / 2), New Size(iDrawWidth * 2, iDrawWidth * 2)))
                    ' Region belongs to the control, so it is set on the UI thread when the draw
                    ' runs elsewhere.
                    If InvokeRequired Then
                        Invoke(Sub()
                                   If Not IsDisposed Then
                                       If bClipRegion Then
                                           Dim clipPath As New Region(framePath)
                                           ' In edit mode, a gauge in the capture list keeps its
                                           ' selection frame visible by adding that region to the
                                           ' clip.
                                           If ControlHandler.GetInstance().EditMode AndAlso ControlHandler.GetInstance().GetCaptureControlList().Contains(Me) Then
                                               clipPath.Union(pSelectionFrame.Region)
                                           End If

                                           If InvokeRequired Then
                                               BeginInvoke(Sub()
                                                               If Not IsDisposed Then
                                                                   Region = clipPath
                                                               End If
                                                           End Sub)
                                           Else
                                               Region = clipPath
                                           End If
                                       Else
                                           ' With clipping off, the Region is reset to the full
                                           ' client area so a previous dial-shaped clip is
                                           ' cleared.
                                           Region = New Region(ClientRectangle)
                                       End If

                                   End If
                               End Sub)
                    Else
                        If bClipRegion Then
                            Dim clipPath As New Region(framePath)
                            If ControlHandler.GetInstance().EditMode AndAlso ControlHandler.GetInstance().GetCaptureControlList().Contains(Me) Then
                                clipPath.Union(pSelectionFrame.Region)
                            End If

                            If InvokeRequired Then
                                BeginInvoke(Sub()
                                                Region = clipPath
                                            End Sub)
                            Else
                                Region = clipPath
                            End If
                        Else
                            Region = New Region(ClientRectangle)
                        End If
                    End If
                    g.Dispose()
                    scalePen.Dispose()
                    currentValueVector.Dispose()
                    framePath.Dispose()
                    ' A clone is passed on, so the next draw can dispose bmpBackgroundPassing
                    ' without affecting the displayed image. LastDrawTime is set only after a
                    ' completed draw.
                    SetBackgroundImage(bmpBackgroundPassing.Clone())
                    LastDrawTime = Now

                Catch ex As Exception
                Finally
                    Monitor.Pulse(drawLock)
                    Monitor.Exit(drawLock)
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps a value to a GDI+ angle linearly between the two ends of the sweep, after clamping the
    ''' fraction to 0..1. For Full on 0–100, the value 25 gives 270 · 0.25 − 225 = −157.5°, and
    ''' values beyond the range pin at −225° or 45°.
    ''' </summary>
    Private Function GetAngleForValue(value As Double, startingAngle As Double, totalsweep As Double) As Double
        Dim endingAngle As Double = startingAngle - totalsweep
        Dim totalDegrees As Double = (startingAngle - endingAngle)

        Dim percent As Double
        percent = (value - MinimumValue) / (MaximumValue - MinimumValue)

        If percent > 1.0 Then
            percent = 1.0
        End If

        If percent < 0.0 Then
            percent = 0.0
        End If
        Return (totalDegrees * percent) + endingAngle
    End Function

    ''' <summary>
    ''' Sizes the label column at half the width, capped at 125, and fits the bar into what remains
    ''' after the pads. It then resolves the scale ends from their tags.
    ''' </summary>
    Private Sub calcValues()
        If DisplayPanel Is Nothing Then Exit Sub
        Dim w As Integer = DisplayPanel.ClientRectangle.Width
        Dim h As Integer = DisplayPanel.ClientRectangle.Height

        If bHorizontal Then
            w = DisplayPanel.ClientRectangle.Height
            h = DisplayPanel.ClientRectangle.Width
        End If
        iLabelWidth = w / 2
        If iLabelWidth >= 125 Then
            iLabelWidth = 125
        End If

        iBarWidth = w - (iXPad + iLabelWidth)
        iBarHeight = h - ((iYPad * 2))

        ' Each tag string chooses its source. Text containing "=" is evaluated by FormulaResult,
        ' text containing "::" is parsed as a tag, and anything else, including an empty string,
        ' gives the fixed default ±100. Nothing gives ±999.99.
        If tagMaxValue Is Nothing Then
            MaximumValue = 999.99
        ElseIf tagMaxValue.Contains("=") Then
            MaximumValue = System.Convert.ToDouble(FormulaResult(tagMaxValue))
        ElseIf tagMaxValue.Contains("::") Then
            MaximumValue = RegularExpression.Parse(tagMaxValue, Nothing)
        Else
            MaximumValue = 100
        End If

        If tagMinValue Is Nothing Then
            MinimumValue = -999.99
        Else
            If tagMinValue.Contains("=") Then
                MinimumValue = System.Convert.ToDouble(FormulaResult(tagMinValue))
            ElseIf tagMinValue.Contains("::") Then
                MinimumValue = RegularExpression.Parse(tagMinValue, Nothing)
            Else
                MinimumValue = -100
            End If
        End If
    End Sub

    ''' <summary>
    ''' Evaluates a formula strictly left to right with no precedence, so "2 + 3 * 4" yields 20. The
    ''' = sign is removed first. Tokens must be separated by spaces: "gx" and "gn" become the
    ''' current good limits, numeric tokens become numbers, and every other token is queued as an
    ''' operator.
    ''' </summary>
    Private Function FormulaResult(ByVal formula As String) As Decimal
        Dim orderedNums As New ArrayList
        Dim orderedOps As New Queue
        formula = formula.Replace("=", "")
        formula = formula.Trim
        ' The trailing space makes the loop flush the last token.
        formula = formula & " "
        Dim token As String = ""
        Dim ch As Char

        For Each ch In formula
            If CStr(ch) = " " Then
                If token <> "" Then
                    If token = "gx" Then
                        orderedNums.Add(dMaxGood)
                    ElseIf token = "gn" Then
                        orderedNums.Add(dMinGood)
                    ElseIf IsNumeric(token) Then
                        orderedNums.Add(CDec(token))
                    Else
                        orderedOps.Enqueue(token)
                    End If
                    token = ""
                End If
            Else
                token = token & ch
            End If
        Next

        ' Each operator takes the running result and the next number and pushes the result back in
        ' front. For 1000 − 750 + 1000 that gives 250, then 1250. Decimal division by zero throws.
        While (orderedOps.Count > 0)
            Dim operation As String = CStr(orderedOps.Dequeue)
            Dim runningResult As Decimal = orderedNums.Item(0)
            orderedNums.RemoveAt(0)
            ' If an operator has no second operand, a fixed constant is put in front and
            ' evaluation stops, so that constant is returned.
            If (orderedNums.Count = 0) Then
                orderedNums.Insert(0, 1337)
                Exit While
            End If
            Dim nextOperand As Decimal = orderedNums.Item(0)
            orderedNums.RemoveAt(0)
            If operation = "*" Then    'Multiplication
                orderedNums.Insert(0, (runningResult * nextOperand))
            ElseIf operation = "+" Then    'Addition
                orderedNums.Insert(0, (runningResult + nextOperand))
            ElseIf operation = "/" Then    'Division
                orderedNums.Insert(0, (runningResult / nextOperand))
            ElseIf operation = "-" Then    'Subtraction
                orderedNums.Insert(0, (runningResult - nextOperand))
            End If
        End While

        Return orderedNums.Item(0)
    End Function

End Class
