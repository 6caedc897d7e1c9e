' A display control that shows one image and reloads it whenever its layout, source type or source
' text changes. UpdateDisplay reads the image as base64 text, as a file path with inserts
' resolved, or from a URL. It pushes the current value of a named tag into a TargetedPictureBox
' that holds ImageTarget entries set up through Setup. Save writes the control's state into the
' one-row table defined by CreationFields, and Create reads the same columns back. The context
' menu handlers work only through the properties, so every menu change ends in a reload.
Imports System.Drawing.Imaging
Imports MeldeNor.HMI.Imaging
Imports AlveZa.Components.Tags
Imports AlveZa.Global
Imports TorveTro.GraphicsGlobal
Partial Public Class BeltadorAnimatedMultistateImage

    ''' <summary>
    ''' The meaning depends on stSourceType: base64 image text, a file path that may hold inserts,
    ''' or a URL. It is declared Object, so the SourceText getter converts it to String.
    ''' </summary>
    Protected sSourceText As Object
    Private stSourceType As TorveTro.GraphicsGlobal.ImageSourceTypes
    Private lsLayoutStyle As PictureBoxSizeMode
    ''' <summary>
    ''' Stays Nothing until Setup or Create assigns it. While it is Nothing, UpdateDisplay does
    ''' nothing and Save writes an empty picBox field.
    ''' </summary>
    Private targetBox As TargetedPictureBox
    ''' <summary>
    ''' Name of the tag whose value is copied into targetBox.tagValue on every UpdateDisplay.
    ''' </summary>
    Private targetTag As String
    ''' <summary>
    ''' Kept as a field so Opening can re-check its items each time the menu opens.
    ''' </summary>
    Private mnuSourceType As ToolStripMenuItem

    ''' <summary>
    ''' Each of the three setters stores its value and then reloads at once, so setting two of them
    ''' in a row loads the image twice.
    ''' </summary>
    Public Property LayoutStyle As PictureBoxSizeMode
        Get
            Return lsLayoutStyle
        End Get
        Set
            lsLayoutStyle = Value
            UpdateDisplay()
        End Set
    End Property

    Public Property SourceType As ImageSourceTypes
        Get
            Return stSourceType
        End Get
        Set
            stSourceType = Value
            UpdateDisplay()
        End Set
    End Property

    Public Property SourceText As String
        Get
            Return sSourceText
        End Get
        Set
            sSourceText = Value
            UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' With an empty Encapsulated source, UpdateDisplay skips loading until some text is given.
    ''' </summary>
    Sub New()
        sSourceText = ""
        stSourceType = ImageSourceTypes.Encapsulated
        InitializeComponent()
        bPasteable = False
    End Sub

    Protected Overrides Sub UpdateDisplay()

        ' The tag is looked up by name on every call. An unknown name gives Nothing, which becomes
        ' "" below.
        Dim targetTagObject As Tag = TagHandler.GetInstance.Taglist.Tag(targetTag)

        If targetBox IsNot Nothing Then
            targetBox.tagValue = If(targetTagObject Is Nothing, "", targetTagObject.Value.ToString)

            ' The "Picture" child is created only once. Later calls only set its SizeMode and swap
            ' its Image.
            If Not DisplayPanel.Controls.ContainsKey("Picture") Then
                Dim NewPicture As New TargetedPictureBox(0, Nothing)
                NewPicture.Dock = DockStyle.Fill
                NewPicture.Name = "Picture"
                DisplayPanel.Controls.Add(NewPicture)
            End If


            ' Empty source text leaves whatever image is already shown.
            If sSourceText <> "" Then
                Dim bResult As Image = Nothing

                CType(DisplayPanel.Controls.Item("Picture"), TargetedPictureBox).SizeMode = lsLayoutStyle

                Try
                    Select Case stSourceType
                        Case ImageSourceTypes.Encapsulated
                            ' Expects the base64 form written by Functions.SerializeToBase64,
                            ' which is also what OpenImageFile stores.
                            bResult = Functions.DeserializeFromBase64(sSourceText)
                        Case ImageSourceTypes.FilePath
                            ' The path goes through RegularExpression.ParseInserts before it is
                            ' read, so inserts are resolved at each load. The resolved path is
                            ' echoed to the console.
                            Console.WriteLine(RegularExpression.ParseInserts(sSourceText))
                            ' Read through a memory copy: the file is not locked, and a GIF keeps its frames.
                            bResult = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(RegularExpression.ParseInserts(sSourceText))))
                        Case ImageSourceTypes.Http
                            ' Download failures are caught here, so a URL error shows the
                            ' panel-sized placeholder rather than the error bitmap below.
                            Try
                                bResult = GetBitmapFromUrl(sSourceText)
                            Catch ex As Exception
                                'If there is a problem loading the image external source, just default to placeholder
                                bResult = GetPlaceHolder(GetDisplayPanel().Width, GetDisplayPanel().Height)
                            End Try

                    End Select
                    ' The old image is captured before the swap and handed to DisposeReplacedImage
                    ' only after the new one is assigned, so the box never holds a disposed image.
                    Dim oldImage As Image = CType(DisplayPanel.Controls.Item("Picture"), TargetedPictureBox).Image
                    CType(DisplayPanel.Controls.Item("Picture"), TargetedPictureBox).Image = bResult
                    DisposeReplacedImage(oldImage, bResult)
                Catch ex As Exception
                    ' Any decoding or file error for Encapsulated or FilePath ends here. It draws
                    ' a white bitmap the size of DisplayPanel with the message at (1,1).
                    Console.WriteLine(ex.Message + ex.StackTrace)
                    'Show placeholder image if there was a problem loading the one specified
                    Dim bmp As New Bitmap(DisplayPanel.Width, DisplayPanel.Height)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.DrawString("Error Loading Image", Me.Font, Brushes.Black, New Point(1, 1))
                    ' Only the Graphics is disposed. The bitmap stays alive as the picture box's
                    ' image.
                    g.Dispose()
                    CType(DisplayPanel.Controls.Item("Picture"), TargetedPictureBox).Image = bmp
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Starts from the CreationFields template and overwrites row 0. Create reads these same column
    ''' names, so a renamed column must change in all three methods.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim savetable = CreationFields()

        savetable.Rows(0).SetField("targetTag", targetTag)

        If targetBox Is Nothing OrElse targetBox.targets Is Nothing Then
            savetable.Rows(0).SetField("picBox", "")
        Else
            ' The target list is stored as a base64-serialized array, and Create passes it back to
            ' AddTargets.
            savetable.Rows(0).SetField("picBox", Functions.SerializeToBase64(targetBox.targets.ToArray))
        End If

        ' Replaces the template's default controltype of "BeltadorImage".
        savetable.Rows(0).SetField("controltype", "BeltadorAnimatedMultistateImage")
        savetable.Rows(0).SetField("name", Name)
        savetable.Rows(0).SetField("parent", ParentDisplayObject.Name)
        ' Enums are stored as integers. Create turns them back with Integer.Parse.
        savetable.Rows(0).SetField("layoutstyle", CInt(lsLayoutStyle))
        savetable.Rows(0).SetField("x", Location.X)
        savetable.Rows(0).SetField("y", Location.Y)
        savetable.Rows(0).SetField("zorder", ZOrder)
        savetable.Rows(0).SetField("width", Width)
        savetable.Rows(0).SetField("height", Height)
        savetable.Rows(0).SetField("InFront", InFront)
        savetable.Rows(0).SetField("takeparentcolors", TakeParentColors)
        savetable.Rows(0).SetField("backgroundcolor", BackgroundColor.ToArgb)
        savetable.Rows(0).SetField("borderstyle", CInt(DisplayBorderStyle))
        savetable.Rows(0).SetField("sourcetype", CInt(SourceType))
        savetable.Rows(0).SetField("sourcetext", SourceText)

        ' Every key gets a trailing ";", so keys "A" and "B" give "A;B;". Create splits with
        ' RemoveEmptyEntries and gets exactly two tags back.
        Dim sStringBuilder As New Text.StringBuilder()

        For Each item As String In dTagMap.Keys.ToList
            sStringBuilder.Append(item & ";")
        Next

        savetable.Rows(0).SetField("tags", sStringBuilder.ToString)

        Return savetable

    End Function

    ''' <summary>
    ''' targetBox is built before SourceType and SourceText are set. That way the reloads those
    ''' setters trigger find a box and actually load the image.
    ''' </summary>
    Public Shared Shadows Function Create(values As DataTable) As BeltadorAnimatedMultistateImage

        Dim Result As New BeltadorAnimatedMultistateImage()

        Result.targetTag = values.Rows(0).Item("targetTag")

        If Result.targetTag IsNot Nothing Then
            Result.AddTag(Result.targetTag)
        End If

        ' An empty picBox leaves targetBox Nothing, so the restored control shows nothing until
        ' Setup runs.
        If Not values.Rows(0).Item("picBox") = "" Then
            Result.targetBox = New TargetedPictureBox(0, Nothing)
            Result.targetBox.AddTargets(Functions.DeserializeFromBase64(values.Rows(0).Item("picBox")))
        End If

        Result.Name = values.Rows(0).Item("name")
        Result.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0).Item("parent"))
        Result.Location = New Point(values.Rows(0).Item("x"), values.Rows(0).Item("y"))
        ' Set on the field, so no reload happens here. The value takes effect on the reload
        ' triggered by SourceType.
        Result.lsLayoutStyle = Integer.Parse(values.Rows(0).Item("layoutstyle"))
        Result.ZOrder = values.Rows(0).Item("zorder")
        Result.Width = values.Rows(0).Item("width")
        Result.Height = values.Rows(0).Item("height")
        Result.InFront = values.Rows(0).Item("InFront")
        Result.TakeParentColors = values.Rows(0).Item("takeparentcolors")
        Result.BackgroundColor = Color.FromArgb(values.Rows(0).Item("backgroundcolor"))
        Result.DisplayBorderStyle = values.Rows(0).Item("borderstyle")
        ' Goes through ToString, so a column holding either a number or numeric text both parse.
        Result.SourceType = Integer.Parse(values.Rows(0).Item("sourcetype").ToString())
        Result.SourceText = values.Rows(0).Item("sourcetext")

        Dim sTags As String()

        'old versions had a numeric type here, but that's not relevant anymore, so this is a quick and easy fix for that...
        Try
            ' A cast failure leaves the control with only targetTag rather than failing the whole
            ' load.
            sTags = CStr(values.Rows(0).Item("tags")).Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
        Catch ex As InvalidCastException
            sTags = {}
        End Try

        For Each item As String In sTags
            Result.AddTag(item)
        Next

        Return Result

    End Function

    ''' <summary>
    ''' The argument order of Rows.Add must match the column order. So 3 lands in layoutstyle, which
    ''' is PictureBoxSizeMode.CenterImage, and 1,1 land in x,y. Note that sourcetext ("") comes
    ''' before sourcetype (1).
    ''' </summary>
    Public Shared Shadows Function CreationFields() As DataTable
        Dim table As New DataTable("DisplayObject")
        table.Columns.Add("targetTag")
        table.Columns.Add("picBox")
        table.Columns.Add("controltype")
        table.Columns.Add("name")
        table.Columns.Add("parent")
        table.Columns.Add("layoutstyle")
        table.Columns.Add("x")
        table.Columns.Add("y")
        table.Columns.Add("zorder")
        table.Columns.Add("width")
        table.Columns.Add("height")
        table.Columns.Add("InFront")
        table.Columns.Add("takeparentcolors")
        table.Columns.Add("backgroundcolor")
        table.Columns.Add("borderstyle")
        table.Columns.Add("sourcetext")
        table.Columns.Add("sourcetype")
        table.Columns.Add("tags")
        table.Rows.Add("", "", "BeltadorImage", "shouldhavethis", "needthistoo", 3, 1, 1, 0, 100, 100, True, False, Color.White.ToArgb, 2, "", 1, "")

        Return table
    End Function

    'The below is basically just a set of context menu items added for things that only an image can reasonably do
    Public Overrides Sub SetupContextMenu()
        ' The base builds the full menu first. The new items go in at fixed indexes 12 to 16,
        ' which count from what remains after the removals below.
        MyBase.SetupContextMenu()
        mnuContext.Items.Remove(ToolStripSeparator4)
        mnuContext.Items.Remove(AddNewControlToolStripMenuItem)
        mnuContext.Items.Remove(PasteToolStripMenuItem)
        ColorToolStripMenuItem.DropDownItems.Remove(ForegroundColorToolStripMenuItem1)
        Dim AddSeparator As New ToolStripMenuItem
        AddSeparator.Name = "mnuSourceTextToolStripmenuItem"
        AddSeparator.Text = "Source Text"
        AddHandler AddSeparator.Click, AddressOf SetSourceText
        mnuContext.Items.Insert(12, AddSeparator)

        Dim mnuLayout As New ToolStripMenuItem
        mnuLayout.Name = "mnuLayout"
        mnuLayout.Text = "Image Layout"

        ' One item per PictureBoxSizeMode value, with the current style checked. The enum value
        ' sits in Tag, where SetLayout reads it back.
        For Each someValue In [Enum].GetValues(lsLayoutStyle.[GetType]())
            Dim valueItem As New ToolStripMenuItem
            valueItem.Text = someValue.ToString()
            AddHandler valueItem.Click, AddressOf SetLayout
            If someValue = lsLayoutStyle Then
                valueItem.Checked = True
            End If
            valueItem.Tag = someValue
            mnuLayout.DropDownItems.Add(valueItem)
        Next

        mnuContext.Items.Insert(13, mnuLayout)

        mnuSourceType = New ToolStripMenuItem
        mnuSourceType.Name = "mnuSourceType"
        mnuSourceType.Text = "Image Source Type"

        ' Items are added in Enum.GetValues order, and Opening depends on that order for its
        ' index-based loop.
        For Each someValue In [Enum].GetValues(stSourceType.[GetType]())
            Dim valueItem As New ToolStripMenuItem
            valueItem.Text = someValue.ToString()
            AddHandler valueItem.Click, AddressOf SetSourceType
            If someValue = stSourceType Then
                valueItem.Checked = True
            End If
            valueItem.Tag = someValue
            mnuSourceType.DropDownItems.Add(valueItem)
        Next

        mnuContext.Items.Insert(14, mnuSourceType)

        Dim mnuLoadImage As New ToolStripMenuItem
        mnuLoadImage.Name = "mnuLoadImage"
        mnuLoadImage.Text = "Load Image From File"

        ' Enabled only for Encapsulated or FilePath. SetSourceType recomputes this and the Setup
        ' item whenever the type changes.
        mnuLoadImage.Enabled = SourceType = ImageSourceTypes.Encapsulated OrElse SourceType = ImageSourceTypes.FilePath

        AddHandler mnuLoadImage.Click, AddressOf OpenImageFile
        mnuContext.Items.Insert(15, mnuLoadImage)

        Dim mnuSetup As New ToolStripMenuItem
        mnuSetup.Name = "mnuSetup"
        mnuSetup.Text = "Setup"
        mnuSetup.Enabled = SourceType = ImageSourceTypes.Encapsulated OrElse SourceType = ImageSourceTypes.FilePath
        AddHandler mnuSetup.Click, AddressOf Setup
        mnuContext.Items.Insert(16, mnuSetup)

    End Sub

    ''' <summary>
    ''' Opens the designer with the current tag and box, then reads listIT and tagName once the
    ''' dialog closes. It replaces targetBox with a new box rather than editing the old one.
    ''' </summary>
    Private Sub Setup()
        Dim result As New MultistateAnimatedImageDesigner(targetTag, targetBox)

        result.ShowDialog(Me)

        Dim targets As List(Of ImageTarget) = result.listIT

        targetTag = result.tagName

        AddTag(targetTag)

        targetBox = New TargetedPictureBox(0, Nothing)
        targetBox.AddTargets(targets.ToArray)
        targetBox.SetTag(targetTag)

        ' The existing "Picture" image moves to the new box, so the display does not go blank
        ' before the next reload.
        If DisplayPanel.Controls.ContainsKey("Picture") Then
            Dim pic As PictureBox = DisplayPanel.Controls.Item("Picture")
            DisplayPanel.Controls.Remove(pic)
            targetBox.Image = pic.Image
        End If

        DisplayPanel.Controls.Add(targetBox)
    End Sub

    Private Sub Opening() Handles mnuContext.Opening
        Dim i As Integer = 0
        For Each someValue In [Enum].GetValues(stSourceType.[GetType]())
            ' Index i walks the drop-down items and the enum values together, which works only
            ' because both follow the same order.
            CType(mnuSourceType.DropDownItems.Item(i), ToolStripMenuItem).Checked = someValue = stSourceType
            i += 1
        Next
    End Sub

    Private Sub OpenImageFile(sender As Object, e As EventArgs)
        Dim result As New OpenFileDialog
        ' Each decoder's extension pattern list is joined with ";" into the single "Images" filter
        ' entry.
        Dim types As String = String.Join(";",
                                          ImageCodecInfo.GetImageDecoders.Select(Function(ici) ici.FilenameExtension))
        result.Filter = String.Format("Images|{0}|All Files|*.*", types)
        result.Multiselect = False

        If result.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        If SourceType = ImageSourceTypes.Encapsulated Then
            Dim ResultText As String
            ' The image is serialized and then disposed by Using, so the file is not left open.
            ' Assigning SourceText then reloads from the base64 text.
            Using loadedImage As Image = Image.FromFile(result.FileName)
                ResultText = Functions.SerializeToBase64(loadedImage)
            End Using
            Me.SourceText = ResultText
        ElseIf SourceType = ImageSourceTypes.FilePath Then
            ' Only the path is stored. The file itself is read in UpdateDisplay.
            Me.SourceText = result.FileName
        Else
            MsgBox("Cannot open files for source type '" + SourceType.ToString + "'", MsgBoxStyle.Exclamation, "Wrong Source Type")
            Exit Sub
        End If
    End Sub

    Private Sub SetSourceType(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim owner As ToolStripMenuItem = DirectCast(menuItem.OwnerItem, ToolStripMenuItem)

        ' Radio-style: only the clicked sibling stays checked. Assigning SourceType reloads the
        ' image.
        For Each item As ToolStripMenuItem In owner.DropDownItems
            If item Is menuItem Then
                item.Checked = True
                SourceType = item.Tag
            Else
                item.Checked = False
            End If
        Next

        ' mnuLoadImage is found by scanning and mnuSetup by key. Both get the same enabled rule
        ' used in SetupContextMenu.
        For Each item As ToolStripItem In mnuContext.Items
            If TypeOf item Is ToolStripMenuItem AndAlso item.Name = "mnuLoadImage" Then
                item.Enabled = SourceType = ImageSourceTypes.Encapsulated OrElse SourceType = ImageSourceTypes.FilePath
                Exit For
            End If
        Next

        mnuContext.Items("mnuSetup").Enabled = SourceType = ImageSourceTypes.Encapsulated OrElse SourceType = ImageSourceTypes.FilePath

    End Sub

    Private Sub SetSourceText(sender As Object, e As EventArgs)
        ' The shared ParseTextSelector dialog is prefilled with the current text. Only OK applies
        ' the edit, which reloads through the setter.
        FormHandler.getInstance.ParseTextSelector.InputText.Text = Me.sSourceText
        If FormHandler.getInstance.ParseTextSelector.DisplayDialog(Me) = DialogResult.OK Then
            SourceText = FormHandler.getInstance.ParseTextSelector.InputText.Text
        End If
    End Sub

    Private Sub SetLayout(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim owner As ToolStripMenuItem = DirectCast(menuItem.OwnerItem, ToolStripMenuItem)

        ' Same radio-style pattern as SetSourceType. Assigning LayoutStyle reloads with the new
        ' SizeMode.
        For Each item As ToolStripMenuItem In owner.DropDownItems
            If item Is menuItem Then
                item.Checked = True
                LayoutStyle = item.Tag
            Else
                item.Checked = False
            End If
        Next
    End Sub

End Class
