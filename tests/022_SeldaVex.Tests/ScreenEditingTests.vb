' Drives the running HMI's screen editing through menu clicks, key events and direct
' ControlHandler calls, then checks positions, sizes, styles, SCREEN.xml in the engine's folder
' and the undo cache. Handler is the entry point for every test and first makes sure the main
' screen exists. MadeLabels loads uniquely named labels through a DataSet so that tests sharing
' one screen never pick up each other's controls. AnswerInputBoxes closes modal prompts from a
' timer. The ControlHandler is a single shared instance, so edit mode and cached undo states carry
' over from one test to the next, and several tests set edit mode themselves rather than assume
' it.
Imports System.IO
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' Screen editing in the running HMI: the Config and Form Editor menus and ControlHandler's editing jobs
''' on labels each test puts on the screen. The main screen and the engine stand-in are the ones
''' StartPathTests starts (one per process).
''' </summary>
Public Class ScreenEditingTests

    ''' <summary>
    ''' Calling MainScreen first gives the ControlHandler singleton a master form before any test
    ''' uses it.
    ''' </summary>
    Friend Shared ReadOnly Property Handler As SeldaVex.ControlHandler
        Get
            MainScreen()
            Return SeldaVex.ControlHandler.GetInstance()
        End Get
    End Property

    ''' <summary>Answers each input box or message with OK (with the text given, if any) while the test runs.</summary>
    Private Shared Function AnswerInputBoxes(Optional text As String = Nothing) As Timer
        ' A WinForms Timer ticks through the UI message loop, so it keeps running while a modal
        ' dialog's own loop blocks the call that opened it. Disposing it through Using stops the
        ' answering.
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                ' Each tick takes the first visible modal form; setting its
                                ' DialogResult closes it.
                                Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.Visible AndAlso o.Modal)
                                If f Is Nothing Then Return
                                ' Only a TextBox placed directly on the form is searched for; when
                                ' text is Nothing the box keeps its own value.
                                Dim box = f.Controls.OfType(Of TextBox).FirstOrDefault()
                                If box IsNot Nothing AndAlso text IsNot Nothing Then box.Text = text
                                f.DialogResult = DialogResult.OK
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>Puts labels on the main screen (x,y,width,height each), selected, the last one leading.</summary>
    Friend Shared Function MadeLabels(ParamArray bounds As Rectangle()) As SeldaVex.DisplayObject()
        ' Eight hex digits from a new GUID give names such as lblMade0_1a2b3c4d, unique to each
        ' call.
        Dim key As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim table As DataTable = SeldaVex.BeltadorLabel.CreationFields()
        ' CreationFields supplies the columns and a default row. That row is removed so that only
        ' the given bounds are loaded, and each added row's values are positional in that column
        ' order.
        table.Rows.Clear()
        For i As Integer = 0 To bounds.Length - 1
            table.Rows.Add("BeltadorLabel", $"lblMade{i}_{key}", "doMainScreen", bounds(i).X, bounds(i).Y, 0, bounds(i).Width, bounds(i).Height, True,
                           Color.White.ToArgb, Color.Black.ToArgb, False, i Mod 3, "", $"Made {i} {key}", "Arial", 0, 10 + i, 32, "BeltadorLabel", False)
        Next
        Dim ds As New DataSet
        ds.Tables.Add(table)
        ' A click on the screen's background clears the selection first.
        Handler.ProcessMouseClick(Handler.MasterForm.GetDisplayPanel, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Handler.LoadScreenFromDataSet(ds, False, True, False)
        ' Labels are looked up by name and returned in bounds order. For example,
        ' AlignSizeAndSpaceEvenly's last label (120,600,100,50) leads, so Left aligns every label
        ' to 120 and Both sizes every label to 100x50.
        Return Enumerable.Range(0, bounds.Length).Select(Function(i) Handler.GetDisplayObject($"lblMade{i}_{key}")).ToArray()
    End Function

    Friend Shared Function EngineScreenFile() As String
        ' The engine's answer is XML whose ObjectData element holds the configuration data folder.
        Dim answer = Engine($"GetSpecialTag?SpecialTag=CONFIGURATIONDATAPATH")
        Return File.ReadAllText(Path.Combine(XDocument.Parse(answer).Descendants("ObjectData").First().Value, "SCREEN.xml"))
    End Function

    <Fact>
    Public Sub EditMode_CtrlS_SavesTheScreenToTheEngine_AndLoadMainScreenReloadsIt()
        ' The menu item toggles edit mode, so it is clicked only when edit mode is off.
        If Not Handler.EditMode Then Click("EditModeToolStripMenuItem")
        Assert.True(WaitFor(Function() Handler.EditMode, 5), "Config > Edit Mode did not enter edit mode.")
        Dim made = MadeLabels(New Rectangle(500, 300, 120, 40))(0)
        Dim name As String = made.Name
        made.Location = New Point(530, 310)

        Raise(MainScreen(), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.S))
        Assert.True(WaitFor(Function() EngineScreenFile().Contains(name), 10), "SCREEN.xml in the engine's folder lacks the new label.")
        ' Saving with Ctrl+S also leaves edit mode.
        Assert.False(Handler.EditMode)

        ' Removing the live label before reloading shows that the position 530,310 comes back from
        ' the saved file.
        Handler.Remove(made)
        Click("LoadMainScreenToolStripMenuItem")
        Assert.True(WaitFor(Function() Handler.GetDisplayObject(name) IsNot Nothing, 10))
        Assert.Equal(New Point(530, 310), Handler.GetDisplayObject(name).Location)
    End Sub

    <Fact>
    Public Sub StatusBarFont_KeepsItsFractionalSize_UnderACommaCulture()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE, 9.75 prints as "9,75", and the serialize/deserialize round trip must still
        ' yield 9.75.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using f As New Font("Arial", 9.75F)
                Assert.Equal(9.75F, SeldaVex.ControlHandler.DeserializeFont(SeldaVex.ControlHandler.SerializeFont(f)).Size)
            End Using
        Finally
            ' The thread's culture persists, so it is restored even when the assertion fails.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub FitToGrid_SnapsTheControls_AndUndoRestoresThem()
        ' Left 53, width 47 and height 17 are off the grid; afterwards the assertions expect
        ' height 20 and width 40.
        Dim made = MadeLabels(New Rectangle(53, 300, 47, 17))(0)
        Click("FitToGridToolStripMenuItem")
        Dim name As String = made.Name
        Assert.True(WaitFor(Function() Handler.GetDisplayObject(name).Height = 20, 10))
        Assert.Equal(40, Handler.GetDisplayObject(name).Width)

        Dim undo = Member(Of ToolStripMenuItem)(MainScreen(), "UndoToolStripMenuItem")
        undo.ShowDropDown()
        ' The undo list runs oldest first, so the last item titled FitControlsToGrid is the newest
        ' such state.
        Dim before = undo.DropDownItems.Cast(Of ToolStripItem).Last(Function(i) i.Text = "FitControlsToGrid")
        before.PerformClick()
        undo.HideDropDown()
        ' The null-conditional keeps the wait false while the label is absent during the reload.
        Assert.True(WaitFor(Function() Handler.GetDisplayObject(name)?.Height = 17, 10))
    End Sub

    <Fact>
    Public Sub AlignSizeAndSpaceEvenly_FollowTheLeader()
        Dim made = MadeLabels(New Rectangle(100, 400, 60, 30), New Rectangle(140, 450, 80, 40), New Rectangle(120, 600, 100, 50))
        Click("LeftToolStripMenuItem")
        Assert.All(made, Sub(d) Assert.Equal(120, d.Left))
        Click("BothToolStripMenuItem1")
        Assert.All(made, Sub(d) Assert.Equal(New Size(100, 50), d.Size))
        ' Spacing evenly asks for a value; the prompt is accepted with its default.
        Using AnswerInputBoxes()
            Click("VerticalToolStripMenuItem1")
        End Using
        ' Sorting by Top and pairing each label with the next gives the two gaps between the three
        ' labels.
        Dim gaps = made.OrderBy(Function(d) d.Top).Zip(made.OrderBy(Function(d) d.Top).Skip(1), Function(a, b) b.Top - a.Bottom).ToArray()
        Assert.Equal(gaps(0), gaps(1))
    End Sub

    <Fact>
    Public Sub PropagateAllOptions_CopiesTheLeadersStyle()
        Dim made = MadeLabels(New Rectangle(100, 300, 60, 30), New Rectangle(200, 300, 80, 40))
        ' The leader is made(1); its colour, alignment and size 80x40 are expected on made(0).
        made(1).BackgroundColor = Color.Orange
        made(1).Alignment = ContentAlignment.BottomRight
        Click("PropogateAllOptionsToolStripMenuItem")
        Assert.Equal(Color.Orange.ToArgb, made(0).BackgroundColor.ToArgb)
        Assert.Equal(made(1).DisplayBorderStyle, made(0).DisplayBorderStyle)
        Assert.Equal(made(1).TextFont.Size, made(0).TextFont.Size)
        Assert.Equal(ContentAlignment.BottomRight, made(0).Alignment)
        Assert.Equal(New Size(80, 40), made(0).Size)
    End Sub

    <Fact>
    Public Sub ScaleByFactor_AndRemoveAllBorders()
        Dim made = MadeLabels(New Rectangle(100, 300, 60, 30))(0)
        Dim name As String = made.Name
        ' "2" answers the factor prompt, so width 60 becomes 120. The timer also stays on for any
        ' message from removing the borders.
        Using AnswerInputBoxes("2")
            Click("ByFactorToolStripMenuItem")
            Assert.True(WaitFor(Function() Handler.GetDisplayObject(name)?.Width = 120, 10))
            ' Removing the borders applies the flat look, and tells when its font is missing.
            Click("RemoveAllBordersToolStripMenuItem")
        End Using
        Assert.Equal(BorderStyle.None, Handler.GetDisplayObject(name).DisplayBorderStyle)
    End Sub

    <Fact>
    Public Sub ScaleScreen_ReportsSuccessOnceTheScreenIsRebuilt()
        Dim name As String = MadeLabels(New Rectangle(100, 300, 60, 30))(0).Name
        Dim widthAtMessage As Integer = 0
        ' Reading the width when the message appears proves the rebuild finished before success
        ' was reported: 60 × 2 = 120.
        Using WhenShown(Of BeltadorMessaging.MessageDisplay)(Sub(m)
                                                                  widthAtMessage = Handler.GetDisplayObject(name).Width
                                                                  m.DialogResult = DialogResult.OK
                                                              End Sub)
            Handler.ScaleScreen(2)
            Assert.True(WaitFor(Function() widthAtMessage <> 0, 10), "No message after scaling.")
        End Using
        Assert.Equal(120, widthAtMessage)
    End Sub

    <Fact>
    Public Sub Clear_WithAnUndoState_CachesTheScreenItClears()
        ' Forty labels from x=20 to x=1190 in steps of 30; the name kept is that of the last one.
        Dim name As String = MadeLabels(Enumerable.Range(0, 40).Select(Function(i) New Rectangle(20 + 30 * i, 300, 25, 20)).ToArray())(39).Name
        Dim screen As DataSet = Handler.GenerateScreenDataSet().Result
        ' Reads the private static undo cache, a list of (description, screen DataSet) pairs,
        ' newest at the end.
        Dim cache = CType(GetType(SeldaVex.ControlHandler).GetField("CachedDataSet", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), LinkedList(Of Tuple(Of String, DataSet)))
        Try
            ' Clear(True) caches the screen as "Clear Screen" before emptying it.
            Handler.Clear(True)
            ' The state of the screen before the clear is there once Clear returns.
            Assert.Equal("Clear Screen", cache.Last?.Value.Item1)
            Dim rows = cache.Last.Value.Item2.Tables("DisplayObject").Rows.Cast(Of DataRow)
            Assert.Equal(screen.Tables("DisplayObject").Rows.Count, rows.Count)
            Assert.Contains(rows, Function(r) CStr(r("name")) = name)
        Finally
            ' Reloading the generated DataSet puts the screen back for later tests.
            Handler.LoadScreenFromDataSet(screen, True)
        End Try
    End Sub

    <Fact>
    Public Sub Undo_ToTheOldestOfFiveStates_RestoresIt()
        Dim made = MadeLabels(New Rectangle(100, 300, 60, 30))(0)
        Dim name As String = made.Name
        ' One state before the move and four after it make five, with "Before Move" first in the
        ' drop-down.
        SeldaVex.ControlHandler.CacheScreenData("Before Move")
        made.Location = New Point(130, 300)
        For i As Integer = 1 To 4
            SeldaVex.ControlHandler.CacheScreenData("Step " & i)
        Next
        Dim undo = Member(Of ToolStripMenuItem)(MainScreen(), "UndoToolStripMenuItem")
        undo.ShowDropDown()
        Dim oldest = undo.DropDownItems.Cast(Of ToolStripItem).First()
        Assert.Equal("Before Move", oldest.Text)
        oldest.PerformClick()
        undo.HideDropDown()
        Assert.Equal(New Point(100, 300), Handler.GetDisplayObject(name).Location)
    End Sub

    <Fact>
    Public Sub FindReplace_ChangesTheBaseText()
        Dim made = MadeLabels(New Rectangle(100, 300, 60, 30))(0)
        Dim name As String = made.Name
        Dim text As String = CType(made, SeldaVex.BeltadorLabel).BaseText
        ' The label's whole base text is replaced, so the result is exactly "Replaced " plus its
        ' name.
        Handler.FindReplace(text, "Replaced " & name)
        Assert.True(WaitFor(Function() CType(Handler.GetDisplayObject(name), SeldaVex.BeltadorLabel)?.BaseText = "Replaced " & name, 10))
    End Sub

    <Fact>
    Public Sub CopyPasteDelete_AndArrowKeys_EditTheSelection()
        Dim made = MadeLabels(New Rectangle(300, 500, 60, 30))(0)
        Dim count As Integer = Handler.MasterForm.DisplayControls.Count
        Handler.Me_CopyDataControl(made)
        Handler.Me_PasteDataControl(Handler.MasterForm)
        ' Pasting adds a control, while the original must stay registered under its own name.
        Assert.True(WaitFor(Function() Handler.MasterForm.DisplayControls.Count = count + 1, 15))
        Assert.Same(made, Handler.GetDisplayObject(made.Name))

        ' In edit mode a click selects the control, and arrow keys on the main window move it by the grid.
        If Not Handler.EditMode Then Handler.EditMode = True
        ' A click at (5,5) inside the label's panel selects it.
        Handler.ProcessMouseClick(made.GetDisplayPanel, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Raise(MainScreen(), "OnKeyDown", New KeyEventArgs(Keys.Right))
        Handler.EditMode = False
        Assert.Equal(300 + Handler.GridSize, made.Left)

        ' After deletion, looking up the name finds nothing.
        Handler.Me_DeleteControl(made)
        Assert.Null(Handler.GetDisplayObject(made.Name))
    End Sub

End Class
