' Displays a track bar that shows a current value against a min/max range and a valid sub-range.
' Each of the five numbers can be bound to a tag. UpdateTagValues copies accepted dTagMap entries
' into the Object fields. UpdateDisplay pushes those fields into a MeldeNor.HMI.TrackBar and sets
' its rendered bitmap as the panel background. Save, CreationFields and Create round-trip layout,
' colours and bindings through a one-row DataTable keyed by the name constants. The inner trackBar
' is created the first time DisplayPanel's client size changes, and UpdateDisplay relies on it
' existing.
Imports MeldeNor.HMI
Imports BeltadorTag

Partial Public Class BeltadorTrackBar
    Inherits ReadDisplayObject

    ''' <summary>
    ''' Column names shared by Save, CreationFields and Create; renaming one changes the stored
    ''' format, and Create's Select Case would then ignore tables saved under the old name.
    ''' </summary>
    Private Const InFrontStr As String = "InFront"
    Private Const HeightStr As String = "height"
    Private Const WidthStr As String = "width"
    Private Const ZOrderStr As String = "zorder"
    Private Const YStr As String = "y"
    Private Const XStr As String = "x"
    Private Const ParentStr As String = "parent"
    Private Const NameStr As String = "name"

    Private Const ForegroundColorStr As String = "ForegroundColor"
    Private Const BackgroundColorStr As String = "BackgroundColor"
    Private Const BorderStyleStr As String = "BorderStyle"

    ''' <summary>
    ''' Column names for the five tag bindings, read by UpdateTagFields as well as by the save and
    ''' load methods.
    ''' </summary>
    Private Const TagforTagcurrentvalueStr As String = "tagfor_TagCurrentValue"
    Private Const TagforTagminvalueStr As String = "tagfor_TagMinValue"
    Private Const TagforTagmaxvalueStr As String = "tagfor_TagMaxValue"
    Private Const TagforTagValidminvalueStr As String = "tagfor_TagValidMinValue"
    Private Const TagforTagValidmaxvalueStr As String = "tagfor_TagValidMaxValue"
    ''' <summary>
    ''' Tag names for each bound number; an empty name means unbound, and UpdateTagValues then
    ''' leaves the matching value untouched.
    ''' </summary>
    Private tagValidMaxValue As String = ""
    Private tagValidMinValue As String = ""
    Private tagMaxValue As String = ""
    Private tagMinValue As String = ""
    Private tagCurrentValue As String = ""

    ''' <summary>
    ''' Last bitmap returned by trackBar.GetRender and set as the panel background.
    ''' </summary>
    Private Rendering As Bitmap

    ''' <summary>
    ''' Created in CreateTrackBar on the first client size change of DisplayPanel, not in the
    ''' constructor.
    ''' </summary>
    Private trackBar As MeldeNor.HMI.TrackBar

    ''' <summary>
    ''' Held as Object because they are copied straight from dTagMap; they start at the constructor
    ''' defaults and keep their last accepted value while a tag is missing or non-numeric.
    ''' </summary>
    Private validMin As Object
    Private validMax As Object
    Private min As Object
    Private max As Object
    Private val As Object

    ''' <summary>
    ''' Sizes the inner track bar to the panel and sets ReDraw so the next UpdateDisplay renders a
    ''' new bitmap instead of keeping the one drawn at the old size.
    ''' </summary>
    Private Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        trackBar.Width = DisplayPanel.Width
        trackBar.Height = DisplayPanel.Height
        trackBar.ReDraw = True
        UpdateDisplay()
    End Sub

#Region "Tags"


    Public Property ValidMaxTag() As String
        Get
            Return tagValidMaxValue
        End Get
        Set(ByVal value As String)
            ' Drops the old binding from dTagMap before storing the new one, so the previous tag
            ' is no longer tracked for this element unless another binding still uses it.
            RemoveUnsharedTag(tagValidMaxValue)
            tagValidMaxValue = value
            AddTag(tagValidMaxValue)
        End Set
    End Property

    Public Property ValidMinTag() As String
        Get
            Return tagValidMinValue
        End Get
        Set(ByVal value As String)
            RemoveUnsharedTag(tagValidMinValue)
            tagValidMinValue = value
            AddTag(tagValidMinValue)
        End Set
    End Property

    Public Property MaxTag() As String
        Get
            Return tagMaxValue
        End Get
        Set(ByVal value As String)
            RemoveUnsharedTag(tagMaxValue)
            tagMaxValue = value
            AddTag(tagMaxValue)
        End Set
    End Property

    Public Property MinTag() As String
        Get
            Return tagMinValue
        End Get
        Set(ByVal value As String)
            RemoveUnsharedTag(tagMinValue)
            tagMinValue = value
            AddTag(tagMinValue)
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
        End Set
    End Property
    ''' <summary>
    ''' Every binding name, empty ones included, in the order valid max, valid min, max, min,
    ''' current value.
    ''' </summary>
    Protected Overrides ReadOnly Property TagFields As String()
        Get
            Return {tagValidMaxValue, tagValidMinValue, tagMaxValue, tagMinValue, tagCurrentValue}
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Defaults give a 0 to 100 range, value 50 and a valid band of 33 to 66, the same numbers
    ''' CreationFields writes as binding defaults.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        Me.Pastable = False
        DisplayPanel.BackgroundImageLayout = ImageLayout.Center

        ' With this set, UpdateDisplay copies the parent's colours on every call, overwriting any
        ' colours loaded by Create.
        TakeParentColors = True

        min = 0
        max = 100
        val = 50
        validMin = 33
        validMax = 66
    End Sub

    ''' <summary>
    ''' Order matters: tag values are refreshed first, colours and numbers are pushed next, and
    ''' rendering comes last. A bitmap is produced only when ReDraw is set or the editor is in edit
    ''' mode. ReDraw is cleared only after GetRender returns a bitmap, so a render that returns
    ''' Nothing is tried again on the next update.
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        UpdateTagValues()

        If TakeParentColors Then
            BackgroundColor = ParentDisplayObject.BackgroundColor
            ForegroundColor = ParentDisplayObject.ForegroundColor
        End If

        ' The numbers are pushed on every call even when no redraw follows.
        trackBar.Value = val
        trackBar.Min = min
        trackBar.Max = max
        trackBar.ValidMax = validMax
        trackBar.ValidMin = validMin

        If trackBar.ReDraw OrElse ControlHandler.GetInstance().EditMode Then
            Rendering = trackBar.GetRender()
            If Rendering IsNot Nothing Then
                SetBackgroundImage(Rendering)
                trackBar.ReDraw = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' For each non-empty binding, the map value is copied when the tag name starts with "LIT" or
    ''' dTagMap holds a numeric value for it. Example: MaxTag "Tank1" with dTagMap("Tank1") = "80"
    ''' sets max to "80", while "abc" leaves max unchanged. The fields are checked in the order
    ''' value, max, min, valid min, valid max. An exception from any lookup ends the pass, so later
    ''' fields keep their previous values.
    ''' </summary>
    Private Sub UpdateTagValues()
        Try
            If Not String.IsNullOrWhiteSpace(ValueTag) Then
                ' With Or, the Contains check runs even for LIT names, but only the indexer on the
                ' next line reads the entry.
                If ValueTag.StartsWith("LIT") Or (dTagMap.Keys.Contains(ValueTag) AndAlso IsNumeric(dTagMap(ValueTag))) Then
                    val = dTagMap(ValueTag)
                End If
            End If
            If Not String.IsNullOrWhiteSpace(MaxTag) Then
                If MaxTag.StartsWith("LIT") Or (dTagMap.Keys.Contains(MaxTag) AndAlso IsNumeric(dTagMap(MaxTag))) Then
                    max = dTagMap(MaxTag)
                End If
            End If
            If Not String.IsNullOrWhiteSpace(MinTag) Then
                If MinTag.StartsWith("LIT") Or (dTagMap.Keys.Contains(MinTag) AndAlso IsNumeric(dTagMap(MinTag))) Then
                    min = dTagMap(MinTag)
                End If
            End If
            If Not String.IsNullOrWhiteSpace(ValidMinTag) Then
                If ValidMinTag.StartsWith("LIT") Or (dTagMap.Keys.Contains(ValidMinTag) AndAlso IsNumeric(dTagMap(ValidMinTag))) Then
                    validMin = dTagMap(ValidMinTag)
                End If
            End If
            If Not String.IsNullOrWhiteSpace(ValidMaxTag) Then
                If ValidMaxTag.StartsWith("LIT") Or (dTagMap.Keys.Contains(ValidMaxTag) AndAlso IsNumeric(dTagMap(ValidMaxTag))) Then
                    validMax = dTagMap(ValidMaxTag)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Takes the binding names from row 0 of the table, and each setter rebinds in dTagMap. All
    ''' five columns must exist: a missing column throws before the later bindings are set, and the
    ''' display is then not refreshed.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(ByVal values As DataTable)
        MaxTag = CStr(values.Rows(0)(TagforTagmaxvalueStr))

        MinTag = CStr(values.Rows(0)(TagforTagminvalueStr))

        ValueTag = CStr(values.Rows(0)(TagforTagcurrentvalueStr))

        ValidMinTag = CStr(values.Rows(0)(TagforTagValidminvalueStr))

        ValidMaxTag = CStr(values.Rows(0)(TagforTagValidmaxvalueStr))

        UpdateDisplay()

    End Sub
    ''' <summary>
    ''' Starts from CreationFields so every column exists, then overwrites row 0 with the live
    ''' state. Colours are stored as ARGB integers and the border style as its integer value, the
    ''' forms Create converts back.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim fields As DataTable = CreationFields()

        fields.Rows(0).SetField("controltype", "BeltadorTrackBar")

        fields.Rows(0).SetField(NameStr, Me.Name)
        fields.Rows(0).SetField(ParentStr, ParentDisplayObject.Name)
        fields.Rows(0).SetField(XStr, Location.X)
        fields.Rows(0).SetField(YStr, Location.Y)
        fields.Rows(0).SetField(ZOrderStr, ZOrder)


        fields.Rows(0).SetField(WidthStr, Me.Width)
        fields.Rows(0).SetField(HeightStr, Me.Height)

        fields.Rows(0).SetField(InFrontStr, InFront)
        fields.Rows(0).SetField(BorderStyleStr, CInt(DisplayBorderStyle))

        fields.Rows(0).SetField(TagforTagmaxvalueStr, MaxTag)
        fields.Rows(0).SetField(TagforTagminvalueStr, MinTag)
        fields.Rows(0).SetField(TagforTagcurrentvalueStr, ValueTag)
        fields.Rows(0).SetField(TagforTagValidminvalueStr, ValidMinTag)
        fields.Rows(0).SetField(TagforTagValidmaxvalueStr, ValidMaxTag)

        fields.Rows(0).SetField(BackgroundColorStr, BackgroundColor.ToArgb())
        fields.Rows(0).SetField(ForegroundColorStr, ForegroundColor.ToArgb())
        fields.Rows(0).SetField(Of Boolean)("TakeParentColors", TakeParentColors)


        Return fields

    End Function

    ''' <summary>
    ''' Applies only the columns present in the table; unknown columns are ignored and absent ones
    ''' leave the constructor defaults. Each column is converted inside its own Try, so a bad value
    ''' is skipped and the remaining columns still load. X and Y each keep the other coordinate, so
    ''' their column order does not matter. The parent is looked up by name through ControlHandler.
    ''' </summary>
    Public Shared Function Create(ByVal values As DataTable) As DisplayObject
        Dim newControl As New BeltadorTrackBar
        For Each row As DataColumn In values.Columns
            Try
                Select Case row.ColumnName
                    Case NameStr
                        newControl.Name = CStr(values.Rows(0)(row.ColumnName))
                    Case ParentStr
                        newControl.ParentDisplayObject = ControlHandler.GetInstance().GetDisplayObject(CStr(values.Rows(0)(row.ColumnName)))
                    Case XStr
                        newControl.Location = New Point(CInt(values.Rows(0)(row.ColumnName)), newControl.Location.Y)
                    Case YStr
                        newControl.Location = New Point(newControl.Location.X, CInt(values.Rows(0)(row.ColumnName)))
                    Case ZOrderStr
                        newControl.ZOrder = CInt(values.Rows(0)(row.ColumnName))
                    Case WidthStr
                        newControl.Width = CInt(values.Rows(0)(row.ColumnName))
                    Case HeightStr
                        newControl.Height = CInt(values.Rows(0)(row.ColumnName))
                    Case InFrontStr
                        newControl.InFront = CBool(values.Rows(0)(row.ColumnName))
                    Case TagforTagmaxvalueStr
                        newControl.MaxTag = CStr(values.Rows(0)(row.ColumnName))
                    Case TagforTagminvalueStr
                        newControl.MinTag = CStr(values.Rows(0)(row.ColumnName))
                    Case TagforTagcurrentvalueStr
                        newControl.ValueTag = CStr(values.Rows(0)(row.ColumnName))
                    Case TagforTagValidminvalueStr
                        newControl.ValidMinTag = CStr(values.Rows(0)(row.ColumnName))
                    Case TagforTagValidmaxvalueStr
                        newControl.ValidMaxTag = CStr(values.Rows(0)(row.ColumnName))
                    Case BorderStyleStr
                        ' Integer converted back to the border style that Save stored with CInt.
                        newControl.DisplayBorderStyle = CInt(values.Rows(0)(row.ColumnName))
                    Case BackgroundColorStr
                        newControl.BackgroundColor = Color.FromArgb(CInt(values.Rows(0)(row.ColumnName)))
                    Case ForegroundColorStr
                        newControl.ForegroundColor = Color.FromArgb(CInt(values.Rows(0)(row.ColumnName)))
                    Case "TakeParentColors"
                        newControl.TakeParentColors = CBool(values.Rows(0)(row.ColumnName))
                End Select
            Catch ex As Exception

            End Try
        Next
        Return newControl
    End Function

    ''' <summary>
    ''' Builds the schema plus one default row. Save starts from this table and overwrites the row,
    ''' so any new persisted field needs a column here.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim result As New DataTable("DisplayObject")
        result.Columns.Add("controltype")
        result.Columns.Add(NameStr)
        result.Columns.Add(ParentStr)
        result.Columns.Add(XStr)
        result.Columns.Add(YStr)
        result.Columns.Add(ZOrderStr)
        result.Columns.Add(WidthStr)
        result.Columns.Add(HeightStr)
        result.Columns.Add(InFrontStr)
        result.Columns.Add(BorderStyleStr)
        result.Columns.Add(BackgroundColorStr)
        result.Columns.Add(ForegroundColorStr)
        result.Columns.Add("TakeParentColors")

        result.Columns.Add(TagforTagmaxvalueStr)
        result.Columns.Add(TagforTagminvalueStr)
        result.Columns.Add(TagforTagcurrentvalueStr)
        result.Columns.Add(TagforTagValidminvalueStr)
        result.Columns.Add(TagforTagValidmaxvalueStr)
        ' Values follow the column order above. For example, width 150 and height 600, then the
        ' binding defaults "100", "0", "50", "33", "66" for max, min, value, valid min and valid
        ' max. These, and taking the parent's colours, match the constructor's defaults.
        result.Rows.Add("BeltadorTrackBar", "shouldhavethis", "needthistoo", 1, 1, 0, 150, 600, True, 0, System.Windows.Forms.Control.DefaultBackColor.ToArgb(), Color.Black.ToArgb(), True, "100", "0", "50", "33", "66")
        Return result
    End Function
    ''' <summary>
    ''' Creates the track bar on the first client size change of DisplayPanel, then refreshes so the
    ''' first bitmap matches the panel.
    ''' </summary>
    Private Sub UpdateOnClientRectangleChange() Handles DisplayPanel.ClientSizeChanged
        If trackBar Is Nothing Then
            CreateTrackBar()
        End If
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' The new track bar is flagged ReDraw so the first UpdateDisplay renders it whatever the edit
    ''' mode.
    ''' </summary>
    Private Function CreateTrackBar()
        trackBar = New MeldeNor.HMI.TrackBar
        trackBar.ReDraw = True

        Return trackBar
    End Function
    ''' <summary>
    ''' On OK, the picker's SpecificsResult is applied through UpdateTagFields, so it needs the five
    ''' tagfor_ columns.
    ''' </summary>
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        If FormHandler.GetInstance().TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = DialogResult.OK Then
            UpdateTagFields(FormHandler.GetInstance().TagPickerForm.SpecificsResult)

        End If
    End Sub
    ''' <summary>
    ''' After the base setup, this method is detached from the tag picker menu item's Click event.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked
    End Sub

End Class
