' Handlers for the print-layout editor form that add, copy, delete and edit layout items. Each
' list view item's Tag holds a DataRow from a table of dsPrintLayout: TEXT, BARCODE, IMAGE, SHAPE
' or LAYOUT. Item rows link to their layout through LAYOUT_Id and through relations named
' "LAYOUT_" plus the table name. Handlers change a row first, then refresh the matching list item
' (AddLabelItem, AddShapeItem and so on) or the design surface doLayout (UpdateImage,
' SetPrintItem). The shared flag bFormChanging is set while code writes editor values, so change
' handlers that test it skip writing those values back into the row.
Imports TorveTro
Imports BeltadorLookup
Imports AlveZa.FenbeTro
Imports SeldaVex
Imports System.Windows.Forms
Imports System.Drawing
Imports System.String
Imports System.Drawing.Imaging
Imports System.IO

Partial Public Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the selected image item's picture with one chosen from disk, and needs exactly one
    ''' selected image. The file is always loaded, so a bad file stops here before the row changes.
    ''' An Encapsulated row stores compressed bitmap data, a FilePath row stores the path, and any
    ''' other source type (such as HTTP) is refused after loading.
    ''' </summary>
    Private Sub cmdBrowseImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseImage.Click

        If lvImages.SelectedItems.Count <> 1 Then Return

        Dim ofdImage As New OpenFileDialog
        ' Each decoder's FilenameExtension is already a semicolon-separated pattern list, so
        ' joining them with ";" gives one flat pattern for the "Images" filter entry.
        Dim sFilter As String = String.Join(";", ImageCodecInfo.GetImageDecoders().Select(Function(ici) ici.FilenameExtension))

        ofdImage.Filter = String.Format("Images|{0}|All Files|*.*", sFilter)
        ofdImage.Multiselect = False

        Dim dr As DialogResult = ofdImage.ShowDialog

        Dim bFoundFile As Boolean = False
        If dr = Windows.Forms.DialogResult.OK Then
            Dim imgSource As Bitmap = Nothing
            Try
                imgSource = Bitmap.FromFile(ofdImage.FileName)
            Catch ex As Exception
                MsgBox("Failed to load image from file: " & ex.Message, MsgBoxStyle.Exclamation, "Invalid File")
                Return
            End Try
            ' The item's Tag is the image DataRow, so a column can be read straight from it by
            ' name.
            Dim sourcetype As GraphicsGlobal.ImageSourceTypes = lvImages.SelectedItems(0).Tag("sourcetype")
            If sourcetype = GraphicsGlobal.ImageSourceTypes.Encapsulated Then
                lvImages.SelectedItems(0).Tag("source") = GraphicsGlobal.GetCompressedBitmap(imgSource, False)
                bFoundFile = True
            ElseIf sourcetype = GraphicsGlobal.ImageSourceTypes.FilePath Then
                lvImages.SelectedItems(0).Tag("source") = ofdImage.FileName
                txtImageSource.Text = ofdImage.FileName
                bFoundFile = True
            Else
                MsgBox("Cannot open files for source type '" & sourcetype.ToString & "'", MsgBoxStyle.Exclamation, "Wrong Source Type")
            End If

            If bFoundFile Then

                Dim drImage As DataRow = lvImages.SelectedItems(0).Tag

                ' The flag is raised while the up/down controls are set, so handlers that check it
                ' do not treat the change as a user edit; the row already holds the loaded size.
                bFormChanging = True
                drImage("width") = imgSource.Width
                drImage("height") = imgSource.Height

                udImageHeight.Value = drImage("height")
                udImageWidth.Value = drImage("width")
                bFormChanging = False

                ' Encapsulated data cannot be shown as text, so the box shows a placeholder and
                ' browsing is turned off.
                If sourcetype = GraphicsGlobal.ImageSourceTypes.Encapsulated Then
                    txtImageSource.Text = "[source is not human readable]"
                    cmdBrowseImage.Enabled = False
                End If

                ' Called only after the row holds both the new source and the new size.
                UpdateImage(sender, e)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles a change of an image's source type. When the new type is Encapsulated and the
    ''' current FilePath or HTTP source still loads, the user may embed that image and keep it. In
    ''' every other case the user must confirm clearing the source. On cancel, the combo is set back
    ''' to the row's current type.
    ''' </summary>
    Private Sub cboSourceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSourceType.SelectedIndexChanged
        ' Programmatic changes, such as the combo being reset below, return here, so the user is
        ' not prompted again.
        If bFormChanging Then Return

        Dim drImage As DataRow = lvImages.SelectedItems(0).Tag

        Dim imgSource As Bitmap = Nothing
        Dim bSizeFromFile As Boolean = False
        If CType(cboSourceType.SelectedItem, ComboItem).Value = GraphicsGlobal.ImageSourceTypes.Encapsulated Then
            If drImage("sourcetype") = GraphicsGlobal.ImageSourceTypes.FilePath Then
                ' A load failure leaves imgSource as Nothing, which leads to the clearing prompt
                ' below.
                Try
                    imgSource = Bitmap.FromFile(drImage("source"))
                Catch ex As Exception

                End Try
            ElseIf drImage("sourcetype") = GraphicsGlobal.ImageSourceTypes.HTTP Then
                Try
                    imgSource = GraphicsGlobal.GetBitmapFromURL(drImage("source"))
                Catch ex As Exception

                End Try
            End If
            If Not imgSource Is Nothing Then
                If MsgBox("You have switched to an Encapsulated image style, would you like to encapsulate the current image?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Keep Current Image?") = MsgBoxResult.Yes Then
                    drImage("source") = GraphicsGlobal.GetCompressedBitmap(imgSource, False)
                    drImage("sourcetype") = CType(cboSourceType.SelectedItem, ComboItem).Value
                    ' Marks that the image was kept, so the clearing prompt below is skipped.
                    bSizeFromFile = True
                    UpdateImage(sender, e)
                End If
            End If
        End If


        ' Reached when nothing was encapsulated: the target type is not Encapsulated, the load
        ' failed, or the user answered No.
        If bSizeFromFile = False Then

            If MsgBox("Changing the Source Type will erase any existing image data, are you sure you want to continue?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, "Change Source Type") = MsgBoxResult.Ok Then

                drImage("sourcetype") = CType(cboSourceType.SelectedItem, ComboItem).Value
                drImage("source") = ""
                txtImageSource.Text = ""

                UpdateImage(sender, e)
            Else
                ' Looks for the combo entry whose value equals the row's type, which is still
                ' unchanged.
                For i As Integer = 0 To cboSourceType.Items.Count
                    If CType(cboSourceType.Items(i), ComboItem).Value = drImage("sourcetype") Then
                        ' Raised so that setting SelectedIndex does not re-enter this handler's
                        ' prompts.
                        bFormChanging = True
                        cboSourceType.SelectedIndex = i
                        bFormChanging = False
                        Return
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the typed source text when the source label is clicked. It acts only while the image
    ''' editors are enabled, meaning an image is selected. A source that loads also updates the
    ''' stored size. A source that fails to load may be applied anyway, and the old size is kept. An
    ''' Encapsulated row matches neither branch, so its text box is reset to the stored source.
    ''' </summary>
    Private Sub lblSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSource.Click
        If udImageHeight.Enabled Then

            Dim dr As DataRow = lvImages.SelectedItems(0).Tag

            Dim bUpdateSource As Boolean = False
            Dim bUpdateSize As Boolean = False
            Dim bmpImage As Bitmap = Nothing
            If dr("sourcetype") = GraphicsGlobal.ImageSourceTypes.FilePath Then
                ' A missing file and a file that exists but fails to decode both end at the same
                ' "apply anyway" prompt.
                If Not txtImageSource.Text Is Nothing AndAlso System.IO.File.Exists(txtImageSource.Text) Then
                    Try
                        bmpImage = Bitmap.FromFile(txtImageSource.Text)
                        bUpdateSize = True
                        bUpdateSource = True

                    Catch ex As Exception

                    End Try
                End If
                If bUpdateSize = False Then
                    If MsgBox("File Does Not Exist, Apply this source anyway?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "File Not Found") = MsgBoxResult.Yes Then
                        bUpdateSource = True
                        MsgBox("Since the file cannot be loaded, the existing size for this image object will be used.", MsgBoxStyle.Information, "Unconfirmed Size")
                    End If

                End If
            ElseIf dr("sourcetype") = GraphicsGlobal.ImageSourceTypes.HTTP Then
                Try
                    bmpImage = GraphicsGlobal.GetBitmapFromURL(txtImageSource.Text)
                    bUpdateSize = True
                    bUpdateSource = True
                Catch ex As Exception
                    If MsgBox("File Does Not Exist or could not be loaded, Apply this source anyway?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "HTTP File Not Found") = MsgBoxResult.Yes Then
                        bUpdateSource = True
                        MsgBox("Since the file cannot be loaded, the existing size for this image object will be used.", MsgBoxStyle.Information, "Unconfirmed Size")
                    End If
                End Try
            End If

            If bUpdateSource Then
                dr("source") = txtImageSource.Text
                ' Only a loaded bitmap gives a size; a source applied anyway keeps the row's old
                ' width and height.
                If bUpdateSize Then
                    bFormChanging = True
                    dr("height") = bmpImage.Height
                    dr("width") = bmpImage.Width
                    udImageHeight.Value = bmpImage.Height
                    udImageWidth.Value = bmpImage.Width
                    bFormChanging = False
                End If
                UpdateImage(sender, e)
            Else
                ' Undoes the typed text when the source was not applied.
                txtImageSource.Text = dr("source")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Adds a row with default values to the table that belongs to the active list view, then adds
    ''' its list item. Any list view other than labels, barcodes, images and layouts is treated as
    ''' shapes. Any exception is shown as a generic failure message.
    ''' </summary>
    Private Sub mnuAddItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddItem.Click

        Try
            Dim dr As DataRow = Nothing
            Dim bLayoutItem As Boolean = False

            If Me.lvEditing Is lvLabels Then
                dr = dsPrintLayout.Tables("TEXT").NewRow
                ' The current time makes each new label's text different from the last.
                dr("basetext") = "New Label " & Now.ToLongTimeString
                dr("fontsize") = Me.Font.Size
                dr("fontfamily") = Me.Font.FontFamily.Name
                ' The FontStyle flags are stored as their enum value and are cast back when read,
                ' as in cmdSetDefaultHeight_Click.
                dr("fontstyle") = Me.Font.Style
                dr("forecolor") = Color.Black.ToArgb
                dr("backcolor") = Color.White.ToArgb
                dr("forcedheight") = 0

            ElseIf Me.lvEditing Is lvBarcodes Then
                dr = dsPrintLayout.Tables("BARCODE").NewRow
                dr("basetext") = "DEFAULT"
                dr("labeltext") = "DEFAULT"
                dr("fontsize") = Me.Font.Size
                dr("fontfamily") = Me.Font.FontFamily.Name
                dr("fontstyle") = Me.Font.Style
                dr("forecolor") = Color.Black.ToArgb
                dr("backcolor") = Color.White.ToArgb
                dr("textforecolor") = Color.Black.ToArgb
                dr("textbackcolor") = Color.White.ToArgb
                dr("symbology") = BeltadorBarcodeFactory.BarcodeSymbology.BeltadorBarcodeStyle_Code128
                dr("textlocation") = GraphicsGlobal.TextLocations.TextLocation_BottomCenter
                dr("checkdigit") = False
                dr("barheight") = 25
                dr("unitsize") = 1

            ElseIf Me.lvEditing Is lvImages Then
                dr = dsPrintLayout.Tables("IMAGE").NewRow
                dr("height") = 35
                dr("width") = 35
                dr("source") = "[default]"
                dr("sourcetype") = GraphicsGlobal.ImageSourceTypes.Encapsulated

            ElseIf Me.lvEditing Is lvLayouts Then
                bLayoutItem = True
                dr = dsPrintLayout.Tables("LAYOUT").NewRow
                ' The timestamp gives new layouts different names.
                dr("name") = "New Layout " & Now.ToString
                dr("height") = 3
                dr("width") = 5
                dr("dpi") = 300
                ' -1 is the signed ARGB value of opaque white, the same value as
                ' Color.White.ToArgb.
                dr("backcolor") = -1 '....Color.White.ToArgb

            Else '...is shapes

                dr = dsPrintLayout.Tables("SHAPE").NewRow
                dr("height") = 50
                dr("width") = 50
                ' Shape types are stored from 1, so type 1 is combo index 0 in SetShapeDetails.
                dr("shapetype") = 1
                dr("lineweight") = 2
                dr("bordercolor") = Color.Black.ToArgb
                ' The inside colour starts as the design surface's background colour.
                dr("color") = doLayout.BackColor.ToArgb

            End If

            ' Item rows are attached to the selected layout and placed at (25, 25). Layout rows,
            ' and items added with no layout selected, skip this step. SHAPE rows get no rotation
            ' value.
            If Not bLayoutItem And lvLayouts.SelectedItems.Count > 0 Then
                dr("LAYOUT_Id") = lvLayouts.SelectedItems(0).Tag("LAYOUT_Id")
                dr("x") = 25
                dr("y") = 25
                If Not dr.Table.TableName = "SHAPE" Then
                    dr("rotation") = 0
                End If
            End If

            dsPrintLayout.Tables(dr.Table.TableName).Rows.Add(dr)

            ' Adds the list view entry that matches the table the new row went into.
            Select Case dr.Table.TableName
                Case "TEXT"
                    AddLabelItem(dr)

                Case "BARCODE"
                    AddBarcodeItem(dr)

                Case "IMAGE"
                    AddImageItem(dr)

                Case "SHAPE"
                    AddShapeItem(dr)

                Case "LAYOUT"
                    AddLayoutItem(dr)

            End Select

        Catch ex As Exception
            MessageBox.Show("Action Failure, try again.")
        End Try

    End Sub

    ''' <summary>
    ''' Deletes every selected item of the active list view. Each one is removed from the design
    ''' surface (when a layout is being edited), then from its table, then from the list.
    ''' </summary>
    Private Sub mnuDeleteItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteItem.Click
        Dim dr As DataRow = Nothing
        If lvEditing.SelectedItems.Count > 0 Then
            ' Goes from the last index down, so removing an item does not shift the indices of the
            ' items still to be handled.
            For i As Integer = lvEditing.SelectedItems.Count - 1 To 0 Step -1

                dr = lvEditing.SelectedItems(i).Tag

                '...delete control from surface
                If bEditingLayout Then
                    For Each ctrl As Control In doLayout.GetDisplayPanel.Controls
                        ' Finds the surface control by reference: its Tag is the same DataRow
                        ' object as the list item's Tag.
                        If ctrl.Tag Is CType(lvEditing.SelectedItems(i).Tag, DataRow) Then
                            SeldaVex.ControlHandler.GetInstance.Me_DeleteControl(ctrl, False)
                            Exit For
                        End If
                    Next
                End If

                '...delete row from table
                dsPrintLayout.Tables(dr.Table.TableName).Rows.Remove(dr)
                lvEditing.Items.Remove(lvEditing.SelectedItems(i))

            Next
        End If


    End Sub

    ''' <summary>
    ''' Shape editors are filled only for a single selection; with none or several selected they are
    ''' disabled.
    ''' </summary>
    Private Sub lvShapes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvShapes.SelectedIndexChanged

        If lvShapes.SelectedItems.Count = 1 Then
            SetShapeDetails(lvShapes.SelectedItems(0).Tag)
        Else
            udShapeX.Enabled = False
            udShapeY.Enabled = False
            udShapeHeight.Enabled = False
            udShapeWidth.Enabled = False
            cboShapeType.Enabled = False
            udBorderWeight.Enabled = False
            pnlShapeBorderColor.Enabled = False
            pnlShapeInsideColor.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Loads a shape row into the editors with bFormChanging raised, so the ValueChanged and
    ''' BackColorChanged events this causes are ignored by UpdateShape.
    ''' </summary>
    Private Sub SetShapeDetails(ByVal dr As DataRow)
        '...make sure the form is not updating data
        bFormChanging = True
        udShapeX.Enabled = True
        udShapeX.Value = dr("x")
        udShapeY.Enabled = True
        udShapeY.Value = dr("y")
        udShapeHeight.Enabled = True
        udShapeHeight.Value = dr("height")
        udShapeWidth.Enabled = True
        udShapeWidth.Value = dr("width")
        udBorderWeight.Enabled = True
        udBorderWeight.Value = dr("lineweight")
        pnlShapeBorderColor.Enabled = True
        pnlShapeBorderColor.BackColor = Color.FromArgb(dr("bordercolor"))
        pnlShapeInsideColor.Enabled = True
        pnlShapeInsideColor.BackColor = Color.FromArgb(dr("color"))
        cboShapeType.Enabled = True
        ' Stored shape type 1 becomes combo index 0; UpdateShape adds the 1 back.
        cboShapeType.SelectedIndex = dr("shapetype") - 1
        bFormChanging = False
    End Sub

    Private Sub UpdateShape(ByVal sender As Object, ByVal e As System.EventArgs) Handles udShapeWidth.ValueChanged, udShapeHeight.ValueChanged, cboShapeType.SelectedIndexChanged, udShapeY.ValueChanged, udShapeX.ValueChanged, udBorderWeight.ValueChanged, pnlShapeBorderColor.BackColorChanged, pnlShapeInsideColor.BackColorChanged
        ' Every editor value is written back on any change, including the colour panels and border
        ' weight.
        If bFormChanging = False AndAlso lvShapes.SelectedItems.Count > 0 Then
            ' Uses the first selected shape even when several are selected.
            Dim dr As DataRow = lvShapes.SelectedItems(0).Tag
            dr("x") = udShapeX.Value
            dr("y") = udShapeY.Value
            dr("height") = udShapeHeight.Value
            dr("width") = udShapeWidth.Value
            ' Index 0 is stored as shapetype 1, the reverse of SetShapeDetails.
            dr("shapetype") = cboShapeType.SelectedIndex + 1
            dr("color") = pnlShapeInsideColor.BackColor.ToArgb
            dr("bordercolor") = pnlShapeBorderColor.BackColor.ToArgb
            dr("lineweight") = udBorderWeight.Value

            '....update DisplayObject
            '...first try to update the layout surface instance
            If bEditingLayout Then
                For Each ctrl As Control In doLayout.GetDisplayPanel.Controls
                    If ctrl.Tag Is dr Then
                        ' Re-renders the matching surface control using only the VARIABLE rows of
                        ' the shape's own layout; a shape in layout 4 gives the filter
                        ' "LAYOUT_Id=4".
                        SetPrintItem(dr, dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & dr("LAYOUT_Id")), ctrl)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected layout row, named with "_copy", then copies every TEXT, BARCODE, IMAGE,
    ''' SHAPE and VARIABLE child row to point at the new layout. Only the new layout gets a list
    ''' view item.
    ''' </summary>
    Private Sub mnuCopyLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyLayout.Click

        If lvLayouts.SelectedItems.Count <> 1 Then Return

        Dim drOld As DataRow = lvLayouts.SelectedItems(0).Tag
        Dim drNew As DataRow = dsPrintLayout.Tables("LAYOUT").NewRow
        drNew("name") = drOld("name") & "_copy"
        drNew("height") = drOld("height")
        drNew("width") = drOld("width")
        drNew("dpi") = drOld("dpi")
        drNew("backcolor") = drOld("backcolor")

        dsPrintLayout.Tables("LAYOUT").Rows.Add(drNew)
        ' AcceptChanges marks every pending change in the whole dataset as accepted, not just the
        ' new layout row.
        dsPrintLayout.AcceptChanges()

        '....now clone all the other items in the layout
        Dim iNewLayoutId As Integer = drNew("LAYOUT_Id")

        For Each sTable As String In New String() {"TEXT", "BARCODE", "IMAGE", "SHAPE", "VARIABLE"}

            ' Relation names follow the pattern "LAYOUT_" plus the table name, so TEXT children
            ' are read through "LAYOUT_TEXT".
            Dim sParentToChild As String = "LAYOUT_" & sTable

            For Each dr As DataRow In drOld.GetChildRows(sParentToChild)
                Dim drNewChild As DataRow = dsPrintLayout.Tables(sTable).NewRow

                drNewChild("LAYOUT_Id") = iNewLayoutId

                For Each dc As DataColumn In dsPrintLayout.Tables(sTable).Columns
                    ' Every column but LAYOUT_Id is copied as it is, so the copy keeps the
                    ' original's position, size and text but belongs to the new layout.
                    If Not dc.ColumnName = "LAYOUT_Id" Then
                        drNewChild(dc.ColumnName) = dr(dc.ColumnName)
                    End If
                Next

                dsPrintLayout.Tables(sTable).Rows.Add(drNewChild)

            Next
        Next

        AddLayoutItem(drNew)

    End Sub


    ''' <summary>
    ''' The Delete key runs the same removal as mnuDeleteItem_Click on the active list view's
    ''' selection, surface controls included.
    ''' </summary>
    Private Sub lvLayouts_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvLayouts.KeyUp
        If e.KeyCode = Keys.Delete Then

            Dim dr As DataRow = Nothing
            If lvEditing.SelectedItems.Count > 0 Then
                For i As Integer = lvEditing.SelectedItems.Count - 1 To 0 Step -1

                    dr = lvEditing.SelectedItems(i).Tag

                    '...delete control from surface
                    If bEditingLayout Then
                        For Each ctrl As Control In doLayout.GetDisplayPanel.Controls
                            If ctrl.Tag Is CType(lvEditing.SelectedItems(i).Tag, DataRow) Then
                                SeldaVex.ControlHandler.GetInstance.Me_DeleteControl(ctrl, False)
                                Exit For
                            End If
                        Next
                    End If

                    '...delete row from table
                    dsPrintLayout.Tables(dr.Table.TableName).Rows.Remove(dr)
                    lvEditing.Items.Remove(lvEditing.SelectedItems(i))

                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the label's forced height to the pixel height of the word "Test" drawn in the label's
    ''' stored font.
    ''' </summary>
    Private Sub cmdSetDefaultHeight_Click(sender As Object, e As EventArgs) Handles cmdSetDefaultHeight.Click
        If lvLabels.SelectedItems.Count <> 1 Then Return

        Dim dr As DataRow = lvLabels.SelectedItems(0).Tag

        ' The font size is read through its text form and parsed to Single, and the style value is
        ' cast back to the FontStyle flags.
        Dim fTemp As New Font(dr("fontfamily").ToString, Single.Parse(dr("fontsize")), CType(dr("fontstyle"), FontStyle))
        Dim bmp As Bitmap = GraphicsGlobal.GetStringBMP(Nothing, "Test", fTemp, Color.Black, Color.White)

        udForcedHeight.Value = bmp.Height

    End Sub

    ''' <summary>
    ''' Renders the selected layout with sample text in place of its variables and saves it as
    ''' LayoutSample.bmp in the application folder, replacing any earlier preview. It then opens the
    ''' file with the program the system uses for that file type.
    ''' </summary>
    Private Sub cmdPreview_Click(sender As Object, e As EventArgs) Handles cmdPreview.Click

        If lvLayouts.SelectedItems.Count <> 1 Then Return

        Dim dpl As TorveTro.BeltadorPrintLayout = New TorveTro.BeltadorPrintLayout(lvLayouts.SelectedItems(0).Tag)
        dpl.Variables.ApplySampleText()
        dpl.Render.Save(AppDomain.CurrentDomain.BaseDirectory & "LayoutSample.bmp")
        Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory & "LayoutSample.bmp")

    End Sub

    ''' <summary>
    ''' Duplicates each selected display object's row, shifted by amounts the user enters, both 200
    ''' pixels by default, and adds a list item for each copy. It needs one selected layout, and
    ''' both entries must be numeric.
    ''' </summary>
    Private Sub cmdCloneSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCloneSelected.Click

        If lvLayouts.SelectedItems.Count <> 1 Then Return

        '...get offset of clone from original
        Dim sVerticalShift As String = InputBox("Enter Vertical Shift in Pixels", "Vertical Shift", 200)
        Dim sHorizontalShift As String = InputBox("Enter Horizontal Shift in Pixels", "Horizontal Shift", 200)

        If Not IsNumeric(sVerticalShift) OrElse Not IsNumeric(sHorizontalShift) Then
            MsgBox("Shifts must be numeric.", MsgBoxStyle.Exclamation, "Invalid Shift")
            Return
        End If

        ' Each DisplayObject's Tag is the DataRow it was drawn from.
        For Each dobj As DisplayObject In SelectedItems
            Dim dr As DataRow = dobj.Tag

            Dim drNew As DataRow = dr.Table.NewRow
            ' Every column is copied, LAYOUT_Id included, so the clone stays in the same layout.
            For Each dc As DataColumn In dr.Table.Columns
                drNew(dc.ColumnName) = dr(dc.ColumnName)
            Next
            ' The entered text is added to the stored number, so x = 25 with a shift of "200"
            ' gives 225.
            drNew("x") += sHorizontalShift
            drNew("y") += sVerticalShift
            dr.Table.Rows.Add(drNew)

            '...now add parallel item to ListView
            Select Case dr.Table.TableName
                Case "TEXT"
                    AddLabelItem(drNew)
                Case "BARCODE"
                    AddBarcodeItem(drNew)
                Case "IMAGE"
                    AddImageItem(drNew)
                Case "SHAPE"
                    AddShapeItem(drNew)
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Moves all text up by one grid step; up is the negative direction.
    ''' </summary>
    Private Sub cmdTextUp_Click(sender As Object, e As EventArgs) Handles cmdTextUp.Click
        MoveAllText(-ControlHandler.GridSize)
    End Sub

    ''' <summary>
    ''' Moves all text down by one grid step.
    ''' </summary>
    Private Sub cmdTextDown_Click(sender As Object, e As EventArgs) Handles cmdTextDown.Click
        MoveAllText(ControlHandler.GridSize)
    End Sub

End Class
