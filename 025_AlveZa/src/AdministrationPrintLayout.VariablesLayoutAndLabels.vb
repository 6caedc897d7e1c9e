' Edits a print layout stored in the dsPrintLayout DataSet and previews it live on the doLayout
' design surface. Variables, text labels, barcodes, images and shapes are DataRows filtered by
' LAYOUT_Id. List view items and preview controls carry their row in Tag, and handlers find and
' change that row through the reference. SetLayout renders every item of a layout through
' SetPrintItem, which substitutes %%name%% placeholders with variable sample text, draws a bitmap
' and places it on the panel. Editor controls write back to the row on each change; the shared
' bFormChanging flag suppresses those writes while a row is being loaded, and bEditingLayout
' decides whether the preview is re-rendered.
Imports TorveTro.GraphicsGlobal
Imports SeldaVex

Partial Public Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form

    Private SelectedItems As List(Of SeldaVex.DisplayObject)

    Private Sub pnlBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlBackground.Click

        ' Expects a layout to be selected, since the colour is stored in that layout's row taken
        ' from the list item's Tag.
        Dim cd As ColorDialog = [Global].Functions.GetColorDialog()
        cd.Color = pnlBackground.BackColor

        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            pnlBackground.BackColor = cd.Color
            Dim drLayout As DataRow = CType(lvLayouts.SelectedItems(0).Tag, DataRow)
            ' Stored as a packed ARGB integer, which SetLayout turns back into a colour with
            ' Color.FromArgb.
            drLayout("backcolor") = pnlBackground.BackColor.ToArgb
        End If

    End Sub

#Region "Variable Methods"
    Private Sub lvVariables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvVariables.SelectedIndexChanged

        ' Editing is allowed only with exactly one selection. Clearing the boxes below raises
        ' TextChanged, but UpdateVariable writes nothing unless exactly one item is selected, so
        ' the rows stay untouched.
        If lvVariables.SelectedItems.Count = 1 Then
            txtName.Enabled = True
            txtSampleText.Enabled = True
            SetVariableDetails()
        Else
            txtName.Enabled = False
            txtSampleText.Enabled = False
            txtName.Text = ""
            txtSampleText.Text = ""
        End If
    End Sub
    Private Sub SetVariableDetails()
        ' Raised so the TextChanged events caused by filling the boxes do not run UpdateVariable
        ' and write the same values back.
        bFormChanging = True

        Dim dr As DataRow = CType(lvVariables.SelectedItems(0).Tag, DataRow)
        txtName.Text = CType(dr("name"), String)
        txtSampleText.Text = CType(dr("sampletext"), String)

        bFormChanging = False
    End Sub
    Private Sub UpdateVariable(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtSampleText.TextChanged
        ' Either box changing rewrites both columns, and the list item's caption follows the name.
        ' The name is the placeholder that ResolveBaseText matches as %%name%%.
        If bFormChanging = False Then
            If lvVariables.SelectedItems.Count = 1 Then
                Dim dr As DataRow = CType(lvVariables.SelectedItems(0).Tag, DataRow)
                dr("name") = txtName.Text
                dr("sampletext") = txtSampleText.Text
                lvVariables.SelectedItems(0).Text = CType(dr("name"), String)
            End If
        End If
    End Sub
#End Region

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveData()
    End Sub

#Region "Variable Context menu Routines"
    Private Sub mnuAddVariable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddVariable.Click
        Dim dr As DataRow = dsPrintLayout.Tables("VARIABLE").NewRow
        dr("LAYOUT_Id") = CType(lvLayouts.SelectedItems(0).Tag, DataRow)("LAYOUT_Id")
        ' The tick count gives each new variable a different default name, for example VAR_
        ' followed by the current tick value, with sample text SAMPLE.
        dr("name") = "VAR_" & Now.Ticks.ToString
        dr("sampletext") = "SAMPLE"
        dr("type") = "Normal"
        ' The row joins the table before its list item is created, so the item can hold the live
        ' row in its Tag.
        dsPrintLayout.Tables("VARIABLE").Rows.Add(dr)
        AddVariableItem(dr)
    End Sub
    Private Sub mnuDeleteVariable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteVariable.Click
        Dim i As Integer
        If lvVariables.SelectedItems.Count > 0 Then
            ' Runs backwards because removing a list item also drops it from SelectedItems and
            ' shifts the later indices. With three selected, i goes 2, 1, 0, and each index is
            ' still valid when it is used.
            For i = lvVariables.SelectedItems.Count - 1 To 0 Step -1
                dsPrintLayout.Tables("VARIABLE").Rows.Remove(CType(lvVariables.SelectedItems(i).Tag, DataRow))
                lvVariables.Items.Remove(lvVariables.SelectedItems(i))
            Next i
        End If
    End Sub
#End Region
#Region "Layout Methods"
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Dim bReturn As Boolean

        ' The base runs first, and its result is what this method returns, except for Delete.
        bReturn = MyBase.ProcessCmdKey(msg, keyData)

        Dim e As New KeyEventArgs(keyData)

        ' Delete is reported as handled whatever the base returned.
        If e.KeyCode = Keys.Delete Then
            Return True
        Else
            ' The empty cases are the property editors. While one of them has focus, the key is
            ' left to that editor. Otherwise, in edit mode, it goes to
            ' ControlHandler.ProcessKeyDown to act on the design surface.
            Select Case True
                Case txtLabelBase.Focused
                Case NumericUpDown1.Focused
                Case udLabelX.Focused
                Case udLabelY.Focused
                Case udForcedHeight.Focused
                Case cboLabelRotation.Focused
                Case udHeight.Focused
                Case udWidth.Focused
                Case udDPI.Focused
                Case txtRevision.Focused
                Case txtName.Focused
                Case txtSampleText.Focused
                Case udBarcodeX.Focused
                Case udBarcodeY.Focused
                Case cboLabelPosition.Focused
                Case cboBarcodeRotation.Focused
                Case cboSymbology.Focused
                Case txtBarcodeBase.Focused
                Case txtBarcodeLabelText.Focused
                Case udImageHeight.Focused
                Case udImageWidth.Focused
                Case udImageX.Focused
                Case udImageY.Focused
                Case cboImageRotation.Focused
                Case cboSourceType.Focused
                Case txtImageSource.Focused
                Case udShapeHeight.Focused
                Case udShapeWidth.Focused
                Case udShapeX.Focused
                Case udShapeY.Focused
                Case cboShapeType.Focused
                Case udBorderWeight.Focused
                Case Else
                    If Not e.Handled Then
                        If ControlHandler.EditMode Then
                            ControlHandler.ProcessKeyDown(Me, e)
                        End If
                    End If
            End Select
        End If
        Return bReturn
    End Function
    Private Sub SetLayout(ByVal iLayoutID As Integer)
        ' Turns on live re-rendering in UpdateLabel and UpdateLabelInLayout while this layout is
        ' shown.
        bEditingLayout = True
        doLayout.BackgroundColor = Color.FromArgb(CType(CType(lvLayouts.SelectedItems(0).Tag, DataRow)("backcolor"), Integer))

        SeldaVex.ControlHandler.GetInstance.MasterForm = doLayout
        SeldaVex.ControlHandler.GetInstance.EditMode = True

        ' The variables are fetched once and shared by all four setters. The id is an Integer, so
        ' the filter is a plain numeric comparison.
        Dim drVariables() As DataRow = dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & iLayoutID.ToString)

        ' Items are created in this order, images first and texts last, so panel controls are
        ' added in the same sequence.
        SetImages(iLayoutID, drVariables)
        SetBarcodes(iLayoutID, drVariables)
        SetShapes(iLayoutID, drVariables)

        ' Only text rendering is wrapped. Its errors are shown with their stack trace, while
        ' exceptions from the other three setters propagate to the caller.
        Try
            SetTexts(iLayoutID, drVariables)
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try

    End Sub
    Private Sub SetTexts(ByVal iLayoutID As Integer, ByVal drVariables() As DataRow)

        Dim drTexts() As DataRow = dsPrintLayout.Tables("TEXT").Select("LAYOUT_Id=" & iLayoutID.ToString)

        ' One at a time: GDI+ (text measuring) is not safe across threads under Mono.
        For i As Integer = 0 To drTexts.Length - 1
            SetPrintItem(drTexts(i), drVariables)
        Next

    End Sub

    Private Sub SetBarcodes(ByVal iLayoutID As Integer, ByVal drvariables() As DataRow)
        Dim drBarcodes() As DataRow = dsPrintLayout.Tables("BARCODE").Select("LAYOUT_Id=" & iLayoutID.ToString)

        For i As Integer = 0 To drBarcodes.Length - 1
            SetPrintItem(drBarcodes(i), drvariables)
        Next
    End Sub

    Private Sub SetImages(ByVal iLayoutID As Integer, ByVal drVariables() As DataRow)
        Dim drImage() As DataRow = dsPrintLayout.Tables("IMAGE").Select("LAYOUT_Id=" & iLayoutID.ToString)

        For i As Integer = 0 To drImage.Length - 1
            SetPrintItem(drImage(i), drVariables)
        Next
    End Sub

    Private Sub SetShapes(ByVal iLayoutID As Integer, ByVal drVariables() As DataRow)
        Dim drShape() As DataRow = dsPrintLayout.Tables("SHAPE").Select("LAYOUT_Id=" & iLayoutID.ToString)
        For i As Integer = 0 To drShape.Length - 1
            SetPrintItem(drShape(i), drVariables)
        Next
    End Sub

    ''' <summary>
    ''' Renders one item row into a BeltadorImage. With myObject Nothing a new control is built and
    ''' added to the panel. With an existing control, the same control gets the new image and
    ''' position.
    ''' </summary>
    Private Sub SetPrintItem(ByVal dr As DataRow, ByVal drVariables() As DataRow, Optional ByVal myObject As BeltadorImage = Nothing)
        Dim bCreated As Boolean = False

        Dim PrintRenderObject As System.Drawing.Image = Nothing

        Dim sBaseText As String = ""
        ' Text and barcode rows carry placeholder text to resolve, and image rows use their source
        ' as is. Shape rows keep an empty string.
        If dr.Table.TableName = "TEXT" OrElse dr.Table.TableName = "BARCODE" Then
            sBaseText = ResolveBaseText(dr("basetext"), drVariables).ToString
        ElseIf dr.Table.TableName = "IMAGE" Then
            sBaseText = CStr(dr("source"))
        End If

        Dim sLabel As String = ""


        If dr.Table.TableName = "BARCODE" Then
            sLabel = ResolveBaseText(dr("labeltext"), drVariables).ToString
        End If

        If myObject Is Nothing Then
            bCreated = True
            myObject = New BeltadorImage
            myObject.BackgroundColor = doLayout.BackgroundColor
            ' The row reference in Tag is how UpdateLabel and UpdateLabelInLayout later find this
            ' control again.
            myObject.Tag = dr
            myObject.ParentDisplayObject = doLayout
            myObject.ContextMenuStrip = mnuImageObject
        End If

        Dim fntFont As Font = Nothing
        ' The font is built for text and barcode rows but passed only to the barcode factory.
        ' PrintItem_Text receives the whole row instead.
        If dr.Table.TableName = "TEXT" OrElse dr.Table.TableName = "BARCODE" Then
            Dim sFontFamily As String = dr("fontfamily").ToString
            Dim sFontSize As Single = Single.Parse(dr("fontsize"))

            ' At 120 DPI the stored size is scaled down, for example 12 becomes 9.6 and 10 becomes
            ' 8.
            If DPI = 120 Then
                sFontSize = sFontSize / 1.25
            End If
            Dim sFontStyle As FontStyle = DirectCast(dr("fontstyle"), FontStyle)
            fntFont = New Font(sFontFamily, sFontSize, sFontStyle)

        End If

        Select Case dr.Table.TableName
            Case "TEXT"
                PrintRenderObject = New TorveTro.PrintItem_Text(dr) With {.BaseText = sBaseText}.RenderBitmap

            Case "BARCODE"
                Try
                    ' The text colours come from textforecolor and textbackcolor, and the label
                    ' colours from forecolor and backcolor, matching the argument order of
                    ' GetBarcode below.
                    Dim ForeColor As Color = Color.FromArgb(CInt(dr("textforecolor")))
                    Dim BackColor As Color = Color.FromArgb(CInt(dr("textbackcolor")))

                    Dim LabelForeColor As Color = Color.FromArgb(CInt(dr("forecolor")))
                    Dim LabelBackColor As Color = Color.FromArgb(CInt(dr("backcolor")))


                    PrintRenderObject = myBarcodeFactory.GetBarcode(CType(dr("symbology"), TorveTro.BeltadorBarcodeFactory.BarcodeSymbology), sBaseText, sLabel, CInt(dr("barheight")), CInt(dr("unitsize")), fntFont, LabelForeColor, LabelBackColor, ForeColor, BackColor, CType(dr("textlocation"), TorveTro.GraphicsGlobal.TextLocations), CType(dr("checkdigit"), Boolean))

                Catch ex As Exception
                End Try

            Case "IMAGE"
                ' Encapsulated sources go through the compressed loader; every other source type
                ' uses GetBitmapFromSource. Both get the width, height and rotation from the row.
                If DirectCast(dr("sourcetype"), ImageSourceTypes) = ImageSourceTypes.Encapsulated Then
                    PrintRenderObject = TorveTro.GraphicsGlobal.GetCompressedBitmapFromSource(DirectCast(dr("sourcetype"), ImageSourceTypes), CType(dr("source"), String), CType(dr("width"), Integer), CType(dr("height"), Integer), CType(dr("rotation"), Integer))
                Else
                    PrintRenderObject = TorveTro.GraphicsGlobal.GetBitmapFromSource(DirectCast(dr("sourcetype"), ImageSourceTypes), CType(dr("source"), String), CType(dr("width"), Integer), CType(dr("height"), Integer), CType(dr("rotation"), Integer))
                End If

            Case "SHAPE"
                ' The shape is drawn over the display panel's current back colour.
                PrintRenderObject = TorveTro.GraphicsGlobal.GetShapeBMP(DirectCast(dr("shapetype"), TorveTro.BeltadorPrintItem.ShapeTypes), doLayout.GetDisplayPanel.BackColor, Color.FromArgb(CInt(dr("color"))), Color.FromArgb(CInt(dr("bordercolor"))), CInt(dr("lineweight")), CInt(dr("height")), CInt(dr("width")), False)

        End Select

        If fntFont IsNot Nothing Then
            ' The font is no longer needed once rendering is done, on every path including a
            ' failed barcode.
            fntFont.Dispose()
        End If

        If PrintRenderObject Is Nothing Then
            If bCreated Then
                ' A control created here but never filled is disposed, because it was not added to
                ' the panel. A control passed in is left as it was.
                myObject.Dispose()
            End If
            Return
        End If

        ' Only barcodes are rotated here, because the other three kinds already receive their
        ' rotation while rendering. A rotation other than 90, 180 or 270 leaves the bitmap
        ' unchanged.
        If Not dr.Table.TableName = "SHAPE" AndAlso Not dr.Table.TableName = "IMAGE" AndAlso Not dr.Table.TableName = "TEXT" Then
            Select Case dr("rotation")
                Case 90
                    PrintRenderObject.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 180
                    PrintRenderObject.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 270
                    PrintRenderObject.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select

        End If

        myObject.SourceType = ImageSourceTypes.Encapsulated
        myObject.LayoutStyle = PictureBoxSizeMode.AutoSize
        ' The rendered bitmap reaches the control as a Base64 string in ForceSourceText, with the
        ' source type set to Encapsulated.
        myObject.ForceSourceText = [Global].Functions.SerializeToBase64(PrintRenderObject)
        ' Six pixels of padding around the bitmap; a 100x40 render gives a 106x46 control.
        myObject.Width = PrintRenderObject.Width + 6
        myObject.Height = PrintRenderObject.Height + 6
        ' The bitmap is disposed once it has been serialised and its size read.
        PrintRenderObject.Dispose()

        myObject.Editing = True
        myObject.Sizable = False
        myObject.Refresh()
        ' Position and panel insertion are queued to the UI thread. Existing controls are only
        ' moved, never added twice.
        Me.BeginInvoke(Sub()
                           myObject.Location = New Point(CInt(dr("x")), CInt(dr("y")))
                           If bCreated Then
                               doLayout.GetDisplayPanel.Controls.Add(myObject)
                           End If
                       End Sub)
    End Sub

    Private Sub SetRegion(ByVal c As SeldaVex.BeltadorImage, ByVal bmp As System.Drawing.Bitmap)
        ' White is the colour passed as the background for the region.
        c.Region = GetRegionWithoutBackground(bmp, Color.White)
    End Sub

    Private Function GetSize(ByVal sText As String, ByVal fntFont As Font) As Size

        ' A throwaway 10x10 bitmap supplies a Graphics for measuring only.
        Using bmp As New Bitmap(10, 10)
            Using g As Graphics = Graphics.FromImage(bmp)
                With g.MeasureString(sText, fntFont)
                    ' Each dimension is rounded up and padded by 6, for example 52.3 x 14.1 gives
                    ' 59 x 21.
                    Return New Size(CType(Math.Ceiling(.Width) + 6, Integer), CType(Math.Ceiling(.Height) + 6, Integer))
                End With
            End Using
        End Using


    End Function
    ''' <summary>
    ''' Called with a column value, so a DataRow field arrives here converted to String. It returns
    ''' the text with every variable placeholder replaced.
    ''' </summary>
    Private Function ResolveBaseText(ByVal sBaseText As String, ByVal drVariables() As DataRow) As Object
        Dim sReturn As String

        If sBaseText Is Nothing Then
            Return ""
        End If

        sReturn = sBaseText
        ' Variables are applied in array order, so a sample text that itself contains %%other%% is
        ' replaced too if that variable comes later. Example: "Lot %%VAR_1%%" with VAR_1 sample
        ' SAMPLE becomes "Lot SAMPLE".
        For Each dr As DataRow In drVariables
            sReturn = Replace(sReturn, "%%" & dr("name") & "%%", dr("sampletext"))
        Next

        ' Replace gives Nothing for an empty text (a barcode without label text).
        Return If(sReturn, "")
    End Function

    Private Sub UpdateLabel(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLabelBase.TextChanged, _
                                                                                                pnlLabelFore.BackColorChanged, _
                                                                                                pnlLabelBack.BackColorChanged, _
                                                                                                 udLabelX.ValueChanged, _
                                                                                                  udLabelY.ValueChanged, _
                                                                                                   cboLabelRotation.SelectedIndexChanged, udForcedHeight.ValueChanged
        ' Any failure ends the update and is reported. Columns already assigned before the
        ' failure stay changed.
        Try
            ' Only the first selected label is written. All columns are refreshed from the
            ' controls, whichever one changed.
            If bFormChanging = False Then
                If lvLabels.SelectedItems.Count > 0 Then

                    Dim dr As DataRow = CType(lvLabels.SelectedItems(0).Tag, DataRow)

                    dr("x") = udLabelX.Value
                    dr("y") = udLabelY.Value


                    ' A blank or whitespace-only label text is stored as N/A.
                    If txtLabelBase Is Nothing = True Or txtLabelBase.Text.Trim = "" Then
                        dr("basetext") = "N/A"
                    Else

                        dr("basetext") = txtLabelBase.Text
                    End If
                    dr("backcolor") = pnlLabelBack.BackColor.ToArgb
                    dr("forecolor") = pnlLabelFore.BackColor.ToArgb
                    ' Needs a selected rotation item; with none, the exception is caught below and
                    ' shown.
                    dr("rotation") = Integer.Parse(cboLabelRotation.SelectedItem.ToString)
                    dr("forcedheight") = udForcedHeight.Value
                    ' The preview control is found by row reference, re-rendered in place and,
                    ' through SetPrintItem, moved to the new x and y.
                    If bEditingLayout = True Then
                        For Each c As Control In doLayout.GetDisplayPanel.Controls
                            If c.Tag Is dr Then
                                SetPrintItem(dr, dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & dr("LAYOUT_Id").ToString), CType(c, SeldaVex.BeltadorImage))
                                Exit For
                            End If
                        Next
                    End If

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Re-renders the preview control of one row without reading the editor controls. ChangeFont
    ''' uses it when several labels change font at once.
    ''' </summary>
    Private Sub UpdateLabelInLayout(ByVal dr As DataRow)

        If bEditingLayout = True Then
            For Each c As Control In doLayout.GetDisplayPanel.Controls
                If c.Tag Is dr Then
                    SetPrintItem(dr, dsPrintLayout.Tables("VARIABLE").Select("LAYOUT_Id=" & dr("LAYOUT_Id").ToString), CType(c, SeldaVex.BeltadorImage))
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub lvLabels_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvLabels.SelectedIndexChanged
        ' Details load only for a single selection, and the editors are disabled otherwise. The
        ' font button stays enabled for any non-empty selection, so ChangeFont can apply one font
        ' to several labels.
        If lvLabels.SelectedItems.Count = 1 Then
            SetLabelDetails(CType(lvLabels.SelectedItems(0).Tag, DataRow))
        Else
            udLabelX.Enabled = False
            udLabelY.Enabled = False
            pnlLabelBack.Enabled = False
            pnlLabelFore.Enabled = False
            txtLabelBase.Enabled = False
            cboLabelRotation.Enabled = False
            udForcedHeight.Enabled = False
        End If

        If lvLabels.SelectedItems.Count = 0 Then
            cmdLabelFont.Enabled = False
        Else
            cmdLabelFont.Enabled = True
        End If


    End Sub
    Private Sub SetLabelDetails(ByVal dr As DataRow)
        ' Suppresses UpdateLabel while the editors are filled. Setting panel colours, values and
        ' the rotation item would otherwise write back partly loaded data.
        bFormChanging = True
        udLabelX.Enabled = True
        Try
            ' A value outside the control's range makes the setter throw, so the control shows its
            ' Minimum instead. Example: x = -5 with a minimum of 0 shows 0, while the row keeps
            ' -5.
            udLabelX.Value = CType(dr("x"), Decimal)
        Catch ex As ArgumentOutOfRangeException
            udLabelX.Value = udLabelX.Minimum
        End Try
        udLabelY.Enabled = True
        Try
            udLabelY.Value = CType(dr("y"), Decimal)
        Catch ex As ArgumentOutOfRangeException
            udLabelY.Value = udLabelY.Minimum
        End Try

        pnlLabelBack.BackColor = Color.FromArgb(CType(dr("backcolor"), Integer))
        pnlLabelBack.Enabled = True
        pnlLabelFore.BackColor = Color.FromArgb(CType(dr("forecolor"), Integer))
        pnlLabelFore.Enabled = True
        txtLabelBase.Enabled = True
        txtLabelBase.Text = CType(dr("basetext"), String)

        cmdLabelFont.Enabled = True
        cmdLabelFont.BackColor = pnlLabelBack.BackColor
        cmdLabelFont.ForeColor = pnlLabelFore.BackColor

        cboLabelRotation.Enabled = True

        ' A missing forced height is normalised to 0 in both the control and the row.
        If TypeOf dr("forcedheight") Is DBNull Then
            udForcedHeight.Value = 0
            dr("forcedheight") = 0
        Else
            udForcedHeight.Value = CType(dr("forcedheight"), Decimal)
        End If

        udForcedHeight.Enabled = True
        ' Picks the combo entry whose number equals the row's rotation. With no match the previous
        ' selection stays.
        For Each o As Object In cboLabelRotation.Items
            If Integer.Parse(o.ToString) = dr("rotation") Then
                cboLabelRotation.SelectedItem = o
                Exit For
            End If
        Next
        bFormChanging = False
    End Sub

    Private Sub MenuColorClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The menu item's Tag holds the panel to recolour, which is passed on as the sender.
        ColorPanelClicked(CType(CType(sender, ToolStripMenuItem).Tag, Panel), e)
    End Sub

    Private Sub ColorPanelClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlBarcodeBackcolor.Click, pnlBarcodeForecolor.Click, pnlBarcodeLabelBack.Click, pnlBarcodeLabelFore.Click _
                                                                                                                                                    , pnlLabelFore.Click, pnlLabelBack.Click, pnlShapeBorderColor.Click, pnlShapeInsideColor.Click
        Dim cd As ColorDialog = [Global].Functions.GetColorDialog()
        cd.Color = CType(sender, Control).BackColor

        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Nothing changes on Cancel. Setting BackColor raises BackColorChanged, which for the
            ' label colour panels runs UpdateLabel.
            CType(sender, Panel).BackColor = cd.Color
        End If
    End Sub

    Private Sub ChangeFont(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBarcodeLabelFont.Click, cmdLabelFont.Click
        Dim fd As New FontDialog
        Dim newFont As Font = Nothing

        Dim dr As DataRow = Nothing
        ' The row comes from the selected label, the selected barcode, or a menu item whose Tag
        ' holds the row.
        If sender Is cmdLabelFont Then
            dr = CType(lvLabels.SelectedItems(0).Tag, DataRow)
        ElseIf sender Is cmdBarcodeLabelFont Then
            dr = CType(lvBarcodes.SelectedItems(0).Tag, DataRow)

        Else
            dr = CType(CType(sender, ToolStripMenuItem).Tag, DataRow)

        End If
        ' The dialog starts from the row's stored font.
        newFont = New Font(dr("fontfamily").ToString, Single.Parse(dr("fontsize")), DirectCast(dr("fontstyle"), FontStyle))


        fd.Font = newFont
        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' One selected label, or a barcode or menu sender: only that row is changed. It is
            ' then pushed through UpdateLabel or UpdateBarcode according to its table, which
            ' rewrites the row from the editors and re-renders it.
            If sender Is cmdLabelFont = True AndAlso lvLabels.SelectedItems.Count = 1 Then
                dr("fontfamily") = fd.Font.FontFamily.Name
                dr("fontsize") = fd.Font.Size
                dr("fontstyle") = fd.Font.Style

                If dr.Table.TableName = "TEXT" Then
                    UpdateLabel(sender, e)
                ElseIf dr.Table.TableName = "BARCODE" Then
                    UpdateBarcode(sender, e)
                End If

            ElseIf sender Is cmdLabelFont = False Then
                dr("fontfamily") = fd.Font.FontFamily.Name
                dr("fontsize") = fd.Font.Size
                dr("fontstyle") = fd.Font.Style

                If dr.Table.TableName = "TEXT" Then
                    UpdateLabel(sender, e)
                ElseIf dr.Table.TableName = "BARCODE" Then
                    UpdateBarcode(sender, e)
                End If

            Else
                ' The label button with several labels selected applies the font to every selected
                ' row. Each row is re-rendered directly, because UpdateLabel only handles the
                ' first selected item.
                Dim drData As DataRow
                For Each lvi As ListViewItem In lvLabels.SelectedItems
                    drData = CType(lvi.Tag, DataRow)
                    drData("fontfamily") = fd.Font.FontFamily.Name
                    drData("fontsize") = fd.Font.Size
                    drData("fontstyle") = fd.Font.Style
                    UpdateLabelInLayout(drData)
                Next
            End If

        End If

    End Sub


#End Region



End Class
