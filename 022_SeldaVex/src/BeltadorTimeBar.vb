' Shows a label whose text is the current local date and time, refreshed every half second, and
' lets it be saved to and rebuilt from a one-row DataTable. The constructor starts a timer whose
' Elapsed event drives UpdateDisplay. Save writes layout, colors and font under fixed column
' names, and the shared Create reads those same names back into a new instance. CreationFields
' supplies a column set with default values, and the inherited context menu is trimmed after the
' base class builds it.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Timers

Public Class BeltadorTimeBar
    Inherits BeltadorLabel

    Protected WithEvents updateTimer As Timers.Timer

    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bPasteable = False

        ' The interval is in milliseconds, so the shown time changes at most 500 ms after the
        ' clock's second rolls over.
        updateTimer = New Timers.Timer(500)
        ' With the control as synchronizing object, Elapsed is marshalled onto the UI thread.
        ' Without it, the handler would run on a thread-pool thread and change the control's text
        ' from there.
        updateTimer.SynchronizingObject = Me
        updateTimer.Enabled = True

        ' Fills the text at once, so the label does not stay blank until the first tick.
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' The "F" format is the culture's full date and long time pattern, so the text width depends
    ''' on the current culture and date.
    ''' </summary>
    Protected Overloads Overrides Sub UpdateDisplay() Handles updateTimer.Elapsed
        changeText(System.DateTime.Now.ToString("F"))
    End Sub

#Region "Control Creation and Deserialization"
    Public Overrides Function Save() As DataTable
        Dim dt As DataTable
        ' The table comes from BeltadorMessage.CreationFields, so every column set below must
        ' exist there, or SetField throws.
        dt = BeltadorMessage.CreationFields()
        dt.Rows(0).SetField("controltype", "BeltadorTimeBar")
        dt.Rows(0).SetField("name", Me.Name)
        dt.Rows(0).SetField("parent", Me.ParentDisplayObject.Name)
        dt.Rows(0).SetField("x", Me.Location.X)
        dt.Rows(0).SetField("y", Me.Location.Y)
        dt.Rows(0).SetField("zorder", Me.ZOrder)
        dt.Rows(0).SetField("width", Me.Width)
        dt.Rows(0).SetField("height", Me.Height)
        dt.Rows(0).SetField("InFront", Me.InFront)
        dt.Rows(0).SetField("backgroundcolor", Me.BackgroundColor.ToArgb())
        dt.Rows(0).SetField("foregroundcolor", Me.ForegroundColor.ToArgb())
        dt.Rows(0).SetField("takeparentcolors", Me.TakeParentColors)
        dt.Rows(0).SetField("borderstyle", CInt(Me.DisplayBorderStyle))
        dt.Rows(0).SetField("font_family", Me.TextFont.FontFamily.Name)
        dt.Rows(0).SetField("font_style", CInt(Me.TextFont.Style))
        dt.Rows(0).SetField("font_size", Me.TextFont.Size)
        dt.Rows(0).SetField("Alignment", CInt(Me.Alignment))
        dt.Rows(0).SetField("StyleName", StyleName)
        dt.Rows(0).SetField("AutoSizeFont", AutoSizeFont)
        Return dt
    End Function

    'Needed for deserializing control
    Public Shared Shadows Function Create(ByVal values As DataTable) As DisplayObject
        Dim newControl As New BeltadorTimeBar
        newControl.StyleName = values.Rows(0).Item("controltype")
        newControl.Name = values.Rows(0).Item("name")
        ' The parent is found by name through the ControlHandler instance, so the saved name must
        ' match a display object it can return.
        newControl.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(CStr(values.Rows(0).Item("parent")))
        newControl.Location = New Point(values.Rows(0).Item("x"), values.Rows(0).Item("y"))
        newControl.ZOrder = values.Rows(0).Item("zorder")
        newControl.Width = values.Rows(0).Item("width")
        newControl.Height = values.Rows(0).Item("height")
        newControl.InFront = values.Rows(0).Item("InFront")
        newControl.BackgroundColor = Color.FromArgb(CType(values.Rows(0).Item("backgroundcolor"), Integer))
        newControl.ForegroundColor = Color.FromArgb(CType(values.Rows(0).Item("foregroundcolor"), Integer))
        newControl.TakeParentColors = values.Rows(0).Item("takeparentcolors")
        newControl.DisplayBorderStyle = values.Rows(0).Item("borderstyle")
        newControl.TextFont = New Font(values.Rows(0).Item("font_family").ToString, CType(values.Rows(0).Item("font_size"), Single), CType(values.Rows(0).Item("font_style"), FontStyle))
        If Not IsDBNull(values.Rows(0).Item("StyleName")) Then newControl.StyleName = CStr(values.Rows(0).Item("StyleName"))
        If values.Columns.Contains("Alignment") AndAlso Not IsDBNull(values.Rows(0).Item("Alignment")) Then newControl.Alignment = (values.Rows(0).Item("Alignment"))
        If values.Columns.Contains("AutoSizeFont") AndAlso Not IsDBNull(values.Rows(0).Item("AutoSizeFont")) Then newControl.AutoSizeFont = (values.Rows(0).Item("AutoSizeFont"))
        Return newControl
    End Function

    Public Shared Shadows Function CreationFields() As DataTable
        ' No column type is given, so each column holds strings. Create turns them back into
        ' numbers, colors and enums through VB conversions.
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
        dt.Columns.Add("backgroundcolor")
        dt.Columns.Add("foregroundcolor")
        dt.Columns.Add("takeparentcolors")
        dt.Columns.Add("borderstyle")
        dt.Columns.Add("font_family")
        dt.Columns.Add("font_style")
        dt.Columns.Add("font_size")
        dt.Columns.Add("Alignment")
        dt.Columns.Add("StyleName")
        dt.Columns.Add("AutoSizeFont")
        ' The array values map to the columns by position, so any column added above needs a value
        ' at the same index here.
        dt.Rows.Add(New Object() {"BeltadorTimeBar", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, DefaultBackColor.ToArgb(), DefaultForeColor.ToArgb(), False, 2, "Arial", 1, 12, 32, "BeltadorTimeBar", False})
        Return dt
    End Function
#End Region

#Region "Additional Context Menu"
    Public Overrides Sub SetupContextMenu()
        ' The base call has to come first, because the items removed below are created there.
        MyBase.SetupContextMenu()

        ' Tags not allowed on a time bar
        mnuContext.Items.Remove(mnuTagPickerToolStripMenuItem)

        ' Actual messages not allowed on a time bar
        mnuContext.Items.Remove(mnuBaseTextToolStripmenuItem)

        ' Tags not allowed on a time bar
        mnuContext.Items.Remove(ToolStripSeparator1)
    End Sub
#End Region

End Class
