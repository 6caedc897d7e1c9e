' Defines a label display object whose text, background color and foreground color each come from
' a named tag, and which writes itself to and rebuilds itself from a one-row DataTable. Setting
' any of the three tag properties updates the shared tag map. UpdateDisplay then reads the message
' through RegularExpression.Parse and the two colors through TagHandler, and applies them only
' when all three are present. Save fills the row laid out by CreationFields, Create reads such a
' row back, and the tag picker menu feeds its result table through UpdateTagFields, which resets
' the tags and redraws.
Imports SeldaVex.TorveTro
Imports System.Data.SqlClient
Imports System.Text

Public Class BeltadorMessage
    Inherits BeltadorLabel

    Public Sub New()
        InitializeComponent()
        bPasteable = False
        DisplayLabel.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
    End Sub

	'********************************************************************************
	'These need to be made serializeable for the save file
	Dim sMessageTag As String = ""
    Public Property MessageTag As String
        Get
            Return sMessageTag
        End Get
        Set(ByVal val As String)
            ' The old tag key is removed before the new one is added, so a changed tag does not
            ' leave its old name in the map, unless another tag property still uses it.
            RemoveUnsharedTag(sMessageTag)
            sMessageTag = val
            AddTag(sMessageTag)
        End Set
    End Property
    Dim sBackgroundTag As String = ""

    Public Property BackgroundTag As String
        Get
            Return sBackgroundTag
        End Get
        Set(ByVal val As String)
            RemoveUnsharedTag(sBackgroundTag)
            sBackgroundTag = val
            AddTag(sBackgroundTag)
        End Set
    End Property
    Dim sForegroundTag As String = ""

    Public Property ForegroundTag As String
        Get
            Return sForegroundTag
        End Get
        Set(ByVal val As String)
            RemoveUnsharedTag(sForegroundTag)
            sForegroundTag = val
            AddTag(sForegroundTag)
        End Set
    End Property
    Protected Overrides ReadOnly Property TagFields As String()
        Get
            Return {sMessageTag, sBackgroundTag, sForegroundTag}
        End Get
    End Property
    '********************************************************************************

    Protected Overrides Sub UpdateDisplay()
        ' The fields start as empty strings, so this check only skips the update when a setter was
        ' given Nothing.
        If sBackgroundTag IsNot Nothing AndAlso sMessageTag IsNot Nothing AndAlso sForegroundTag IsNot Nothing Then
            Dim message = RegularExpression.Parse(sMessageTag, Nothing)
            Dim background = TagHandler.GetInstance().GetValueForTag(sBackgroundTag)
            Dim foreground = TagHandler.GetInstance().GetValueForTag(sForegroundTag)
            ' If either color tag gives a value that is not a Color, nothing is applied, and the
            ' label keeps its previous colors and text rather than showing a partial update.
            If message IsNot Nothing AndAlso background IsNot Nothing AndAlso foreground IsNot Nothing AndAlso TypeOf (background) Is Color AndAlso TypeOf (foreground) Is Color Then
                Me.BackgroundColor = CType(background, System.Drawing.Color)
                Me.ForegroundColor = CType(foreground, System.Drawing.Color)
                Me.changeText(message)
            End If
        End If
    End Sub

	Overrides Function Save() As DataTable
		' Save starts from the one default row that CreationFields builds and overwrites every
		' column, so the column names written here must match the ones Create reads.
		Dim dt As DataTable = CreationFields()
		dt.Rows(0).SetField("controltype", "BeltadorMessage")
		dt.Rows(0).SetField("name", Me.Name)
		dt.Rows(0).SetField("parent", parentDisplayObject.Name)
		dt.Rows(0).SetField("x", Me.Location.X)
		dt.Rows(0).SetField("y", Me.Location.Y)
		dt.Rows(0).SetField("zorder", Me.zOrder)
		dt.Rows(0).SetField("width", Me.Width)
		dt.Rows(0).SetField("height", Me.Height)
		dt.Rows(0).SetField("InFront", Me.InFront)
		' Colors are stored as ARGB integers, for example Color.Red gives -65536, and Create turns
		' them back with Color.FromArgb.
		dt.Rows(0).SetField("backgroundcolor", Me.BackgroundColor.ToArgb())
		dt.Rows(0).SetField("foregroundcolor", Me.ForegroundColor.ToArgb())
		dt.Rows(0).SetField("takeparentcolors", Me.TakeParentColors)
		dt.Rows(0).SetField("borderstyle", CInt(Me.DisplayBorderStyle))
		' Every key is followed by a separator, so tags A and B give "A;B;", and Create drops the
		' trailing empty piece when it splits.
		Dim tagList As New System.Text.StringBuilder
		For Each tag As String In dTagMap.Keys.ToList
			tagList.Append(tag + ";")
		Next
		dt.Rows(0).SetField("tags", tagList.ToString)
		dt.Rows(0).SetField("tagfor_MessageTag", sMessageTag)
		dt.Rows(0).SetField("tagfor_MessageBackgroundTag", sBackgroundTag)
		dt.Rows(0).SetField("tagfor_MessageForegroundTag", sForegroundTag)
		dt.Rows(0).SetField("font_family", Me.TextFont.FontFamily.Name)
        dt.Rows(0).SetField("font_style", CInt(Me.TextFont.Style))
        dt.Rows(0).SetField("font_size", Me.TextFont.Size)
        dt.Rows(0).SetField("Alignment", CInt(Me.Alignment))
        dt.Rows(0).SetField("StyleName", Me.StyleName)
		dt.Rows(0).SetField("AutoSizeFont", Me.AutoSizeFont)


		Return dt
	End Function

	Public Shared Function Create(ByVal values As System.Data.DataTable) As seldavex.DisplayObject
		Dim new_dom As New BeltadorMessage()
		' StyleName first takes the control type as a fallback and is replaced below only when the
		' StyleName cell is not DBNull.
		new_dom.StyleName = values.Rows(0)("controltype")
		new_dom.Name = values.Rows(0)("name")
        new_dom.ParentDisplayObject = ControlHandler.GetInstance().GetDisplayObject(CStr(values.Rows(0)("parent")))
		new_dom.Location = New Point(values.Rows(0)("x"), values.Rows(0)("y"))
		new_dom.ZOrder = values.Rows(0)("zorder")
		new_dom.Width = values.Rows(0)("width")
		new_dom.Height = values.Rows(0)("height")
		new_dom.InFront = values.Rows(0)("InFront")
		new_dom.BackgroundColor = System.Drawing.Color.FromArgb(values.Rows(0)("backgroundcolor"))
		new_dom.ForegroundColor = System.Drawing.Color.FromArgb(values.Rows(0)("foregroundcolor"))
		new_dom.TakeParentColors = values.Rows(0)("takeparentcolors")
        new_dom.DisplayBorderStyle = CType(values.Rows(0)("borderstyle"), System.Windows.Forms.BorderStyle)
        If Not IsDBNull(values.Rows(0)("StyleName")) Then
            new_dom.StyleName = CStr(values.Rows(0)("StyleName"))
        End If
		Dim tags_array As String()
		Try
			' A DBNull tags cell makes CStr throw InvalidCastException, which the catch turns into
			' an empty tag list.
			tags_array = CStr(values.Rows(0)("tags")).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
		Catch e As InvalidCastException
			tags_array = {}
		End Try
		For Each tag As String In tags_array
            new_dom.AddTag(tag)
        Next

		' The three tag properties are set after the saved tag list is loaded, so each setter's
		' remove and add steps run against a map that already holds the saved keys.
		new_dom.MessageTag = values.Rows(0)("tagfor_MessageTag")
		new_dom.BackgroundTag = values.Rows(0)("tagfor_MessageBackgroundTag")
        new_dom.ForegroundTag = values.Rows(0)("tagfor_MessageForegroundTag")

        ' The columns hold strings, so the font size and style depend on implicit conversion to
        ' Single and FontStyle here.
        new_dom.TextFont = New Font(values.Rows(0)("font_family").ToString, values.Rows(0)("font_size"), CType(values.Rows(0)("font_style"), FontStyle))

        ' Tables without the Alignment or AutoSizeFont column, or with DBNull in them, still load.
        ' The control keeps its own values for those settings.
        If values.Columns.Contains("Alignment") AndAlso Not IsDBNull(values.Rows(0)("Alignment")) Then
            new_dom.Alignment = CType(values.Rows(0)("Alignment"), ContentAlignment)
        End If
        If values.Columns.Contains("AutoSizeFont") AndAlso Not IsDBNull(values.Rows(0)("AutoSizeFont")) Then
            new_dom.AutoSizeFont = values.Rows(0)("AutoSizeFont")
        End If

        Return new_dom
	End Function

    Public Shared Function CreationFields() As DataTable
        ' Columns are added without a data type, so they are String columns. The default row's
        ' numbers and booleans are stored as text, and Create converts them back.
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

        dt.Columns.Add("tagfor_MessageTag")
        dt.Columns.Add("tagfor_MessageBackgroundTag")
        dt.Columns.Add("tagfor_MessageForegroundTag")

        dt.Columns.Add("font_family")
        dt.Columns.Add("font_style")
        dt.Columns.Add("font_size")
        dt.Columns.Add("Alignment")
        dt.Columns.Add("StyleName")
        dt.Columns.Add("AutoSizeFont")

        ' The values must follow the column order above, 23 in all. The tag names sMessage,
        ' sBackground and sForeground are the defaults a new message starts with.
        dt.Rows.Add(New Object() {"BeltadorMessage", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, System.Windows.Forms.Control.DefaultBackColor.ToArgb, System.Windows.Forms.Control.DefaultForeColor.ToArgb, False, 2, "", "sMessage", "sBackground", "sForeground", "Arial", CInt(FontStyle.Bold), 12, CInt(ContentAlignment.MiddleCenter), "BeltadorMessage", False})
        Return dt
    End Function

	Public Overrides Sub UpdateTagFields(ByVal values As DataTable)
        ' Each setter removes the old name and adds the new one before UpdateDisplay reads the
        ' three fields. The redraw therefore sees all three new tags together.
        MessageTag = values.Rows(0)("tagfor_MessageTag")
        BackgroundTag = values.Rows(0)("tagfor_MessageBackgroundTag")
        ForegroundTag = values.Rows(0)("tagfor_MessageForegroundTag")
        UpdateDisplay()
    End Sub

    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked
        mnuContext.Items.Remove(ColorToolStripMenuItem)
        mnuContext.Items.Remove(mnuBaseTextToolStripmenuItem)
        ' The index counts menu positions after the two Remove calls above, so reordering these
        ' lines or changing the base menu changes which item is dropped.
        mnuContext.Items.RemoveAt(13)
    End Sub

    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        ' Specific mode returns a table whose three tagfor_ columns UpdateTagFields reads. Any
        ' result other than OK leaves the current tags unchanged.
        Dim dr = FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific)
        If dr = System.Windows.Forms.DialogResult.OK Then
            Me.UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
        End If
    End Sub
End Class
