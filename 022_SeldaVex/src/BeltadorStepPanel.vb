' Shows a Windows Forms step indicator that picks one of several states from tag values and
' colours itself to match, with an optional drop shadow and a dark translucent overlay while
' disabled. The tag properties register their strings with the inherited tag map, and
' UpdateDisplay calls GetStepPanelState, which compares parsed tag values as numbers, then applies
' the colour set on this panel or, when none is set, the shared colour from TagHandler. Save
' writes every setting into the one-row table that CreationFields defines. Create reads such a
' table back, registers the tags, builds the overlay and only then updates the display. The
' context menu lets a user retag the panel through the tag picker, recolour each state and toggle
' the shadow, and each change redraws at once.
Imports System.Drawing
Imports System.Linq
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' A step panel keeps its state between updates because Done is never read from a tag. It is only
''' reached when a panel that was Active stops matching, so the same tag values can give different
''' states depending on what came before.
''' </summary>
Public Class BeltadorStepPanel
    Inherits ReadDisplayObject

#Region "Declarations"

    ''' <summary>
    ''' Overlay shown only in the Disabled state. This first instance is never added to Controls;
    ''' CreateDisabledPanel replaces it with one that is sized and attached.
    ''' </summary>
    Private disabledPanel As New TransparentPanel
    Private tStepTag As String = ""
    Private tErrStepTag As String = ""
    Private tStepNumberTag As String = ""
    ''' <summary>
    ''' Read by DrawShadow, flipped by the Drop Shadow menu item and saved in the drawShadow column.
    ''' </summary>
    Friend Shadow As Boolean = False
    ''' <summary>
    ''' A Color left as Nothing is the empty default structure, which marks the colour as unset.
    ''' UpdateDisplay then uses the TagHandler colour for that state, and Save writes "[NULL]" for
    ''' it.
    ''' </summary>
    Private cInactiveBackColor As Color = Nothing
    Private cInactiveForeColor As Color = Nothing
    Private cActiveBackColor As Color = Nothing
    Private cActiveForeColor As Color = Nothing
    Private cDoneBackColor As Color = Nothing
    Private cDoneForeColor As Color = Nothing
    Private cErrorBackColor As Color = Nothing
    Private cErrorForeColor As Color = Nothing
    Private tClearTag As String = ""
    Private tDisabledTag As String = ""
    ''' <summary>
    ''' The state from the last UpdateDisplay, fed back into GetStepPanelState so that Active can
    ''' turn into Done. UpdateTagFields resets it to InActive.
    ''' </summary>
    Private sState As StepPanelState = StepPanelState.InActive
    Private previousState As StepPanelState = StepPanelState.Unknown
    ''' <summary>
    ''' Width in pixels of the shadow strips and corner images. shadowMargin insets the strips from
    ''' the top-right and bottom-left corners.
    ''' </summary>
    Private shadowSize As Integer = 5
    Private shadowMargin As Integer = 2
    Friend WithEvents mnuShadow As ToolStripMenuItem
    Friend WithEvents mnuInactiveBackColorMenuItem As ToolStripMenuItem
    Friend WithEvents mnuInactiveForeColorMenuItem As ToolStripMenuItem
    Friend WithEvents mnuActiveBackColorMenuItem As ToolStripMenuItem
    Friend WithEvents mnuActiveForeColorMenuItem As ToolStripMenuItem
    Friend WithEvents mnuDoneBackColorMenuItem As ToolStripMenuItem
    Friend WithEvents mnuDoneForeColorMenuItem As ToolStripMenuItem
    Friend WithEvents mnuErrorBackColorMenuItem As ToolStripMenuItem
    Friend WithEvents mnuErrorForeColorMenuItem As ToolStripMenuItem
    Friend WithEvents mnuDefaultColorsMenuItem As ToolStripMenuItem

#End Region

#Region "Properties"

    Public Property StepTag As String
        Get
            Return tStepTag
        End Get
        Set(value As String)
            ' Drop the old tag before registering the new one so the map holds only current tags.
            ' If another property uses the same tag, its entry stays.
            RemoveUnsharedTag(tStepTag)
            tStepTag = value
            AddTag(tStepTag)
        End Set
    End Property
    ''' <summary>
    ''' Like StepTag, each tag setter drops the old tag before adding the new one, so swapping a tag
    ''' does not leave the old one tracked.
    ''' </summary>
    Public Property ErrorTag As String
        Get
            Return tErrStepTag
        End Get
        Set(value As String)
            RemoveUnsharedTag(tErrStepTag)
            tErrStepTag = value
            AddTag(tErrStepTag)
        End Set
    End Property
    Public Property ClearTag() As String
        Get
            Return tClearTag
        End Get
        Set(value As String)
            RemoveUnsharedTag(tClearTag)
            tClearTag = value
            AddTag(tClearTag)
        End Set
    End Property
    Public Property DisabledTag() As String
        Get
            Return tDisabledTag
        End Get
        Set(value As String)
            RemoveUnsharedTag(tDisabledTag)
            tDisabledTag = value
            AddTag(tDisabledTag)
        End Set
    End Property
    Public Property StepNumber As String
        Get
            Return tStepNumberTag
        End Get
        Set(value As String)
            RemoveUnsharedTag(tStepNumberTag)
            tStepNumberTag = value
            AddTag(tStepNumberTag)
        End Set
    End Property
    ''' <summary>
    ''' Lists the five tag strings this panel binds, in a fixed order: step, error, clear, disabled,
    ''' step number.
    ''' </summary>
    Protected Overrides ReadOnly Property TagFields As String()
        Get
            Return {tStepTag, tErrStepTag, tClearTag, tDisabledTag, tStepNumberTag}
        End Get
    End Property
    ''' <summary>
    ''' Each colour setter calls UpdateDisplay, so a new colour shows straight away if it belongs to
    ''' the current state. Setting Nothing brings back the TagHandler fallback.
    ''' </summary>
    Public Property InactiveForegroundColor As Color
        Get
            Return Me.cInactiveForeColor
        End Get
        Set(value As Color)
            cInactiveForeColor = value
            UpdateDisplay()
        End Set
    End Property
    Public Property InactiveBackgroundColor As Color
        Get
            Return Me.cInactiveBackColor
        End Get
        Set(value As Color)
            cInactiveBackColor = value
            UpdateDisplay()
        End Set
    End Property
    Public Property ActiveForegroundColor As Color
        Get
            Return Me.cActiveForeColor
        End Get
        Set(value As Color)
            cActiveForeColor = value
            UpdateDisplay()
        End Set
    End Property
    Public Property ActiveBackgroundColor As Color
        Get
            Return Me.cActiveBackColor
        End Get
        Set(value As Color)
            cActiveBackColor = value
            UpdateDisplay()
        End Set
    End Property
    Public Property DoneForegroundColor As Color
        Get
            Return Me.cDoneForeColor
        End Get
        Set(value As Color)
            cDoneForeColor = value
            UpdateDisplay()
        End Set
    End Property
    Public Property DoneBackgroundColor As Color
        Get
            Return Me.cDoneBackColor
        End Get
        Set(value As Color)
            cDoneBackColor = value
            UpdateDisplay()
        End Set
    End Property
    Public Property ErrorForegroundColor As Color
        Get
            Return Me.cErrorForeColor
        End Get
        Set(value As Color)
            cErrorForeColor = value
            UpdateDisplay()
        End Set
    End Property
    Public Property ErrorBackgroundColor As Color
        Get
            Return Me.cErrorBackColor
        End Get
        Set(value As Color)
            cErrorBackColor = value
            UpdateDisplay()
        End Set
    End Property
    ''' <summary>
    ''' Unknown is only the starting value of previousState. The numeric value of InActive (0) is
    ''' also used to build the default step number in CreationFields.
    ''' </summary>
    Private Enum StepPanelState
        Unknown = -2
        ErrorState = -1
        InActive = 0
        Active = 1
        Done = 2
        Disabled = 3
    End Enum

#End Region

#Region "Methods"

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Overrides Property ParentDisplayObject As DisplayObject
        Get
            Return MyBase.ParentDisplayObject
        End Get
        Set
            MyBase.ParentDisplayObject = Value
        End Set
    End Property
    ''' <summary>
    ''' Paints the shadow onto DisplayPanel in four passes. It clears the area to the parent's
    ''' colour, tiles the right and bottom shadow textures, draws three corner images and finally
    ''' fills the panel body, so the body covers any overlap. With Width and Height of 100, the
    ''' bottom strip is (7,95,88,5) and the right strip is (95,7,5,88). The body is (1,1,94,94),
    ''' which reaches pixel 95, where the shadow begins.
    ''' </summary>
    Protected Sub DrawShadow(e As PaintEventArgs)
        If Not Shadow Then Return
        Dim g As Graphics = e.Graphics
        Dim br As New SolidBrush(Parent.BackColor)
        g.FillRectangle(br, DisplayPanel.ClientRectangle)
        br.Dispose()
        ' The brushes tile from their own origin, so each is translated to the start of its strip;
        ' the texture pattern then lines up with the strip edge instead of the control's corner.
        Dim shadowBrush As TextureBrush = New TextureBrush(shadowRight, WrapMode.Tile)
        Dim shadowBrushDown As TextureBrush = New TextureBrush(shadowDown, WrapMode.Tile)
        shadowBrushDown.TranslateTransform(0, Height - shadowSize)
        shadowBrush.TranslateTransform(Width - shadowSize, 0)
        Dim textureRectangleBottom As Rectangle = New Rectangle(shadowSize + shadowMargin, Height - shadowSize, Width - ((shadowSize * 2) + shadowMargin), shadowSize)
        Dim textureRectangleRight As Rectangle = New Rectangle(Width - shadowSize, shadowSize + shadowMargin, shadowSize, Height - ((shadowSize * 2) + shadowMargin))
        g.FillRectangle(shadowBrushDown, textureRectangleBottom)
        g.FillRectangle(shadowBrush, textureRectangleRight)
        g.DrawImage(shadowTopRight, New Rectangle(Width - shadowSize, shadowMargin, shadowSize, shadowSize))
        g.DrawImage(shadowDownRight, New Rectangle(Width - shadowSize, Height - shadowSize, shadowSize, shadowSize))
        g.DrawImage(shadowDownLeft, New Rectangle(shadowMargin, Height - shadowSize, shadowSize, shadowSize))
        Dim rectangle As New Rectangle(1, 1, Width - (shadowSize + shadowMargin) + 1, Height - (shadowSize + shadowMargin) + 1)
        Dim panelBrush As New SolidBrush(Me.BackgroundColor)
        g.FillRectangle(panelBrush, rectangle)
        panelBrush.Dispose()
        shadowBrushDown.Dispose()
        shadowBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Sets value to -1 before parsing, so a failed parse always leaves -1. It returns True only
    ''' when the parsed result passes IsNumeric and can be cast to Decimal.
    ''' </summary>
    Private Function TryGetDecimalTagValue(tag As String, ByRef value As Decimal) As Boolean
        value = -1
        ' Try to convert this to a numeric value
        Dim parsed As Object = RegularExpression.Parse(tag, Nothing)
        If Not IsNumeric(parsed) Then
            Return False
        End If
        value = CType(parsed, Decimal)
        Return True
    End Function
    ''' <summary>
    ''' Returns True when the tag is a key in dTagMap and its stored value is greater than zero or
    ''' equals True. A value that cannot be compared raises InvalidCastException, which is caught,
    ''' and the tag counts as not high.
    ''' </summary>
    Private Function IsTagHigh(tag As String) As Boolean
        If Not dTagMap.Keys.Contains(tag) Then Return False
        If String.IsNullOrEmpty(tag) Then Return False
        Try
            If dTagMap(tag) > 0.0 Then Return True
            If dTagMap(tag) = True Then Return True
        Catch ex As InvalidCastException

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Both tags are parsed before either result is checked, and the function returns False if
    ''' either one is not numeric. Two values count as equal when they differ by less than 0.00001.
    ''' For example, 3 and 3.000001 match, but 3 and 3.0001 (difference 0.0001) do not.
    ''' </summary>
    Private Function AreNumericTagsEqual(a As String, b As String) As Boolean
        Dim tagAValue As Decimal = -1
        Dim tagAIsNumeric As Boolean = TryGetDecimalTagValue(a, tagAValue)

        Dim tagBValue As Decimal = -1
        Dim tagBIsNumeric As Boolean = TryGetDecimalTagValue(b, tagBValue)

        If Not tagAIsNumeric Then Return False
        If Not tagBIsNumeric Then Return False

        Dim tempDiff As Decimal = Decimal.Subtract(tagAValue, tagBValue)
        Dim diff As Double = System.Math.Abs(tempDiff)

        Return diff < 0.00001
    End Function
    ''' <summary>
    ''' Checks in a fixed order: Disabled, then clear, then reset, then error, then the active
    ''' match. Only when none of these applies does it fall back on the current state. Example: step
    ''' tag 4, step number 4, error tag 7 gives Active. On the next update the step tag reads 5,
    ''' nothing matches, and because the current state is Active the result is Done.
    ''' </summary>
    Private Function GetStepPanelState(currentState As StepPanelState)
        'TAG handling
        If CheckDisabledState() Then Return StepPanelState.Disabled
        ' If the step panel's clearTag was set, then set state to InActive
        If IsTagHigh(tClearTag) Then Return StepPanelState.InActive
        ' When the value of the fixed Reset Step Number tag equals this panel's step tag value,
        ' the panel goes back to InActive, even if it also matches its step number.
        If AreNumericTagsEqual("TAGGROUP::SeldaVex::TAG::Reset Step Number", tStepTag) Then Return StepPanelState.InActive
        ' The error check comes before the active check. With error tag 5, step tag 5 and step
        ' number 5, the panel shows ErrorState, not Active.
        If AreNumericTagsEqual(tErrStepTag, tStepNumberTag) Then Return StepPanelState.ErrorState
        If AreNumericTagsEqual(tStepTag, tStepNumberTag) Then Return StepPanelState.Active
        'No error state
        If currentState = StepPanelState.Active Then Return StepPanelState.Done
        ' A panel that stops being disabled and matches nothing goes to InActive rather than
        ' staying Disabled, because Disabled is only ever set by CheckDisabledState.
        If currentState = StepPanelState.Disabled Then Return StepPanelState.InActive
        Return currentState
    End Function
    ''' <summary>
    ''' Reports disabled in either of two cases: the disabled tag is high in the tag map, or the
    ''' disabled tag string parses directly to Boolean True. It always returns False while Editing
    ''' is set or when no disabled tag is assigned.
    ''' </summary>
    Private Function CheckDisabledState()
        Dim disabled As Boolean = False
        'Don't run if disabled tag is empty
        If Not String.IsNullOrEmpty(Me.tDisabledTag) Then
            'Only run when not in editmode
            If Not Me.Editing Then
                'Disable if value is higher than 0
                If IsTagHigh(Me.tDisabledTag) Then
                    disabled = True
                End If

                'Get tag value
                Dim disabledValue As Object = RegularExpression.Parse(Me.tDisabledTag, Nothing)

                'Disable if value boolean and true
                If TypeOf disabledValue Is Boolean AndAlso CBool(disabledValue) = True Then
                    disabled = True
                End If
            End If
        End If
        'Return State
        Return disabled
    End Function
    ''' <summary>
    ''' Does nothing while the panel is being removed or when the step tag is Nothing. It creates an
    ''' empty tag map if none exists, stores the new state in sState, then sets the colours for that
    ''' state. Any exception is caught and dropped, which can leave sState updated but the colours
    ''' from the earlier state.
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        Try
            If BeingRemoved Then Return
            If dTagMap Is Nothing Then dTagMap = New Dictionary(Of String, Object)

            If tStepTag Is Nothing Then Return

            'TAG HANDLING
            sState = GetStepPanelState(sState)

            Select Case sState
                ' A disabled panel uses the inactive colours and shows the overlay on top. Every
                ' other state hides the overlay through HideDisabledPanel.
                Case StepPanelState.Disabled


                    'Check if inactive colors are set in the displayobject
                    If Me.cInactiveBackColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.BackgroundColor = TagHandler.GetInstance().InactiveBackgroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.BackgroundColor = Me.cInactiveBackColor
                    End If

                    'Check if inactive colors are set in the displayobject
                    If Me.cInactiveForeColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.ForegroundColor = TagHandler.GetInstance().InactiveForegroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.ForegroundColor = Me.cInactiveForeColor
                    End If

                    If Not Me.disabledPanel.Visible Then
                        ' The overlay may be changed from a thread other than its UI thread, so
                        ' the show happens through Invoke when InvokeRequired is True and directly
                        ' otherwise.
                        If Me.disabledPanel.InvokeRequired Then
                            Me.disabledPanel.Invoke(New Action(
                                                    Sub()
                                                        Me.disabledPanel.BringToFront()
                                                        Me.disabledPanel.Visible = True
                                                    End Sub))
                        Else
                            Me.disabledPanel.BringToFront()
                            Me.disabledPanel.Visible = True
                        End If
                    End If

                Case StepPanelState.ErrorState
                    ' Hide the disabled when state is not disabled
                    Me.HideDisabledPanel()

                    'Check if Error Background color is set in the Displayobject
                    If Me.cErrorBackColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.BackgroundColor = TagHandler.GetInstance().ErrorBackgroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.BackgroundColor = Me.cErrorBackColor
                    End If

                    'Check if Error Forground Color is set in the Displayobject
                    If cErrorForeColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.ForegroundColor = TagHandler.GetInstance().ErrorForegroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.ForegroundColor = Me.cErrorForeColor
                    End If
                Case StepPanelState.InActive
                    ' Hide the disabled when state is not disabled
                    Me.HideDisabledPanel()

                    'Check if Inactive Background color is set in the Displayobject
                    If Me.cInactiveBackColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.BackgroundColor = TagHandler.GetInstance().InactiveBackgroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.BackgroundColor = Me.cInactiveBackColor
                    End If

                    'Check if inactive forgeround color is set in the Displayobject
                    If Me.cInactiveForeColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.ForegroundColor = TagHandler.GetInstance().InactiveForegroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.ForegroundColor = Me.cInactiveForeColor
                    End If
                Case StepPanelState.Active
                    ' Hide the disabled when state is not disabled
                    Me.HideDisabledPanel()

                    'Check if Active Background Color is set in the Displayobject
                    If Me.cActiveBackColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.BackgroundColor = TagHandler.GetInstance().ActiveBackgroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.BackgroundColor = Me.cActiveBackColor
                    End If

                    'Check if Active Forgeround Color is set in the Displayobject
                    If Me.cActiveForeColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.ForegroundColor = TagHandler.GetInstance().ActiveForegroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.ForegroundColor = Me.cActiveForeColor
                    End If
                Case StepPanelState.Done
                    ' Hide the disabled when state is not disabled
                    Me.HideDisabledPanel()

                    'Check if Done Active Background Color is set in the Displayobject
                    If Me.cDoneBackColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.BackgroundColor = TagHandler.GetInstance().DoneBackgroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.BackgroundColor = Me.cDoneBackColor
                    End If

                    'Check if Done Active Forgeround Color is set in the Displayobject
                    If Me.cDoneForeColor = Nothing Then
                        'Fetch color from tagHandler Property
                        Me.ForegroundColor = TagHandler.GetInstance().DoneForegroundColor
                    Else
                        'Fetch color from displayObject Property
                        Me.ForegroundColor = Me.cDoneForeColor
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Hides the overlay only if it is visible, switching to the overlay's UI thread through Invoke
    ''' when needed, in the same way the Disabled case shows it.
    ''' </summary>
    Private Sub HideDisabledPanel()
        If Me.disabledPanel.Visible Then
            If Me.disabledPanel.InvokeRequired Then
                Me.disabledPanel.Invoke(New Action(
                         Sub()
                             Me.disabledPanel.Visible = False
                         End Sub))
            Else
                Me.disabledPanel.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts from the default row of CreationFields and overwrites every column. Unset colours are
    ''' stored as "[NULL]" and set colours as ARGB integers, which Create turns back with
    ''' Color.FromArgb.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim ret As DataTable = CreationFields()
        ret.Rows(0).SetField("controltype", "BeltadorStepPanel")
        ret.Rows(0).SetField("name", Me.Name)
        ret.Rows(0).SetField("parent", Me.ParentDisplayObject.Name)
        ret.Rows(0).SetField("x", Me.Location.X)
        ret.Rows(0).SetField("y", Me.Location.Y)
        ret.Rows(0).SetField("zorder", Me.Zorder)
        ret.Rows(0).SetField("width", Me.Width)
        ret.Rows(0).SetField("height", Me.Height)
        ret.Rows(0).SetField("InFront", Me.InFront)
        ret.Rows(0).SetField("borderstyle", CInt(Me.DisplayBorderStyle))
        ret.Rows(0).SetField("drawShadow", Me.Shadow)

        If Me.cInactiveForeColor = Nothing Then
            ret.Rows(0).SetField("inactiveforeground", "[NULL]")
        Else
            ret.Rows(0).SetField("inactiveforeground", Me.cInactiveForeColor.ToArgb())
        End If
        If Me.cInactiveBackColor = Nothing Then
            ret.Rows(0).SetField("inactivebackground", "[NULL]")
        Else
            ret.Rows(0).SetField("inactivebackground", Me.cInactiveBackColor.ToArgb())
        End If
        If Me.cActiveForeColor = Nothing Then
            ret.Rows(0).SetField("activeforeground", "[NULL]")
        Else
            ret.Rows(0).SetField("activeforeground", Me.cActiveForeColor.ToArgb())
        End If
        If Me.cActiveBackColor = Nothing Then
            ret.Rows(0).SetField("activebackground", "[NULL]")
        Else
            ret.Rows(0).SetField("activebackground", Me.cActiveBackColor.ToArgb())
        End If
        If Me.cDoneForeColor = Nothing Then
            ret.Rows(0).SetField("doneforeground", "[NULL]")
        Else
            ret.Rows(0).SetField("doneforeground", Me.cDoneForeColor.ToArgb())
        End If
        If Me.cDoneBackColor = Nothing Then
            ret.Rows(0).SetField("donebackground", "[NULL]")
        Else
            ret.Rows(0).SetField("donebackground", Me.cDoneBackColor.ToArgb())
        End If
        If Me.cErrorForeColor = Nothing Then
            ret.Rows(0).SetField("errorforeground", "[NULL]")
        Else
            ret.Rows(0).SetField("errorforeground", Me.cErrorForeColor.ToArgb())
        End If
        If Me.cErrorBackColor = Nothing Then
            ret.Rows(0).SetField("errorbackground", "[NULL]")
        Else
            ret.Rows(0).SetField("errorbackground", Me.cErrorBackColor.ToArgb())
        End If
        ' Joins every tag-map key with a trailing semicolon. For example, keys A and B give
        ' "A;B;", and Create's split with RemoveEmptyEntries drops the empty piece after the last
        ' semicolon.
        Dim tagsBuilder As New System.Text.StringBuilder
        For Each keyValue In dTagMap.ToList
            tagsBuilder.Append(keyValue.Key + ";")
        Next
        ret.Rows(0).SetField("tags", tagsBuilder.ToString)
        ret.Rows(0).SetField("tagfor_StepTag", Me.tStepTag)
        ret.Rows(0).SetField("tagfor_ErrorTag", Me.tErrStepTag)
        ret.Rows(0).SetField("tagfor_StepNumber", tStepNumberTag)
        ret.Rows(0).SetField("tagfor_DisabledTag", tDisabledTag)
        ret.Rows(0).SetField("tagfor_ClearTag", tClearTag)
        ret.Rows(0).SetField("StyleName", StyleName)
        Return ret
    End Function
    ''' <summary>
    ''' Rebuilds a panel from the first row of a table shaped like CreationFields. Colours stored as
    ''' "[NULL]" are skipped so they keep the TagHandler fallback. The parent is looked up by name
    ''' through ControlHandler.
    ''' </summary>
    Public Shared Shadows Function Create(values As DataTable) As DisplayObject
        Dim disp As New BeltadorStepPanel()
        ' StyleName first takes the control type and is replaced below by the StyleName column
        ' whenever that column holds a value.
        disp.StyleName = values.Rows(0)("controltype")
        disp.Name = values.Rows(0)("name")
        disp.ParentDisplayObject = ControlHandler.GetInstance().GetDisplayObject(values.Rows(0)("parent"))
        disp.Location = New Point(values.Rows(0)("x"), values.Rows(0)("y"))
        disp.ZOrder = values.Rows(0)("zorder")
        disp.Width = values.Rows(0)("width")
        disp.Height = values.Rows(0)("height")
        disp.InFront = values.Rows(0)("InFront")
        disp.DisplayBorderStyle = values.Rows(0)("borderstyle")

        If values.Rows(0)("inactiveforeground") <> "[NULL]" Then
            disp.InactiveForegroundColor = Color.FromArgb(values.Rows(0)("inactiveforeground"))
        End If
        If values.Rows(0)("inactivebackground") <> "[NULL]" Then
            disp.InactiveBackgroundColor = Color.FromArgb(values.Rows(0)("inactivebackground"))
        End If
        If values.Rows(0)("activeforeground") <> "[NULL]" Then
            disp.ActiveForegroundColor = Color.FromArgb(values.Rows(0)("activeforeground"))
        End If
        If values.Rows(0)("activebackground") <> "[NULL]" Then
            disp.ActiveBackgroundColor = Color.FromArgb(values.Rows(0)("activebackground"))
        End If

        If values.Rows(0)("drawShadow") <> "[NULL]" Then
            disp.Shadow = values.Rows(0)("drawShadow")
        End If

        If values.Rows(0)("doneforeground") <> "[NULL]" Then
            disp.DoneForegroundColor = Color.FromArgb(values.Rows(0)("doneforeground"))
        End If
        If values.Rows(0)("donebackground") <> "[NULL]" Then
            disp.DoneBackgroundColor = Color.FromArgb(values.Rows(0)("donebackground"))
        End If
        If values.Rows(0)("errorforeground") <> "[NULL]" Then
            disp.ErrorForegroundColor = Color.FromArgb(values.Rows(0)("errorforeground"))
        End If
        If values.Rows(0)("errorbackground") <> "[NULL]" Then
            disp.ErrorBackgroundColor = Color.FromArgb(values.Rows(0)("errorbackground"))
        End If

        If IsDBNull(values.Rows(0)("StyleName")) = False Then
            disp.StyleName = values.Rows(0)("StyleName")
        End If

        Dim tagsVar() As String
        ' If the tags column cannot be cast to a string, for example a DBNull value, no saved tags
        ' are restored.
        Try
            tagsVar = CStr(values.Rows(0)("tags")).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        Catch ex As InvalidCastException
            tagsVar = {}
        End Try
        For Each tag As String In tagsVar
            disp.AddTag(tag)
        Next

        ' These three columns are read without a presence check, so every table passed here needs
        ' them. Only the disabled and clear columns may be missing.
        disp.StepTag = values.Rows(0)("tagfor_StepTag")
        disp.ErrorTag = values.Rows(0)("tagfor_ErrorTag")
        disp.StepNumber = values.Rows(0)("tagfor_StepNumber")
        'To support older step panel versions
        If values.Rows(0).Table.Columns.Contains("tagfor_DisabledTag") AndAlso IsDBNull(values.Rows(0)("tagfor_DisabledTag")) = False Then
            disp.DisabledTag = values.Rows(0)("tagfor_DisabledTag")
            disp.AddTag(values.Rows(0)("tagfor_DisabledTag"))
        End If
        'To support older step panel versions
        If values.Rows(0).Table.Columns.Contains("tagfor_ClearTag") AndAlso IsDBNull(values.Rows(0)("tagfor_ClearTag")) = False Then
            disp.ClearTag = values.Rows(0)("tagfor_ClearTag")
            disp.AddTag(values.Rows(0)("tagfor_ClearTag"))
        End If

        ' Registers the three main tag strings again after the setters, along with the fixed group
        ' tags below. Every restored panel therefore tracks them, including the Reset Step Number
        ' tag compared in GetStepPanelState.
        disp.AddTag(values.Rows(0)("tagfor_StepTag"))
        disp.AddTag(values.Rows(0)("tagfor_ErrorTag"))
        disp.AddTag(values.Rows(0)("tagfor_StepNumber"))

        disp.AddTag("TAGGROUP::SeldaVex::TAG::HMI Reset")
        disp.AddTag("TAGGROUP::SeldaVex::TAG::Reset Step Number")
        disp.AddTag("TAGGROUP::SeldaVex::TAG::Inactive Background")
        disp.AddTag("TAGGROUP::SeldaVex::TAG::Inactive Foreground")
        disp.AddTag("TAGGROUP::SeldaVex::TAG::Active Background")
        disp.AddTag("TAGGROUP::SeldaVex::TAG::Active Foreground")
        disp.AddTag("TAGGROUP::SeldaVex::TAG::Done Background")
        disp.AddTag("TAGGROUP::SeldaVex::TAG::Done Foreground")
        disp.AddTag("TAGGROUP::SeldaVex::TAG::Error Background")
        disp.AddTag("TAGGROUP::SeldaVex::TAG::Error Foreground")

        ' The overlay must exist and be attached before the first UpdateDisplay, or a panel that
        ' loads in the Disabled state would show the unattached placeholder.
        disp.CreateDisabledPanel()
        disp.UpdateDisplay()
        Return disp
    End Function
    ''' <summary>
    ''' Builds a hidden black overlay with alpha 120 of 255, sized to the panel as it is at this
    ''' moment, and adds it to this control's children.
    ''' </summary>
    Private Sub CreateDisabledPanel()
        Me.disabledPanel = New TransparentPanel
        Me.disabledPanel.BackColor = Color.FromArgb(120, Color.Black)
        Me.disabledPanel.Size = Me.Size
        Me.disabledPanel.Visible = False
        Me.disabledPanel.BringToFront()
        Me.Controls.Add(Me.disabledPanel)
    End Sub
    ''' <summary>
    ''' Applies tags picked in the tag-picker dialog. It resets the state to InActive, so a panel
    ''' that was Active does not turn into Done just because it was retagged. It then removes the
    ''' old keys from the map, registers the new ones and redraws.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(values As DataTable)
        Me.sState = StepPanelState.InActive
        Me.dTagMap.Remove(Me.StepTag)
        Me.dTagMap.Remove(Me.ErrorTag)
        Me.dTagMap.Remove(Me.StepNumber)
        If Not String.IsNullOrEmpty(Me.ClearTag) Then
            If dTagMap.ContainsKey(Me.ClearTag) Then
                Me.dTagMap.Remove(Me.ClearTag)
            End If
        End If
        If Not String.IsNullOrEmpty(Me.DisabledTag) Then
            If dTagMap.ContainsKey(Me.DisabledTag) Then
                Me.dTagMap.Remove(Me.DisabledTag)
            End If
        End If

        ' The new tags are added before the setters run, and each setter ends with AddTag of its
        ' new value. Each new tag is therefore registered whatever RemoveUnsharedTag does with the
        ' old one.
        Me.AddTag(values.Rows(0)("tagfor_StepTag"))
        Me.AddTag(values.Rows(0)("tagfor_ErrorTag"))
        Me.AddTag(values.Rows(0)("tagfor_StepNumber"))

        Me.StepTag = values.Rows(0)("tagfor_StepTag")
        Me.ErrorTag = values.Rows(0)("tagfor_ErrorTag")
        Me.StepNumber = values.Rows(0)("tagfor_StepNumber")

        'To support older step panel versions
        If values.Rows(0).Table.Columns.Contains("tagfor_DisabledTag") AndAlso IsDBNull(values.Rows(0)("tagfor_DisabledTag")) = False Then
            Me.DisabledTag = values.Rows(0)("tagfor_DisabledTag")
            Me.AddTag(values.Rows(0)("tagfor_DisabledTag"))
        End If

        'To support older step panel versions
        If values.Rows(0).Table.Columns.Contains("tagfor_ClearTag") AndAlso IsDBNull(values.Rows(0)("tagfor_ClearTag")) = False Then
            Me.ClearTag = values.Rows(0)("tagfor_ClearTag")
            Me.AddTag(values.Rows(0)("tagfor_ClearTag"))
        End If

        Me.UpdateDisplay()
    End Sub
    ''' <summary>
    ''' Defines the column layout shared by Save and Create, plus one row of defaults: a 100 by 100
    ''' panel at (1,1), a FixedSingle border, all colours "[NULL]", no shadow and empty tag fields.
    ''' The exception is the step number, which starts as "LITERAL::" joined with the InActive
    ''' member.
    ''' </summary>
    Public Shared Shadows Function CreationFields() As DataTable
        Dim tab As New DataTable("DisplayObject")
        tab.Columns.Add("controltype")
        tab.Columns.Add("name")
        tab.Columns.Add("parent")
        tab.Columns.Add("x")
        tab.Columns.Add("y")
        tab.Columns.Add("zorder")
        tab.Columns.Add("width")
        tab.Columns.Add("height")
        tab.Columns.Add("InFront")
        tab.Columns.Add("borderstyle")
        tab.Columns.Add("inactiveforeground")
        tab.Columns.Add("inactivebackground")
        tab.Columns.Add("activeforeground")
        tab.Columns.Add("activebackground")
        tab.Columns.Add("doneforeground")
        tab.Columns.Add("donebackground")
        tab.Columns.Add("errorforeground")
        tab.Columns.Add("errorbackground")
        tab.Columns.Add("tags")
        tab.Columns.Add("tagfor_StepTag")
        tab.Columns.Add("tagfor_ErrorTag")
        tab.Columns.Add("tagfor_ClearTag")
        tab.Columns.Add("tagfor_DisabledTag")
        tab.Columns.Add("tagfor_StepNumber")
        tab.Columns.Add("drawShadow")
        tab.Columns.Add("StyleName")
        tab.Rows.Add(
            "BeltadorStepPanel", "shouldhavethis", "needthistoo",
            1, 1, 0, 100, 100, True, CInt(Windows.Forms.BorderStyle.FixedSingle),
            "[NULL]", "[NULL]", "[NULL]", "[NULL]", "[NULL]",
            "[NULL]", "[NULL]", "[NULL]", "", "",
            "", "", "", "LITERAL::" & StepPanelState.InActive, False,
            "BeltadorStepPanel"
            )
        Return tab
    End Function

#End Region

#Region "Context menu"
    ''' <summary>
    ''' Builds on the base menu. It removes one subscription of the tag-picker click handler (the
    ''' override below also attaches through its own Handles clause) and replaces the Color submenu
    ''' with eight per-state colour items and a reset item. Because the menu items are WithEvents
    ''' fields, assigning new items hooks up their Handles methods.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        RemoveHandler MyBase.mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked
        Me.ColorToolStripMenuItem.DropDownItems.Clear()
        Me.mnuInactiveBackColorMenuItem = New ToolStripMenuItem("Inactive Background Color")
        Me.mnuInactiveForeColorMenuItem = New ToolStripMenuItem("Inactive Foreground Color")
        Me.mnuActiveBackColorMenuItem = New ToolStripMenuItem("Active Background Color")
        Me.mnuActiveForeColorMenuItem = New ToolStripMenuItem("Active Foreground Color")
        Me.mnuDoneBackColorMenuItem = New ToolStripMenuItem("Done Background Color")
        Me.mnuDoneForeColorMenuItem = New ToolStripMenuItem("Done Foreground Color")
        Me.mnuErrorBackColorMenuItem = New ToolStripMenuItem("Error Background Color")
        Me.mnuErrorForeColorMenuItem = New ToolStripMenuItem("Error Foreground Color")
        Me.mnuDefaultColorsMenuItem = New ToolStripMenuItem("Reset to Default Colors")
        Me.mnuShadow = New ToolStripMenuItem("Drop Shadow")
        Me.mnuContext.Items.Add(Me.mnuShadow)
        Me.mnuShadow.Checked = Me.Shadow
        Me.ColorToolStripMenuItem.DropDownItems.Add(Me.mnuInactiveBackColorMenuItem)
        Me.ColorToolStripMenuItem.DropDownItems.Add(Me.mnuInactiveForeColorMenuItem)
        Me.ColorToolStripMenuItem.DropDownItems.Add(Me.mnuActiveBackColorMenuItem)
        Me.ColorToolStripMenuItem.DropDownItems.Add(Me.mnuActiveForeColorMenuItem)
        Me.ColorToolStripMenuItem.DropDownItems.Add(Me.mnuDoneBackColorMenuItem)
        Me.ColorToolStripMenuItem.DropDownItems.Add(Me.mnuDoneForeColorMenuItem)
        Me.ColorToolStripMenuItem.DropDownItems.Add(Me.mnuErrorBackColorMenuItem)
        Me.ColorToolStripMenuItem.DropDownItems.Add(Me.mnuErrorForeColorMenuItem)
        Me.ColorToolStripMenuItem.DropDownItems.Add(Me.mnuDefaultColorsMenuItem)
    End Sub
    ''' <summary>
    ''' The checkmark is only updated once the context menu has been set up, because before that
    ''' mnuShadow may not exist. Refresh repaints so DrawShadow takes effect.
    ''' </summary>
    Protected Sub mnuShadowStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuShadow.Click
        Me.Shadow = Not Me.Shadow
        If Me.bContextMenuSetup Then
            Me.mnuShadow.Checked = Me.Shadow
        End If
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Opens the tag picker in Specific mode. On OK, the result table is passed to UpdateTagFields,
    ''' which reads its tagfor_ columns from row 0.
    ''' </summary>
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        Dim dr As DialogResult = FormHandler.GetInstance().TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific)
        If dr = DialogResult.OK Then
            Dim results As DataTable = FormHandler.GetInstance().TagPickerForm.SpecificsResult
            Me.UpdateTagFields(results)
        End If
    End Sub
    ''' <summary>
    ''' Each colour item hands PickColor the current value and a lambda that stores a chosen colour
    ''' through the property, whose setter redraws.
    ''' </summary>
    Protected Sub mnuInactiveBackColorMenuItem_Click(sender As Object, e As EventArgs) Handles mnuInactiveBackColorMenuItem.Click
        PickColor(Me.InactiveBackgroundColor, Sub(c) Me.InactiveBackgroundColor = c)
    End Sub
    Protected Sub mnuInactiveForeColorMenuItem_Click(sender As Object, e As EventArgs) Handles mnuInactiveForeColorMenuItem.Click
        PickColor(Me.InactiveForegroundColor, Sub(c) Me.InactiveForegroundColor = c)
    End Sub
    Protected Sub mnuActiveBackColorMenuItem_Click(sender As Object, e As EventArgs) Handles mnuActiveBackColorMenuItem.Click
        PickColor(Me.ActiveBackgroundColor, Sub(c) Me.ActiveBackgroundColor = c)
    End Sub
    Protected Sub mnuActiveForeColorMenuItem_Click(sender As Object, e As EventArgs) Handles mnuActiveForeColorMenuItem.Click
        PickColor(Me.ActiveForegroundColor, Sub(c) Me.ActiveForegroundColor = c)
    End Sub
    Protected Sub mnuDoneBackColorMenuItem_Click(sender As Object, e As EventArgs) Handles mnuDoneBackColorMenuItem.Click
        PickColor(Me.DoneBackgroundColor, Sub(c) Me.DoneBackgroundColor = c)
    End Sub
    Protected Sub mnuDoneForeColorMenuItem_Click(sender As Object, e As EventArgs) Handles mnuDoneForeColorMenuItem.Click
        PickColor(Me.DoneForegroundColor, Sub(c) Me.DoneForegroundColor = c)
    End Sub
    Protected Sub mnuErrorBackColorMenuItem_Click(sender As Object, e As EventArgs) Handles mnuErrorBackColorMenuItem.Click
        PickColor(Me.ErrorBackgroundColor, Sub(c) Me.ErrorBackgroundColor = c)
    End Sub
    Protected Sub mnuErrorForeColorMenuItem_Click(sender As Object, e As EventArgs) Handles mnuErrorForeColorMenuItem.Click
        PickColor(Me.ErrorForegroundColor, Sub(c) Me.ErrorForegroundColor = c)
    End Sub

    ''' <summary>
    ''' Clears all eight colours so that every state falls back to TagHandler. Each setter calls
    ''' UpdateDisplay, so the panel redraws eight times.
    ''' </summary>
    Protected Sub mnuDefaultColorMenuItem_Click(sender As Object, e As EventArgs) Handles mnuDefaultColorsMenuItem.Click
        Me.InactiveBackgroundColor = Nothing
        Me.InactiveForegroundColor = Nothing
        Me.ActiveBackgroundColor = Nothing
        Me.ActiveForegroundColor = Nothing
        Me.DoneBackgroundColor = Nothing
        Me.DoneForegroundColor = Nothing
        Me.ErrorBackgroundColor = Nothing
        Me.ErrorForegroundColor = Nothing
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Runs on every paint of DisplayPanel; DrawShadow returns at once when Shadow is off.
    ''' </summary>
    Public Sub BeltadorStepPanel_Paint(sender As Object, e As PaintEventArgs) Handles DisplayPanel.Paint
        DrawShadow(e)
    End Sub
#End Region
End Class
