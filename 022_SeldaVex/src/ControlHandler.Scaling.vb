' Rescales and grid-aligns the controls on the display panel by editing a DataSet snapshot of the
' screen and then reloading the screen from that snapshot. ScaleScreen measures the bounding box
' of the DisplayObject controls and works out one scale factor, or takes a given one. It scales
' positions, sizes, font sizes and graph grid marks in the snapshot, then hands the snapshot to
' FitControlsToGrid. FitControlsToGrid snaps each DisplayObject row to multiples of GridSize,
' moves siblings that overlap heavily, and calls LoadScreenFromDataSet so the edited snapshot
' becomes the visible screen. Both methods call CacheScreenData before changing anything, and
' FitControlsToGrid can also be called on its own with Nothing to snap the current screen.
Partial Public Class ControlHandler


#Region "States"

    Public Async Sub ScaleScreen(Optional scaleScreenFactor As Double = 0, Optional scaleTargetWidth As Double = 0, Optional scaleTargetHeight As Double = 0)
        CacheScreenData("Scale Screen")
        ' The four extremes start at opposite ends of the Double range, so the first DisplayObject
        ' always replaces them; controls of other types are not measured.
        Dim mostRight As Double = Double.MinValue
        Dim mostBottom As Double = Double.MinValue
        Dim minX As Double = Double.MaxValue
        Dim minY As Double = Double.MaxValue

        For Each ctrl As Control In MasterForm.GetDisplayPanel.Controls
            If TypeOf ctrl Is DisplayObject Then
                Dim d As DisplayObject = CType(ctrl, DisplayObject)
                ' Calculate right and bottom edges
                Dim right As Double = d.Location.X + d.Width
                Dim bottom As Double = d.Location.Y + d.Height

                If right > mostRight Then mostRight = right
                If bottom > mostBottom Then mostBottom = bottom
                ' Track the most left and top coordinates
                If d.Location.X < minX Then minX = d.Location.X
                If d.Location.Y < minY Then minY = d.Location.Y
            End If
        Next

        ' Set default target size if not provided
        If scaleTargetWidth = 0 Then scaleTargetWidth = frmMainScreen.getInstance.ClientSize.Width

        ' The default usable height is the client height less the status bar's bottom edge and the
        ' menu strip height.
        If scaleTargetHeight = 0 Then scaleTargetHeight = frmMainScreen.getInstance.ClientSize.Height - frmMainScreen.getInstance.BeltadorStatusBar1.Bottom - frmMainScreen.getInstance.MainMenuStrip.Height

        ' Calculate normalization factors accounting for the top left corner
        Dim ScaleFactorX, ScaleFactorY As Double
        ' Despite their names, these hold the width and height of the content's bounding box and
        ' are used as divisors below.
        ScaleFactorX = mostRight - minX
        ScaleFactorY = mostBottom - minY

        Try
            Dim appliedGridSizeY, appliedGridSizeX As Double
            Dim factor As Double

            ' With no explicit factor, each axis gets the factor that moves the box's far edge
            ' onto the target while its top-left corner stays put, and the smaller factor is used
            ' for both axes to keep proportions. Example: minX 10, mostRight 510 and target width
            ' 1010 give 2; minY 20, mostBottom 320 and target height 470 give 1.5; both axes then
            ' use 1.5.
            If scaleScreenFactor = 0 Then
                appliedGridSizeX = (scaleTargetWidth - minX) / ScaleFactorX
                appliedGridSizeY = (scaleTargetHeight - minY) / ScaleFactorY

                factor = Math.Min(appliedGridSizeX, appliedGridSizeY)
                appliedGridSizeX = factor
                appliedGridSizeY = factor
            Else
                appliedGridSizeX = scaleScreenFactor
                appliedGridSizeY = scaleScreenFactor
                factor = scaleScreenFactor
            End If

            ' Scaling edits this DataSet, not the live controls; the screen changes only when
            ' FitControlsToGrid reloads from it.
            Dim generatedDataSet As DataSet = Await GenerateScreenDataSet()

            ' Apply scaling and offset transformation
            If generatedDataSet.Tables.Contains("DisplayObject") Then
                For Each row As DataRow In generatedDataSet.Tables("DisplayObject").Rows
                    ' Coordinates scale about the corner (minX, minY), so that corner stays fixed.
                    ' With the factor 1.5 above, x 110 becomes (110 - 10) * 1.5 + 10 = 160.
                    Dim NewXValue As Double = CDbl(((row("x") - minX) * appliedGridSizeX) + minX)
                    Dim NewYValue As Double = CDbl(((row("y") - minY) * appliedGridSizeY) + minY)
                    '------------------------------------------------------------------------------
                    row.SetField("height", row("height") * appliedGridSizeY)
                    row.SetField("width", row("width") * appliedGridSizeX)
                    row.SetField("x", NewXValue)
                    row.SetField("y", NewYValue)

                    If row.Table.Columns.Contains("font_size") AndAlso Not IsDBNull(row("font_size")) Then
                        ' Font size follows the vertical factor only.
                        row.SetField("font_size", row("font_size") * appliedGridSizeY)
                    End If

                Next
            End If

            ' Scale grid marks in the DataSet
            For Each table As DataTable In generatedDataSet.Tables
                If table.TableName = "BeltadorGraph" Then
                    For Each row As DataRow In table.Rows
                        ' Scale grid marks
                        If table.Columns.Contains("gridMarksX") AndAlso Not IsDBNull(row("gridMarksX")) Then
                            ' Grid marks change in steps rather than in proportion: below 0.8 they
                            ' shrink by 20% rounded down, with a result never below 4; above 1.5
                            ' they grow by 20% rounded up, never above 16; in between they stay as
                            ' they are. Example: 10 marks become 8 when shrinking and 12 when
                            ' growing.
                            If appliedGridSizeX < 0.8 Then
                                row.SetField("gridMarksX", Math.Max(4, Math.Floor(row("gridMarksX") * 0.8)))
                            ElseIf appliedGridSizeX > 1.5 Then
                                row.SetField("gridMarksX", Math.Min(16, Math.Ceiling(row("gridMarksX") * 1.2)))
                            End If
                        End If
                        If table.Columns.Contains("gridMarksY") AndAlso Not IsDBNull(row("gridMarksY")) Then
                            If appliedGridSizeY < 0.8 Then
                                row.SetField("gridMarksY", Math.Max(4, Math.Floor(row("gridMarksY") * 0.8)))
                            ElseIf appliedGridSizeY > 1.5 Then
                                row.SetField("gridMarksY", Math.Min(16, Math.Ceiling(row("gridMarksY") * 1.2)))
                            End If
                        End If

                    Next
                End If
            Next

            If generatedDataSet.Tables.Contains("DisplayObject") Then
                For Each row As DataRow In generatedDataSet.Tables("DisplayObject").Rows
                    If row("controltype").ToString = "BeltadorLabel" OrElse
                        row("controltype").ToString = "BeltadorTimeBar" OrElse
                        row("controltype").ToString = "BeltadorMessage" Then
                        ' Labels, time bars and messages are switched to AutoSizeFont only when
                        ' the horizontal factor is below 0.7 or above 1.5 and the table has that
                        ' column; otherwise the setting is left unchanged.
                        If appliedGridSizeX < 0.7 OrElse appliedGridSizeX > 1.5 Then
                            If row.Table.Columns.Contains("AutoSizeFont") Then
                                row.SetField("AutoSizeFont", True)
                            End If
                        End If
                    End If
                Next
            End If

            ' Snapping runs after all the scaling edits, so grid alignment acts on the scaled
            ' values.
            Await FitControlsToGrid(generatedDataSet)
            OptimizeScaledTextRendering()
            Dim msgBox As New BeltadorMessaging.MessageDisplay("Screen Scaled", String.Format("Screen successfully scaled with factors X:{0:0.00}, Y:{1:0.00}", appliedGridSizeX, appliedGridSizeY), BeltadorMessaging.Theme.Themes.Success, BeltadorMessaging.ButtonType.Okay, Nothing)
        Catch ex As Exception
            ' Any exception from generating, scaling or fitting ends up here and is shown as a
            ' caution message instead of being rethrown.
            Dim MsgBox As New BeltadorMessaging.MessageDisplay("Unable to scale", "Was not able to scale: " & ex.Message, BeltadorMessaging.Theme.Themes.Caution, BeltadorMessaging.ButtonType.Okay, Nothing)
        End Try
    End Sub

    Public Async Function FitControlsToGrid(dataSet As DataSet) As Task
        CacheScreenData("FitControlsToGrid")
        Dim screenData As DataSet = dataSet
        ' A Nothing argument makes the method snap a freshly generated snapshot of the current
        ' screen.
        If dataSet Is Nothing Then
            screenData = Await GenerateScreenDataSet()
        End If

        ' Store original positions and sizes
        Dim originalControls As New Dictionary(Of String, Point)()
        Dim originalWidths As New Dictionary(Of String, Double)()
        Dim originalHeights As New Dictionary(Of String, Double)()

        If screenData.Tables.Contains("DisplayObject") Then
            ' Entries are keyed by control name, so a repeated name keeps only the values from its
            ' last row.
            For Each row As DataRow In screenData.Tables("DisplayObject").Rows
                ' Process all controls regardless of parent
                If row.Table.Columns.Contains("name") AndAlso Not IsDBNull(row("name")) Then
                    Dim controlName As String = row("name").ToString
                    Dim posX As Double = row("x")
                    Dim posY As Double = row("y")
                    Dim width As Double = row("width")
                    Dim height As Double = row("height")
                    Dim newPosition As New Point(posX, posY)

                    originalControls(controlName) = newPosition
                    originalWidths(controlName) = width
                    originalHeights(controlName) = height
                End If
            Next
        End If

        ' Modify the DataSet instead of UI controls
        If screenData.Tables.Contains("DisplayObject") Then
            For Each row As DataRow In screenData.Tables("DisplayObject").Rows
                ' Get control name for lookups
                Dim controlName As String
                If row.Table.Columns.Contains("name") AndAlso Not IsDBNull(row("name")) Then
                    controlName = row("name").ToString
                End If

                Dim posX As Double = row("x")
                Dim posY As Double = row("y")
                Dim width As Double = row("width")
                Dim height As Double = row("height")

                ' Sizes round down to a whole number of grid cells, at least one cell; if rounding
                ' down loses more than 20% of the original, the size rounds up instead. The row
                ' values read here are still unsnapped because the SetField calls come later. With
                ' GridSize 10, width 17 floors to 10, which is below 13.6, so it becomes 20; width
                ' 55 floors to 50 and stays.
                width = (Math.Max(GridSize, Math.Floor(width / GridSize) * GridSize))
                height = (Math.Max(GridSize, Math.Floor(height / GridSize) * GridSize))
                If width < (0.8 * row("width")) Then
                    width = Math.Ceiling(row("width") / GridSize) * GridSize
                End If
                If height < (0.8 * row("height")) Then
                    height = Math.Ceiling(row("height") / GridSize) * GridSize
                End If
                ' Positions always round down to the grid, so a control can move left or up by
                ' less than one grid cell.
                Dim snappedX As Double = Math.Floor(posX / GridSize) * GridSize
                Dim snappedY As Double = Math.Floor(posY / GridSize) * GridSize

                ' Update the DataSet instead of UI controls
                row.SetField("x", snappedX)
                row.SetField("y", snappedY)
                row.SetField("height", height)
                row.SetField("width", width)
            Next
        End If

        ' Resolve overlaps within the DataSet
        If GridSize > 1 AndAlso screenData.Tables.Contains("DisplayObject") Then
            ' Overlap checks compare only rows that share the same parent value, and rows without
            ' a parent are never moved. This step is skipped when GridSize is 1 or less.
            Dim parentChildMap As New Dictionary(Of String, List(Of Rectangle))()

            For Each row As DataRow In screenData.Tables("DisplayObject").Rows
                If row.Table.Columns.Contains("parent") AndAlso Not IsDBNull(row("parent")) Then
                    Dim controlName As String = row("parent").ToString
                    ' Rectangle needs Integer bounds, so the snapped values are rounded to whole
                    ' pixels here.
                    Dim posX As Integer = CInt(row("x"))
                    Dim posY As Integer = CInt(row("y"))
                    Dim width As Integer = CInt(row("width"))
                    Dim height As Integer = CInt(row("height"))
                    Dim currentBounds As New Rectangle(posX, posY, width, height)

                    If Not parentChildMap.ContainsKey(controlName) Then
                        parentChildMap(controlName) = New List(Of Rectangle)()
                    End If

                    Dim hasOverlap As Boolean = False
                    ' Each row is tested against siblings processed earlier in table order; the
                    ' first one that overlaps it by more than a quarter of either rectangle's area
                    ' triggers a shift. Example: two 100x50 controls overlapping by 30x50 share
                    ' 1500 of 5000, which is 30%.
                    For Each existingBounds As Rectangle In parentChildMap(controlName)
                        If currentBounds.IntersectsWith(existingBounds) Then
                            Dim overlapArea As Rectangle = Rectangle.Intersect(currentBounds, existingBounds)
                            Dim overlapSize As Double = overlapArea.Width * overlapArea.Height
                            Dim currentSize As Double = currentBounds.Width * currentBounds.Height
                            Dim existingSize As Double = existingBounds.Width * existingBounds.Height

                            ' If overlap is more than 25% of either control, consider it significant
                            If overlapSize / currentSize > 0.25 OrElse overlapSize / existingSize > 0.25 Then
                                hasOverlap = True
                                Exit For
                            End If
                        End If
                    Next

                    If hasOverlap Then
                        ' A flagged control moves right by exactly one grid cell and is not
                        ' checked again, so it can still overlap after the move; later siblings
                        ' are tested against its shifted bounds.
                        Dim newX As Integer = posX + GridSize
                        Dim newY As Integer = posY
                        row.SetField("x", newX)
                        currentBounds = New Rectangle(newX, newY, width, height)
                    End If

                    parentChildMap(controlName).Add(currentBounds)
                End If
            Next
        End If

        ' Reload screen
        Await Task.Run(Sub()
                           ' The edited snapshot is cached again before the screen is rebuilt from
                           ' it.
                           CacheScreenData("Fit Controls To Grid")
                       End Sub)

        ' Rebuilding from screenData is what puts the changes from both methods on the panel.
        LoadScreenFromDataSet(screenData, True, False, False)

    End Function

#End Region

End Class
