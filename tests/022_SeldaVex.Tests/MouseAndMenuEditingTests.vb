' Edits the running HMI's main screen through ScreenEditingTests.Handler and the StartPathTests
' helpers, then checks positions, selection, sizes, colours and shapes, some after a save and
' reload. Controls come either from Load, which fills a CreationFields template and loads it like
' a screen, or from ScreenEditingTests.MadeLabels. Mouse raises a control's On* method directly,
' while Pointer drives the real X pointer through xdotool, so the HMI takes those events in their
' own order. Several tests switch edit mode on if it is off, and new controls carry a random
' eight-character key so names do not clash on the shared screen.
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' Screen editing by mouse and context menu in the running HMI, and the screen scaled to the window: on controls each
''' test puts on the main screen that StartPathTests starts (one per process).
''' </summary>
Public Class MouseAndMenuEditingTests

    ''' <summary>Loads controls of the given templates (name, parent, x, y each) onto the screen as a screen file would.</summary>
    Private Shared Sub Load(table As DataTable, ParamArray rows As Object()())
        ' The template's first row supplies defaults for every column, so it is read before the
        ' rows are cleared, and the table must hold at least that one row.
        Dim template = table.Rows(0).ItemArray
        table.Rows.Clear()
        For Each r In rows
            Dim row = table.Rows.Add(template)
            ' Only name, parent, x and y differ between the loaded rows.
            row("name") = r(0) : row("parent") = r(1) : row("x") = r(2) : row("y") = r(3)
        Next
        Dim ds As New DataSet
        ds.Tables.Add(table)
        ScreenEditingTests.Handler.LoadScreenFromDataSet(ds, False, False, False)
    End Sub

    ''' <summary>Raises a mouse event on the control as Windows would, the pointer at the given point of the screen.</summary>
    Private Shared Sub Mouse(c As Control, [event] As String, button As MouseButtons, screen As Point)
        ' PointToClient turns the screen point into the control's own coordinates, as a real event
        ' carries them, with a click count of 1 and a wheel delta of 0.
        Raise(c, "On" & [event], New MouseEventArgs(button, 1, c.PointToClient(screen).X, c.PointToClient(screen).Y, 0))
    End Sub

    ''' <summary>Moves and presses the X server's pointer with xdotool, as a user does, while the HMI takes its events.</summary>
    Private Shared Sub Pointer(commands As String)
        Dim xdotool = Process.Start("xdotool", commands)
        ' WaitFor polls for up to 10 s for xdotool to exit, so all its pointer input has been sent
        ' before the test checks the result.
        WaitFor(Function() xdotool.HasExited, 10)
    End Sub

    ''' <summary>A left click on the control, with Ctrl held down on the X server when asked.</summary>
    Private Shared Sub ClickOn(d As SeldaVex.DisplayObject, Optional ctrl As Boolean = False)
        ' Ctrl is pressed on the X server, and the test waits until Control.ModifierKeys reports
        ' it, so the raised click sees the state a real Ctrl+click has.
        If ctrl Then Process.Start("xdotool", "keydown ctrl").WaitForExit()
        WaitFor(Function() (Control.ModifierKeys = Keys.Control) = ctrl, 2)
        Try
            Mouse(d.GetDisplayPanel, "MouseClick", MouseButtons.Left, d.GetDisplayPanel.PointToScreen(New Point(5, 5)))
        Finally
            ' Ctrl is let go even if the click throws, and waiting until no modifier shows keeps a
            ' held key from leaking into later input.
            If ctrl Then Process.Start("xdotool", "keyup ctrl").WaitForExit()
            WaitFor(Function() Control.ModifierKeys = Keys.None, 2)
        End Try
    End Sub

    <Fact>
    Public Sub CrossContainerSelection_LetsControlsOfTwoContainersBeSizedTogether()
        If Not ScreenEditingTests.Handler.EditMode Then Click("EditModeToolStripMenuItem")
        Dim key As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Sets up a 300x200 container at (600, 500) with a label inside it at (10, 10), plus a
        ' 120x60 label directly on the main screen.
        Load(SeldaVex.DisplayObject.CreationFields(), {"pnl_" & key, "doMainScreen", 600, 500})
        Dim panel = ScreenEditingTests.Handler.GetDisplayObject("pnl_" & key)
        panel.Size = New Size(300, 200)
        Load(SeldaVex.BeltadorLabel.CreationFields(), {"lblIn_" & key, "pnl_" & key, 10, 10})
        Dim onMain = ScreenEditingTests.MadeLabels(New Rectangle(100, 500, 120, 60))(0)
        Dim inPanel = ScreenEditingTests.Handler.GetDisplayObject("lblIn_" & key)
        Assert.Same(panel.DisplayPanel, inPanel.Parent)

        ' Cross-container selection is switched off first, so the next Ctrl+click runs in a known
        ' state.
        If ScreenEditingTests.Handler.CrossSelectionEnabled Then Click("CrossContainerSelectionToolStripMenuItem")
        ClickOn(inPanel)
        ClickOn(onMain, ctrl:=True)
        ' With the option off, Ctrl+clicking a control outside the selected control's container
        ' leaves it unselected.
        Assert.Equal(SeldaVex.DisplayObject.SelectedType.NotSelected, onMain.Selected)

        Click("CrossContainerSelectionToolStripMenuItem")
        Assert.True(ScreenEditingTests.Handler.CrossSelectionEnabled)
        ClickOn(onMain, ctrl:=True)
        Assert.Equal(SeldaVex.DisplayObject.SelectedType.SelectedLeader, onMain.Selected)
        ' Sizing both width and height to the leader makes the panel's label 120x60, across the
        ' two containers.
        Click("BothToolStripMenuItem1")
        Assert.Equal(New Size(120, 60), inPanel.Size)
        Click("CrossContainerSelectionToolStripMenuItem")
        ScreenEditingTests.Handler.EditMode = False
    End Sub

    <Fact>
    Public Sub ScaleToCurrentResolution_ScalesTheScreenByTheWindowOverItsExtent()
        ' Every display object is removed first, so the scaled extent covers only the two labels
        ' made below.
        For Each d In ScreenEditingTests.Handler.MasterForm.DisplayControls.OfType(Of SeldaVex.DisplayObject).ToArray()
            ScreenEditingTests.Handler.Remove(d)
        Next
        ' The screen as made for a 300x200 display; the window's client area is larger.
        Dim made = ScreenEditingTests.MadeLabels(New Rectangle(100, 100, 100, 40), New Rectangle(300, 260, 100, 40))
        Dim names = made.Select(Function(d) d.Name).ToArray()
        Dim main = MainScreen()
        ' The layout keeps its top-left corner (100, 100), so it is fitted to the window less that offset.
        Dim factor As Double = Math.Min((main.ClientSize.Width - 100) / 300, (main.ClientSize.Height - main.Controls.OfType(Of SeldaVex.BeltadorStatusBar).Single().Bottom - main.Controls.OfType(Of MenuStrip).Single().Height - 100) / 200)
        Using WhenShown(Of BeltadorMessaging.MessageDisplay)(Sub(m) m.DialogResult = DialogResult.OK)
            Click("ToCurrentResolutionToolStripMenuItem")
            ' The second label started at Left 300, so a Left beyond 300 shows the scaling ran,
            ' and ?. keeps the check false while the label is absent.
            Assert.True(WaitFor(Function() ScreenEditingTests.Handler.GetDisplayObject(names(1))?.Left > 300, 10), "The screen was not scaled.")
        End Using
        Dim grid As Integer = ScreenEditingTests.Handler.GridSize
        Dim scaled = ScreenEditingTests.Handler.GetDisplayObject(names(1))
        ' The labels span (100, 100) to (400, 300), an extent of 300x200. With a client width of
        ' 1000 the width ratio is (1000 - 100) / 300 = 3, so the second label, 200 right and 160
        ' down from the corner, should land near Left 700 and Top 580, within one GridSize.
        Assert.InRange(scaled.Left, 100 + 200 * factor - grid, 100 + 200 * factor + grid)
        Assert.InRange(scaled.Top, 100 + 160 * factor - grid, 100 + 160 * factor + grid)
        Assert.InRange(scaled.Width, 100 * factor - grid, 100 * factor + grid)
        Assert.Equal(New Point(100, 100), ScreenEditingTests.Handler.GetDisplayObject(names(0)).Location)
    End Sub

    <Fact>
    Public Sub MouseClickSelects_AndADragMovesTheSelection()
        If Not ScreenEditingTests.Handler.EditMode Then Click("EditModeToolStripMenuItem")
        Dim made = ScreenEditingTests.MadeLabels(New Rectangle(300, 200, 100, 40), New Rectangle(100, 200, 100, 40))
        Dim at = made(0).GetDisplayPanel.PointToScreen(New Point(20, 20))
        ' An empty spot of the master panel, away from both labels at y 200 to 240.
        Dim background = ScreenEditingTests.Handler.MasterForm.GetDisplayPanel.PointToScreen(New Point(600, 120))
        ' As a user waits for the screen's loading overlay to go, clicks the background, then the label.
        WaitFor(Function() Member(Of Form)(MainScreen(), "loadpanel") Is Nothing, 15)
        ' Clicking the background first clears any selection, and the click on the label then
        ' selects it alone.
        Pointer($"mousemove {background.X} {background.Y} click 1 mousemove {at.X} {at.Y} click 1")
        Assert.True(WaitFor(Function() made(0).Selected = SeldaVex.DisplayObject.SelectedType.SelectedLeader, 5), "The click did not select the label.")
        Assert.Equal(SeldaVex.DisplayObject.SelectedType.NotSelected, made(1).Selected)

        ' Pressed a double-click time later, where the selection frame now lies.
        Pointer($"sleep 1 mousedown 1 mousemove {at.X + 2} {at.Y + 2} mousemove {at.X + 100} {at.Y + 60} mouseup 1")
        WaitFor(Function() made(0).Location = New Point(400, 260), 5)
        ScreenEditingTests.Handler.EditMode = False
        Assert.Equal(New Point(400, 260), made(0).Location)
        ' Dropped over the background, the label stays on the master panel, and the unselected
        ' label does not move.
        Assert.Same(ScreenEditingTests.Handler.MasterForm.GetDisplayPanel, made(0).Parent)
        Assert.Equal(New Point(100, 200), made(1).Location)
    End Sub

    <Fact>
    Public Sub ABandWhoseShiftIsLetGoFirst_AfterADrag_MovesNothing()
        If Not ScreenEditingTests.Handler.EditMode Then Click("EditModeToolStripMenuItem")
        Dim made = ScreenEditingTests.MadeLabels(New Rectangle(300, 200, 100, 40))(0)
        Dim at = made.GetDisplayPanel.PointToScreen(New Point(20, 20))
        WaitFor(Function() Member(Of Form)(MainScreen(), "loadpanel") Is Nothing, 15)
        Pointer($"mousemove {at.X} {at.Y} sleep 1 mousedown 1 mousemove {at.X + 2} {at.Y + 2} mousemove {at.X + 100} {at.Y + 60} mouseup 1")
        WaitFor(Function() made.Location = New Point(400, 260), 5)
        ' A band pressed on the dropped label, Shift let go before the button.
        Pointer($"sleep 1 keydown shift mousedown 1 mousemove {at.X + 110} {at.Y + 70} mousemove {at.X + 140} {at.Y + 90} keyup shift mouseup 1 sleep 1")
        ScreenEditingTests.Handler.EditMode = False
        ' The band starts 110 right and 70 down from the original point, inside the moved label,
        ' yet the label must stay at (400, 260).
        Assert.Equal(New Point(400, 260), made.Location)
    End Sub

    <Fact>
    Public Sub ColourAndShapeMenus_LandOnTheControls_AndSurviveSaveAndReload()
        If Not ScreenEditingTests.Handler.EditMode Then Click("EditModeToolStripMenuItem")
        Dim key As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Load(SeldaVex.BeltadorShapedStateDisplay.CreationFields(), {"shp_" & key, "doMainScreen", 300, 300})
        Dim shape = CType(ScreenEditingTests.Handler.GetDisplayObject("shp_" & key), SeldaVex.BeltadorShapedStateDisplay)
        Dim label = ScreenEditingTests.MadeLabels(New Rectangle(100, 300, 100, 40))(0)
        Dim name As String = label.Name
        Dim chosen As Color
        Mouse(label.GetDisplayPanel, "MouseDown", MouseButtons.Right, label.GetDisplayPanel.PointToScreen(New Point(5, 5)))
        ' When the ColorSelector shows, its fourth tile is clicked, its colour is noted and
        ' button1 is pressed.
        Using WhenShown(Of MeldeNor.HMI.ColorSelector)(Sub(f)
                                                          Dim tile = Find(Of FlowLayoutPanel)(f, "flowPanel").Controls(3)
                                                          Raise(tile, "OnClick", EventArgs.Empty)
                                                          chosen = tile.BackColor
                                                          Find(Of Button)(f, "button1").PerformClick()
                                                      End Sub)
            label.BackgroundColorToolStripMenuItem1.PerformClick()
        End Using
        label.mnuContext.Close()
        Assert.NotEqual(Color.White.ToArgb, chosen.ToArgb)
        Assert.Equal(chosen.ToArgb, label.BackgroundColor.ToArgb)

        Mouse(shape.GetDisplayPanel, "MouseDown", MouseButtons.Right, shape.GetDisplayPanel.PointToScreen(New Point(5, 5)))
        ' Passing False makes Find search only the context menu's top-level items for the shape
        ' submenu.
        Dim shapes = CType(shape.mnuContext.Items.Find("mnuDisplayShapeToolStripMenuItem", False).Single(), ToolStripMenuItem)
        shapes.DropDownItems("mnuShape_HorizonalLine_ToolStripMenuItem").PerformClick()
        shape.mnuContext.Close()
        Assert.Equal(SeldaVex.BeltadorShapedStateDisplay.ShapeStyles.HorizonalLine, shape.DisplayShape)

        ' Ctrl+S is raised on the main screen, and the engine's screen file is polled until it
        ' names the shape.
        Raise(MainScreen(), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.S))
        Assert.True(WaitFor(Function() ScreenEditingTests.EngineScreenFile().Contains("shp_" & key), 10), "SCREEN.xml lacks the shape.")
        ScreenEditingTests.Handler.Remove(label)
        ScreenEditingTests.Handler.Remove(shape)
        ' Both controls are removed before reloading, so their return shows they came from the
        ' saved file.
        Click("LoadMainScreenToolStripMenuItem")
        Assert.True(WaitFor(Function() ScreenEditingTests.Handler.GetDisplayObject(name) IsNot Nothing AndAlso ScreenEditingTests.Handler.GetDisplayObject("shp_" & key) IsNot Nothing, 10))
        Assert.Equal(chosen.ToArgb, ScreenEditingTests.Handler.GetDisplayObject(name).BackgroundColor.ToArgb)
        Assert.Equal(SeldaVex.BeltadorShapedStateDisplay.ShapeStyles.HorizonalLine, CType(ScreenEditingTests.Handler.GetDisplayObject("shp_" & key), SeldaVex.BeltadorShapedStateDisplay).DisplayShape)
    End Sub

    <Fact>
    Public Sub RemovedShapedStateDisplay_LetsGoOfItsShapeMenu()
        If Not ScreenEditingTests.Handler.EditMode Then Click("EditModeToolStripMenuItem")
        Dim key As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Load(SeldaVex.BeltadorShapedStateDisplay.CreationFields(), {"shp_" & key, "doMainScreen", 300, 300})
        Dim shape = ScreenEditingTests.Handler.GetDisplayObject("shp_" & key)
        Mouse(shape.GetDisplayPanel, "MouseDown", MouseButtons.Right, shape.GetDisplayPanel.PointToScreen(New Point(5, 5)))
        shape.mnuContext.Close()
        ' The right-click fills the shape menu, so it holds more than one item before the removal.
        Assert.True(CType(shape.mnuContext.Items.Find("mnuDisplayShapeToolStripMenuItem", False).Single(), ToolStripMenuItem).DropDownItems.Count > 1)
        ScreenEditingTests.Handler.Remove(shape)
        Assert.True(shape.IsDisposed)
        ' Its clean-up ran to the end: the shape menu and its items are let go.
        Assert.Null(Member(Of ToolStripMenuItem)(shape, "mnuDisplayShapeToolStripMenuItem"))
    End Sub

    <Fact>
    Public Sub NewDisplayObject_HasItsLightSelectionFrameDrawnAtItsSize()
        Using made As New SeldaVex.DisplayObject
            Dim frame = Member(Of SeldaVex.SelectionFrame)(made, "pSelectionFrame")
            Assert.NotNull(frame.BackgroundImage)
            Assert.Equal(made.Size, frame.Size)
        End Using
    End Sub

    <Fact>
    Public Sub SelectionFrame_TakenOutOfItsObject_StillRedraws()
        Using made As New SeldaVex.DisplayObject
            Dim frame = Member(Of SeldaVex.SelectionFrame)(made, "pSelectionFrame")
            ' Once out of its object, the frame has no parent, yet ReDraw must still work and
            ' leave it 100x100.
            made.Controls.Remove(frame)
            frame.ReDraw(SeldaVex.SelectionFrame.SelectionBorderStyle.Dark)
            Assert.Equal(New Size(100, 100), frame.Size)
            ' Disposing made no longer reaches a frame that has left its Controls, so the frame is
            ' disposed here.
            frame.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub TrackBarsOwnColours_SurviveSaveAndReload()
        MainScreen()
        Dim table = SeldaVex.BeltadorTrackBar.CreationFields()
        table.Rows(0)("parent") = "doMainScreen"
        Dim bar = CType(SeldaVex.BeltadorTrackBar.Create(table), SeldaVex.BeltadorTrackBar)
        Assert.True(bar.TakeParentColors)
        ' As the colour menu does: the parent's colours off, then a colour of its own.
        bar.TakeParentColors = False
        bar.BackgroundColor = Color.Teal
        ' Save's table is fed straight back to Create, and ForceUpdateDisplay applies the loaded
        ' settings before the checks.
        Dim reloaded = CType(SeldaVex.BeltadorTrackBar.Create(bar.Save()), SeldaVex.BeltadorTrackBar)
        reloaded.ForceUpdateDisplay()
        Assert.False(reloaded.TakeParentColors)
        Assert.Equal(Color.Teal.ToArgb, reloaded.BackgroundColor.ToArgb)
    End Sub

    <Fact>
    Public Sub SavedIOSwitch_LoadsBackAsAnIOSwitch()
        Dim key As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Load(SeldaVex.IOSwitch.CreationFields(), {"sw_" & key, "doMainScreen", 300, 300})
        ' Loaded from IOSwitch's template, the control must come back as an IOSwitch and not as a
        ' more general display object.
        Assert.IsType(Of SeldaVex.IOSwitch)(ScreenEditingTests.Handler.GetDisplayObject("sw_" & key))
    End Sub

    <Fact>
    Public Sub ImageSourceText_SetAgain_ShowsTheNewEmbeddedImage()
        MainScreen()
        Dim image As New SeldaVex.BeltadorImage With {.SourceType = TorveTro.GraphicsGlobal.ImageSourceTypes.Encapsulated}
        ' SourceText is set twice, red then blue, and the picture must show the second image.
        For Each c In {Color.Red, Color.Blue}
            Using bmp As New Bitmap(4, 4)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(c)
                End Using
                ' The bitmap is disposed right after it is serialised, so the shown image cannot
                ' depend on it.
                image.SourceText = AlveZa.Global.Functions.SerializeToBase64(bmp)
            End Using
        Next
        Dim shown = CType(Find(Of PictureBox)(image, "Picture").Image, Bitmap)
        Assert.Equal(Color.Blue.ToArgb, shown.GetPixel(1, 1).ToArgb)
    End Sub

End Class
