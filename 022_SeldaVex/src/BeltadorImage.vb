' Shows one image inside the base display object's panel, taken from embedded text, a local file
' path or an HTTP address according to the source type. Setting the layout, source type or source
' text all leads to UpdateDisplay. UpdateDisplay creates a docked PictureBox named "Picture" on
' first use and passes the loaded image to ShowImage. Save and Create round-trip the control
' through a one-row DataTable whose columns come from CreationFields. The context-menu handlers
' added by SetupContextMenu write back through the same properties, so each menu edit refreshes
' the display.
Imports TorveTro
Imports BeltadorMessaging

Public Class BeltadorImage
    Inherits SeldaVex.ReadDisplayObject

    ''' <summary>
    ''' Holds embedded image text, a file path that may contain %% inserts, or a URL, depending on
    ''' stSourceType; while it is empty UpdateDisplay loads nothing.
    ''' </summary>
    Protected sSourceText As Object = ""
    Private stSourceType As GraphicsGlobal.ImageSourceTypes = GraphicsGlobal.ImageSourceTypes.Encapsulated
    Protected Friend lsLayoutStyle As PictureBoxSizeMode
    ''' <summary>
    ''' Cleared whenever SourceText is assigned, so the Encapsulated branch decodes the new text
    ''' exactly once; the other source types ignore it.
    ''' </summary>
    Private bInitialized As Boolean = False

    ''' <summary>
    ''' Kept as a field so Opening can resync this submenu's checkmarks each time the context menu
    ''' is shown.
    ''' </summary>
    Private mnuSourceType As ToolStripMenuItem

    Public Overridable Property LayoutStyle() As PictureBoxSizeMode
        Get
            LayoutStyle = lsLayoutStyle
        End Get
        Set(ByVal value As PictureBoxSizeMode)
            lsLayoutStyle = value
            ' The new SizeMode reaches the PictureBox only inside UpdateDisplay's non-empty-text
            ' branch; with empty source text the value is just stored for later.
            UpdateDisplay()
        End Set
    End Property

    Public Property SourceType() As GraphicsGlobal.ImageSourceTypes
        Get
            SourceType = stSourceType
        End Get
        Set(ByVal value As GraphicsGlobal.ImageSourceTypes)
            stSourceType = value
            ' bInitialized is not reset here, so switching back to Encapsulated after its text was
            ' already decoded does not decode again until SourceText is assigned.
            UpdateDisplay()
        End Set
    End Property

    Public Property SourceText() As String
        Get
            SourceText = sSourceText
        End Get
        Set(ByVal value As String)
            sSourceText = value
            bInitialized = False
            UpdateDisplay()
        End Set
    End Property

    Public WriteOnly Property ForceSourceText As String
        Set(value As String)
            ' Skips sSourceText and the source type entirely: the decoded image is shown directly,
            ' Save does not record it, and the next UpdateDisplay pass that loads an image
            ' replaces it.
            ShowImage(AlveZa.Global.Functions.DeserializeFromBase64(value))
        End Set
    End Property

    Private Sub ShowImage(ByVal i As Image)
        ' The PictureBox must be changed on the thread that owns the panel, so a call from another
        ' thread is queued with BeginInvoke and returns without waiting. This relies on
        ' UpdateDisplay having already added the "Picture" child.
        If DisplayPanel.InvokeRequired = True Then
            DisplayPanel.BeginInvoke(Sub()
                                         DirectCast(DisplayPanel.Controls("Picture"), PictureBox).Image = i
                                     End Sub)
        Else
            DirectCast(DisplayPanel.Controls("Picture"), PictureBox).Image = i
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        bPasteable = False
    End Sub

    ''' <summary>
    ''' Loads an image the way stSourceType says and shows it only when bUpd is set, so a pass that
    ''' finds nothing new leaves the current image in place.
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        Dim bUpd As Boolean = False
        ' VB keeps a Static local per instance, so each image remembers the last file path it
        ' loaded, and the same path is not read from disk twice while the source stays a file path.
        Static sLastPath As String = ""

        'Initialize PictureBox if not present
        If Not DisplayPanel.Controls.ContainsKey("Picture") Then
            ' Created lazily and found again by the name "Picture", which ShowImage also looks up.
            Dim newPicture As New PictureBox
            newPicture.Dock = DockStyle.Fill
            newPicture.Name = "Picture"
            DisplayPanel.Controls.Add(newPicture)
        End If

        'Create Image
        If Me.sSourceText <> "" Then
            Dim loaded As Image = Nothing
            ' Applied on every pass that has text, which is how the LayoutStyle setter takes
            ' effect.
            DirectCast(DisplayPanel.Controls("Picture"), PictureBox).SizeMode = lsLayoutStyle

            Try
                ' Forgetting the last path outside FilePath mode means that switching back to
                ' FilePath reloads the file even if the path is unchanged.
                If stSourceType <> GraphicsGlobal.ImageSourceTypes.FilePath Then sLastPath = ""
                Select Case stSourceType
                    'Encapsulated instance of image
                    Case GraphicsGlobal.ImageSourceTypes.Encapsulated
                        ' Embedded text is decoded on the first pass after the text is set. Later
                        ' updates in this mode leave the shown image as it is.
                        If bInitialized = False Then
                            loaded = AlveZa.Global.Functions.DeserializeFromBase64(Me.sSourceText)
                            bUpd = True
                            bInitialized = True
                        End If
                    'Local file path
                    Case GraphicsGlobal.ImageSourceTypes.FilePath
                        Dim sPath As String = ValidatePath()
                        ' Example: with "C:\a.png" the first pass reads the file, and a second
                        ' pass with the same path skips the read. An invalid path yields "" and
                        ' loads nothing.
                        If String.IsNullOrEmpty(sPath) = False AndAlso sPath.Equals(sLastPath) = False Then
                            loaded = Image.FromFile(sPath)
                            bUpd = True
                        End If
                        ' Also records an empty result, so the next valid path is always read.
                        sLastPath = sPath
                    'HTTP path
                    Case GraphicsGlobal.ImageSourceTypes.HTTP
                        Try
                            ' The HTTP branch downloads again on every update. A failed download
                            ' becomes a placeholder sized to the panel, so download errors never
                            ' reach the outer Catch.
                            loaded = GraphicsGlobal.GetBitmapFromURL(sSourceText)
                        Catch ex As Exception
                            loaded = GraphicsGlobal.GetPlaceholder(GetDisplayPanel.Width, GetDisplayPanel.Height)
                        End Try
                        bUpd = True
                End Select

                If bUpd Then ShowImage(loaded)
            Catch ex As Exception
                ' Any other failure, such as undecodable text or an unreadable file, is written to
                ' the console and replaced by a white bitmap with a message, so the control never
                ' stays blank without a sign.
                Console.WriteLine(ex.Message & ex.StackTrace)
                Dim errorImage As New Bitmap(DisplayPanel.Width, DisplayPanel.Height)
                Dim g As Graphics = Graphics.FromImage(errorImage)
                g.Clear(Color.White)
                g.DrawString("Error Loading Image", Font, Brushes.Black, New Point(1, 1))
                g.Dispose()
                ShowImage(errorImage)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Starts from the default row of CreationFields and overwrites every column.
    ''' ParentDisplayObject must be set, since its Name is read.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim dt As DataTable = CreationFields()
        dt.Rows(0).SetField("controltype", "BeltadorImage")
        dt.Rows(0).SetField("name", Name)
        dt.Rows(0).SetField("parent", ParentDisplayObject.Name)
        dt.Rows(0).SetField("layoutstyle", CInt(lsLayoutStyle))
        dt.Rows(0).SetField("x", Location.X)
        dt.Rows(0).SetField("y", Location.Y)
        dt.Rows(0).SetField("zorder", ZOrder)
        dt.Rows(0).SetField("width", Width)
        dt.Rows(0).SetField("height", Height)
        dt.Rows(0).SetField("InFront", InFront)
        dt.Rows(0).SetField("takeparentcolors", TakeParentColors)
        dt.Rows(0).SetField("backgroundcolor", BackgroundColor.ToArgb)
        dt.Rows(0).SetField("borderstyle", CInt(DisplayBorderStyle))
        dt.Rows(0).SetField("sourcetype", CInt(SourceType))
        dt.Rows(0).SetField("sourcetext", SourceText)
        ' Each key gets a trailing separator, so keys "a" and "b" give "a;b;". Create splits with
        ' RemoveEmptyEntries, which drops the final empty piece.
        Dim tagList As New System.Text.StringBuilder
        For Each t As String In dTagMap.Keys.ToList
            tagList.Append(t & ";")
        Next
        dt.Rows(0).SetField("tags", tagList.ToString)

        Return dt
    End Function

    ''' <summary>
    ''' CreationFields makes untyped string columns, so the assignments below rely on VB's late
    ''' conversions. lsLayoutStyle is set through the field without a refresh. The SourceType and
    ''' SourceText setters each call UpdateDisplay, and the SourceText setter clears bInitialized so
    ''' that embedded text is decoded there.
    ''' </summary>
    Public Shared Function Create(ByVal values As DataTable) As BeltadorImage
        Dim newControl As BeltadorImage = New BeltadorImage

        newControl.Name = values.Rows(0)("name")
        newControl.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0)("parent"))
        newControl.Location = New Point(values.Rows(0)("x"), values.Rows(0)("y"))
        newControl.lsLayoutStyle = Integer.Parse(values.Rows(0)("layoutstyle"))
        newControl.ZOrder = values.Rows(0)("zorder")
        newControl.Width = values.Rows(0)("width")
        newControl.Height = values.Rows(0)("height")
        newControl.InFront = values.Rows(0)("InFront")
        newControl.TakeParentColors = values.Rows(0)("takeparentcolors")
        newControl.BackgroundColor = Color.FromArgb(values.Rows(0)("backgroundcolor"))
        newControl.DisplayBorderStyle = values.Rows(0)("borderstyle")
        newControl.SourceType = Integer.Parse(values.Rows(0)("sourcetype").ToString)
        newControl.SourceText = values.Rows(0)("sourcetext")
        Dim tagNames As String()
        Try
            ' A DBNull tags cell makes CStr throw InvalidCastException, which is treated as having
            ' no tags.
            tagNames = CStr(values.Rows(0)("tags")).Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
        Catch ex As InvalidCastException
            tagNames = {}
        End Try

        For Each t As String In tagNames
            newControl.AddTag(t)
        Next

        Return newControl
    End Function

    ''' <summary>
    ''' Rows.Add fills columns by position, so its arguments follow the column order. Note that
    ''' "sourcetext" precedes "sourcetype", so "" goes to sourcetext and 1 to sourcetype. The name
    ''' and parent values are placeholders that Save overwrites.
    ''' </summary>
    Public Overloads Shared Function CreationFields() As DataTable
        Dim dt As New DataTable("DisplayObject")
        dt.Columns.Add("controltype")
        dt.Columns.Add("name")
        dt.Columns.Add("parent")
        dt.Columns.Add("layoutstyle")
        dt.Columns.Add("x")
        dt.Columns.Add("y")
        dt.Columns.Add("zorder")
        dt.Columns.Add("width")
        dt.Columns.Add("height")
        dt.Columns.Add("InFront")
        dt.Columns.Add("takeparentcolors")
        dt.Columns.Add("backgroundcolor")
        dt.Columns.Add("borderstyle")
        dt.Columns.Add("sourcetext")
        dt.Columns.Add("sourcetype")
        dt.Columns.Add("tags")
        dt.Rows.Add("BeltadorImage", "shouldhavethis", "needthistoo", 3, 1, 1, 0, 100, 100, True, False,
                    Color.White.ToArgb, 2, "", 1, "")
        Return dt
    End Function

    ''' <summary>
    ''' Runs UpdateDisplay and discards any exception it lets through, so callers never see a
    ''' failure.
    ''' </summary>
    Public Sub ForceUpdate()
        Try
            UpdateDisplay()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Expands %% inserts through RegularExpression.ParseInserts, then strips at most one leading
    ''' and one trailing quote, so "C:\x.png" in quotes becomes C:\x.png. It returns "" if any
    ''' invalid path character remains, which UpdateDisplay treats as nothing to load.
    ''' </summary>
    Private Function ValidatePath()
        Dim sNewPath As String = ""
        Dim sPath As String = SourceText
        If sPath.Contains("%%") Then sPath = RegularExpression.ParseInserts(sPath)
        If sPath.StartsWith("""") Then sPath = sPath.Substring(1)
        If sPath.EndsWith("""") Then sPath = sPath.Substring(0, sPath.Length - 1)


        If Not (sPath.IndexOfAny(System.IO.Path.GetInvalidPathChars()) >= 0) Then
            sNewPath = sPath
        End If

        Return sNewPath
    End Function

    ''' <summary>
    ''' The base items must exist before they are removed. The inserts below at fixed positions 12
    ''' to 15 require the menu to still hold at least 12 items after the removals.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        'Remove Unwanted Items
        mnuContext.Items.Remove(Me.ToolStripSeparator4)
        mnuContext.Items.Remove(Me.AddNewControlToolStripMenuItem)
        mnuContext.Items.Remove(Me.PasteToolStripMenuItem)
        Me.ColorToolStripMenuItem.DropDownItems.Remove(Me.ForegroundColorToolStripMenuItem1)

        'Add Custom Properties
        Dim mSourceText As New ToolStripMenuItem
        mSourceText.Name = "mnuSourceTextToolStripmenuItem"
        mSourceText.Text = "Source Text"
        AddHandler mSourceText.Click, AddressOf SetSourceText

        Dim mLayout As New ToolStripMenuItem
        mLayout.Name = "mnuLayout"
        mLayout.Text = "Image Layout"
        For Each e In [Enum].GetValues(lsLayoutStyle.GetType)
            Dim mLayoutItem As New ToolStripMenuItem
            mLayoutItem.Text = e.ToString
            AddHandler mLayoutItem.Click, AddressOf SetLayout
            If e = lsLayoutStyle Then mLayoutItem.Checked = True
            ' The enum value stored in Tag lets SetLayout apply the choice without parsing the
            ' text.
            mLayoutItem.Tag = e
            mLayout.DropDownItems.Add(mLayoutItem)
        Next

        mnuSourceType = New ToolStripMenuItem
        mnuSourceType.Name = "mnuSourceType"
        mnuSourceType.Text = "Image Source Type"
        For Each e In [Enum].GetValues(stSourceType.GetType)
            Dim m As New ToolStripMenuItem
            m.Text = e.ToString
            AddHandler m.Click, AddressOf SetSourceType
            If e = stSourceType Then m.Checked = True
            m.Tag = e
            mnuSourceType.DropDownItems.Add(m)
        Next

        mnuContext.Items.Insert(12, mSourceText)
        mnuContext.Items.Insert(13, mLayout)
        mnuContext.Items.Insert(14, mnuSourceType)

        Dim tLoadImage As New ToolStripMenuItem
        tLoadImage.Name = "mnuLoadImage"
        tLoadImage.Text = "Load Image From File"
        ' Enabled only for the two source types that OpenImageFile can handle; SetSourceType
        ' recomputes this after each change.
        tLoadImage.Enabled = (SourceType = GraphicsGlobal.ImageSourceTypes.Encapsulated OrElse
            SourceType = GraphicsGlobal.ImageSourceTypes.FilePath)
        AddHandler tLoadImage.Click, AddressOf OpenImageFile

        mnuContext.Items.Insert(15, tLoadImage)
    End Sub

    ''' <summary>
    ''' Resyncs checkmarks by position, which relies on SetupContextMenu having added the items in
    ''' the same enum order. This way a SourceType set from code still shows correctly.
    ''' </summary>
    Private Shadows Sub Opening() Handles mnuContext.Opening
        Dim i As Integer = 0
        For Each element As Object In [Enum].GetValues(stSourceType.GetType)
            DirectCast(mnuSourceType.DropDownItems(i), ToolStripMenuItem).Checked = element = stSourceType
            i += 1
        Next
    End Sub

    Private Sub OpenImageFile(ByVal sender As Object, ByVal e As EventArgs)
        Dim dOpenFileDialog As New OpenFileDialog
        Dim sSeperator As String = ";"
        ' Builds the "Images" filter from every installed decoder's extension list, joined with
        ' semicolons.
        Dim sExts As String = String.Join(sSeperator, Imaging.ImageCodecInfo.GetImageDecoders().Select(Function(ici) ici.FilenameExtension))
        dOpenFileDialog.Filter = $"Images|{sExts}|All Files|*.*"
        dOpenFileDialog.Multiselect = False
        If dOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim sSource As String
            If SourceType = GraphicsGlobal.ImageSourceTypes.Encapsulated Then
                ' In Encapsulated mode the file is read and serialized to text, and the Using
                ' block disposes the image, so only the text is kept. In FilePath mode just the
                ' path is stored, and UpdateDisplay reads it.
                Using img As Image = Image.FromFile(dOpenFileDialog.FileName)
                    sSource = AlveZa.Global.Functions.SerializeToBase64(img)
                End Using
                SourceText = sSource
            ElseIf SourceType = GraphicsGlobal.ImageSourceTypes.FilePath Then
                SourceText = dOpenFileDialog.FileName
            Else
                Dim dMsg As New BeltadorMessaging.MessageDisplay("Cannot open file!", "Cannot open files for source type '" & SourceType.ToString & "'", BeltadorMessaging.Theme.Themes.Error, BeltadorMessaging.ButtonType.Okay, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses OwnerItem to reach the sibling entries and checks only the clicked one. Assigning
    ''' SourceType refreshes the display before the load-image entry is re-enabled or disabled
    ''' below.
    ''' </summary>
    Private Sub SetSourceType(ByVal sender As Object, ByVal e As EventArgs)
        Dim m As ToolStripMenuItem = sender
        Dim mLayout As ToolStripMenuItem = m.OwnerItem
        For Each ms As ToolStripMenuItem In mLayout.DropDownItems
            If ms Is m Then
                ms.Checked = True
                SourceType = ms.Tag
            Else
                ms.Checked = False
            End If
        Next

        For Each tOpt As ToolStripItem In mnuContext.Items
            If TypeOf tOpt Is ToolStripMenuItem Then
                If tOpt.Name = "mnuLoadImage" Then
                    DirectCast(tOpt, ToolStripMenuItem).Enabled =
                        (SourceType = GraphicsGlobal.ImageSourceTypes.Encapsulated OrElse
                        SourceType = GraphicsGlobal.ImageSourceTypes.FilePath)
                    Exit For
                End If
            End If
        Next
    End Sub

    Private Sub SetSourceText(sender As Object, e As EventArgs)
        ' The shared ParseTextSelector dialog is preloaded with the current text. Only OK applies
        ' the edit, through the setter that clears bInitialized.
        FormHandler.getInstance.ParseTextSelector.InputText.Text = sSourceText
        If FormHandler.getInstance.ParseTextSelector.DisplayDialog(Me) = DialogResult.OK Then
            SourceText = FormHandler.getInstance.ParseTextSelector.InputText.Text
        End If
    End Sub


    ''' <summary>
    ''' Same single-check pattern as SetSourceType. Assigning LayoutStyle refreshes the display
    ''' through its setter.
    ''' </summary>
    Private Shadows Sub SetLayout(ByVal sender As Object, ByVal e As EventArgs)
        Dim m As ToolStripMenuItem = sender
        Dim mLayout As ToolStripMenuItem = m.OwnerItem
        For Each ms As ToolStripMenuItem In mLayout.DropDownItems
            If ms Is m Then
                ms.Checked = True
                LayoutStyle = ms.Tag
            Else
                ms.Checked = False
            End If
        Next
    End Sub

End Class
