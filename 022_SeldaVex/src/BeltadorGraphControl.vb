' Shows a set of x/y series on a BeltadorGraph that is drawn into DisplayPanel's background. Each
' time a trigger tag matches its value, it adds a point to every series whose tags resolve to
' numbers, and it wipes all series when a clear tag matches after such a trigger. Each series is
' held as a ControlGraphSeries that pairs the core graph series with the tag texts for its x and
' y, and AddSeries/RemoveSeries keep that list and the graph's own series in step under
' graphUpdateLock. UpdateDisplay works on a Task under the same lock and posts a copied bitmap
' back to the panel with BeginInvoke. Save and Create move the control to and from a one-row
' DataTable whose ListOfSeries field holds text written by GetSeriesSaveData and parsed by
' LoadSeriesSaveData.
Imports System.ComponentModel
Imports TorveTro
Imports System.Drawing.Drawing2D
Imports System.Text
Imports BeltadorTag

Partial Public Class BeltadorGraphControl
    Inherits ReadDisplayObject
    ''' <summary>
    ''' Drawing engine shared by every series; UpdateBackground creates it lazily, the test command
    ''' replaces it outright, and Save, UpdateDisplay and the Graph property read it.
    ''' </summary>
    Private WithEvents ggraph As TorveTro.BeltadorGraph = Nothing
    ''' <summary>
    ''' Set whenever the trigger matches in UpdateDisplay and reset after a clear, so the clear
    ''' condition wipes the series once per run of triggered points rather than on every pass while
    ''' the clear tag keeps its value.
    ''' </summary>
    Private bGraphNeedsClear As Boolean = False

#Region "hmi components"
    ''' <summary>
    ''' Declared WithEvents so the Handles clause on mnuShowGraphConfigMenuItem_Clicked attaches as
    ''' soon as SetupContextMenu assigns a new item.
    ''' </summary>
    Protected Friend WithEvents mnuShowGraphConfigMenuItem As ToolStripMenuItem

#End Region

#Region "user interface configuration"

#Region "overridden properties"

#End Region

#End Region

#Region "component value properties"
    ''' <summary>
    ''' Tag expression whose resolved value is compared with sActiveValue to decide whether points
    ''' are recorded; it is set through ActiveTag so tag registration follows it.
    ''' </summary>
    Private sActiveTag As String = ""
    ''' <summary>
    ''' Value the trigger must equal; if it contains "::" it is resolved through
    ''' RegularExpression.Parse first, otherwise it is compared as literal text.
    ''' </summary>
    Private sActiveValue As String = ""
    ''' <summary>
    ''' Tag expression checked the same way as sActiveTag, but it clears the series instead of
    ''' adding points.
    ''' </summary>
    Private sClearTag As String = ""
    Private sClearValue As String = ""

#End Region

    ''' <summary>
    ''' Ordered list of wrapped series used for lookup by name, saving and per-pass point
    ''' collection; AddSeries, RemoveSeries, GetSeries and UpdateDisplay access it under
    ''' graphUpdateLock.
    ''' </summary>
    Private cSeriesCollection As New List(Of ControlGraphSeries)
    ''' <summary>
    ''' GraphControl's SeriesObject. Used to infer all sort of useful information about the graph created by this control.
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure ControlGraphSeries
        ''' <summary>
        ''' Lookup key for GetSeries and RemoveSeries; AddSeries keeps it unique by first removing
        ''' any series of the same name.
        ''' </summary>
        Dim name As String
        ''' <summary>
        ''' Core series that receives the points; the same object is also registered with Graph, so
        ''' the listed and drawn series are one instance.
        ''' </summary>
        Dim graphseries As BeltadorGraphSeries
        ''' <summary>
        ''' Resolved by RegularExpression.Parse in UpdateDisplay to give each new point's x; the
        ''' result must pass IsNumeric for a point to be added.
        ''' </summary>
        Dim xtag As String
        Dim ytag As String
    End Structure
    ''' <summary>
    ''' Default-valued sentinel whose name is Nothing; GetSeries returns it when no name matches,
    ''' and RemoveSeries treats it as nothing to remove.
    ''' </summary>
    Dim notFoundSeries As New ControlGraphSeries

#Region "Subroutines"
    ''' <summary>
    ''' Removes base menu entries that do not apply to a graph, then inserts the config item, a
    ''' separator and the test item at fixed indexes 11, 12 and 13, so these positions depend on how
    ''' many entries the base menu has left after the removals.
    ''' </summary>
    Public Overrides Sub SetupContextMenu()
        MyBase.SetupContextMenu()

        'Clean up
        mnuContext.Items.Remove(ToolStripSeparator4)
        mnuContext.Items.Remove(AddNewControlToolStripMenuItem)
        mnuContext.Items.Remove(PasteToolStripMenuItem)
        mnuContext.Items.Remove(ColorToolStripMenuItem)

        'Add ShowGraphConfig functionality
        mnuShowGraphConfigMenuItem = New ToolStripMenuItem
        mnuShowGraphConfigMenuItem.Name = "mnuShowGraphConfigMenuItem"
        mnuShowGraphConfigMenuItem.Text = "Show Graph Config"
        mnuContext.Items.Insert(11, mnuShowGraphConfigMenuItem)
        mnuContext.Items.Insert(12, New ToolStripSeparator())

        'Insert Test
        Dim mnuRunTestMenuItem As New ToolStripMenuItem
        mnuRunTestMenuItem.Name = "mnuRunTestMenuItem"
        mnuRunTestMenuItem.Text = "Run Graphing Test"
        ' The test item is a local rather than a WithEvents field, so its handler is attached with
        ' AddHandler.
        Dim RunTest As New EventHandler(AddressOf RunTest_Click)
        mnuContext.Items.Insert(13, mnuRunTestMenuItem)
        AddHandler mnuRunTestMenuItem.Click, RunTest


    End Sub
    Private Sub RunTest_Click(sender As Object, e As EventArgs)

        ' Swaps in a fresh graph sized to the panel, so only series added after this point are
        ' drawn; cSeriesCollection still keeps older entries whose names differ from test_0 to
        ' test_8.
        ggraph = New BeltadorGraph
        ggraph.Size = DisplayPanel.ClientRectangle.Size

        ' Creates nine series named test_0 to test_8; only test_0 keeps its X and Y scale labels.
        For i = 0 To 8
            Dim gs As New BeltadorGraphSeries
            gs.AutoScaleX = True
            gs.AutoScaleY = True
            gs.ConnectPoints = False
            If i <> 0 Then
                gs.DisableXScaleLabels = True
                gs.DisableYScaleLabels = True
            End If
            AddSeries("test_" & i, "", "", gs)
        Next

        Dim r As New Random
        Dim slope As Double = 1
        Dim x As Double
        Dim dx As Double
        Dim y As Double
        'functionality for testing
        For j = 0 To 1
            ' Two seed points: x advances by a random step in [0, 1) and series i is placed at z +
            ' i, so with z = 1 test_3 starts at y = 4.
            dx = r.NextDouble
            y += dx
            Dim z As Double = 1
            If z > 50 Then
                slope = -1
            End If
            If z < -50 Then
                slope = 1
            End If

            Series(0).graphseries.Add(y, z)
            For i = 1 To Series.Count - 1
                Series(i).graphseries.Add(y, z + i)
            Next
            ' x carries the last x value forward, and the background loop continues from it.
            x = y
        Next

        ' Adds points every 20 ms until test_0 holds 100000 x values; the lambda captures x, slope
        ' and r, and once this method returns the task is their only user.
        Dim t As New Task(Sub()
                              Dim dgraph = Series(0).graphseries

                              While dgraph.XPoints.Count < 100000
                                  System.Threading.Thread.Sleep(20)
                                  Dim increment As Double = CDbl(r.NextDouble)
                                  Dim x1 As Double = x + increment

                                  ' With slope at 1 the value is 50·sin(1) ≈ 42.07, so series i
                                  ' sits near 42.07 + i, e.g. about 45.07 for test_3.
                                  Dim z As Double = 50 * Math.Sin(slope)

                                  If increment > 50 Then
                                      slope = -1
                                  End If
                                  If increment < -50 Then
                                      slope = 1
                                  End If

                                  ' Appending under graphUpdateLock keeps these additions from
                                  ' interleaving with UpdateDisplay's point collection and image
                                  ' capture, which hold the same lock.
                                  SyncLock graphUpdateLock
                                      Series(0).graphseries.Add(x1, z)
                                      For i = 1 To Series.Count - 1
                                          Series(i).graphseries.Add(x1, 50 * Math.Sin(slope) + i)
                                      Next
                                  End SyncLock
                                  x = x1
                              End While
                          End Sub)

        t.Start()

    End Sub

    ''' <summary>
    ''' Opens the designer on this control, then copies the graph's current image into the panel;
    ''' any exception while fetching the image is swallowed and the background stays as it was.
    ''' </summary>
    Private Sub mnuShowGraphConfigMenuItem_Clicked(sender As Object, e As EventArgs) Handles mnuShowGraphConfigMenuItem.Click
        FormHandler.getInstance.GraphControlDesigner.Display(Me)
        'ensure graph is properly drawn on design screen
        Try
            Dim graphimage As Bitmap = ggraph.GetImage(True)
            If graphimage IsNot Nothing Then
                ' New Bitmap makes a separate copy, so the panel does not hold the bitmap object
                ' the graph returned.
                DisplayPanel.BackgroundImage = New Bitmap(graphimage)
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Implementation"

#Region "GraphSeries Management"

    ''' <summary>
    ''' Wraps the given graphseries object with its tags and adds it to the graphcontrol, replacing any series of the same name.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddSeries(ByVal name As String, ByVal xtag As String, ByVal ytag As String, ByVal series As BeltadorGraphSeries)
        'Get the control's graph object, if the series is already added, remove it
        RemoveSeries(name)

        'create the control's graphseries object
        Dim cgs As ControlGraphSeries
        ' The wrapper is a structure, so it is filled field by field and stored by value; later
        ' changes to cgs would not reach the listed entry.
        cgs.name = name
        cgs.graphseries = series
        cgs.xtag = xtag
        cgs.ytag = ytag

        'add tags
        AddTag(xtag)
        AddTag(ytag)

        'add to collection
        SyncLock graphUpdateLock
            ' List and graph change inside one lock, so a concurrent UpdateDisplay pass sees the
            ' series either in both places or in neither.
            cSeriesCollection.Add(cgs)

            'add to core graphseries
            Graph.AddSeries(series)
        End SyncLock

    End Sub
    ''' <summary>
    ''' Overload for a wrapper built elsewhere, as LoadSeriesSaveData does; the structure is stored
    ''' as given, so its name, tags and graphseries must already be set.
    ''' </summary>
    Public Sub AddSeries(ByVal series As ControlGraphSeries)

        'Get the control's graph object, if the series is already added, remove it
        RemoveSeries(series.name)

        'add tags
        AddTag(series.xtag)
        AddTag(series.ytag)

        'add to collection
        SyncLock graphUpdateLock
            cSeriesCollection.Add(series)

            'add to core graphseries
            Graph.AddSeries(series.graphseries)
        End SyncLock

    End Sub

    ''' <summary>
    ''' Removes an axis graphseries that is currently added to the graph
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveSeries(ByVal name As String)
        ' An unknown name yields notFoundSeries, which the overload below ignores, so removing a
        ' missing name does nothing.
        Dim series As ControlGraphSeries = GetSeries(name)

        RemoveSeries(series)
    End Sub
    ''' <summary>
    ''' List.Remove uses the structure's field-by-field equality, so it removes the first entry
    ''' whose name, series and tags all equal the argument; the same series object is then dropped
    ''' from Graph.
    ''' </summary>
    Public Sub RemoveSeries(ByVal series As ControlGraphSeries)
        If series.name = notFoundSeries.name Then
            Exit Sub
        End If

        SyncLock graphUpdateLock
            cSeriesCollection.Remove(series)
            Graph.RemoveSeries(series.graphseries)
        End SyncLock
    End Sub
    ''' <summary>
    ''' Linear scan under the lock that returns the first wrapper whose name equals the argument
    ''' under VB's = comparison, or notFoundSeries; the result is a copy, so editing its fields
    ''' changes nothing stored.
    ''' </summary>
    Public Function GetSeries(ByVal name As String) As ControlGraphSeries
        Dim series As ControlGraphSeries = notFoundSeries

        SyncLock graphUpdateLock
            For Each cgs In cSeriesCollection
                If cgs.name = name Then
                    series = cgs
                    Exit For
                End If
            Next
        End SyncLock

        Return series
    End Function
#End Region

    ''' <summary>
    ''' Runs whenever the panel's client area changes size, so the graph is resized to fill the
    ''' panel.
    ''' </summary>
    Private Sub UpdateOnBorderStyleChange() Handles DisplayPanel.ClientSizeChanged
        UpdateBackground()
    End Sub
    ''' <summary>
    ''' Updates the ggraph property and sets it's size to that of the Center Panel (X DisplayPanel)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateBackground()
        ' Creates the graph on first use; later calls only resize it and keep its series and
        ' settings.
        If ggraph Is Nothing Then
            ggraph = New BeltadorGraph
        End If
        ggraph.Size = DisplayPanel.ClientRectangle.Size
    End Sub

    ''' <summary>
    ''' When the window handle is created, the graph is fully redrawn and a copy of its image
    ''' becomes the panel background.
    ''' </summary>
    Private Sub HandleCreated_Draw() Handles Me.HandleCreated
        ggraph.ForcedRedraw()
        DisplayPanel.BackgroundImage = New Bitmap(ggraph.GetImage(True))
    End Sub

    ''' <summary>
    ''' Each call starts a new Task, so several passes can be in flight at once; graphUpdateLock
    ''' runs them one at a time, and UI work goes back through BeginInvoke because the pass runs off
    ''' the UI thread.
    ''' </summary>
    Protected Overrides Sub UpdateDisplay()
        Dim UpdateDisplay_Thread As New Task(Sub()
                                                 ' SyncLock on Nothing throws, so the lock object is
                                                 ' created here if it is not yet set.
                                                 If graphUpdateLock Is Nothing Then
                                                     graphUpdateLock = New Object()
                                                 End If
                                                 SyncLock graphUpdateLock

                                                     ' The ?. operator leaves activeTagKey as Nothing
                                                     ' when Parse returns Nothing, which disables
                                                     ' triggering for this pass.
                                                     Dim activeTagKey As String = RegularExpression.Parse(sActiveTag, Nothing)?.ToString()
                                                     Dim activeTagValue As String = sActiveValue
                                                     If sActiveValue.Contains("::") Then activeTagValue = RegularExpression.Parse(sActiveValue, Nothing)
                                                     ' String.Equals is an ordinal, case-sensitive
                                                     ' comparison: with ActiveValue "1", a trigger that
                                                     ' resolves to "1" records points, but "1.0" does
                                                     ' not.
                                                     If activeTagKey IsNot Nothing AndAlso activeTagKey.Equals(activeTagValue) Then
                                                         ' Records that points were taken since the last
                                                         ' clear, which arms the clear check below.
                                                         bGraphNeedsClear = True
                                                         For Each cgs In cSeriesCollection
                                                             Dim xtagvalue = RegularExpression.Parse(cgs.xtag, Nothing)
                                                             Dim ytagvalue = RegularExpression.Parse(cgs.ytag, Nothing)
                                                             ' A series gets a point only when both of its tags
                                                             ' resolve and both results pass IsNumeric; a series
                                                             ' that fails is skipped for this pass, and the
                                                             ' others still get their points.
                                                             If xtagvalue IsNot Nothing AndAlso ytagvalue IsNot Nothing Then
                                                                 If IsNumeric(xtagvalue) AndAlso IsNumeric(ytagvalue) Then
                                                                     cgs.graphseries.Add(xtagvalue, ytagvalue)
                                                                 End If
                                                             End If
                                                         Next

                                                     End If


                                                     'graph function clear

                                                     Dim ClearTagKey As String = RegularExpression.Parse(sClearTag, Nothing)?.ToString()
                                                     Dim ClearTagValue As String = sClearValue
                                                     If sClearValue.Contains("::") Then ClearTagValue = RegularExpression.Parse(sClearValue, Nothing)
                                                     ' Clearing needs the clear tag to match, compared
                                                     ' with VB's = rather than Equals, and a trigger
                                                     ' since the last clear. If both hold in the same
                                                     ' pass, the points just added are wiped at once; if
                                                     ' the clear tag keeps matching afterwards, nothing
                                                     ' happens until the trigger fires again.
                                                     If ClearTagKey IsNot Nothing AndAlso ClearTagKey = ClearTagValue AndAlso bGraphNeedsClear Then
                                                         For Each cgs In cSeriesCollection
                                                             cgs.graphseries.Clear()
                                                         Next

                                                         bGraphNeedsClear = False
                                                     End If

                                                     ' Rendering is skipped until the control's handle
                                                     ' exists, because BeginInvoke needs one.
                                                     If IsHandleCreated Then
                                                         Dim graphimage = ggraph.GetImage(False)
                                                         If graphimage IsNot Nothing Then
                                                             ' An image is posted only when the graph reports a
                                                             ' change, so an unchanged graph causes no UI work.
                                                             If ggraph.HasChanged Then
                                                                 ' The copy is made here under the lock, so the UI
                                                                 ' thread receives its own bitmap, which later
                                                                 ' drawing into the graph cannot alter.
                                                                 Dim newimage As New Bitmap(graphimage)
                                                                 DisplayPanel.BeginInvoke(New MethodInvoker(Sub()
                                                                                                                SetBackgroundImage(newimage)
                                                                                                            End Sub))
                                                             End If

                                                         End If
                                                     End If
                                                 End SyncLock
                                             End Sub)

        UpdateDisplay_Thread.Start()
    End Sub
    ''' <summary>
    ''' The values table is ignored; this only makes sure the graph exists and matches the panel
    ''' size.
    ''' </summary>
    Public Overrides Sub UpdateTagFields(values As DataTable)
        UpdateBackground()
    End Sub

    ''' <summary>
    ''' Starts from CreationFields' default row so every column exists, then overwrites each field
    ''' from the live control; the columns are untyped, so every value is stored as text.
    ''' </summary>
    Public Overrides Function Save() As DataTable
        Dim toReturn As DataTable = CreationFields()

        toReturn.Rows(0).SetField("controltype", "BeltadorGraphControl")
        toReturn.Rows(0).SetField("name", Me.Name)
        ' ParentDisplayObject must be set, because its Name is read here.
        toReturn.Rows(0).SetField("parent", ParentDisplayObject.Name)
        toReturn.Rows(0).SetField("x", Me.Location.X)
        toReturn.Rows(0).SetField("y", Me.Location.Y)
        toReturn.Rows(0).SetField("zorder", ZOrder)
        toReturn.Rows(0).SetField("width", Me.Width)
        toReturn.Rows(0).SetField("height", Me.Height)
        toReturn.Rows(0).SetField("InFront", InFront)
        toReturn.Rows(0).SetField("BorderStyle", CInt(DisplayBorderStyle))
        toReturn.Rows(0).SetField("GraphLabel", ggraph.GraphLabel)
        toReturn.Rows(0).SetField("GraphFont_family", ggraph.GraphFont.FontFamily.Name)
        toReturn.Rows(0).SetField("GraphFont_style", CInt(ggraph.GraphFont.Style))
        ' Font sizes pass through CInt, which rounds to the nearest integer with ties to even, so
        ' a 10.5 pt font is saved as 10 and restored at that size.
        toReturn.Rows(0).SetField("GraphFont_size", CInt(ggraph.GraphFont.Size))
        toReturn.Rows(0).SetField("ScaleFont_family", ggraph.ScaleFont.FontFamily.Name)
        toReturn.Rows(0).SetField("ScaleFont_style", CInt(ggraph.ScaleFont.Style))
        toReturn.Rows(0).SetField("ScaleFont_size", CInt(ggraph.ScaleFont.Size))
        ' Colours are stored as 32-bit ARGB integers, and Create rebuilds them with
        ' Color.FromArgb.
        toReturn.Rows(0).SetField("GraphLabelColor", ggraph.GraphLabelColor.ToArgb())
        toReturn.Rows(0).SetField("GridColor", ggraph.GridColor.ToArgb())
        toReturn.Rows(0).SetField("ScalePrecision", ggraph.ScalePrecision)
        toReturn.Rows(0).SetField("GridMarksX", ggraph.GridMarksX)
        toReturn.Rows(0).SetField("GridMarksY", ggraph.GridMarksY)
        toReturn.Rows(0).SetField("GraphTriggerTag", ActiveTag)
        toReturn.Rows(0).SetField("GraphTriggerValue", ActiveValue)
        toReturn.Rows(0).SetField("GraphClearTag", ClearTag)
        toReturn.Rows(0).SetField("GraphClearValue", ClearValue)
        toReturn.Rows(0).SetField("GraphEnableLegend", ggraph.EnableLegend)
        toReturn.Rows(0).SetField("GraphBackgroundColor", ggraph.GraphBackgroundColor.ToArgb())
        ' Every series, with its tags and formulas, goes into this single text field in the format
        ' GetSeriesSaveData writes.
        toReturn.Rows(0).SetField("ListOfSeries", GetSeriesSaveData())
        Return toReturn
    End Function
    ''' <summary>
    ''' Applies each column in table order inside its own Try, so a bad value leaves that property
    ''' at its default and loading continues. The controltype column has no Case and is ignored, and
    ''' the font style and size columns are read only through their family column.
    ''' </summary>
    Public Shared Shadows Function Create(values As DataTable) As DisplayObject
        Dim returnObject As New BeltadorGraphControl

        For Each column As DataColumn In values.Columns
            Try
                Select Case column.ColumnName
                    Case "name"
                        returnObject.Name = values.Rows(0).Item(column.ColumnName)
                    Case "parent"
                        ' The stored parent name is turned back into an object through
                        ' ControlHandler's lookup.
                        returnObject.ParentDisplayObject = ControlHandler.GetInstance.GetDisplayObject(values.Rows(0).Item(column.ColumnName))
                    Case "x"
                        ' x and y each rebuild Location while keeping the other coordinate, so
                        ' their order in the table does not matter.
                        returnObject.Location = New Point(values.Rows(0).Item(column.ColumnName), returnObject.Location.Y)
                    Case "y"
                        returnObject.Location = New Point(returnObject.Location.X, values.Rows(0).Item(column.ColumnName))
                    Case "zorder"
                        returnObject.ZOrder = values.Rows(0).Item(column.ColumnName)
                    Case "width"
                        returnObject.Width = values.Rows(0).Item(column.ColumnName)
                    Case "height"
                        returnObject.Height = values.Rows(0).Item(column.ColumnName)
                    Case "InFront"
                        returnObject.InFront = values.Rows(0).Item(column.ColumnName)
                    Case "GraphLabel"
                        returnObject.Graph.GraphLabel = values.Rows(0).Item(column.ColumnName)
                    Case "GraphFont_family"
                        Try
                            ' Reaching the family column reads the size and style columns as well;
                            ' if any of the three is missing or invalid, the font falls back to
                            ' Arial 12.
                            returnObject.Graph.GraphFont = New Font(values.Rows(0).Item("GraphFont_family").ToString, CSng(values.Rows(0).Item("GraphFont_size")), CType(values.Rows(0).Item("GraphFont_style"), FontStyle))
                        Catch ex As Exception
                            'Revert to default in case of failure
                            returnObject.Graph.GraphFont = New Font("Arial", 12)
                        End Try
                    Case "ScaleFont_family"
                        Try
                            returnObject.Graph.ScaleFont = New Font(values.Rows(0).Item("ScaleFont_family").ToString, CSng(values.Rows(0).Item("ScaleFont_size")), CType(values.Rows(0).Item("ScaleFont_style"), FontStyle))
                        Catch ex As Exception
                            'Revert to default in case of failure
                            returnObject.Graph.ScaleFont = New Font("Arial", 12)
                        End Try
                    Case "GraphLabelColor"
                        returnObject.Graph.GraphLabelColor = Color.FromArgb(values.Rows(0).Item(column.ColumnName))
                    Case "GridColor"
                        returnObject.Graph.GridColor = Color.FromArgb(values.Rows(0).Item(column.ColumnName))
                    Case "ScalePrecision"
                        returnObject.Graph.ScalePrecision = values.Rows(0).Item(column.ColumnName)
                    Case "GridMarksX"
                        returnObject.Graph.GridMarksX = values.Rows(0).Item(column.ColumnName)
                    Case "GridMarksY"
                        returnObject.Graph.GridMarksY = values.Rows(0).Item(column.ColumnName)
                    Case "GraphTriggerTag"
                        ' Goes through the ActiveTag setter, so the tag is registered and not just
                        ' stored.
                        returnObject.ActiveTag = values.Rows(0).Item(column.ColumnName)
                    Case "GraphTriggerValue"
                        returnObject.ActiveValue = values.Rows(0).Item(column.ColumnName)
                    Case "ListOfSeries"
                        ' Series are rebuilt through AddSeries, which calls Graph.AddSeries; any
                        ' exception from this is swallowed by the surrounding Try, like any other
                        ' column.
                        returnObject.LoadSeriesSaveData(values.Rows(0).Item(column.ColumnName))
                    Case "GraphClearTag"
                        returnObject.ClearTag = values.Rows(0).Item(column.ColumnName)
                    Case "GraphClearValue"
                        returnObject.ClearValue = values.Rows(0).Item(column.ColumnName)
                    Case "GraphEnableLegend"
                        returnObject.Graph.EnableLegend = values.Rows(0).Item(column.ColumnName)
                    Case "BorderStyle"
                        returnObject.DisplayBorderStyle = values.Rows(0).Item(column.ColumnName)
                    Case "GraphBackgroundColor"
                        returnObject.Graph.GraphBackgroundColor = Color.FromArgb(values.Rows(0).Item(column.ColumnName))
                End Select
            Catch ex As Exception

            End Try
        Next

        Return returnObject
    End Function
    ''' <summary>
    ''' Defines the persisted schema with one row of defaults: a 100 by 100 control at (1, 1), a
    ''' FixedSingle border, bold Arial 12 for both fonts, black label text, a light blue grid,
    ''' precision 5, 8 grid marks per axis, no trigger or clear tags, the legend off, a white
    ''' background and no series.
    ''' </summary>
    Public Shared Function CreationFields() As DataTable
        Dim toReturn As New DataTable("DisplayObject")

        toReturn.Columns.Add("controltype")
        toReturn.Columns.Add("name")
        toReturn.Columns.Add("parent")
        toReturn.Columns.Add("x")
        toReturn.Columns.Add("y")
        toReturn.Columns.Add("zorder")
        toReturn.Columns.Add("width")
        toReturn.Columns.Add("height")
        toReturn.Columns.Add("InFront")
        toReturn.Columns.Add("BorderStyle")
        toReturn.Columns.Add("GraphLabel")
        toReturn.Columns.Add("GraphFont_family")
        toReturn.Columns.Add("GraphFont_style")
        toReturn.Columns.Add("GraphFont_size")
        toReturn.Columns.Add("ScaleFont_family")
        toReturn.Columns.Add("ScaleFont_style")
        toReturn.Columns.Add("ScaleFont_size")
        toReturn.Columns.Add("GraphLabelColor")
        toReturn.Columns.Add("GridColor")
        toReturn.Columns.Add("ScalePrecision")
        toReturn.Columns.Add("GridMarksX")
        toReturn.Columns.Add("GridMarksY")
        toReturn.Columns.Add("GraphTriggerTag")
        toReturn.Columns.Add("GraphTriggerValue")
        toReturn.Columns.Add("GraphClearTag")
        toReturn.Columns.Add("GraphClearValue")
        toReturn.Columns.Add("GraphEnableLegend")
        toReturn.Columns.Add("GraphBackgroundColor")
        toReturn.Columns.Add("ListOfSeries")


        ' Values are matched to columns by position, so any new column above needs its default at
        ' the same place in this list; the name and parent entries are placeholders that Save
        ' overwrites.
        toReturn.Rows.Add("BeltadorGraphControl", "shouldhavethis", "needthistoo", 1, 1, 0, 100, 100, True, CInt(BorderStyle.FixedSingle),
                          "Graph Label", "Arial", CInt(FontStyle.Bold), 12,
                          "Arial", CInt(FontStyle.Bold), 12,
                          Color.Black.ToArgb, Color.LightBlue.ToArgb,
                          5,
                          8,
                          8,
                          "", "", "", "", False, Color.White.ToArgb, "")

        Return toReturn
    End Function
#End Region

#Region "serialization and deserialization"

    ''' <summary>
    ''' Parses the ListOfSeries text: each chunk between "╢" marks is one series, read character by
    ''' character as key:value; pairs, with keys and values trimmed, which also strips the line
    ''' break GetSeriesSaveData writes after YTag.
    ''' </summary>
    Private Sub LoadSeriesSaveData(ByVal data As String)
        ' Each series is both opened and closed with "╢", so neighbouring series meet as "╢╢";
        ' RemoveEmptyEntries drops the empty piece between them.
        Dim eachseries() As String = data.Split(New Char() {"╢", "╢"}, StringSplitOptions.RemoveEmptyEntries)
        For Each eachserie In eachseries
            Dim cpk As New Dictionary(Of String, String) 'propertyandvalue
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            Dim bIsCollectingFormulaData As Boolean = False
            Dim propertyName As String = ""
            Dim propertyValue As String = ""
            ' Alternates between reading a key, ended by ':', and a value, ended by ';'; a ':'
            ' inside a value is kept as text, but a ';' always ends the value.
            Dim bIsKeyNext = True
            'collect each serie's data
            For i = 0 To eachserie.Length - 1
                If Not bIsCollectingFormulaData Then
                    If bIsKeyNext AndAlso eachserie(i) = ":" Then
                        propertyName = sb.ToString
                        bIsKeyNext = False
                        sb.Clear()
                        ' Formula values contain their own ':' and ';', so after this key the
                        ' reader switches to a mode that stops only at "};".
                        If propertyName = "SeriesFormula" Then
                            bIsCollectingFormulaData = True
                        End If
                    ElseIf Not bIsKeyNext AndAlso eachserie(i) = ";" Then
                        propertyValue = sb.ToString
                        bIsKeyNext = True
                        sb.Clear()
                        ' Dictionary.Add throws on a repeated key, so a chunk that names the same
                        ' property twice aborts the rest of the load.
                        cpk.Add(propertyName.Trim(), propertyValue.Trim())
                    Else
                        sb.Append(eachserie(i))
                    End If
                Else
                    ' The value ends only where '}' is directly followed by ';', and that '}' is
                    ' kept. Consecutive formulas are written as "...;}{...;}", so the '}' between
                    ' them is followed by '{' and collection runs on to the final "};". With no
                    ' formulas the text is just ";", no "};" appears, and SeriesFormula is never
                    ' stored, so the series gets no formulas.
                    If eachserie(i) = "}" AndAlso i + 1 <> eachserie.Length AndAlso eachserie(i + 1) = ";" Then
                        bIsCollectingFormulaData = False
                        sb.Append(eachserie(i))
                        propertyValue = sb.ToString
                        bIsKeyNext = True
                        sb.Clear()
                        cpk.Add(propertyName.Trim(), propertyValue.Trim())
                    Else
                        sb.Append(eachserie(i))
                    End If
                End If

            Next

            'apply proerties
            Dim newseries As New BeltadorGraphSeries
            Dim newserieswrapper As New ControlGraphSeries
            ' Properties are applied in the order the dictionary yields its keys; each key sets
            ' only its own property, except the font family case, which also reads the size and
            ' style keys and throws if either is missing.
            For Each key As String In cpk.Keys
                Select Case key
                    Case "SeriesName"
                        newserieswrapper.name = cpk("SeriesName")
                    Case "XTag"
                        newserieswrapper.xtag = cpk("XTag")
                    Case "YTag"
                        newserieswrapper.ytag = cpk("YTag")
                        'end graphseries wrapper data

                    Case "SeriesLabelFont_family"
                        newseries.Font = New Font(cpk("SeriesLabelFont_family"), CType(cpk("SeriesLabelFont_size"), Single), CType(cpk("SeriesLabelFont_style"), FontStyle))
                    Case "SeriesLabelColor"
                        newseries.Color = Color.FromArgb(cpk("SeriesLabelColor"))
                    Case "SeriesLabelScale"
                        newseries.LabelScale = CBool(cpk("SeriesLabelScale"))
                    Case "SeriesConnectPoints"
                        newseries.ConnectPoints = CBool(cpk("SeriesConnectPoints"))
                    Case "SeriesXLabelText"
                        newseries.XLabelText = cpk("SeriesXLabelText")
                    Case "SeriesXAutoScale"
                        newseries.AutoScaleX = CBool(cpk("SeriesXAutoScale"))
                    Case "SeriesXScaleMax"
                        newseries.XScaleMax = Convert.ToDouble(cpk("SeriesXScaleMax"))
                    Case "SeriesXScaleMin"
                        newseries.XScaleMin = Convert.ToDouble(cpk("SeriesXScaleMin"))
                    Case "SeriesXLabelPosition"
                        newseries.XLabelPostion = CInt(cpk("SeriesXLabelPosition"))
                    Case "SeriesXLabelOrientation"
                        newseries.XLabelOrientation = CInt(cpk("SeriesXLabelOrientation"))

                    Case "SeriesYLabelText"
                        newseries.YLabelText = cpk("SeriesYLabelText")
                    Case "SeriesYAutoScale"
                        newseries.AutoScaleY = CBool(cpk("SeriesYAutoScale"))
                    Case "SeriesYScaleMax"
                        newseries.YScaleMax = Convert.ToDouble(cpk("SeriesYScaleMax"))
                    Case "SeriesYScaleMin"
                        newseries.YScaleMin = Convert.ToDouble(cpk("SeriesYScaleMin"))
                    Case "SeriesYLabelPosition"
                        newseries.YLabelPosition = CInt(cpk("SeriesYLabelPosition"))
                    Case "SeriesYLabelOrientation"
                        newseries.YLabelOrientation = CInt(cpk("SeriesYLabelOrientation"))
                    Case "SeriesFormula"
                        ' Splitting on both braces gives one piece per formula; each piece is
                        ' split on ';' and its parts matched by prefix, and "FormulaLineSize:" and
                        ' "FormulaColor:" do not contain "Formula:".
                        For Each formulaser In cpk("SeriesFormula").Split(New Char() {"{", "}"}, StringSplitOptions.RemoveEmptyEntries)
                            Dim newformula As New BeltadorGraphFormula

                            For Each formulaprop In formulaser.Split(New Char() {";"}, StringSplitOptions.RemoveEmptyEntries)
                                If formulaprop.Contains("Formula:") Then
                                    newformula.Formula = formulaprop.Replace("Formula:", "")
                                End If
                                If formulaprop.Contains("FormulaLineSize:") Then
                                    newformula.LineSize = CInt(formulaprop.Replace("FormulaLineSize:", ""))
                                End If
                                If formulaprop.Contains("FormulaColor:") Then
                                    newformula.Color = Color.FromArgb(CInt(formulaprop.Replace("FormulaColor:", "")))
                                End If
                            Next
                            'add
                            newseries.Formulas.Add(newformula)
                        Next
                        'end Formuleseries

                    Case "SeriesYScaleLog"
                        newseries.YScaleLogarithmic = CBool(cpk(key))
                    Case "SeriesXScaleLog"
                        newseries.XScaleLogarithmic = CBool(cpk(key))
                    Case "SeriesPointSize"
                        newseries.PointSize = CInt(cpk(key))
                    Case "SeriesLineSize"
                        newseries.LineSize = CInt(cpk(key))
                    Case "PointShape"
                        newseries.PointShape = CInt(cpk(key))
                    Case "DisableXScaleLable"
                        ' The key spelling must match the writer exactly; the value arrives as
                        ' "-1" or "0", which CBool maps to True and False.
                        newseries.DisableXScaleLabels = CBool(cpk(key))
                    Case "DisableYScaleLabel"
                        newseries.DisableYScaleLabels = CBool(cpk(key))
                    Case "XScaleLabelPosition"
                        newseries.XScaleLabelPosition = CType(CInt(cpk(key)), BeltadorGraphSeries.LabelPostion)
                    Case "YScaleLabelPosition"
                        newseries.YScaleLabelPosition = CType(CInt(cpk(key)), BeltadorGraphSeries.LabelPostion)
                    Case "LastXEnabled"
                        newseries.XEnabled = CBool(cpk(key))
                    Case "LastYEnabled"
                        newseries.YEnabled = CBool(cpk(key))
                    Case "LastX"
                        ' LastX and LastY are written through CInt, so they come back as whole
                        ' numbers.
                        newseries.LastX = CInt(cpk(key))
                    Case "LastY"
                        newseries.LastY = CInt(cpk(key))
                End Select
            Next

            ' The finished series is attached last and added through the wrapper overload, which
            ' replaces any series already using this name and registers its tags.
            newserieswrapper.graphseries = newseries

            AddSeries(newserieswrapper)

        Next
    End Sub
    ''' <summary>
    ''' Writes each series as "╢", then key:value; pairs, then "╢". Key spellings, including
    ''' DisableXScaleLable and PointShape, must stay identical to those LoadSeriesSaveData matches,
    ''' and a ';' inside a name, tag or label text would end that value early when read back.
    ''' </summary>
    Private Function GetSeriesSaveData() As String
        Dim sb As New StringBuilder
        For Each cs As ControlGraphSeries In cSeriesCollection
            sb.Append("╢")
            sb.Append("SeriesName")
            sb.Append(":")
            sb.Append(cs.name)
            sb.Append(";")
            sb.Append("XTag")
            sb.Append(":")
            sb.Append(cs.xtag)
            sb.Append(";")
            sb.Append("YTag")
            sb.Append(":")
            sb.Append(cs.ytag)
            sb.Append(";")
            ' This line break only affects layout; the reader's Trim removes it from the next key.
            sb.Append(vbNewLine)

            Dim di As BeltadorGraphSeries = cs.graphseries
            sb.Append("SeriesLabelFont_family")
            sb.Append(":")
            sb.Append(di.Font.FontFamily.Name)
            sb.Append(";")
            sb.Append("SeriesLabelFont_style")
            sb.Append(":")
            sb.Append(di.Font.Style)
            sb.Append(";")
            sb.Append("SeriesLabelFont_size")
            sb.Append(":")
            sb.Append(CInt(di.Font.Size))
            sb.Append(";")
            sb.Append("SeriesLabelColor")
            sb.Append(":")
            sb.Append(di.Color.ToArgb)
            sb.Append(";")
            sb.Append("SeriesLabelScale")
            sb.Append(":")
            sb.Append(di.LabelScale)
            sb.Append(";")
            sb.Append("SeriesConnectPoints")
            sb.Append(":")
            sb.Append(di.ConnectPoints)
            sb.Append(";")
            sb.Append("SeriesXLabelText")
            sb.Append(":")
            sb.Append(di.XLabelText)
            sb.Append(";")
            sb.Append("SeriesXAutoScale")
            sb.Append(":")
            sb.Append(di.AutoScaleX)
            sb.Append(";")
            sb.Append("SeriesXScaleLog")
            sb.Append(":")
            sb.Append(di.XScaleLogarithmic)
            sb.Append(";")
            sb.Append("SeriesXScaleMax")
            sb.Append(":")
            sb.Append(di.XScaleMax)
            sb.Append(";")
            sb.Append("SeriesXScaleMin")
            sb.Append(":")
            sb.Append(di.XScaleMin)
            sb.Append(";")
            sb.Append("SeriesXLabelPosition")
            sb.Append(":")
            sb.Append(di.XLabelPostion)
            sb.Append(";")
            sb.Append("SeriesXLabelOrientation")
            sb.Append(":")
            sb.Append(di.XLabelOrientation)
            sb.Append(";")

            sb.Append("SeriesYLabelText")
            sb.Append(":")
            sb.Append(di.YLabelText)
            sb.Append(";")
            sb.Append("SeriesYAutoScale")
            sb.Append(":")
            sb.Append(di.AutoScaleY)
            sb.Append(";")
            sb.Append("SeriesYScaleLog")
            sb.Append(":")
            sb.Append(di.YScaleLogarithmic)
            sb.Append(";")
            sb.Append("SeriesYScaleMax")
            sb.Append(":")
            sb.Append(di.YScaleMax)
            sb.Append(";")
            sb.Append("SeriesYScaleMin")
            sb.Append(":")
            sb.Append(di.YScaleMin)
            sb.Append(";")
            sb.Append("SeriesYLabelPosition")
            sb.Append(":")
            sb.Append(di.YLabelPosition)
            sb.Append(";")
            sb.Append("SeriesYLabelOrientation")
            sb.Append(":")
            sb.Append(di.YLabelOrientation)
            sb.Append(";")
            sb.Append("SeriesPointSize")
            sb.Append(":")
            sb.Append(di.PointSize)
            sb.Append(";")
            sb.Append("SeriesLineSize")
            sb.Append(":")
            sb.Append(di.LineSize)
            sb.Append(";")
            sb.Append("PointShape")
            sb.Append(":")
            sb.Append(di.PointShape)
            sb.Append(";")
            sb.Append("DisableXScaleLable")
            sb.Append(":")
            ' These flags are written through CInt, giving -1 for True and 0 for False, while the
            ' other flags are written as True/False text; the reader's CBool accepts both forms.
            sb.Append(CInt(di.DisableXScaleLabels))
            sb.Append(";")
            sb.Append("DisableYScaleLabel")
            sb.Append(":")
            sb.Append(CInt(di.DisableYScaleLabels))
            sb.Append(";")
            sb.Append("XScaleLabelPosition")
            sb.Append(":")
            sb.Append(di.XScaleLabelPosition)
            sb.Append(";")
            sb.Append("YScaleLabelPosition")
            sb.Append(":")
            sb.Append(di.YScaleLabelPosition)
            sb.Append(";")
            sb.Append("LastXEnabled")
            sb.Append(":")
            sb.Append(CInt(di.XEnabled))
            sb.Append(";")
            sb.Append("LastYEnabled")
            sb.Append(":")
            sb.Append(CInt(di.YEnabled))
            sb.Append(";")
            sb.Append("LastX")
            sb.Append(":")
            sb.Append(CInt(di.LastX))
            sb.Append(";")
            sb.Append("LastY")
            sb.Append(":")
            sb.Append(CInt(di.LastY))
            sb.Append(";")
            sb.Append("SeriesFormula")
            sb.Append(":")
            ' Each formula becomes "{Formula:…;FormulaLineSize:…;FormulaColor:…;}", and the ';'
            ' after the loop closes the list, producing the "};" terminator the reader looks for.
            For Each f In di.Formulas
                sb.Append("{")
                sb.Append("Formula")
                sb.Append(":")
                sb.Append(f.Formula)
                sb.Append(";")
                sb.Append("FormulaLineSize")
                sb.Append(":")
                sb.Append(f.LineSize)
                sb.Append(";")
                sb.Append("FormulaColor")
                sb.Append(":")
                sb.Append(f.Color.ToArgb)
                sb.Append(";")
                sb.Append("}")
            Next
            sb.Append(";")
            sb.Append("╢")
        Next


        Return sb.ToString()
    End Function

#End Region

#Region "Initialization and Custom Properties"

    ''' <summary>
    ''' Besides designer setup, construction only clears bPasteable, so this control is not
    ''' pasteable.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bPasteable = False
    End Sub

    ''' <summary>
    ''' Returns the live list, not a copy; callers who modify it bypass AddSeries' tag registration,
    ''' the matching Graph update and graphUpdateLock.
    ''' </summary>
    Public ReadOnly Property Series As List(Of ControlGraphSeries)
        Get
            Return cSeriesCollection
        End Get
    End Property
    ''' <summary>
    ''' Same instance as ggraph; AddSeries, RemoveSeries and Create configure the graph through this
    ''' property.
    ''' </summary>
    Public ReadOnly Property Graph As TorveTro.BeltadorGraph
        Get
            Return ggraph
        End Get
    End Property
    ''' <summary>
    ''' Setting a new trigger tag unregisters the old one from dTagMap (unless the clear tag is
    ''' the same) and registers the new one.
    ''' </summary>
    Public Property ActiveTag As String
        Get
            Return sActiveTag
        End Get
        Set(value As String)
            RemoveUnsharedTag(sActiveTag)
            sActiveTag = value
            AddTag(sActiveTag)
        End Set
    End Property
    ''' <summary>
    ''' Setting a new clear tag unregisters the old one from dTagMap (unless the trigger tag is
    ''' the same) and registers the new one.
    ''' </summary>
    Public Property ClearTag As String
        Get
            Return sClearTag
        End Get
        Set(value As String)
            RemoveUnsharedTag(sClearTag)
            sClearTag = value
            AddTag(sClearTag)
        End Set
    End Property
    ''' <summary>
    ''' Lists only the trigger and clear tags; the x and y tags of individual series are not
    ''' included.
    ''' </summary>
    Protected Overrides ReadOnly Property TagFields As String()
        Get
            Return {sActiveTag, sClearTag}
        End Get
    End Property
    ''' <summary>
    ''' Plain storage: unlike the tag properties, the comparison values register nothing and are
    ''' read only by UpdateDisplay and Save.
    ''' </summary>
    Public Property ActiveValue As String
        Get
            Return sActiveValue
        End Get
        Set(value As String)
            sActiveValue = value
        End Set
    End Property
    Public Property ClearValue As String
        Get
            Return sClearValue
        End Get
        Set(value As String)
            sClearValue = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The one lock that guards cSeriesCollection and the graph across the UI thread, UpdateDisplay
    ''' tasks and the test loop; UpdateDisplay recreates it if it is ever Nothing.
    ''' </summary>
    Private graphUpdateLock As New Object()

End Class
