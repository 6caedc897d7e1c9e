' Keeps the print-layout editor's detail panels, right-click menus and on-screen layout objects in
' step with the DataRows that describe text, barcode, image and shape items. Each displayed object
' holds its row in Tag. Dragging an object writes the new coordinates into that row, and into the
' matching up-down boxes when the row is the single selected list item. Selecting a list item
' copies its row into the detail controls while bFormChanging is set. Edits to those controls are
' written back to the row and, while bEditingLayout is set, redrawn through SetPrintItem.
' Context-menu choices change the detail combos rather than the row, so the combos' change
' handlers do the writing.
Imports SeldaVex
Imports AlveZa.FenbeTro
Imports BeltadorGlobal

Imports MeldeNor.ImageResizeDialog
Imports SeldaVex.BeltadorImage
Imports TorveTro

Partial Public Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs after a layout object has been moved. The object's visible item sits 3 pixels inside
    ''' its 7x7 selection frame, so the item position is Left+3 / Top+3. That position is clamped
    ''' and the frame is placed back around it. For example, if udLabelX.Minimum were 0 and the
    ''' object were dropped at Left = -5, then x = -2 is clamped to 0 and Left becomes -3.
    ''' </summary>
    Private Sub ControlMoved(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Moves the form makes itself while loading set bFormChanging, and these are not
            ' recorded in the row.
            If bFormChanging Then Exit Sub
            ' The sender must be a BeltadorImage whose Tag is its layout DataRow. Any other sender
            ' fails the cast and ends in the message box below.
            Dim ctl As Control = CType(sender, BeltadorImage)
            Dim drMoved As DataRow = CType(ctl.Tag, DataRow)
            ' correct left and top, if necessary. remember that control position is the
            ' topleft corner of the 7x7 selection rectangle, so add 3 to left and top
            Dim x As Integer = ctl.Left + 3
            Dim y As Integer = ctl.Top + 3
            ' Every item kind is clamped to the text label's X/Y up-down range, not the range of
            ' its own up-downs.
            If x < udLabelX.Minimum Then x = udLabelX.Minimum
            If x > udLabelX.Maximum Then x = udLabelX.Maximum
            If y < udLabelY.Minimum Then y = udLabelY.Minimum
            If y > udLabelY.Maximum Then y = udLabelY.Maximum
            ' move control three pixels back to account for selection rectangle
            ctl.Left = x - 3
            ctl.Top = y - 3
            drMoved("x") = x
            drMoved("y") = y
            ' Setting the up-down values below would otherwise fire their value-changed handlers
            ' (for example UpdateBarcode and UpdateImage), which would write the row again from
            ' the panel.
            bFormChanging = True
            Select Case drMoved.Table.TableName
                Case "TEXT"
                    ' The panel boxes only follow the moved object when it is the one item
                    ' selected in its list. With no selection, or with several, the row alone is
                    ' updated.
                    If lvLabels.SelectedItems.Count <> 1 Then Exit Select
                    If CType(lvLabels.SelectedItems.Item(0).Tag, DataRow) Is drMoved Then
                        udLabelX.Value = x
                        udLabelY.Value = y
                    End If
                Case "BARCODE"
                    If lvBarcodes.SelectedItems.Count <> 1 Then Exit Select
                    If CType(lvBarcodes.SelectedItems.Item(0).Tag, DataRow) Is drMoved Then
                        udBarcodeX.Value = x
                        udBarcodeY.Value = y
                    End If
                Case "IMAGE"
                    If lvImages.SelectedItems.Count <> 1 Then Exit Select
                    If CType(lvImages.SelectedItems.Item(0).Tag, DataRow) Is drMoved Then
                        udImageX.Value = x
                        udImageY.Value = y
                    End If
                Case "SHAPE"
                    If lvShapes.SelectedItems.Count <> 1 Then Exit Select
                    If CType(lvShapes.SelectedItems.Item(0).Tag, DataRow) Is drMoved Then
                        udShapeX.Value = x
                        udShapeY.Value = y
                    End If
            End Select
            bFormChanging = False
        Catch ex As Exception
            MsgBox("Error: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the menu on each opening from the table name of the clicked object's row. Text and
    ''' barcode rows get font and text colours. Barcodes also get bar colours plus text-location and
    ''' symbology submenus. Every kind except shapes gets a rotation submenu, and shapes get colour
    ''' and shape-type items. Colour items carry a detail panel in Tag rather than the row. For
    ''' barcodes, UpdateBarcode picks up the panel's BackColorChanged and stores the colour.
    ''' </summary>
    Private Sub mnuImageObject_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuImageObject.Opening
        If iCapturedControls <> 1 Then
            e.Cancel = True
        End If

        Dim dr As DataRow = CType(CType(mnuImageObject.SourceControl, BeltadorImage).Tag, DataRow)
        Dim mnu As ToolStripMenuItem = Nothing

        ' Clearing first stops items, handlers and check marks from the previously clicked object
        ' from piling up.
        mnuImageObject.Items.Clear()
        If dr.Table.TableName = "BARCODE" OrElse dr.Table.TableName = "TEXT" Then 'BARCODE OR TEXT
            ' these are common to both text and barcode labels
            mnu = New ToolStripMenuItem
            mnu.Text = "Font"
            mnu.Tag = dr
            AddHandler mnu.Click, AddressOf ChangeFont
            mnuImageObject.Items.Add(mnu)

            mnu = New ToolStripMenuItem
            mnu.Text = "Text Color"
            ' IIf chooses the barcode label panel or the text label panel, depending on which kind
            ' of row was clicked.
            mnu.Tag = IIf(dr.Table.TableName = "BARCODE", pnlBarcodeLabelFore, pnlLabelFore)
            AddHandler mnu.Click, AddressOf MenuColorClicked
            mnuImageObject.Items.Add(mnu)

            mnu = New ToolStripMenuItem
            mnu.Text = "Text Background Color"
            mnu.Tag = IIf(dr.Table.TableName = "BARCODE", pnlBarcodeLabelBack, pnlLabelBack)
            AddHandler mnu.Click, AddressOf MenuColorClicked
            mnuImageObject.Items.Add(mnu)
        End If

        If dr.Table.TableName = "BARCODE" Then
            mnu = New ToolStripMenuItem
            mnu.Text = "Barcode Fore Color"
            mnu.Tag = pnlBarcodeForecolor
            AddHandler mnu.Click, AddressOf MenuColorClicked
            mnuImageObject.Items.Add(mnu)

            mnu = New ToolStripMenuItem
            mnu.Text = "Barcode Background Color"
            mnu.Tag = pnlBarcodeBackcolor
            AddHandler mnu.Click, AddressOf MenuColorClicked
            mnuImageObject.Items.Add(mnu)

            mnu = New ToolStripMenuItem
            mnu.Text = "Text Location"
            ' One entry per enum value, titled with the value's name. SetTextLocationFromMenu
            ' later maps the clicked name back to the enum. The row's current location is shown
            ' checked.
            For Each s As Object In [Enum].GetValues(GetType(GraphicsGlobal.TextLocations))
                Dim mnuSub As New ToolStripMenuItem
                mnuSub.Text = s.ToString
                mnuSub.Tag = dr
                If CType(dr.Item("textlocation"), GraphicsGlobal.TextLocations) = s Then mnuSub.Checked = True
                AddHandler mnuSub.Click, AddressOf SetTextLocationFromMenu
                mnu.DropDownItems.Add(mnuSub)
            Next
            mnuImageObject.Items.Add(mnu)

            mnu = New System.Windows.Forms.ToolStripMenuItem
            mnu.Text = "Barcode Symbology"
            ' Same pattern as text location. The entry whose enum value equals the row's symbology
            ' is checked.
            For Each s As Object In [Enum].GetValues(GetType(BeltadorBarcodeFactory.BarcodeSymbology))
                Dim mnuSub As New ToolStripMenuItem
                mnuSub.Text = s.ToString
                mnuSub.Tag = dr
                If CType(dr.Item("symbology"), BeltadorBarcodeFactory.BarcodeSymbology) = s Then mnuSub.Checked = True
                AddHandler mnuSub.Click, AddressOf SetBarcodeSymbologyFromMenu
                mnu.DropDownItems.Add(mnuSub)
            Next
            mnuImageObject.Items.Add(mnu)
        End If

        If dr.Table.TableName <> "SHAPE" Then
            mnu = New System.Windows.Forms.ToolStripMenuItem
            mnu.Text = "Rotation"
            ' Gives the entries 0, 90, 180 and 270. The entry equal to the row's rotation is
            ' checked.
            For i As Integer = 0 To 270 Step 90
                Dim mnuSub As New ToolStripMenuItem
                mnuSub.Text = i.ToString
                mnuSub.Tag = dr
                If Integer.Parse(mnuSub.Text) = dr.Item("rotation") Then
                    mnuSub.Checked = True
                End If
                AddHandler mnuSub.Click, AddressOf SetRotationFromMenu
                mnu.DropDownItems.Add(mnuSub)
            Next
            mnuImageObject.Items.Add(mnu)
        End If

        If dr.Table.TableName = "SHAPE" Then
            mnu = New ToolStripMenuItem()
            mnu.Text = "Inside Color"
            mnu.Tag = pnlShapeInsideColor
            AddHandler mnu.Click, AddressOf MenuColorClicked
            mnuImageObject.Items.Add(mnu)

            mnu = New ToolStripMenuItem
            mnu.Text = "Border Color"
            mnu.Tag = pnlShapeBorderColor
            AddHandler mnu.Click, AddressOf MenuColorClicked
            mnuImageObject.Items.Add(mnu)

            mnu = New ToolStripMenuItem
            mnu.Text = "Shape Type"
            ' Shape type 1 is listed as Ellipse and 2 as Rectangle. SetShapeTypeFromMenu then
            ' selects combo index 0 for Ellipse and 1 otherwise, so the combo index is shapetype
            ' minus 1.
            For i As Integer = 1 To 2
                Dim mnuSub As New ToolStripMenuItem
                mnuSub.Text = IIf(i = 1, "Ellipse", "Rectangle")
                mnuSub.Tag = dr
                If i = dr.Item("shapetype") Then
                    mnuSub.Checked = True
                End If
                AddHandler mnuSub.Click, AddressOf SetShapeTypeFromMenu
                mnu.DropDownItems.Add(mnuSub)
            Next
            mnuImageObject.Items.Add(mnu)
        End If
    End Sub
    ''' <summary>
    ''' Only the shape-type combo is changed here; storing the new type is left to that combo's
    ''' change handler.
    ''' </summary>
    Private Sub SetShapeTypeFromMenu(ByVal sender As Object, ByVal e As EventArgs)
        Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        cboShapeType.SelectedIndex = If(mnu.Text = "Ellipse", 0, 1)
    End Sub

    ''' <summary>
    ''' Finds the enum value whose name matches the clicked text, then the combo entry whose
    ''' ComboItem.Value equals it, and selects that entry. The menu's Tag row is not consulted, so
    ''' the resulting UpdateBarcode writes to whichever barcode is selected in lvBarcodes.
    ''' </summary>
    Private Sub SetBarcodeSymbologyFromMenu(ByVal sender As Object, ByVal e As EventArgs)
        Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        For Each s As Object In [Enum].GetValues(GetType(BeltadorBarcodeFactory.BarcodeSymbology))
            If s.ToString = mnu.Text Then
                ' get the corresponding index to the enumeration
                For i As Integer = 0 To cboSymbology.Items.Count
                    If CType(CType(cboSymbology.Items(i), ComboItem).Value, BeltadorBarcodeFactory.BarcodeSymbology) = s Then
                        cboSymbology.SelectedIndex = i
                        Exit Sub
                    End If
                Next i
                Exit Sub
            End If
        Next s
    End Sub

    ''' <summary>
    ''' Works like SetBarcodeSymbologyFromMenu, but on cboLabelPosition. The change therefore
    ''' reaches the selected barcode row through UpdateBarcode.
    ''' </summary>
    Private Sub SetTextLocationFromMenu(ByVal sender As Object, ByVal e As EventArgs)
        Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        For Each s As Object In [Enum].GetValues(GetType(GraphicsGlobal.TextLocations))
            If s.ToString = mnu.Text Then
                ' get the corresponding index to the enumeration
                For i As Integer = 0 To cboLabelPosition.Items.Count
                    If CType(CType(cboLabelPosition.Items(i), ComboItem).Value, GraphicsGlobal.TextLocations) = s Then
                        cboLabelPosition.SelectedIndex = i
                        Exit Sub
                    End If
                Next i
                Exit Sub
            End If
        Next s
    End Sub

    ''' <summary>
    ''' Picks the rotation combo for the row's kind and selects the entry whose number equals the
    ''' menu text. For example, a click on "180" selects the combo entry "180", and that combo's
    ''' change handler stores it. Shapes never get a rotation menu, so cbo is always one of the
    ''' three combos.
    ''' </summary>
    Private Sub SetRotationFromMenu(ByVal sender As Object, ByVal e As EventArgs)
        Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim dr As DataRow = CType(mnu.Tag, DataRow)

        Dim cbo As ComboBox = Nothing
        Select Case dr.Table.TableName
            Case "TEXT"
                cbo = cboLabelRotation
            Case "BARCODE"
                cbo = cboBarcodeRotation
            Case "IMAGE"
                cbo = cboImageRotation
                ' no rotation for shapes
        End Select
        For i As Integer = 0 To cbo.Items.Count
            If Integer.Parse(CStr(cbo.Items.Item(i))) = Integer.Parse(mnu.Text) Then
                cbo.SelectedIndex = i
                Exit For ' done here
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Searches the display panel for the control whose Tag is this exact row (reference equality,
    ''' not equal values). Returns Nothing if none matches. Every control on the panel must be a
    ''' DisplayObject, or the loop cast fails.
    ''' </summary>
    Private Function GetDisplayObjectFromDataRow(ByVal dr As DataRow) As DisplayObject
        Dim ctl As DisplayObject = Nothing
        For Each dispObj As DisplayObject In doLayout.GetDisplayPanel.Controls
            If dispObj.Tag Is dr Then
                ctl = dispObj
                Exit For
            End If
        Next dispObj
        Return ctl
    End Function

    ''' <summary>
    ''' Remembers which text box the menu was opened on, so a chosen variable is inserted into that
    ''' box.
    ''' </summary>
    Private Sub mnuInsertVariable_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuInsertVariable.Opening
        txtInsertVariable = CType(mnuInsertVariable.SourceControl, TextBox)
    End Sub
    ''' <summary>
    ''' Remembers which list view the edit menu was opened on, so its commands act on that list.
    ''' </summary>
    Private Sub mnuEdit_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuEdit.Opening
        lvEditing = CType(mnuEdit.SourceControl, ListView)
    End Sub

    ''' <summary>
    ''' Exactly one selection loads the details. No selection or a multiple selection disables every
    ''' barcode editor, so no edit can be aimed at an unclear row.
    ''' </summary>
    Private Sub lvBarcodes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvBarcodes.SelectedIndexChanged
        If lvBarcodes.SelectedItems.Count = 1 Then
            SetBarcodeDetails(CType(lvBarcodes.SelectedItems.Item(0).Tag, DataRow))
        Else
            udBarcodeX.Enabled = False
            udBarcodeY.Enabled = False
            cmdBarcodeLabelFont.Enabled = False
            cboLabelPosition.Enabled = False
            cboSymbology.Enabled = False
            pnlBarcodeForecolor.Enabled = False
            pnlBarcodeBackcolor.Enabled = False
            pnlBarcodeLabelFore.Enabled = False
            pnlBarcodeLabelBack.Enabled = False
            chkCheckDigit.Enabled = False
            txtBarcodeBase.Enabled = False
            txtBarcodeLabelText.Enabled = False
            cboBarcodeRotation.Enabled = False
            udBarHeight.Enabled = False
            udUnitSize.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' bFormChanging stays set for the whole fill. Otherwise UpdateBarcode, which is hooked to
    ''' these controls, would write half-loaded values back to the row after the first control
    ''' changed.
    ''' </summary>
    Private Sub SetBarcodeDetails(ByVal dr As DataRow)
        bFormChanging = True
        udBarHeight.Enabled = True
        ' NumericUpDown.Value throws if the stored value lies outside the control's
        ' Minimum..Maximum.
        udBarHeight.Value = CType(dr.Item("barheight"), Decimal)
        udUnitSize.Enabled = True
        udUnitSize.Value = CType(dr.Item("unitsize"), Decimal)
        udBarcodeX.Enabled = True
        udBarcodeX.Value = CType(dr.Item("x"), Decimal)
        udBarcodeY.Enabled = True
        udBarcodeY.Value = CType(dr.Item("y"), Decimal)
        cmdBarcodeLabelFont.Enabled = True
        cboLabelPosition.Enabled = True
        ' The combo items are ComboItems wrapping enum values. The entry is found by comparing
        ' values, not by position.
        For i As Integer = 0 To cboLabelPosition.Items.Count
            If CType(CType(cboLabelPosition.Items(i), ComboItem).Value, GraphicsGlobal.TextLocations) = CType(dr.Item("textlocation"), GraphicsGlobal.TextLocations) Then
                cboLabelPosition.SelectedIndex = i ' set combo
                Exit For ' get us outta here
            End If
        Next i
        cboSymbology.Enabled = True
        For i As Integer = 0 To cboSymbology.Items.Count
            If CType(CType(cboSymbology.Items(i), ComboItem).Value, BeltadorBarcodeFactory.BarcodeSymbology) = CType(dr.Item("symbology"), BeltadorBarcodeFactory.BarcodeSymbology) Then
                cboSymbology.SelectedIndex = i
                Exit For
            End If
        Next i
        cboBarcodeRotation.Enabled = True
        ' Rotation entries are numeric strings, so they are parsed before being compared with the
        ' stored rotation.
        For Each o As Object In cboBarcodeRotation.Items
            If Integer.Parse(o.ToString) = dr.Item("rotation") Then
                cboBarcodeRotation.SelectedItem = o
                Exit For
            End If
        Next
        pnlBarcodeForecolor.Enabled = True
        ' Colours are stored as ARGB integers and rebuilt with FromArgb. For example, -16777216 is
        ' opaque black.
        pnlBarcodeForecolor.BackColor = Color.FromArgb(CInt(dr.Item("forecolor")))
        pnlBarcodeBackcolor.Enabled = True
        pnlBarcodeBackcolor.BackColor = Color.FromArgb(CInt(dr.Item("backcolor")))
        pnlBarcodeLabelFore.Enabled = True
        pnlBarcodeLabelFore.BackColor = Color.FromArgb(CInt(dr.Item("textforecolor")))
        pnlBarcodeLabelBack.Enabled = True
        pnlBarcodeLabelBack.BackColor = Color.FromArgb(CInt(dr.Item("textbackcolor")))
        ' The check-digit box is made editable only for Code39 and is not disabled here for other
        ' symbologies. UpdateBarcode sets its enabled state on the next edit.
        If CType(CType(cboSymbology.SelectedItem, ComboItem).Value, BeltadorBarcodeFactory.BarcodeSymbology) = BeltadorBarcodeFactory.BarcodeSymbology.BeltadorBarcodeStyle_Code39 Then
            chkCheckDigit.Enabled = True
        End If
        chkCheckDigit.Checked = CBool(dr.Item("checkdigit"))
        txtBarcodeBase.Enabled = True
        txtBarcodeBase.Text = CStr(dr.Item("basetext"))
        txtBarcodeLabelText.Enabled = True
        txtBarcodeLabelText.Text = CStr(dr.Item("labeltext"))
        bFormChanging = False
    End Sub
    ''' <summary>
    ''' Whatever control fired, every barcode field is copied from the panel into the selected row
    ''' in one pass, and the layout object is then redrawn.
    ''' </summary>
    Private Sub UpdateBarcode(ByVal sender As Object, ByVal e As EventArgs) Handles cboLabelPosition.SelectedIndexChanged, txtBarcodeBase.TextChanged, pnlBarcodeBackcolor.BackColorChanged, pnlBarcodeForecolor.BackColorChanged, udBarcodeY.ValueChanged, udBarcodeX.ValueChanged, txtBarcodeLabelText.TextChanged, cboSymbology.SelectedIndexChanged, pnlBarcodeLabelBack.BackColorChanged, pnlBarcodeLabelFore.BackColorChanged, chkCheckDigit.CheckedChanged, cboBarcodeRotation.SelectedIndexChanged, udUnitSize.ValueChanged, udBarHeight.ValueChanged
        ' ignore the actual sender parameter here; we add lots of event handlers to lots of different things,
        ' and so, when a barcode is selected, we can hook the sender into our chosen barcode when it changes
        If bFormChanging OrElse lvBarcodes.SelectedItems.Count <= 0 Then Exit Sub
        ' For any symbology other than Code39, the box is disabled and forced checked, so the row
        ' stores checkdigit True. Changing Checked raises CheckedChanged, which runs this handler
        ' again in full before this call carries on.
        chkCheckDigit.Enabled = (CType(CType(cboSymbology.SelectedItem, ComboItem).Value, BeltadorBarcodeFactory.BarcodeSymbology) = BeltadorBarcodeFactory.BarcodeSymbology.BeltadorBarcodeStyle_Code39)
        If Not chkCheckDigit.Enabled Then
            chkCheckDigit.Checked = True
        End If
        Dim drBarcode As DataRow = CType(lvBarcodes.SelectedItems.Item(0).Tag, DataRow)
        drBarcode.Item("x") = udBarcodeX.Value
        drBarcode.Item("y") = udBarcodeY.Value
        drBarcode.Item("basetext") = txtBarcodeBase.Text
        drBarcode.Item("labeltext") = txtBarcodeLabelText.Text
        drBarcode.Item("backcolor") = pnlBarcodeBackcolor.BackColor.ToArgb
        drBarcode.Item("forecolor") = pnlBarcodeForecolor.BackColor.ToArgb
        drBarcode.Item("textbackcolor") = pnlBarcodeLabelBack.BackColor.ToArgb
        drBarcode.Item("textforecolor") = pnlBarcodeLabelFore.BackColor.ToArgb
        drBarcode.Item("checkdigit") = chkCheckDigit.Checked
        drBarcode.Item("rotation") = Integer.Parse(cboBarcodeRotation.SelectedItem.ToString)
        ' The stored text location and symbology are the ComboItem values (the enum values), not
        ' the combo indexes.
        drBarcode.Item("textlocation") = CType(cboLabelPosition.SelectedItem, ComboItem).Value
        drBarcode.Item("symbology") = CType(cboSymbology.SelectedItem, ComboItem).Value
        drBarcode.Item("barheight") = udBarHeight.Value
        drBarcode.Item("unitsize") = udUnitSize.Value
        ' The display object is found and redrawn only while bEditingLayout is set. Otherwise only
        ' the row changes.
        If bEditingLayout Then
            Dim ctl As Control
            For Each ctl In doLayout.GetDisplayPanel.Controls
                If ctl.Tag Is drBarcode Then
                    Try
                        ' SetPrintItem receives the row, the VARIABLE rows that share its
                        ' LAYOUT_Id (filter text such as "LAYOUT_Id=7"), and the control. Its
                        ' failures go to the console, so typing in the panel raises no dialog.
                        SetPrintItem(drBarcode, dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & drBarcode.Item("LAYOUT_Id")), CType(ctl, BeltadorImage))
                    Catch e1 As Exception
                        Console.WriteLine(e1.Message & vbCrLf & e1.StackTrace)
                    End Try
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as the barcode list: exactly one selection fills the image panel, and otherwise every
    ''' image editor is disabled.
    ''' </summary>
    Private Sub lvImages_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvImages.SelectedIndexChanged
        If lvImages.SelectedItems.Count = 1 Then
            SetImageDetails(CType(lvImages.SelectedItems.Item(0).Tag, DataRow))
        Else
            udImageX.Enabled = False
            udImageY.Enabled = False
            udImageHeight.Enabled = False
            udImageWidth.Enabled = False
            cboImageRotation.Enabled = False
            cboSourceType.Enabled = False
            chkRatio.Enabled = False
            txtImageSource.Enabled = False
            cmdBrowseImage.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Loads the image row into the panel while bFormChanging is set, so UpdateImage does not write
    ''' partial values back.
    ''' </summary>
    Private Sub SetImageDetails(ByVal dr As DataRow)
        bFormChanging = True
        udImageX.Enabled = True
        udImageX.Value = CType(dr.Item("x"), Decimal)
        udImageY.Enabled = True
        udImageY.Value = CType(dr.Item("y"), Decimal)
        udImageHeight.Enabled = True
        udImageHeight.Value = CType(dr.Item("height"), Decimal)
        udImageWidth.Enabled = True
        udImageWidth.Value = CType(dr.Item("width"), Decimal)
        cboImageRotation.Enabled = True
        For Each o As Object In cboImageRotation.Items
            If Integer.Parse(o.ToString) = dr.Item("rotation") Then
                cboImageRotation.SelectedItem = o
                Exit For
            End If
        Next
        cboSourceType.Enabled = True
        For i As Integer = 0 To cboSourceType.Items.Count
            If CType(CType(cboSourceType.Items(i), ComboItem).Value, GraphicsGlobal.ImageSourceTypes) = CType(dr.Item("sourcetype"), GraphicsGlobal.ImageSourceTypes) Then
                cboSourceType.SelectedIndex = i
                Exit For
            End If
        Next i
        chkRatio.Enabled = True
        ' Only a file-path source shows its stored text for editing. Any other source type shows a
        ' placeholder with the browse button off.
        If CType(dr.Item("sourcetype"), GraphicsGlobal.ImageSourceTypes) = GraphicsGlobal.ImageSourceTypes.FilePath OrElse CType(dr.Item("sourcetype"), GraphicsGlobal.ImageSourceTypes) = GraphicsGlobal.ImageSourceTypes.FilePath Then  'image_FILE or image_FOLDER
            txtImageSource.Enabled = True
            txtImageSource.Text = CStr(dr.Item("source"))
        Else
            txtImageSource.Text = "[source is not human readable]"
            cmdBrowseImage.Enabled = False
        End If
        ' Browsing is offered for file-path and encapsulated sources.
        If CType(dr.Item("sourcetype"), GraphicsGlobal.ImageSourceTypes) = GraphicsGlobal.ImageSourceTypes.FilePath OrElse CType(dr.Item("sourcetype"), GraphicsGlobal.ImageSourceTypes) = GraphicsGlobal.ImageSourceTypes.Encapsulated Then
            cmdBrowseImage.Enabled = True
        End If
        bFormChanging = False
    End Sub
    ''' <summary>
    ''' Writes position, rotation and size from the panel into the selected image row. When chkRatio
    ''' is checked, the other dimension is scaled to keep the proportions.
    ''' </summary>
    Private Sub UpdateImage(ByVal sender As Object, ByVal e As EventArgs) Handles cboImageRotation.SelectedIndexChanged, udImageY.ValueChanged, udImageX.ValueChanged, udImageWidth.ValueChanged, udImageHeight.ValueChanged
        If bFormChanging Then Exit Sub
        If lvImages.SelectedItems.Count <= 0 Then Exit Sub
        ' see comment for udBarcodeX.ValueChanged - idem
        Dim drImage As DataRow = CType(lvImages.SelectedItems.Item(0).Tag, DataRow)
        drImage.Item("x") = udImageX.Value
        drImage.Item("y") = udImageY.Value
        drImage.Item("rotation") = Integer.Parse(CStr(cboImageRotation.SelectedItem))
        ' The ratio is the stored dimension divided by the new value, and the other box is divided
        ' by it and rounded up. For example, stored height 100 with width box 200: height set to
        ' 50 gives ratio 2 and width 100; width 201 would become 101.
        If chkRatio.Checked Then
            Dim imgWidth As Integer = CInt(drImage.Item("width"))
            Dim imgHeight As Integer = CInt(drImage.Item("height"))
            Dim ratio As Single = 0.0F
            ' Set so that changing the other dimension's box does not re-enter this handler and
            ' rescale again from that box.
            bFormChanging = True
            ' Changes from the X, Y or rotation controls match neither branch, so no rescaling
            ' happens.
            If sender Is udImageHeight Then
                ratio = Convert.ToSingle(imgHeight / udImageHeight.Value) ' first, get the ratio
                udImageWidth.Value = CDec(Math.Ceiling(Convert.ToSingle(udImageWidth.Value) / ratio)) ' then set width
            ElseIf sender Is udImageWidth Then
                ratio = Convert.ToSingle(imgWidth / udImageWidth.Value) ' first, get the ratio
                udImageHeight.Value = CDec(Math.Ceiling(Convert.ToSingle(udImageHeight.Value) / ratio)) ' then set height
            End If
            bFormChanging = False
        End If
        ' Written after the ratio step so the row holds both adjusted dimensions. The row's old
        ' height and width were needed above to compute the ratio.
        drImage.Item("height") = udImageHeight.Value
        drImage.Item("width") = udImageWidth.Value
        ' Unlike UpdateBarcode, this call has no Try here, so an exception from SetPrintItem
        ' propagates out of the event handler.
        If bEditingLayout Then
            Dim ctl As Control
            For Each ctl In doLayout.GetDisplayPanel.Controls
                If ctl.Tag Is drImage Then
                    SetPrintItem(drImage, dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & drImage.Item("LAYOUT_Id")), CType(ctl, BeltadorImage))
                    Exit For
                End If
            Next
        End If
    End Sub

End Class
