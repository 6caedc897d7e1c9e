' Defines a button display object for an HMI screen. The button reads a tag to pick its on or off
' colours, and on click it sends one of five kinds of request: write a value, step a numeric tag
' within limits, send a raw command, flip a bit, or log the operator out. Create, Save and
' CreationFields share one single-row DataTable layout, so a column added to one of them must also
' be added to the others. SetupContextMenu runs in the constructor and builds the editing menu,
' and the ButtonMode and Dangerous setters keep that menu's check marks in step with the fields.
' UpdateDisplay recomputes the text and colours, and DisplayButton_Clicked turns the current mode
' and settings into a request string.
Option Explicit On

Imports System.Text

Imports FontAwesome.Sharp

Imports MeldeNor.HMI
Imports TelraNix
Imports BeltadorGlobal
Imports BeltadorManualOperations
Imports MibeNix
Imports TormeMex

''' <summary>
''' Extends ReadDisplayObject and draws itself through btnDisplayButton, which is reached through
''' DisplayButton. The tag map inherited from the base class is used here both as the list of
''' monitored tags and as the source of current values in Increment mode.
''' </summary>
Public Class BeltadorButton
    Inherits ReadDisplayObject

#Region "Types"

    ''' <summary>
    ''' The integer values are persisted by Save in the "buttonmode" column and cast back by Create,
    ''' so existing entries must keep their numbers.
    ''' </summary>
    Public Enum ButtonModes
        SingleWrite = 0
        Increment = 1
        Command = 2
        BitToggle = 3
        OperatorLogout = 4
    End Enum

#End Region

#Region "Member Variables"

    ''' <summary>
    ''' Held as Object but always read back through a String cast. It may hold %%tag%% placeholders,
    ''' which are expanded when the display updates.
    ''' </summary>
    Protected sTextBase As Object = ""

    ''' <summary>
    ''' Tag whose parsed value decides the on or off colours and the direction of a bit toggle.
    ''' </summary>
    Private sReadTag As String = ""


    Private sWriteTag As String = ""
    ''' <summary>
    ''' In SingleWrite mode this string is sent verbatim as the new value. In Increment mode it is
    ''' converted to Double and added to the current value.
    ''' </summary>
    Private sWriteValue As String = ""

    ''' <summary>
    ''' Increment mode clamps its result to the range from dIncMin to dIncMax. The defaults allow
    ''' results from 0 up to 1.
    ''' </summary>
    Private dIncMax As Double = 1.0
    Private dIncMin As Double = 0.0

    ''' <summary>
    ''' Prefix for bit-toggle requests. The Tag, Value and optional BitPos query parameters are
    ''' appended after it.
    ''' </summary>
    Private sBitToggleCommandBase As String = "GET /BitWrite?"
    Private sBitToggleTag As String = ""
    Private iBitPos As Integer = 0

    ''' <summary>
    ''' Prefix added to Command text that does not already begin with "GET /".
    ''' </summary>
    Private sCommandBase As String = "GET /"
    Private sCommand As String = ""

    Protected dlgFont As New FontDialog()

    Private eButtonMode As ButtonModes = ButtonModes.SingleWrite

    ''' <summary>
    ''' A new Color is Color.Empty, which UpdateDisplay treats as "not set" and replaces with the
    ''' TagHandler's active or inactive default.
    ''' </summary>
    Private cOnBackGroundColor As New Color
    Private cOnForeGroundColor As New Color
    Private cOffBackGroundColor As New Color
    Private cOffForeGroundColor As New Color

    ''' <summary>
    ''' When set, a click must be confirmed in a prompt before it acts. In BitToggle mode the prompt
    ''' appears only when the toggle would turn the bit on.
    ''' </summary>
    Private bDangerous As Boolean = False

    Friend WithEvents mnuFontToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuBaseTextToolStripmenuItem As ToolStripMenuItem
    Friend WithEvents mnuButtonTypeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuButtonDangerousToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuButtonTypeSingleWriteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuButtonTypeIncrementToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuButtonTypeCommandToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuButtonTypeBitToggleToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuButtonTypeLogoutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuAlignmentToolStripMenuItem As ToolStripMenuItem

#End Region

#Region "Properties"


    ''' <summary>
    ''' The setter always stores the mode, but it updates the menu check marks only after the
    ''' context menu has been built. SetupContextMenu calls this setter again at its end so the
    ''' marks match a mode that was assigned earlier.
    ''' </summary>
    Public Property ButtonMode() As ButtonModes
        Get
            Return eButtonMode
        End Get
        Set(ByVal value As ButtonModes)
            eButtonMode = value
            ' Exactly one of the five mode items ends up checked for each mode, so the menu
            ' behaves like a radio group.
            If bContextMenuSetup = True Then
                Select Case value
                    Case ButtonModes.SingleWrite
                        mnuButtonTypeSingleWriteToolStripMenuItem.Checked = True
                        mnuButtonTypeIncrementToolStripMenuItem.Checked = False
                        mnuButtonTypeBitToggleToolStripMenuItem.Checked = False
                        mnuButtonTypeCommandToolStripMenuItem.Checked = False
                        mnuButtonTypeLogoutToolStripMenuItem.Checked = False
                    Case ButtonModes.Increment
                        mnuButtonTypeSingleWriteToolStripMenuItem.Checked = False
                        mnuButtonTypeIncrementToolStripMenuItem.Checked = True
                        mnuButtonTypeBitToggleToolStripMenuItem.Checked = False
                        mnuButtonTypeCommandToolStripMenuItem.Checked = False
                        mnuButtonTypeLogoutToolStripMenuItem.Checked = False
                    Case ButtonModes.Command
                        mnuButtonTypeSingleWriteToolStripMenuItem.Checked = False
                        mnuButtonTypeIncrementToolStripMenuItem.Checked = False
                        mnuButtonTypeBitToggleToolStripMenuItem.Checked = False
                        mnuButtonTypeCommandToolStripMenuItem.Checked = True
                        mnuButtonTypeLogoutToolStripMenuItem.Checked = False
                    Case ButtonModes.BitToggle
                        mnuButtonTypeSingleWriteToolStripMenuItem.Checked = False
                        mnuButtonTypeIncrementToolStripMenuItem.Checked = False
                        mnuButtonTypeBitToggleToolStripMenuItem.Checked = True
                        mnuButtonTypeCommandToolStripMenuItem.Checked = False
                        mnuButtonTypeLogoutToolStripMenuItem.Checked = False
                    Case ButtonModes.OperatorLogout
                        mnuButtonTypeLogoutToolStripMenuItem.Checked = True
                        mnuButtonTypeSingleWriteToolStripMenuItem.Checked = False
                        mnuButtonTypeIncrementToolStripMenuItem.Checked = False
                        mnuButtonTypeBitToggleToolStripMenuItem.Checked = False
                        mnuButtonTypeCommandToolStripMenuItem.Checked = False
                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning the text redraws straight away through UpdateDisplay. UpdateDisplay can itself
    ''' assign BaseText once, when it fills in a default placeholder.
    ''' </summary>
    Public Property BaseText() As String
        Get
            Return CType(sTextBase, String)
        End Get
        Set(ByVal value As String)
            sTextBase = value
            UpdateDisplay()
        End Set
    End Property


    ''' <summary>
    ''' The font lives on the inner Button instead of on this control, so Save and Create read and
    ''' write DisplayButton.Font directly.
    ''' </summary>
    Public Overrides Property TextFont() As Font
        Get
            Return DisplayButton.Font
        End Get
        Set(value As Font)
            DisplayButton.Font = value
        End Set
    End Property

    Public ReadOnly Property DisplayButton() As Button
        Get
            Return btnDisplayButton
        End Get
    End Property


    ''' <summary>
    ''' Registering the write tag keeps it in the monitored tag map. Increment mode depends on this,
    ''' because it reads the tag's current value from that map.
    ''' </summary>
    Public Property WriteTag() As String
        Get
            Return sWriteTag
        End Get
        Set(value As String)
            sWriteTag = value
            AddTag(value)
        End Set
    End Property

    Public Property WriteValue() As String
        Get
            Return sWriteValue
        End Get
        Set(value As String)
            ' The value string is registered through AddTag as well. UpdateTagFields removes both
            ' the old WriteTag and the old WriteValue entries before assigning new ones, so stale
            ' entries are not left behind.
            sWriteValue = value
            AddTag(value)
        End Set
    End Property

    Public Property ReadTag() As String
        Get
            Return sReadTag
        End Get
        Set(value As String)
            sReadTag = value
        End Set
    End Property

    ''' <summary>
    ''' Also mirrors the colour onto the inner Button. UpdateDisplay later overwrites the Button's
    ''' colours with the on or off palette.
    ''' </summary>
    Public Overrides Property BackgroundColor() As System.Drawing.Color
        Get
            Return MyBase.BackgroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackgroundColor = value
            If DisplayButton IsNot Nothing Then DisplayButton.BackColor = value
        End Set
    End Property

    Public Overrides Property ForegroundColor() As System.Drawing.Color
        Get
            Return MyBase.ForegroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.ForegroundColor = value
            If DisplayButton IsNot Nothing Then DisplayButton.ForeColor = value
        End Set
    End Property

    Public Property BitToggleTag() As String
        Get
            Return sBitToggleTag
        End Get
        Set(value As String)
            sBitToggleTag = value
        End Set
    End Property


    ''' <summary>
    ''' Values outside 0 to 64 fall back to 0. For example, 70 or -3 are stored as 0, and a position
    ''' of 0 leaves the BitPos parameter out of the toggle request.
    ''' </summary>
    Public Property BitPosition() As Integer
        Get
            Return iBitPos
        End Get
        Set(value As Integer)
            If value > (64) OrElse value < 0 Then
                iBitPos = 0
            Else
                iBitPos = value
            End If
        End Set
    End Property


    Public Property Command() As String
        Get
            Return sCommand
        End Get
        Set(value As String)
            sCommand = value
        End Set
    End Property

    Public Property IncrementMax() As Double
        Get
            Return dIncMax
        End Get
        Set(ByVal value As Double)
            dIncMax = value
        End Set
    End Property

    Public Property IncrementMin() As Double
        Get
            Return dIncMin
        End Get
        Set(ByVal value As Double)
            dIncMin = value
        End Set
    End Property


    ''' <summary>
    ''' Keeps the "Dangerous" menu item's check mark in step with the flag. The null check covers
    ''' calls made before SetupContextMenu has created that item.
    ''' </summary>
    Public Property Dangerous() As Boolean
        Get
            Return bDangerous
        End Get
        Set(ByVal value As Boolean)
            bDangerous = value
            If mnuButtonDangerousToolStripMenuItem IsNot Nothing Then mnuButtonDangerousToolStripMenuItem.Checked = bDangerous
        End Set
    End Property

    ''' <summary>
    ''' The alignment is read from and written to the inner Button. Each alignment menu item carries
    ''' its ContentAlignment value in Tag, and only the item whose Tag equals the new value stays
    ''' checked.
    ''' </summary>
    Public Overrides Property Alignment As ContentAlignment
        Get
            Return DisplayButton.TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            DisplayButton.TextAlign = value

            'iterate over all menu items and clear/set checked state
            If mnuAlignmentToolStripMenuItem IsNot Nothing Then
                For Each itm As ToolStripMenuItem In mnuAlignmentToolStripMenuItem.DropDownItems
                    itm.Checked = False

                    If value.Equals(itm.Tag) Then itm.Checked = True
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' The four on and off colour properties only store values. They take effect the next time
    ''' UpdateDisplay runs, and an Empty value there is replaced by the TagHandler default.
    ''' </summary>
    Public Overridable Property OnBackGroundColor() As System.Drawing.Color
        Get
            Return cOnBackGroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            cOnBackGroundColor = value
        End Set
    End Property

    Public Overridable Property OnForeGroundColor() As System.Drawing.Color
        Get
            Return cOnForeGroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            cOnForeGroundColor = value
        End Set
    End Property

    Public Overridable Property OffBackGroundColor() As System.Drawing.Color
        Get
            Return cOffBackGroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            cOffBackGroundColor = value
        End Set
    End Property

    Public Overridable Property OffForeGroundColor() As System.Drawing.Color
        Get
            Return cOffForeGroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            cOffForeGroundColor = value
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The components are initialised first because SetupContextMenu adds to the inherited
    ''' mnuContext and reads btnDisplayButton indirectly.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        SetupContextMenu()
    End Sub


#End Region

#Region "Methods"

    ''' <summary>
    ''' Expands the base text, applies it to the button on the UI thread, then picks the on or off
    ''' palette from the ReadTag value.
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        Dim readValue As Object
        Dim shownText As String

        ' If there is no real text and exactly one tag is mapped, the text becomes a placeholder
        ' for that tag. For example, a single tag "P1" gives "%%P1%%". Setting BaseText re-enters
        ' UpdateDisplay once, and that inner pass sees non-empty text, so it does not recurse
        ' again.
        If Me.BaseText = "<Default Text>" OrElse Me.BaseText = "" Then
            If Me.dTagMap.Keys.Count = 1 Then
                Me.BaseText = "%%" & Me.dTagMap.Keys(0) & "%%"
            End If
        End If

        ' The raw text is expanded by the parser, and the resulting display string is what the
        ' button shows.
        shownText = RegularExpression.ParseDisplayText(CType(sTextBase, String))

        ' Routed through changeText so the update can be called from a non-UI thread.
        changeText(shownText)

        'update tag values
        readValue = RegularExpression.Parse(Me.ReadTag, Nothing)

        'if the tag doesn't have a palette value
        If Me.cOffBackGroundColor = System.Drawing.Color.Empty Then Me.cOffBackGroundColor = TagHandler.GetInstance.InactiveBackgroundColor
        ' Each Empty colour is filled once from the TagHandler defaults and then kept, so later
        ' changes to those defaults do not affect this button.
        If Me.cOffForeGroundColor = System.Drawing.Color.Empty Then Me.cOffForeGroundColor = TagHandler.GetInstance.InactiveForegroundColor
        If Me.cOnBackGroundColor = System.Drawing.Color.Empty Then Me.cOnBackGroundColor = TagHandler.GetInstance.ActiveBackgroundColor
        If Me.cOnForeGroundColor = System.Drawing.Color.Empty Then Me.cOnForeGroundColor = TagHandler.GetInstance.ActiveForegroundColor

        ' The button counts as "on" when the read value is Boolean True or any numeric value equal
        ' to 1, such as 1 or 1.0. A value of 2, 0, a non-numeric value or a null result gives the
        ' off palette. Late binding is used in the comparison with 1.
        If (TypeOf readValue Is Boolean AndAlso CBool(readValue)) OrElse _
           (IsNumeric(readValue) AndAlso readValue = 1) Then
            DisplayButton.BackColor = Me.cOnBackGroundColor
            DisplayButton.ForeColor = Me.cOnForeGroundColor
        Else
            DisplayButton.BackColor = Me.cOffBackGroundColor
            DisplayButton.ForeColor = Me.cOffForeGroundColor
        End If

    End Sub

    ''' <summary>
    ''' Starts from the default row of CreationFields and overwrites each column with the live
    ''' value. Create reads the same column names back, so the two methods must stay in step.
    ''' </summary>
    Public Overrides Function Save() As System.Data.DataTable

        Dim dtFields As DataTable
        Dim sbTags As New System.Text.StringBuilder

        dtFields = CreationFields()
        dtFields.Rows(0).SetField(Of String)("controltype", "BeltadorButton")
        dtFields.Rows(0).SetField(Of String)("name", Me.Name)
        ' Requires a parent display object. A button with no parent fails here because Name is
        ' read from a null reference.
        dtFields.Rows(0).SetField(Of String)("parent", Me.ParentDisplayObject.Name)
        dtFields.Rows(0).SetField(Of Integer)("x", Me.Location.X)
        dtFields.Rows(0).SetField(Of Integer)("y", Me.Location.Y)
        dtFields.Rows(0).SetField(Of Integer)("zorder", Me.ZOrder)
        dtFields.Rows(0).SetField(Of Integer)("width", Me.Width)
        dtFields.Rows(0).SetField(Of Integer)("height", Me.Height)
        dtFields.Rows(0).SetField(Of Integer)("backgroundcolor", Me.BackgroundColor.ToArgb)
        dtFields.Rows(0).SetField(Of Integer)("foregroundcolor", Me.ForegroundColor.ToArgb)
        dtFields.Rows(0).SetField(Of Boolean)("takeparentcolors", Me.TakeParentColors)
        dtFields.Rows(0).SetField(Of Boolean)("InFront", Me.InFront)

        ' Tags are joined with a trailing separator. For example, tags A and B become "A;B;".
        ' Create splits with RemoveEmptyEntries, so the trailing ";" does not produce an empty
        ' tag.
        For Each s As String In Me.dTagMap.Keys.ToList
            sbTags.Append(s + ";")
        Next
        dtFields.Rows(0).SetField(Of String)("tags", sbTags.ToString)
        dtFields.Rows(0).SetField(Of String)("basetextstring", Me.BaseText)
        dtFields.Rows(0).SetField(Of String)("font_family", Me.DisplayButton.Font.FontFamily.Name)
        dtFields.Rows(0).SetField(Of Integer)("font_style", CType(Me.DisplayButton.Font.Style, Integer))
        ' The font size is stored as an Integer, so a fractional size is rounded on save. For
        ' example, 10.5 is rounded to even and becomes 10.
        dtFields.Rows(0).SetField(Of Integer)("font_size", CType(Me.DisplayButton.Font.Size, Integer))
        dtFields.Rows(0).SetField(Of Integer)("buttonmode", CType(Me.ButtonMode, Integer))
        dtFields.Rows(0).SetField(Of String)("tagfor_WriteTag", Me.WriteTag)
        dtFields.Rows(0).SetField(Of String)("tagfor_WriteValue", Me.WriteValue)
        dtFields.Rows(0).SetField(Of String)("tagfor_ReadTag", Me.ReadTag)
        dtFields.Rows(0).SetField(Of Double)("tagfor_IncrementMin", Me.IncrementMin)
        dtFields.Rows(0).SetField(Of Double)("tagfor_IncrementMax", Me.IncrementMax)
        dtFields.Rows(0).SetField(Of String)("tagfor_BitToggleTag", Me.BitToggleTag)
        dtFields.Rows(0).SetField(Of Integer)("tagfor_BitTogglePosition", Me.BitPosition)
        dtFields.Rows(0).SetField(Of String)("tagfor_Command", Me.Command)
        dtFields.Rows(0).SetField(Of Boolean)("dangerous", Me.Dangerous)
        dtFields.Rows(0).SetField(Of Integer)("borderstyle", CType(Me.DisplayBorderStyle, Integer))


        ' The alignment is saved as the integer value of ContentAlignment. Create casts it back,
        ' and the Alignment setter then restores the menu check mark.
        dtFields.Rows(0).SetField(Of Integer)("Alignment", CType(Me.Alignment, Integer))

        dtFields.Rows(0).SetField(Of Integer)("OnBackground", Me.OnBackGroundColor.ToArgb)
        dtFields.Rows(0).SetField(Of Integer)("OnForeground", Me.OnForeGroundColor.ToArgb)
        dtFields.Rows(0).SetField(Of Integer)("OffBackground", Me.OffBackGroundColor.ToArgb)
        dtFields.Rows(0).SetField(Of Integer)("OffForeground", Me.OffForeGroundColor.ToArgb)

        dtFields.Rows(0).SetField(Of String)("StyleName", Me.StyleName)


        Return dtFields
    End Function

    ''' <summary>
    ''' Builds a button from a saved row. Columns that are unknown or DBNull are skipped, so older
    ''' rows with fewer columns still load and keep the constructor defaults.
    ''' </summary>
    Public Shared Shadows Function Create(ByVal values As System.Data.DataTable) As DisplayObject

        Dim dButton As New BeltadorButton

        ' StyleName starts as the control type and is replaced later in the loop if a non-null
        ' "StyleName" column is present.
        dButton.StyleName = CType(values.Rows(0)("controltype"), String)

        'Designed to ignore items not listed in CreationFields & handle Datanulls
        For Each c As DataColumn In values.Columns
            ' Only the first row is read. Any additional rows in the table are ignored.
            If Not (TypeOf (values.Rows(0)(c.ColumnName)) Is DBNull) Then

                Select Case c.ColumnName
                    Case "name"
                        dButton.Name = CType(values.Rows(0)(c.ColumnName), String)
                    Case "parent"
                        ' The parent is resolved by name, so it must already have been created and
                        ' registered before this child is loaded.
                        dButton.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(CType(values.Rows(0)(c.ColumnName), String))
                    Case "x"
                        ' X and Y are applied separately, each keeping the other coordinate as it
                        ' currently stands, so their column order does not matter.
                        dButton.Location = New Point(CType(values.Rows(0)(c.ColumnName), Integer), dButton.Location.Y)
                    Case "y"
                        dButton.Location = New Point(dButton.Location.X, CType(values.Rows(0)(c.ColumnName), Integer))
                    Case "zorder"
                        dButton.ZOrder = CType(values.Rows(0)(c.ColumnName), Integer)
                    Case "width"
                        dButton.Width = CType(values.Rows(0)(c.ColumnName), Integer)
                    Case "height"
                        dButton.Height = CType(values.Rows(0)(c.ColumnName), Integer)
                    Case "backgroundcolor"
                        dButton.BackgroundColor = Color.FromArgb(CType(values.Rows(0)(c.ColumnName), Integer))
                    Case "foregroundcolor"
                        dButton.ForegroundColor = Color.FromArgb(CType(values.Rows(0)(c.ColumnName), Integer))
                    Case "takeparentcolors"
                        dButton.TakeParentColors = CType(values.Rows(0)(c.ColumnName), Boolean)
                    Case "InFront"
                        dButton.InFront = CType(values.Rows(0)(c.ColumnName), Boolean)
                    Case "tags"

                        For Each s As String In CType(values.Rows(0)(c.ColumnName), String).Split(New Char() {";"c}, System.StringSplitOptions.RemoveEmptyEntries)
                            dButton.AddTag(s)
                        Next
                    Case "font_family"
                        ' The font is built when "font_family" is reached. It reads font_size and
                        ' font_style from the same row directly, so those two columns must be
                        ' present and non-null whatever their column order.
                        dButton.DisplayButton.Font = New Font(values.Rows(0)("font_family").ToString(), CType(values.Rows(0)("font_size"), Single), CType(values.Rows(0)("font_style"), FontStyle))
                    Case "basetextstring"
                        dButton.BaseText = CType(values.Rows(0)(c.ColumnName), String)
                    Case "buttonmode"
                        ' This goes through the ButtonMode setter. The context menu already exists
                        ' from the constructor, so the setter also updates the menu check marks
                        ' here.
                        dButton.ButtonMode = CType(values.Rows(0)(c.ColumnName), ButtonModes)
                    Case "tagfor_WriteTag"
                        dButton.WriteTag = CType(values.Rows(0)(c.ColumnName), String)
                    Case "tagfor_WriteValue"
                        dButton.WriteValue = CType(values.Rows(0)(c.ColumnName), String)
                    Case "tagfor_ReadTag"
                        dButton.ReadTag = CType(values.Rows(0)(c.ColumnName), String)
                    Case "tagfor_IncrementMin"
                        dButton.IncrementMin = CType(values.Rows(0)(c.ColumnName), Double)
                    Case "tagfor_IncrementMax"
                        dButton.IncrementMax = CType(values.Rows(0)(c.ColumnName), Double)
                    Case "tagfor_BitToggleTag"
                        dButton.BitToggleTag = CType(values.Rows(0)(c.ColumnName), String)
                    Case "tagfor_BitTogglePosition"
                        dButton.BitPosition = CType(values.Rows(0)(c.ColumnName), Integer)
                    Case "tagfor_Command"
                        dButton.Command = CType(values.Rows(0)(c.ColumnName), String)
                    Case "dangerous"
                        dButton.Dangerous = CType(values.Rows(0)(c.ColumnName), Boolean)
                    Case "borderstyle"
                        ' Any saved border style also forces a flat button with no border, so the
                        ' border is drawn by the display object and not by the inner Button.
                        dButton.DisplayBorderStyle = CType(values.Rows(0)(c.ColumnName), BorderStyle)
                        dButton.DisplayButton.FlatStyle = FlatStyle.Flat
                        dButton.DisplayButton.FlatAppearance.BorderSize = 0

                    Case "Alignment"
                        dButton.Alignment = CType(values.Rows(0)(c.ColumnName), ContentAlignment)

                    Case "OnBackground"
                        dButton.OnBackGroundColor = System.Drawing.Color.FromArgb(CInt(values.Rows(0)(c.ColumnName)))
                    Case "OnForeground"
                        dButton.OnForeGroundColor = System.Drawing.Color.FromArgb(CInt(values.Rows(0)(c.ColumnName)))
                    Case "OffBackground"
                        dButton.OffBackGroundColor = System.Drawing.Color.FromArgb(CInt(values.Rows(0)(c.ColumnName)))
                    Case "OffForeground"
                        dButton.OffForeGroundColor = System.Drawing.Color.FromArgb(CInt(values.Rows(0)(c.ColumnName)))

                    Case "StyleName"
                        ' The DBNull check repeats the one at the top of the loop. This value
                        ' replaces the control type that was stored in StyleName earlier.
                        If Not IsDBNull(values.Rows(0)("StyleName")) Then dButton.StyleName = CType(values.Rows(0)("StyleName"), String)

                End Select
            End If
        Next

        Return dButton

    End Function

    ''' <summary>
    ''' Applies the result of the tag picker. The base class handles the shared fields first, then
    ''' the button-specific tag columns are read from row 0.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(ByVal values As System.Data.DataTable)
        MyBase.UpdateTagFields(values)


        ' The old write tag and write value are removed from the tag map before the new ones are
        ' assigned, because the setters add the new strings through AddTag.
        dTagMap.Remove(WriteTag)
        dTagMap.Remove(WriteValue)

        ' These columns are cast without any DBNull check, so the picker's row must supply every
        ' "tagfor_" column.
        WriteTag = CType(values.Rows(0)("tagfor_WriteTag"), String)
        WriteValue = CType(values.Rows(0)("tagfor_WriteValue"), String)
        ReadTag = CType(values.Rows(0)("tagfor_ReadTag"), String)
        IncrementMin = CType(values.Rows(0)("tagfor_IncrementMin"), Double)
        IncrementMax = CType(values.Rows(0)("tagfor_IncrementMax"), Double)
        BitToggleTag = CType(values.Rows(0)("tagfor_BitToggleTag"), String)
        BitPosition = CType(values.Rows(0)("tagfor_BitTogglePosition"), Integer)
        Command = CType(values.Rows(0)("tagfor_Command"), String)

    End Sub

    ''' <summary>
    ''' Defines the persisted schema and one default row. The columns are added without a type, and
    ''' the values in the default row must appear in the same order as the columns.
    ''' </summary>
    Public Shared Shadows Function CreationFields() As DataTable

        Dim dtFields As New DataTable("DisplayObject")

        dtFields.Columns.Add("controltype")
        dtFields.Columns.Add("name")
        dtFields.Columns.Add("parent")
        dtFields.Columns.Add("x")
        dtFields.Columns.Add("y")
        dtFields.Columns.Add("zorder")
        dtFields.Columns.Add("width")
        dtFields.Columns.Add("height")
        dtFields.Columns.Add("backgroundcolor")
        dtFields.Columns.Add("foregroundcolor")
        dtFields.Columns.Add("takeparentcolors")
        dtFields.Columns.Add("InFront")
        dtFields.Columns.Add("tags")
        dtFields.Columns.Add("basetextstring")
        dtFields.Columns.Add("font_family")
        dtFields.Columns.Add("font_style")
        dtFields.Columns.Add("font_size")
        dtFields.Columns.Add("buttonmode")
        dtFields.Columns.Add("tagfor_ReadTag")
        dtFields.Columns.Add("tagfor_WriteTag")
        dtFields.Columns.Add("tagfor_WriteValue")
        dtFields.Columns.Add("tagfor_IncrementMin")
        dtFields.Columns.Add("tagfor_IncrementMax")
        dtFields.Columns.Add("tagfor_BitToggleTag")
        dtFields.Columns.Add("tagfor_BitTogglePosition")
        dtFields.Columns.Add("tagfor_Command")
        dtFields.Columns.Add("dangerous")
        dtFields.Columns.Add("borderstyle")


        dtFields.Columns.Add("Alignment")

        dtFields.Columns.Add("OnBackground")
        dtFields.Columns.Add("OnForeground")
        dtFields.Columns.Add("OffBackground")
        dtFields.Columns.Add("OffForeground")

        dtFields.Columns.Add("StyleName")

        'Below added to mirror the defaults for a Button in Form1.
        dtFields.Rows.Add("BeltadorButton", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, Control.DefaultBackColor.ToArgb, Control.DefaultForeColor.ToArgb, False, True, "", "<Default Text>", "Arial", 1, 12, 0, "", "", "", 0, 0, "", 0, "", False, 2, 32, TagHandler.GetInstance.ActiveBackgroundColor.ToArgb, TagHandler.GetInstance.ActiveForegroundColor.ToArgb, TagHandler.GetInstance.InactiveBackgroundColor.ToArgb, TagHandler.GetInstance.InactiveForegroundColor.ToArgb, "BeltadorButton")


        Return dtFields
    End Function

    ''' <summary>
    ''' If called off the UI thread, the same call is queued to the UI thread with BeginInvoke and
    ''' this method returns without waiting, so the text is set asynchronously.
    ''' </summary>
    Private Sub changeText(ByVal str As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(Sub() changeText(str))
        Else
            btnDisplayButton.Text = str
        End If
    End Sub


    ''' <summary>
    ''' Extends the inherited context menu with button items. The inserts use fixed indices 12 to
    ''' 18, so they rely on the base menu still having at least 12 items after the three removals.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        ' The override below already wires this click through its Handles clause. Removing any
        ' handler added with the same delegate keeps it to one call per click.
        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked

        mnuContext.Items.Remove(ToolStripSeparator4)
        mnuContext.Items.Remove(AddNewControlToolStripMenuItem)
        mnuContext.Items.Remove(PasteToolStripMenuItem)


        ' ''''BUTTON TOOL STRIPS
        'font
        Me.mnuFontToolStripMenuItem = New ToolStripMenuItem()
        Me.mnuFontToolStripMenuItem.Name = "mnuFontToolStripMenuItem"
        Me.mnuFontToolStripMenuItem.Text = "Font"


        mnuContext.Items.Insert(12, mnuFontToolStripMenuItem)

        'alignment mode
        Me.mnuAlignmentToolStripMenuItem = New ToolStripMenuItem()
        Me.mnuAlignmentToolStripMenuItem.Name = "mnuAlignmentToolStripMenuItem"
        Me.mnuAlignmentToolStripMenuItem.Text = "Alignment"

        mnuContext.Items.Insert(13, mnuAlignmentToolStripMenuItem)

        'base text
        Me.mnuBaseTextToolStripmenuItem = New ToolStripMenuItem()
        Me.mnuBaseTextToolStripmenuItem.Name = "mnuBaseTextToolStripmenuItem"
        Me.mnuBaseTextToolStripmenuItem.Text = "Base Text"

        mnuContext.Items.Insert(14, mnuBaseTextToolStripmenuItem)


        mnuContext.Items.Insert(15, New ToolStripSeparator)
        'button type
        Me.mnuButtonTypeToolStripMenuItem = New ToolStripMenuItem()
        Me.mnuButtonTypeToolStripMenuItem.Name = "mnuButtonTypeToolStripMenuItem"
        Me.mnuButtonTypeToolStripMenuItem.Text = "Button Mode"

        mnuContext.Items.Insert(16, mnuButtonTypeToolStripMenuItem)

        Me.mnuButtonTypeSingleWriteToolStripMenuItem = New ToolStripMenuItem()
        Me.mnuButtonTypeSingleWriteToolStripMenuItem.Name = "mnuButtonTypeSingleWriteToolStripMenuItem"
        Me.mnuButtonTypeSingleWriteToolStripMenuItem.Text = "Single Write Mode"
        Me.mnuButtonTypeToolStripMenuItem.DropDownItems.Add(mnuButtonTypeSingleWriteToolStripMenuItem)

        Me.mnuButtonTypeIncrementToolStripMenuItem = New ToolStripMenuItem()
        Me.mnuButtonTypeIncrementToolStripMenuItem.Name = "mnuButtonTypeIncrementToolStripMenuItem"
        Me.mnuButtonTypeIncrementToolStripMenuItem.Text = "Increment Mode"
        Me.mnuButtonTypeToolStripMenuItem.DropDownItems.Add(mnuButtonTypeIncrementToolStripMenuItem)

        Me.mnuButtonTypeCommandToolStripMenuItem = New ToolStripMenuItem()
        Me.mnuButtonTypeCommandToolStripMenuItem.Name = "mnuButtonTypeCommandToolStripMenuItem"
        Me.mnuButtonTypeCommandToolStripMenuItem.Text = "Command"
        Me.mnuButtonTypeToolStripMenuItem.DropDownItems.Add(mnuButtonTypeCommandToolStripMenuItem)

        Me.mnuButtonTypeBitToggleToolStripMenuItem = New ToolStripMenuItem()
        Me.mnuButtonTypeBitToggleToolStripMenuItem.Name = "mnuButtonTypeBitToggleToolStripMenuItem"
        Me.mnuButtonTypeBitToggleToolStripMenuItem.Text = "Bit Toggle"
        Me.mnuButtonTypeToolStripMenuItem.DropDownItems.Add(mnuButtonTypeBitToggleToolStripMenuItem)

        Me.mnuButtonTypeLogoutToolStripMenuItem = New ToolStripMenuItem()
        Me.mnuButtonTypeLogoutToolStripMenuItem.Name = "mnuButtonTypeLogoutToolStripMenuItem"
        Me.mnuButtonTypeLogoutToolStripMenuItem.Text = "Operator Logout"
        Me.mnuButtonTypeToolStripMenuItem.DropDownItems.Add(mnuButtonTypeLogoutToolStripMenuItem)


        'dangerous
        Me.mnuButtonDangerousToolStripMenuItem = New ToolStripMenuItem()
        Me.mnuButtonDangerousToolStripMenuItem.Name = "mnuButtonDangerousToolStripMenuItem"
        Me.mnuButtonDangerousToolStripMenuItem.Text = "Dangerous"

        mnuContext.Items.Insert(17, Me.mnuButtonDangerousToolStripMenuItem)
        mnuButtonDangerousToolStripMenuItem.Checked = bDangerous

        mnuContext.Items.Insert(18, New ToolStripSeparator)


        ' The inherited colour submenu is replaced by four entries. Each entry's Tag string
        ' selects which palette colour ColorToolStrip_Click edits.
        ColorToolStripMenuItem.DropDownItems.Clear()
        Dim mnuItm As ToolStripMenuItem
        mnuItm = New ToolStripMenuItem("On Background Color")
        mnuItm.Tag = "OnBackgroundColor"
        AddHandler mnuItm.Click, AddressOf ColorToolStrip_Click
        ColorToolStripMenuItem.DropDownItems.Add(mnuItm)

        mnuItm = New ToolStripMenuItem("On Foreground Color")
        mnuItm.Tag = "OnForegroundColor"
        AddHandler mnuItm.Click, AddressOf ColorToolStrip_Click
        ColorToolStripMenuItem.DropDownItems.Add(mnuItm)

        ColorToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator)
        mnuItm = New ToolStripMenuItem("Off Background Color")
        mnuItm.Tag = "OffBackgroundColor"
        AddHandler mnuItm.Click, AddressOf ColorToolStrip_Click
        ColorToolStripMenuItem.DropDownItems.Add(mnuItm)

        mnuItm = New ToolStripMenuItem("Off Foreground Color")
        mnuItm.Tag = "OffForegroundColor"
        AddHandler mnuItm.Click, AddressOf ColorToolStrip_Click
        ColorToolStripMenuItem.DropDownItems.Add(mnuItm)

        ' One alignment item is created for each ContentAlignment value, with the enum value
        ' stored in Tag. The Alignment setter later matches against this Tag to set the check
        ' mark.
        For Each align As ContentAlignment In System.Enum.GetValues(GetType(ContentAlignment))
            Dim mnu As New ToolStripMenuItem
            mnu.Text = align.ToString
            mnu.Tag = align
            AddHandler mnu.Click, AddressOf AlignmentChange_Clicked
            mnuAlignmentToolStripMenuItem.DropDownItems.Add(mnu)
        Next

        ' Re-applies the current mode so that its menu item becomes checked, now that the items
        ' exist.
        ButtonMode = eButtonMode

    End Sub

    ''' <summary>
    ''' Dispatches on the menu item's Tag string. PickColor receives the current colour and a setter
    ''' lambda that stores the chosen one, and it only takes effect on the next UpdateDisplay.
    ''' </summary>
    Private Sub ColorToolStrip_Click(ByVal sender As ToolStripMenuItem, ByVal e As System.EventArgs)
        If Not sender Is Nothing AndAlso sender.Tag IsNot Nothing Then
            Select Case sender.Tag
                Case "OnBackgroundColor"
                    PickColor(Me.OnBackGroundColor, Sub(c) Me.OnBackGroundColor = c)
                Case "OnForegroundColor"
                    PickColor(Me.OnForeGroundColor, Sub(c) Me.OnForeGroundColor = c)
                Case "OffBackgroundColor"
                    PickColor(Me.OffBackGroundColor, Sub(c) Me.OffBackGroundColor = c)
                Case "OffForegroundColor"
                    PickColor(Me.OffForeGroundColor, Sub(c) Me.OffForeGroundColor = c)
            End Select
        End If
    End Sub

    Private Sub mnuFontToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFontToolStripMenuItem.Click

        ' The dialog is seeded with the current font, so cancelling leaves the font unchanged.
        Me.dlgFont.Font = Me.DisplayButton.Font
        If Me.dlgFont.ShowDialog() = DialogResult.OK Then Me.DisplayButton.Font = Me.dlgFont.Font

    End Sub

    ''' <summary>
    ''' Edits the base text in the shared text selector. The selector is pre-filled with the current
    ''' text, and the new text is applied only when the dialog returns OK.
    ''' </summary>
    Private Sub mnuBaseTextToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuBaseTextToolStripmenuItem.Click
        'Showing Interactive text creation form.

        FormHandler.getInstance().ParseTextSelector.InputText.Text = Me.BaseText
        If FormHandler.getInstance().ParseTextSelector.DisplayDialog(Me) = DialogResult.OK Then
            Me.BaseText = FormHandler.getInstance().ParseTextSelector.InputText.Text
        End If

    End Sub

    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        ' Opens the shared tag picker in Specific mode. Only on OK is its single-row result passed
        ' to UpdateTagFields.
        If FormHandler.getInstance().TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
            Me.UpdateTagFields(FormHandler.getInstance().TagPickerForm.SpecificsResult)
        End If
    End Sub

    Protected Sub mnuButtonTypeIncrementToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuButtonTypeIncrementToolStripMenuItem.Click
        ButtonMode = ButtonModes.Increment
    End Sub

    Protected Sub mnuButtonTypeSingleWriteToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuButtonTypeSingleWriteToolStripMenuItem.Click
        ButtonMode = ButtonModes.SingleWrite

    End Sub

    Protected Sub mnuButtonTypeBitToggleToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuButtonTypeBitToggleToolStripMenuItem.Click
        ButtonMode = ButtonModes.BitToggle
    End Sub

    Protected Sub mnuButtonTypeLogoutToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuButtonTypeLogoutToolStripMenuItem.Click
        ButtonMode = ButtonModes.OperatorLogout
    End Sub

    Protected Sub mnuButtonTypeCommandToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuButtonTypeCommandToolStripMenuItem.Click
        ButtonMode = ButtonModes.Command
    End Sub

    Protected Sub mnuButtonDangerousToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuButtonDangerousToolStripMenuItem.Click
        ' Flips the flag through the property, so the menu check mark follows.
        Me.Dangerous = Not Dangerous
    End Sub

    Private Sub AlignmentChange_Clicked(ByVal sender As ToolStripMenuItem, ByVal e As EventArgs)
        ' The Tag of the clicked item holds the ContentAlignment value set in SetupContextMenu.
        If sender IsNot Nothing Then Me.Alignment = CType(sender.Tag, ContentAlignment)
    End Sub

    Protected Overrides Sub AddAllHandlers()
        MyBase.AddAllHandlers()
        ' The lock and the AdditionalEventsAdded flag make sure the click handler is attached at
        ' most once, even when AddAllHandlers is called repeatedly or from several threads.
        SyncLock EventAddLock
            If Not AdditionalEventsAdded Then
                AddHandler btnDisplayButton.Click, AddressOf DisplayButton_Clicked
                AdditionalEventsAdded = True
            End If
        End SyncLock
    End Sub

    Protected Overrides Sub ClearAllHandlers()
        MyBase.ClearAllHandlers()
        SyncLock EventAddLock
            ' Detaches only if this instance attached the handler, and resets the flag so that a
            ' later AddAllHandlers can attach it again.
            If AdditionalEventsAdded Then
                RemoveHandler btnDisplayButton.Click, AddressOf DisplayButton_Clicked
                AdditionalEventsAdded = False
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Does nothing while the control handler's safety mode is on. Otherwise it applies the
    ''' Dangerous confirmation and then builds and sends the request for the current mode.
    ''' </summary>
    Protected Overridable Sub DisplayButton_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If ControlHandler.GetInstance.SafteyMode = False Then

            If Dangerous Then
                ' For a bit toggle, the confirmation appears only when the toggle would write 1.
                ' For example, if the read tag parses to 1, the write will be 0 and no prompt is
                ' shown.
                If ButtonMode = ButtonModes.BitToggle Then
                    Dim value As Object = RegularExpression.Parse(Me.ReadTag, Nothing)
                    Dim bVal As Boolean = True
                    If (TypeOf value Is Boolean AndAlso CBool(value)) OrElse (IsNumeric(value) AndAlso value = 1) Then
                        bVal = False
                    End If
                    ' Answering anything other than OK returns before any request is sent.
                    If bVal Then If Not (New PromptForm).ShowPrompt("This Button Was Marked As Dangerous, Click 'OK' to Continue Executing.", "Dangerous Button Acknowledgement", PromptForm.PromptType.OK_Cancel, PromptForm.PromptThemes.Warning).Result() = DialogResult.OK Then Return
                Else
                    If Not (New PromptForm).ShowPrompt("This Button Was Marked As Dangerous, Click 'OK' to Continue Executing.", "Dangerous Button Acknowledgement", PromptForm.PromptType.OK_Cancel, PromptForm.PromptThemes.Warning).Result() = DialogResult.OK Then Return
                End If
            End If
            Select Case Me.ButtonMode
                Case ButtonModes.SingleWrite
                    ' The write tag and value are joined unchanged as a key and value pair. For
                    ' example, tag "T1" with value "5" sends "GET /Write?WriteStyle=KEYPAIR&T1=5".
                    DSEConnectionHandler.getInstance("localhost", 19336).Write("GET /Write?WriteStyle=KEYPAIR&" & Me.sWriteTag & "=" & Me.sWriteValue)
                Case ButtonModes.Increment
                    'make sure the tag is in the list of tags to monitor
                    If Me.dTagMap.Keys.Contains(Me.sWriteTag) AndAlso IsNumeric(CStr(Me.dTagMap(Me.sWriteTag))) = True Then
                        Dim newVal As Double
                        Try
                            ' Adds the step and clamps the result. For example, a current value of
                            ' 8 with step "5" and a maximum of 10 gives 13, which is clamped to
                            ' 10. A negative step with a minimum of 0 clamps at 0. If a conversion
                            ' fails, the exception is caught and nothing is sent.
                            newVal = CDbl(Me.dTagMap(Me.sWriteTag)) + CDbl(Me.sWriteValue)
                            If newVal < Me.dIncMin Then newVal = Me.dIncMin
                            If newVal > Me.dIncMax Then newVal = Me.dIncMax

                            DSEConnectionHandler.getInstance("localhost", 19336).Write("GET /Write?WriteStyle=KEYPAIR&" & Me.sWriteTag & "=" & CStr(newVal))
                        Catch ex As Exception

                        End Try
                    End If

                Case ButtonModes.Command
                    Dim sbCommand As New StringBuilder

                    ' A "MANOP::" prefix sends nothing over the connection and instead asks for
                    ' the named manual operation to be shown. Replace removes every occurrence of
                    ' the prefix, not just the leading one.
                    If Me.sCommand.StartsWith("MANOP::") Then
                        ManualOperationHandler.getInstance.RequestUserInitiatedManOpShow(Me.sCommand.Replace("MANOP::", ""))
                        Exit Sub
                    End If

                    ' Commands that already begin with "GET /" are sent unchanged. Others get the
                    ' prefix, so "Reset" becomes "GET /Reset".
                    If Me.sCommand.StartsWith("GET /") Then
                        sbCommand.Append(Me.sCommand)
                    Else
                        sbCommand.Append(Me.sCommandBase)
                        sbCommand.Append(Me.sCommand)
                    End If

                    DSEConnectionHandler.getInstance("localhost", 19336).Write(sbCommand.ToString)
                Case ButtonModes.BitToggle
                    ' The current state is read from ReadTag, not from BitToggleTag. The read tag
                    ' must therefore reflect the bit being toggled for the direction to be right.
                    Dim value As Object = RegularExpression.Parse(Me.ReadTag, Nothing)
                    Dim bVal As Boolean = True

                    Dim sb As New System.Text.StringBuilder
                    If (TypeOf value Is Boolean AndAlso CBool(value)) OrElse (IsNumeric(value) AndAlso value = 1) Then
                        bVal = False
                    End If

                    sb.Append(Me.sBitToggleCommandBase)
                    sb.Append("Tag=")
                    sb.Append(Me.sBitToggleTag)
                    sb.Append("&Value=")
                    ' Writes the opposite of the current state. An on state (True or 1) sends 0,
                    ' and anything else sends 1.
                    If bVal Then
                        sb.Append("1")
                    Else
                        sb.Append("0")
                    End If
                    ' Position 0 leaves out the BitPos parameter. For example, tag "B" currently
                    ' off with position 3 sends "GET /BitWrite?Tag=B&Value=1&BitPos=3".
                    If Me.iBitPos <> 0 Then
                        sb.Append("&BitPos=")
                        sb.Append(Me.iBitPos)
                    End If
                    DSEConnectionHandler.getInstance("localhost", 19336).Write(sb.ToString)

                Case ButtonModes.OperatorLogout
                    ' Logs out the current operator through the control handler's operator box. No
                    ' request is sent over the connection in this mode.
                    ControlHandler.GetInstance.OperatorBox.Logout()
            End Select
        End If
    End Sub

#End Region

End Class
