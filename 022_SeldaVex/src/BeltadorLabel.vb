' Keeps a template text and a docked label that shows it with its tag inserts resolved.
' UpdateDisplay, the base's refresh hook, parses the template, and changeText moves the result to
' the UI thread and updates the label only when the text differs. With AutoSizeFont on, FitFont
' chooses the largest font size that fits each time the text or the label size changes. Save
' writes every setting into the one-row table that CreationFields lays out, and Create reads such
' a row back, setting BaseText last. SetupContextMenu adds text, font, auto-size and alignment
' items whose handlers go through the same properties.
Imports System.Text

''' <summary>
''' Text display object: shows its BaseText with each %%tag%% insert replaced by the tag's value
''' (RegularExpression.ParseDisplayText), refreshed as the tag values change. The base of the message,
''' multistate, time bar and work order displays.
''' </summary>
Public Class BeltadorLabel
    Inherits ReadDisplayObject

    ''' <summary>
    ''' The template with its %%tag%% inserts unresolved; DisplayLabel.Text holds the resolved
    ''' result.
    ''' </summary>
    Protected sTextBase As String = ""
    Private bAutoSizeFont As Boolean = False

    Friend WithEvents DisplayLabel As AntiAliasedLabel
    ''' <summary>
    ''' The menu items stay Nothing until SetupContextMenu runs, which is why the Alignment and
    ''' AutoSizeFont setters test them first.
    ''' </summary>
    Friend WithEvents mnuBaseTextToolStripmenuItem As ToolStripMenuItem
    Friend WithEvents mnuFontToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuAutoSizeFontMenuItem As ToolStripMenuItem
    Friend WithEvents mnuAlignmentToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' One dialog per object, reused on every Font menu click.
    ''' </summary>
    Protected dlgFont As New FontDialog()

    Public Sub New()
        ' DisplayPanel comes from the base class, so InitializeComponent has to run after the base
        ' constructor.
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.DisplayLabel = New AntiAliasedLabel()
        Me.DisplayPanel.SuspendLayout()
        Me.SuspendLayout()
        Me.DisplayLabel.Dock = DockStyle.Fill
        Me.DisplayLabel.Name = "DisplayLabel"
        Me.DisplayLabel.TextAlign = ContentAlignment.MiddleCenter
        Me.DisplayLabel.Font = New Font("Arial", 12, FontStyle.Bold)
        Me.DisplayLabel.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Me.DisplayPanel.Controls.Add(Me.DisplayLabel)
        Me.AutoScaleMode = AutoScaleMode.None
        Me.Name = "BeltadorLabel"
        Me.DisplayPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

#Region "Properties"
    Public Property BaseText() As String
        Get
            Return sTextBase
        End Get
        Set(ByVal value As String)
            sTextBase = value
            ' Changing the template refreshes the shown text at once.
            UpdateDisplay()
        End Set
    End Property

    Public Overrides Property TextFont() As Font
        Get
            Return DisplayLabel.Font
        End Get
        Set(value As Font)
            ' With AutoSizeFont on, FitFont later replaces only the size, so the family and style
            ' set here are kept.
            DisplayLabel.Font = value
        End Set
    End Property

    Public Overrides Property Alignment As ContentAlignment
        Get
            Return DisplayLabel.TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            DisplayLabel.TextAlign = value
            If mnuAlignmentToolStripMenuItem IsNot Nothing Then
                For Each itm As ToolStripMenuItem In mnuAlignmentToolStripMenuItem.DropDownItems
                    ' Tag holds a boxed ContentAlignment, so Equals compares values; exactly one
                    ' item ends up checked.
                    itm.Checked = value.Equals(itm.Tag)
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' When set, the font size follows the label's size so the text fills it.
    ''' </summary>
    Public Property AutoSizeFont As Boolean
        Get
            Return bAutoSizeFont
        End Get
        Set(value As Boolean)
            bAutoSizeFont = value
            If mnuAutoSizeFontMenuItem IsNot Nothing Then mnuAutoSizeFontMenuItem.Checked = value
            ' FitFont returns at once when the flag is off, so turning it off keeps the last
            ' fitted size.
            FitFont()
        End Set
    End Property

    Public Overrides Property BackgroundColor() As System.Drawing.Color
        Get
            Return MyBase.BackgroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackgroundColor = value
            ' The null check lets the colour be stored even before the label exists.
            If DisplayLabel IsNot Nothing Then DisplayLabel.BackColor = value
        End Set
    End Property

    Public Overrides Property ForegroundColor() As System.Drawing.Color
        Get
            Return MyBase.ForegroundColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.ForegroundColor = value
            If DisplayLabel IsNot Nothing Then DisplayLabel.ForeColor = value
        End Set
    End Property
#End Region

#Region "Display"
    Protected Overrides Sub UpdateDisplay()
        changeText(RegularExpression.ParseDisplayText(sTextBase))
    End Sub

    Protected Sub changeText(ByVal str As String)
        If Me.InvokeRequired Then
            ' From another thread the call is queued and returns at once; on the UI thread it runs
            ' again and takes the other branch.
            Me.BeginInvoke(Sub() changeText(str))
        ElseIf DisplayLabel.Text <> str Then
            DisplayLabel.Text = str
            FitFont()
        End If
    End Sub

    Private Sub FitFont()
        If Not bAutoSizeFont OrElse DisplayLabel Is Nothing OrElse String.IsNullOrEmpty(DisplayLabel.Text) Then Return
        ' A zero-sized label would make every trial size fail, so fitting waits until the label
        ' has a size.
        If DisplayLabel.Width <= 0 OrElse DisplayLabel.Height <= 0 Then Return
        ' The largest whole size whose text still fits inside the label.
        Dim size As Single = 6
        ' Each pass tests size+1. If sizes 7 to 14 fit and 15 is too wide, the loop ends with size
        ' 14. If 7 already fails, size stays at 6 even if 6 overflows; the search stops at 200.
        While size < 200
            ' Using disposes each trial font after it is measured.
            Using f As New Font(DisplayLabel.Font.FontFamily, size + 1, DisplayLabel.Font.Style)
                Dim measured = TextRenderer.MeasureText(DisplayLabel.Text, f)
                If measured.Width > DisplayLabel.Width OrElse measured.Height > DisplayLabel.Height Then Exit While
            End Using
            size += 1
        End While
        ' A new font is made only when the fitted size differs from the current one.
        If DisplayLabel.Font.Size <> size Then DisplayLabel.Font = New Font(DisplayLabel.Font.FontFamily, size, DisplayLabel.Font.Style)
    End Sub

    Private Sub DisplayLabel_SizeChanged(sender As Object, e As EventArgs) Handles DisplayLabel.SizeChanged
        ' Resizing the object resizes the docked label, which refits the font.
        FitFont()
    End Sub
#End Region

#Region "Control Creation and Deserialization"
    Public Overrides Function Save() As DataTable
        ' Starts from the default row and overwrites every column. Colours go in as ARGB integers
        ' and enums as integers.
        Dim dt As DataTable = CreationFields()
        dt.Rows(0).SetField("controltype", "BeltadorLabel")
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
        Dim tags As New StringBuilder
        ' Each tag is followed by ";", so tags A and B give "A;B;".
        For Each tag As String In dTagMap.Keys.ToList
            tags.Append(tag & ";")
        Next
        dt.Rows(0).SetField("tags", tags.ToString)
        dt.Rows(0).SetField("basetextstring", Me.BaseText)
        dt.Rows(0).SetField("font_family", Me.TextFont.FontFamily.Name)
        dt.Rows(0).SetField("font_style", CInt(Me.TextFont.Style))
        dt.Rows(0).SetField("font_size", Me.TextFont.Size)
        dt.Rows(0).SetField("Alignment", CInt(Me.Alignment))
        dt.Rows(0).SetField("StyleName", Me.StyleName)
        dt.Rows(0).SetField("AutoSizeFont", Me.AutoSizeFont)
        Return dt
    End Function

    Public Shared Shadows Function Create(ByVal values As DataTable) As DisplayObject
        Dim newControl As New BeltadorLabel
        ' controltype gives the initial style name; a stylename column later in the loop replaces
        ' it.
        newControl.StyleName = CStr(values.Rows(0)("controltype"))
        ' Columns missing from the table or holding DBNull keep the defaults.
        For Each c As DataColumn In values.Columns
            Dim v As Object = values.Rows(0)(c.ColumnName)
            If TypeOf v Is DBNull Then Continue For
            ' Matching on the lowercased name lets the mixed-case columns Save writes, such as
            ' "InFront" and "Alignment", reach their cases.
            Select Case c.ColumnName.ToLower
                Case "name"
                    newControl.Name = CStr(v)
                Case "parent"
                    ' The parent is looked up by name, so it has to exist before this object is
                    ' created.
                    newControl.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(CStr(v))
                Case "x"
                    ' x and y each keep the other coordinate, so the column order does not matter.
                    newControl.Location = New Point(CInt(v), newControl.Location.Y)
                Case "y"
                    newControl.Location = New Point(newControl.Location.X, CInt(v))
                Case "zorder"
                    newControl.ZOrder = CInt(v)
                Case "width"
                    newControl.Width = CInt(v)
                Case "height"
                    newControl.Height = CInt(v)
                Case "infront"
                    newControl.InFront = CBool(v)
                Case "backgroundcolor"
                    newControl.BackgroundColor = Color.FromArgb(CInt(v))
                Case "foregroundcolor"
                    newControl.ForegroundColor = Color.FromArgb(CInt(v))
                Case "takeparentcolors"
                    newControl.TakeParentColors = CBool(v)
                Case "borderstyle"
                    newControl.DisplayBorderStyle = CType(CInt(v), BorderStyle)
                Case "tags"
                    ' RemoveEmptyEntries drops the empty piece after the trailing ";", so "A;B;"
                    ' adds A and B.
                    For Each s As String In CStr(v).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                        newControl.AddTag(s)
                    Next
                Case "font_family"
                    ' The font is built here from three columns; font_size and font_style must be
                    ' present and not DBNull, or the conversion throws.
                    newControl.TextFont = New Font(CStr(v), CSng(values.Rows(0)("font_size")), CType(CInt(values.Rows(0)("font_style")), FontStyle))
                Case "alignment"
                    newControl.Alignment = CType(CInt(v), ContentAlignment)
                Case "stylename"
                    newControl.StyleName = CStr(v)
                Case "autosizefont"
                    ' Setting this before BaseText means the fit runs again once the text is set.
                    newControl.AutoSizeFont = CBool(v)
            End Select
        Next
        ' Set last, so the inserts resolve against the tags added above.
        If values.Columns.Contains("basetextstring") AndAlso Not IsDBNull(values.Rows(0)("basetextstring")) Then
            newControl.BaseText = CStr(values.Rows(0)("basetextstring"))
        End If
        Return newControl
    End Function

    Public Shared Shadows Function CreationFields() As DataTable
        ' Columns added by name alone are String columns, so every value Save writes is stored as
        ' text, and Create converts it back with CInt, CBool and CSng.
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
        dt.Columns.Add("tags")
        dt.Columns.Add("basetextstring")
        dt.Columns.Add("font_family")
        dt.Columns.Add("font_style")
        dt.Columns.Add("font_size")
        dt.Columns.Add("Alignment")
        dt.Columns.Add("StyleName")
        dt.Columns.Add("AutoSizeFont")
        ' Save overwrites every value. Alignment 32 is ContentAlignment.MiddleCenter and
        ' font_style 1 is FontStyle.Bold, which match InitializeComponent.
        dt.Rows.Add("BeltadorLabel", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, Control.DefaultBackColor.ToArgb, Control.DefaultForeColor.ToArgb, False, 2, "", "<Default Text>", "Arial", 1, 12, 32, "BeltadorLabel", False)
        Return dt
    End Function
#End Region

#Region "Context Menu"
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        Me.mnuBaseTextToolStripmenuItem = New ToolStripMenuItem With {.Name = "mnuBaseTextToolStripmenuItem", .Text = "Text"}
        Me.mnuFontToolStripMenuItem = New ToolStripMenuItem With {.Name = "mnuFontToolStripMenuItem", .Text = "Font"}
        Me.mnuAutoSizeFontMenuItem = New ToolStripMenuItem With {.Name = "mnuAutoSizeFontMenuItem", .Text = "Auto Size Font", .Checked = bAutoSizeFont}
        ' The fixed positions 12 to 15 assume the base menu already holds at least 12 items;
        ' otherwise Insert throws ArgumentOutOfRangeException.
        Me.mnuContext.Items.Insert(12, Me.mnuBaseTextToolStripmenuItem)
        Me.mnuContext.Items.Insert(13, Me.mnuFontToolStripMenuItem)
        Me.mnuContext.Items.Insert(14, Me.mnuAutoSizeFontMenuItem)

        Me.mnuAlignmentToolStripMenuItem = New ToolStripMenuItem With {.Name = "mnuAlignmentToolStripMenuItem", .Text = "Alignment"}
        ' One item per ContentAlignment value, with that value in Tag; a click sets Alignment,
        ' whose setter moves the check mark.
        For Each a As ContentAlignment In [Enum].GetValues(GetType(ContentAlignment))
            Dim mnu As New ToolStripMenuItem With {.Text = a.ToString, .Tag = a, .Checked = (a = Me.Alignment)}
            AddHandler mnu.Click, Sub(sender As Object, e As EventArgs) Me.Alignment = CType(CType(sender, ToolStripMenuItem).Tag, ContentAlignment)
            Me.mnuAlignmentToolStripMenuItem.DropDownItems.Add(mnu)
        Next
        Me.mnuContext.Items.Insert(15, Me.mnuAlignmentToolStripMenuItem)
    End Sub

    Private Sub mnuBaseTextToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuBaseTextToolStripmenuItem.Click
        ' The text and tag picker lists this label's tags; Cancel keeps the current text.
        FormHandler.getInstance.TextTagPickerForm.DisplayText = Me.BaseText
        ' BaseText is set only on OK, so the display refreshes only then.
        If FormHandler.getInstance.TextTagPickerForm.DisplayDialog(Me) = DialogResult.OK Then Me.BaseText = FormHandler.getInstance.TextTagPickerForm.DisplayText
    End Sub

    Private Sub mnuFontToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFontToolStripMenuItem.Click
        ' The dialog opens on the current font; Cancel leaves it unchanged.
        dlgFont.Font = Me.TextFont
        If dlgFont.ShowDialog() = DialogResult.OK Then Me.TextFont = dlgFont.Font
    End Sub

    Private Sub mnuAutoSizeFontMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAutoSizeFontMenuItem.Click
        ' Going through the property keeps the check mark and the font fitting in step.
        Me.AutoSizeFont = Not Me.AutoSizeFont
    End Sub
#End Region

End Class
