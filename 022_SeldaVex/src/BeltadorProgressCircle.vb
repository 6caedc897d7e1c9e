' Shows a progress circle whose current, minimum and maximum values come from three tags read out
' of the shared dTagMap. Each redraw builds a square bitmap with ProgressCircle.GetRender and sets
' it as the panel's background image. UpdateDisplay redraws at most once per 500 ms, while tag
' edits, resizing and menu actions force an immediate redraw. Save writes every setting into the
' one-row DataTable that CreationFields builds, and Create reads such a table back column by
' column. Tag names should be set through the three properties, so that dTagMap registration stays
' in step with them.
Imports System.Drawing
Imports BeltadorGlobal
Imports TorveTro
Imports BeltadorTag
Imports System.Threading
Imports MeldeNor.HMI
Public Class BeltadorProgressCircle
    Inherits ReadDisplayObject
    ''' <summary>
    ''' String constants are interned, so every BeltadorProgressCircle locks this same object and
    ''' only one of them renders at a time.
    ''' </summary>
    Const DrawLock As String = "DrawLock"
    Const InnerCircleColor As String = "Inner Color"
    Const TextFontStr As String = "TextFont"
    Const TextColorStr As String = "TextColor"
    Const TextValueStr As String = "TextValue"
    Const ArcColorStr As String = "ArcColor"
    Const DisplaymodeStr As String = "DisplayMode"
    Const InFrontStr As String = "InFront"
    Const HeightStr As String = "height"
    Const WidthStr As String = "width"
    Const ZOrderStr As String = "zorder"
    Const YStr As String = "y"
    Const XStr As String = "x"
    Const ParentStr As String = "parent"
    Const NameStr As String = "name"
    Const ForegroundColorStr As String = "ForegroundColor"
    Const BackgroundColorStr As String = "BackgroundColor"
    Const BorderStyleStr As String = "BorderStyle"
    ''' <summary>
    ''' These column names are shared by CreationFields, Save, Create and UpdateTagFields, so
    ''' renaming one changes the saved table layout.
    ''' </summary>
    Const TagforTagcurrentvalueStr As String = "tagfor_TagCurrentValue"
    Const TagforTagminvalueStr As String = "tagfor_TagMinValue"
    Const TagforTagmaxvalueStr As String = "tagfor_TagMaxValue"
    Private tagMaxValue As String = ""
    Public Property MaxTag As String
        Get
            Return tagMaxValue
        End Get
        Set(value As String)
            ' The old tag name is dropped from dTagMap before the new one is registered, unless
            ' another tag property still uses it. A tag that is no longer used then stops being
            ' tracked.
            RemoveUnsharedTag(tagMaxValue)
            tagMaxValue = value
            AddTag(tagMaxValue)
        End Set
    End Property
    Private tagMinValue As String = ""
    Public Property MinTag As String
        Get
            Return tagMinValue
        End Get
        Set(value As String)
            RemoveUnsharedTag(tagMinValue)
            tagMinValue = value
            AddTag(tagMinValue)
        End Set
    End Property
    Private tagCurrentValue As String = ""
    Public Property ValueTag As String
        Get
            Return tagCurrentValue
        End Get
        Set(value As String)
            RemoveUnsharedTag(tagCurrentValue)
            tagCurrentValue = value
            AddTag(tagCurrentValue)
        End Set
    End Property
    ''' <summary>
    ''' Returns the names in max, min, current order, including empty strings for tags that were
    ''' never set.
    ''' </summary>
    Protected Overrides ReadOnly Property TagFields As String()
        Get
            Return {tagMaxValue, tagMinValue, tagCurrentValue}
        End Get
    End Property

    Protected dlgFont As New System.Windows.Forms.FontDialog
    Private TextValue As String = "Progress"

    ''' <summary>
    ''' The arc and inner colors start from ProgressCircle's shared defaults until a menu pick or a
    ''' loaded table replaces them.
    ''' </summary>
    Private ArcColor As System.Drawing.Color = MeldeNor.HMI.ProgressCircle.DefaultOuter.Color
    Private InColor As System.Drawing.Color = MeldeNor.HMI.ProgressCircle.DefaultInner.Color


    ''' <summary>
    ''' A Date field starts at Date.MinValue, so the first unforced render always passes the 500 ms
    ''' throttle.
    ''' </summary>
    Private LastDrawTime As Date
    Private TextColor As System.Drawing.Color = Color.Black
    Private DisplayMode As ProgressCircleDisplayMode = ProgressCircleDisplayMode.Percent
    ''' <summary>
    ''' These are Object because they take raw dTagMap entries. Each keeps its last accepted value,
    ''' starting at 0, 100 and 50, whenever a tag read is rejected.
    ''' </summary>
    Private min As Object = 0
    Private max As Object = 100
    Private val As Object = 50
    Sub New()

        Me.Pastable = False
        DisplayPanel.BackgroundImageLayout = ImageLayout.Center
        TakeParentColors = True
        TextFont = New System.Drawing.Font("Arial", 12, FontStyle.Regular)


    End Sub
    Protected Overrides Sub UpdateDisplay()

        RenderAndSet()

    End Sub
    ''' <summary>
    ''' Reads the tags, squares the drawing area and asks GetRender for a bitmap, which becomes the
    ''' background image. Force skips only the time throttle; the disposal, panel and lock checks
    ''' still apply.
    ''' </summary>
    Private Sub RenderAndSet(Optional force As Boolean = False)

        If force = False Then
            ' For example, a call 400 ms after the last successful draw returns here. A draw that
            ' yields no bitmap does not reset the clock, so the next call tries again.
            If (DateAndTime.Now - LastDrawTime).TotalMilliseconds < 500 Then Exit Sub
        End If

        If Me.Disposing Then Exit Sub
        If DisplayPanel Is Nothing Then Exit Sub


        ' Tag values are refreshed before the lock is tried, so they change even when this draw is
        ' then skipped.
        UpdateTagValues()


        ' TryEnter does not wait. If another circle is drawing, this render, forced or not, is
        ' dropped rather than queued.
        If Monitor.TryEnter(DrawLock) Then
            Try
                ' Parent colors are copied again on every render, so a change to the parent shows
                ' up at the next draw.
                If TakeParentColors Then
                    Me.BackgroundColor = Me.ParentDisplayObject.BackgroundColor
                    Me.ForegroundColor = Me.ParentDisplayObject.ForegroundColor
                End If


                ' One pixel is taken off each side. A client area of 201×151 becomes 200×150 and
                ' then a 150×150 square; an empty panel is drawn at 1×1.
                Dim iWidth As Integer = Me.DisplayPanel.ClientRectangle.Width - 1
                Dim iHeight As Integer = Me.DisplayPanel.ClientRectangle.Height - 1
                If iWidth <= 0 Or iHeight <= 0 Then
                    iWidth = 1 : iHeight = 1
                End If
                If iWidth < iHeight Then iHeight = iWidth Else iWidth = iHeight
                Dim r As New Rectangle(0, 0, iWidth, iHeight)
                Dim b As Bitmap = Nothing

                ' If the parent lookup throws, for instance when there is no parent, the system
                ' Control color is used as the render background.
                Dim panel2Bg As Color = System.Drawing.Color.FromName("Control")
                Try
                    panel2Bg = ParentDisplayObject.BackgroundColor
                Catch ex As Exception

                End Try
                ' CInt rounds to the nearest integer, with halves going to the even number. If val,
                ' min or max cannot convert, the exception is swallowed below and the previous image
                ' stays on the panel.
                Using inBrush As New SolidBrush(InColor), textBrush As New SolidBrush(TextColor)
                    b = MeldeNor.HMI.ProgressCircle.GetRender(r,
                                                                    inBrush,
                                                                    textBrush,
                                                                    TextValue,
                                                                    CInt(val),
                                                                    CInt(max),
                                                                    DisplayMode,
                                                                    ArcColor,
                                                                    panel2Bg,
                                                                    CInt(min))
                End Using

                ' The image is replaced and the throttle clock reset only when GetRender returned
                ' a bitmap.
                If b IsNot Nothing Then
                    SetBackgroundImage(b)
                    LastDrawTime = DateAndTime.Now
                End If


            Catch ex As Exception
            Finally
                ' Pulse must run while the lock is still held, so it comes before Exit.
                Monitor.Pulse(DrawLock)
                Monitor.Exit(DrawLock)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' A tag is taken when its name starts with "LIT" or when dTagMap holds a numeric entry for it.
    ''' With a "LIT" name the lookup is not guarded, so a missing key throws. Because one Try covers
    ''' all three reads, that exception also skips the reads that follow it.
    ''' </summary>
    Private Sub UpdateTagValues()
        Try
            If ValueTag IsNot Nothing Then
                ' For example, an entry of "abc" for the value tag fails IsNumeric, so val keeps
                ' its previous number.
                If ValueTag.StartsWith("LIT") Or (dTagMap.Keys.Contains(ValueTag) AndAlso IsNumeric(dTagMap(ValueTag))) Then
                    val = dTagMap(ValueTag)
                End If
            End If
            If MaxTag IsNot Nothing Then
                If MaxTag.StartsWith("LIT") Or (dTagMap.Keys.Contains(MaxTag) AndAlso IsNumeric(dTagMap(MaxTag))) Then
                    max = dTagMap(MaxTag)
                End If
            End If
            If MinTag IsNot Nothing Then
                If MinTag.StartsWith("LIT") Or (dTagMap.Keys.Contains(MinTag) AndAlso IsNumeric(dTagMap(MinTag))) Then
                    min = dTagMap(MinTag)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reads only row 0 and assigns through the properties, so the old tags are released and the
    ''' new ones registered. The forced render then shows the new values at once.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(values As System.Data.DataTable)
        MaxTag = values.Rows(0).Item(TagforTagmaxvalueStr)

        MinTag = values.Rows(0).Item(TagforTagminvalueStr)
        ValueTag = values.Rows(0).Item(TagforTagcurrentvalueStr)
        RenderAndSet(True)
    End Sub
    ''' <summary>
    ''' Starts from the CreationFields default row and overwrites each field, so any column not set
    ''' here keeps its default.
    ''' </summary>
    Public Overrides Function Save() As System.Data.DataTable
        Dim dt As DataTable = CreationFields()
        dt.Rows(0).SetField("controltype", "BeltadorProgressCircle")


        dt.Rows(0).SetField(NameStr, Me.Name)
        dt.Rows(0).SetField(ParentStr, ParentDisplayObject.Name)
        dt.Rows(0).SetField(XStr, Me.Location.X)
        dt.Rows(0).SetField(YStr, Me.Location.Y)
        dt.Rows(0).SetField(ZOrderStr, ZOrder)
        dt.Rows(0).SetField(WidthStr, Me.Width)
        dt.Rows(0).SetField(HeightStr, Me.Height)
        dt.Rows(0).SetField(InFrontStr, InFront)
        dt.Rows(0).SetField(BorderStyleStr, CInt(Me.DisplayBorderStyle))
        dt.Rows(0).SetField(TagforTagmaxvalueStr, MaxTag)
        dt.Rows(0).SetField(TagforTagminvalueStr, MinTag)
        dt.Rows(0).SetField(TagforTagcurrentvalueStr, ValueTag)

        ' Colors are stored as ARGB integers, which Create turns back into colors with
        ' Color.FromArgb.
        dt.Rows(0).SetField(BackgroundColorStr, BackgroundColor.ToArgb)

        dt.Rows(0).SetField(ForegroundColorStr, ForegroundColor.ToArgb)
        dt.Rows(0).SetField("TakeParentColors", TakeParentColors)

        dt.Rows(0).SetField(DisplaymodeStr, CInt(Me.DisplayMode))
        dt.Rows(0).SetField(ArcColorStr, ArcColor.ToArgb)
        dt.Rows(0).SetField(TextValueStr, TextValue)
        ' Only the font name is saved. Create rebuilds it at size 12, so a size or style chosen in
        ' the font dialog is lost on reload.
        dt.Rows(0).SetField(TextFontStr, If(TextFont Is Nothing, "Arial", TextFont.Name))
        dt.Rows(0).SetField(TextColorStr, TextColor.ToArgb)
        dt.Rows(0).SetField(InnerCircleColor, InColor.ToArgb)
        dt.Rows(0).SetField("StyleName", StyleName)
            Return dt
    End Function
    ''' <summary>
    ''' StyleName first takes the controltype value and is replaced by a non-null StyleName column.
    ''' Each column has its own Try, so a value that fails to convert leaves that property at its
    ''' constructor default while the other columns still load.
    ''' </summary>
    Public Shared Function Create(ByVal values As System.Data.DataTable) As DisplayObject
        Dim newControl As New BeltadorProgressCircle
        newControl.StyleName = values.Rows(0).Item("controltype")
        For Each dc As DataColumn In values.Columns
            Try
                Select Case dc.ColumnName
                    Case NameStr
                        newControl.Name = values.Rows(0).Item(dc.ColumnName)
                    Case ParentStr
                        newControl.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0).Item(dc.ColumnName))
                    Case XStr
                        ' X and Y come from separate columns, so each case keeps the other
                        ' coordinate as it currently is.
                        newControl.Location = New Point(values.Rows(0).Item(dc.ColumnName), newControl.Location.Y)
                    Case YStr
                        newControl.Location = New Point(newControl.Location.X, values.Rows(0).Item(dc.ColumnName))
                    Case ZOrderStr
                        newControl.ZOrder = values.Rows(0).Item(dc.ColumnName)
                    Case WidthStr
                        newControl.Width = values.Rows(0).Item(dc.ColumnName)
                    Case HeightStr
                        newControl.Height = values.Rows(0).Item(dc.ColumnName)
                    Case InFrontStr
                        newControl.InFront = values.Rows(0).Item(dc.ColumnName)
                    Case ArcColorStr
                        newControl.ArcColor = Color.FromArgb(values.Rows(0).Item(dc.ColumnName))
                    Case DisplaymodeStr
                        newControl.DisplayMode = values.Rows(0).Item(dc.ColumnName)

                    Case TagforTagmaxvalueStr
                        ' Tags are assigned through the properties, so they are registered in
                        ' dTagMap during loading.
                        newControl.MaxTag = values.Rows(0).Item(dc.ColumnName)
                    Case TagforTagminvalueStr
                        newControl.MinTag = values.Rows(0).Item(dc.ColumnName)
                    Case TagforTagcurrentvalueStr
                        newControl.ValueTag = values.Rows(0).Item(dc.ColumnName)
                    Case BorderStyleStr
                        newControl.DisplayBorderStyle = values.Rows(0).Item(dc.ColumnName)

                    Case BackgroundColorStr
                        newControl.BackgroundColor = Color.FromArgb(values.Rows(0).Item(dc.ColumnName))
                    Case ForegroundColorStr
                        newControl.ForegroundColor = Color.FromArgb(values.Rows(0).Item(dc.ColumnName))
                    Case "TakeParentColors"
                        newControl.TakeParentColors = CBool(values.Rows(0).Item(dc.ColumnName))

                    Case TextValueStr
                        newControl.TextValue = values.Rows(0).Item(dc.ColumnName)

                    Case TextFontStr
                        ' This also sets the class-level ProgressCircle.TextFont, so the font of
                        ' the last circle loaded is the one left there.
                        newControl.TextFont = New Drawing.Font(CStr(values.Rows(0).Item(dc.ColumnName)), 12)
                        MeldeNor.HMI.ProgressCircle.TextFont = newControl.TextFont

                    Case TextColorStr
                        newControl.TextColor = Color.FromArgb(values.Rows(0).Item(dc.ColumnName))

                    Case InnerCircleColor
                        newControl.InColor = Color.FromArgb(values.Rows(0).Item(dc.ColumnName))

                    Case "StyleName"
                        If Not (IsDBNull(values.Rows(0).Item("StyleName"))) Then
                            newControl.StyleName = values.Rows(0).Item("StyleName")
                        End If
                End Select

            Catch ex As Exception

            End Try
        Next
        Return newControl
    End Function
    ''' <summary>
    ''' Columns added by name alone are of type String, so the numbers and booleans in the default
    ''' row are stored as text. Create relies on implicit conversion to read them back.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim dt As New System.Data.DataTable("DisplayObject")
        dt.Columns.Add("controltype")
        dt.Columns.Add(NameStr)
        dt.Columns.Add(ParentStr)
        dt.Columns.Add(XStr)
        dt.Columns.Add(YStr)
        dt.Columns.Add(ZOrderStr)
        dt.Columns.Add(WidthStr)
        dt.Columns.Add(HeightStr)
        dt.Columns.Add(InFrontStr)
        dt.Columns.Add(BorderStyleStr)
        dt.Columns.Add(BackgroundColorStr)
        dt.Columns.Add(ForegroundColorStr)
        dt.Columns.Add("TakeParentColors")

        dt.Columns.Add(TagforTagmaxvalueStr)
        dt.Columns.Add(TagforTagminvalueStr)
        dt.Columns.Add(TagforTagcurrentvalueStr)
        dt.Columns.Add(DisplaymodeStr)
        dt.Columns.Add(ArcColorStr)
        dt.Columns.Add(TextValueStr)
        dt.Columns.Add(TextFontStr)
        dt.Columns.Add(TextColorStr)
        dt.Columns.Add(InnerCircleColor)

        dt.Columns.Add("StyleName")

        ' The values follow the column order above. The name and parent placeholders are
        ' overwritten by Save, and the tag defaults are "100", "0" and "50".
        dt.Rows.Add(New Object() {"BeltadorProgressCircle", "shouldhavethis", "needthistoo", 1, 1, 0, 300, 300, True, 1, Control.DefaultBackColor.ToArgb, Color.Black.ToArgb, False, "100", "0", "50", 1, Color.Blue.ToArgb, "Progress", "Arial", Color.White.ToArgb, ProgressCircle.DefaultInner.Color.ToArgb, "BeltadorProgressCircle"})

        Return dt
    End Function
    ''' <summary>
    ''' A resize forces a redraw so the square is recomputed from the new client size.
    ''' </summary>
    Private Sub UpdateOnClientRectangleChange() Handles DisplayPanel.ClientSizeChanged
        RenderAndSet(True)
    End Sub
    Public WithEvents DisplayStyle As ToolStripMenuItem
    Public WithEvents Percentage As ToolStripMenuItem
    Public WithEvents Fraction As ToolStripMenuItem
    Public WithEvents Raw As ToolStripMenuItem
    Public WithEvents Arc As ToolStripMenuItem
    Public WithEvents Inner As ToolStripMenuItem
    Public WithEvents ColorMenu As ToolStripMenuItem
    Public WithEvents FontMenu As ToolStripMenuItem
    Public WithEvents TextChange As ToolStripMenuItem
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()
        DisplayStyle = New ToolStripMenuItem("Display Style")
        TextChange = New ToolStripMenuItem("Change Text")
        Percentage = New ToolStripMenuItem("Percentage")
        Fraction = New ToolStripMenuItem("Fraction")
        Raw = New ToolStripMenuItem("Raw")
        Arc = New ToolStripMenuItem("Arc Fill Color")
        Inner = New ToolStripMenuItem("Inner Fill Color")
        ColorMenu = New ToolStripMenuItem("Text Color")
        FontMenu = New ToolStripMenuItem("Text Font")

        DisplayStyle = New ToolStripMenuItem("Display Style")
        ' All three display-style items share one handler, which tells them apart by sender.
        DisplayStyle.DropDownItems.AddRange({Percentage, Fraction, Raw})
        AddHandler Percentage.Click, AddressOf DisplayStyleChanged
        AddHandler Fraction.Click, AddressOf DisplayStyleChanged
        AddHandler Raw.Click, AddressOf DisplayStyleChanged

        AddHandler Arc.Click, AddressOf ArcColorChanged
        AddHandler Inner.Click, AddressOf InnerColorChanged
        AddHandler ColorMenu.Click, AddressOf TextColorChanged
        AddHandler FontMenu.Click, AddressOf FontChangedEvent
        AddHandler TextChange.Click, AddressOf ChangeText


        mnuContext.Items.Add(Inner)
        mnuContext.Items.Add(Arc)
        mnuContext.Items.Add(TextChange)
        mnuContext.Items.Add(DisplayStyle)
        mnuContext.Items.Add(ColorMenu)
        mnuContext.Items.Add(FontMenu)

        ' Only the AddressOf-attached handler is removed. The click still reaches the override
        ' below through its Handles clause.
        RemoveHandler mnuTagPickerToolStripMenuItem.Click, AddressOf mnuTagPickerToolStripMenuItem_Clicked
    End Sub
    ''' <summary>
    ''' Sets both this control's font and the class-level ProgressCircle font. There is no forced
    ''' render, so the change appears at the next throttled update.
    ''' </summary>
    Private Sub FontChangedEvent(sender As Object, e As EventArgs)

        dlgFont.Font = Me.TextFont
        If dlgFont.ShowDialog = Windows.Forms.DialogResult.OK Then

            Me.TextFont = dlgFont.Font
            ProgressCircle.TextFont = dlgFont.Font


        End If

    End Sub
    ''' <summary>
    ''' InputBox returns an empty string on cancel, so cancelling or entering nothing keeps the
    ''' current text. The new text shows at the next throttled update.
    ''' </summary>
    Private Sub ChangeText()
        Dim nt As String = InputBox("Enter new text")
        If Not String.IsNullOrEmpty(nt) Then
            TextValue = nt
        End If

    End Sub
    Private Sub InnerColorChanged()
        ' The field changes and the forced redraw runs only inside the callback, that is, only
        ' when PickColor supplies a color.
        PickColor(InColor, Sub(c)
                               InColor = c
                               RenderAndSet(True)
                           End Sub)

    End Sub
    Private Sub ArcColorChanged()
        PickColor(ArcColor, Sub(c)
                                ArcColor = c
                                RenderAndSet(True)
                            End Sub)

    End Sub
    Private Sub TextColorChanged()
        PickColor(TextColor, Sub(c)
                                 TextColor = c
                                 RenderAndSet(True)
                             End Sub)
    End Sub
    ''' <summary>
    ''' Any sender that is not one of the three items leaves the mode as it is but still forces a
    ''' redraw.
    ''' </summary>
    Private Sub DisplayStyleChanged(sender As Object, e As EventArgs)

        If sender.Equals(Me.Percentage) Then
            DisplayMode = ProgressCircleDisplayMode.Percent
        ElseIf sender.Equals(Me.Fraction) Then
            DisplayMode = ProgressCircleDisplayMode.Fraction
        ElseIf sender.Equals(Me.Raw) Then
            DisplayMode = ProgressCircleDisplayMode.RawValue
        End If

        RenderAndSet(True)
    End Sub
    Protected Overrides Sub mnuTagPickerToolStripMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuTagPickerToolStripMenuItem.Click
        ' The result of the Specific mode must have the tagfor_ columns in row 0, because
        ' UpdateTagFields reads all three from there.
        If FormHandler.getInstance.TagPickerForm.DisplayDialog(Me, frmTagPicker.FormMode.Specific) = Windows.Forms.DialogResult.OK Then
            UpdateTagFields(FormHandler.getInstance.TagPickerForm.SpecificsResult)
        End If
    End Sub
End Class
