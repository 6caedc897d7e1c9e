' Drives the HMI's editing dialogs end to end on the shared main screen. Each test makes or loads
' controls in edit mode and opens a dialog through a control's context menu or a Form Editor menu
' item. It then fills and clicks that dialog from a WhenShown callback and checks the control's
' properties or the generated screen data. The click that opens a modal dialog does not return
' until the dialog closes, so the dialog is driven by those callbacks or by the CloseMessages and
' AnswerFileDialogs timers. Those timers poll Application.OpenForms while the modal loop runs.
' xUnit makes a new instance for each test and disposes it afterwards, so Dispose runs after every
' test.
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' The state dialog and the text, tag and expression pickers as a control's menu opens them, the service-mode and
''' process-switch importers, and the remaining Form Editor jobs, on the main screen StartPathTests starts.
''' </summary>
Public Class PickerImporterTests
    Implements IDisposable

    ''' <summary>Each test leaves edit mode off, as the screen switches of the other tests need it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ScreenEditingTests.Handler.EditMode = False
    End Sub

    ''' <summary>Clicks the item with that text on a display object's context menu.</summary>
    Private Shared Sub MenuOf(d As SeldaVex.DisplayObject, text As String)
        ' A right click in edit mode selects the control and opens its menu, set up on first use.
        ScreenEditingTests.Handler.ProcessMouseDown(d.GetDisplayPanel, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        ' The menu is closed as soon as the right click opens it, because PerformClick on one of
        ' its items does not need the menu to be showing.
        d.mnuContext.Close()
        ' The item is matched by its exact display text, so First throws
        ' InvalidOperationException, and the test fails here, if no item has that text.
        d.mnuContext.Items.OfType(Of ToolStripItem).First(Function(i) i.Text = text).PerformClick()
    End Sub

    ''' <summary>Closes the success or error message a job shows when it is done; Tag counts them.</summary>
    Private Shared Function CloseMessages() As Timer
        ' Tag starts at 0 and goes up by one for each message closed. The 50 ms ticks come through
        ' the message loop, so they keep firing while a modal dialog's own loop runs.
        Dim tm As New Timer With {.Interval = 50, .Tag = 0}
        AddHandler tm.Tick, Sub()
                                ' ToList takes a snapshot because closing a form while looping
                                ' would change OpenForms.
                                For Each m In Application.OpenForms.OfType(Of BeltadorMessaging.MessageDisplay)().Where(Function(o) o.Visible).ToList()
                                    ' Setting DialogResult on a modally shown form closes it with
                                    ' that result.
                                    m.DialogResult = DialogResult.OK
                                    tm.Tag = CInt(tm.Tag) + 1
                                Next
                            End Sub
        tm.Start()
        ' The caller holds the timer in a Using block, and disposing it stops the ticks once the
        ' job is done.
        Return tm
    End Function

    <Fact>
    Public Sub StateDialog_TakesTheTextSelectorsText_AndTheScreenDataHoldsIt()
        If Not ScreenEditingTests.Handler.EditMode Then ScreenEditingTests.Handler.EditMode = True
        ' CreationFields gives a one-row table of the fields the label is built from. Filling in
        ' the name, parent and control type and loading the table as a dataset adds the label to
        ' the main screen.
        Dim table As DataTable = SeldaVex.BeltadorMultistateLabel.CreationFields()
        ' Eight hex characters of a new GUID, for example msState_1a2b3c4d, keep the name unique
        ' across runs and tests.
        Dim name As String = "msState_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        table.Rows(0)("name") = name
        table.Rows(0)("parent") = "doMainScreen"
        table.Rows(0)("controltype") = "BeltadorMultistateLabel"
        Dim ds As New DataSet
        ds.Tables.Add(table)
        ScreenEditingTests.Handler.LoadScreenFromDataSet(ds, False, True, False)
        Dim label = CType(ScreenEditingTests.Handler.GetDisplayObject(name), SeldaVex.BeltadorMultistateLabel)
        ' One state is added so the dialog has a row to edit; its display text is replaced through
        ' the text selector.
        label.DisplayStates.Add(New SeldaVex.DisplayState("Off", "TAGGROUP::Demo::TAG::Mode", "0", "Stopped", "", "", Color.Gray.ToArgb.ToString, Color.Black.ToArgb.ToString, False))
        ' The name is put in the text so the saved XML can be searched for this label's state
        ' alone.
        Dim text As String = "Mode " & name & " %%TAGGROUP::Demo::TAG::Mode%%"

        ' The selector's handler is registered inside the state dialog's callback, before Button4
        ' opens the selector, so it is in place when that modal form appears.
        Using WhenShown(Of SeldaVex.frmStateDialog)(
            Sub(f)
                Using WhenShown(Of SeldaVex.ParseTextSelector)(Sub(p)
                                                                                 Find(Of RichTextBox)(p, "InputText").Text = text
                                                                                 Find(Of Button)(p, "Button2").PerformClick()
                                                                             End Sub)
                    Find(Of Button)(f, "Button4").PerformClick()
                End Using
                ' Save is clicked before Done so the edited text is stored in the state before the
                ' dialog closes.
                Find(Of Button)(f, "SaveButton").PerformClick()
                Find(Of Button)(f, "DoneButton").PerformClick()
            End Sub)
            ' This click blocks while the state dialog is open; the callbacks above do all the
            ' work during that time.
            MenuOf(label, "Display States")
        End Using
        Assert.Equal(text, label.DisplayStates(0).DisplayText)

        ' What Save Screen writes to SCREEN.xml holds the edited state.
        Assert.Contains("Mode " & name, ScreenEditingTests.Handler.GenerateScreenDataSet(label).Result.GetXml())
    End Sub

    <Fact>
    Public Sub LabelMenus_TagPickerAddsATag_TextPickerInsertsIt_ExpressionDesignerEvaluates()
        If Not ScreenEditingTests.Handler.EditMode Then ScreenEditingTests.Handler.EditMode = True
        ' MadeLabels returns the labels it created, one for each rectangle.
        Dim label = CType(ScreenEditingTests.MadeLabels(New Rectangle(100, 500, 240, 40))(0), SeldaVex.BeltadorLabel)
        Using WhenShown(Of SeldaVex.frmTagPicker)(
            Sub(f)
                Dim list = Find(Of ListView)(f, "lvTagList")
                ' Clearing the selection first means btnFromTaglist adds only Counter.
                list.SelectedItems.Clear()
                Dim counter = Function() list.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) CType(i.Tag, AlveZa.Components.Tags.Tag).FullName = "TAGGROUP::Demo::TAG::Counter")
                ' The list may still be filling when the form shows, so the lookup is repeated for
                ' up to 10 before Counter is selected.
                WaitFor(Function() counter() IsNot Nothing, 10)
                counter().Selected = True
                Find(Of Button)(f, "btnFromTaglist").PerformClick()
                ' Closing with OK is what makes the label take the picked tags.
                f.DialogResult = DialogResult.OK
            End Sub)
            MenuOf(label, "Tag(s)")
        End Using
        ' The label's tag map must hold exactly one key, the picked tag.
        Assert.Equal({"TAGGROUP::Demo::TAG::Counter"}, label.TagMap.Keys.ToArray())

        Dim designer As MibeNix.ExpressionDesigner = Nothing
        Using WhenShown(Of SeldaVex.frmTextTagPicker)(
            Sub(f)
                Dim box = Find(Of TextBox)(f, "tbText")
                box.Text = "ADD(LITERAL::2,LITERAL::3)"
                ' The first context-menu item opens the expression designer on the box's text. It
                ' is kept as the last open designer so it can be checked and closed after the
                ' picker is gone.
                box.ContextMenuStrip.Items(0).PerformClick()
                designer = Application.OpenForms.OfType(Of MibeNix.ExpressionDesigner)().Last()
                ' With the caret placed after "Count ", btnAdd inserts the tag picked earlier
                ' there, which gives the text checked below.
                box.Text = "Count "
                box.SelectionStart = box.TextLength
                Find(Of Button)(f, "btnAdd").PerformClick()
                Find(Of Button)(f, "btnDone").PerformClick()
            End Sub)
            MenuOf(label, "Text")
        End Using
        ' ADD of 2 and 3 must show 5 in the designer's result label.
        Assert.Contains(designer.Controls.OfType(Of Label), Function(l) l.Text = "Result: 5")
        ' The designer is closed here because nothing in the picker's flow closes it.
        designer.Close()
        Assert.Equal("Count %%TAGGROUP::Demo::TAG::Counter%%", label.BaseText)
    End Sub

    <Fact>
    Public Sub LabelComparison_OfAnOperandFoundInTheOther_ShowsItsResult()
        Dim label = CType(ScreenEditingTests.MadeLabels(New Rectangle(100, 560, 240, 40))(0), SeldaVex.BeltadorLabel)
        ' "1" occurs inside "10", yet the display must show False. This shows the equality is not
        ' decided by one operand containing the other.
        label.BaseText = "%%1=10%%"
        Assert.Equal("False", Find(Of Control)(label, "DisplayLabel").Text)
    End Sub

    ''' <summary>
    ''' Runs an importer from its Form Editor menu on pasted rows, as the user fills and generates it, and returns the
    ''' panel it put on the screen. The importers list the tag groups of TagGroup.xml, which the HMI fetches as it starts.
    ''' </summary>
    Private Shared Function Imported(Of T As Form)(menuItem As String, width As Integer, height As Integer, rows As String, Optional more As Action(Of T) = Nothing) As SeldaVex.DisplayObject
        If Not ScreenEditingTests.Handler.EditMode Then ScreenEditingTests.Handler.EditMode = True
        ' The importers list tag groups from TAGGROUP.XML, so the test fails unless that file has
        ' been fetched within the 10 wait.
        Assert.True(WaitFor(Function() SeldaVex.FileHandler.getInstance.GetFile("TAGGROUP.XML") IsNot Nothing, 10))
        ' The controls present before the import are kept so the new panel can be picked out as
        ' the one addition.
        Dim before = ScreenEditingTests.Handler.MasterForm.DisplayControls.Cast(Of Control).ToList()
        Using closer = CloseMessages()
            Using WhenShown(Of T)(
                Sub(f)
                    ' The optional action runs before the size and rows are filled, for settings
                    ' such as TabBox.
                    more?.Invoke(f)
                    Find(Of TextBox)(f, "WidthBox").Text = CStr(width)
                    Find(Of TextBox)(f, "HeightBox").Text = CStr(height)
                    Find(Of RichTextBox)(f, "PasteBox").Text = rows
                    ' Button1 generates the controls; the importer stays open afterwards, so it is
                    ' closed here to let the menu click return.
                    Find(Of Button)(f, "Button1").PerformClick()
                    f.Close()
                End Sub)
                Click(menuItem)
            End Using
        End Using
        ' Single throws unless exactly one new control whose name starts with BeltadorPanel was
        ' added.
        Return ScreenDesignerTests.Added(Of SeldaVex.DisplayObject)(before).Single(Function(d) d.Name.StartsWith("BeltadorPanel"))
    End Function

    <Fact>
    Public Sub ServiceModeGenerator_MakesAnIndicatorAndAForceButtonPerRow()
        ' A header row and two data rows. The local tags Counter, Mode and Message resolve to
        ' TAGGROUP::Demo::TAG:: names.
        Dim panel = Imported(Of SeldaVex.ServiceModeImporter)("ServiceModeGeneratorToolStripMenuItem", 400, 300,
            "Grouping,Service Mode Description,Local Tag in PLC,Beltador Force Tag,Dangerous?" & vbLf &
            "Pumps,Pump Running,Counter,N/A,No" & vbLf & "Pumps,Pump Force,Mode,Message,Yes",
            Sub(f) Find(Of CheckBox)(f, "TabBox").Checked = False)
        ' Single asserts that exactly one indicator and one force button were made from the two
        ' rows.
        Dim indicator = panel.DisplayControls.OfType(Of SeldaVex.BeltadorMultistateLabel).Single()
        Dim force = panel.DisplayControls.OfType(Of SeldaVex.BeltadorMultistateButton).Single()
        ' Distinct folds the indicator's states, which share the same text and watch tag, into a
        ' single pair.
        Assert.Equal({"Pump Running=TAGGROUP::Demo::TAG::Counter"}, indicator.DisplayStates.Cast(Of SeldaVex.DisplayState).Select(Function(s) s.DisplayText & "=" & s.WatchTag).Distinct())
        ' The force button writes True and then False to the Message tag given as the second row's
        ' force tag.
        Assert.Equal({"TAGGROUP::Demo::TAG::Message=True", "TAGGROUP::Demo::TAG::Message=False"}, force.DisplayStates.Cast(Of SeldaVex.DisplayState).Select(Function(s) s.WriteTag & "=" & s.WriteValue))
    End Sub

    <Fact>
    Public Sub ProcessSwitchGenerator_MakesASwitchColumnPerBreak()
        ' The COLUMN BREAK row splits the switches into two columns: Pump before it, Fan after it.
        Dim panel = Imported(Of SeldaVex.ProcessSwitchImporter)("ProcessSwitchGeneratorToolStripMenuItem", 200, 300,
            "ON TEXT,OFF TEXT,TAG" & vbLf & "Pump On,Pump Off,Counter" & vbLf & "COLUMN BREAK" & vbLf & "Fan On,Fan Off,Mode")
        Dim columns = panel.DisplayControls.OfType(Of SeldaVex.DisplayObject).OrderBy(Function(p) p.Left).ToArray()
        ' Columns are ordered by Left; the second, 200 wide like the first, starts at 220, leaving
        ' 20 between them.
        Assert.Equal(220, columns(1).Left)
        Dim fan = columns(1).DisplayControls.OfType(Of SeldaVex.BeltadorMultistateButton).Single()
        ' The Fan switch's two states come in Off then On order, and both write the Mode tag.
        Assert.Equal({"Fan Off=TAGGROUP::Demo::TAG::Mode", "Fan On=TAGGROUP::Demo::TAG::Mode"}, fan.DisplayStates.Cast(Of SeldaVex.DisplayState).Select(Function(s) s.DisplayText & "=" & s.WriteTag))
    End Sub

    <Fact>
    Public Sub ProcessSwitchGenerator_KeepsAFullColumnInsideItsPanel()
        ' Six switch rows with no break must all land in one column 500 high.
        Dim panel = Imported(Of SeldaVex.ProcessSwitchImporter)("ProcessSwitchGeneratorToolStripMenuItem", 200, 500,
            "ON TEXT,OFF TEXT,TAG" & String.Concat(Enumerable.Range(1, 6).Select(Function(i) $"{vbLf}On {i},Off {i},Counter")))
        Dim column = panel.DisplayControls.OfType(Of SeldaVex.DisplayObject).Single()
        Dim buttons = column.DisplayControls.OfType(Of SeldaVex.BeltadorMultistateButton).ToArray()
        Assert.Equal(6, buttons.Length)
        ' The lowest button's bottom edge must lie within the column's height, so no switch is cut
        ' off.
        Assert.InRange(buttons.Max(Function(b) b.Bottom), 0, column.Height)
    End Sub

    <Fact>
    Public Sub NumberFormat_ContentAlignment_AndAllStyle_FollowTheLeader()
        ' made(1) is the label whose settings are copied onto made(0).
        Dim made = ScreenEditingTests.MadeLabels(New Rectangle(100, 300, 60, 30), New Rectangle(200, 300, 80, 40)).Cast(Of SeldaVex.BeltadorLabel).ToArray()
        made(0).BaseText = "A %%TAGGROUP::Demo::TAG::Counter%%"
        ' The "|0.00" after the tag name is the number format that NumberFormat copies.
        made(1).BaseText = "B %%TAGGROUP::Demo::TAG::Counter|0.00%%"
        made(1).Alignment = ContentAlignment.BottomLeft
        Click("NumberFormatToolStripMenuItem")
        Click("ContentAlignmentToolStripMenuItem")
        ' Only the format suffix changes; made(0)'s own "A " text and tag stay as they were.
        Assert.Equal("A %%TAGGROUP::Demo::TAG::Counter|0.00%%", made(0).BaseText)
        Assert.Equal(ContentAlignment.BottomLeft, made(0).Alignment)

        made(1).BackgroundColor = Color.Teal
        made(1).DisplayBorderStyle = BorderStyle.None
        Click("AllStyleToolStripMenuItem")
        Assert.Equal(Color.Teal.ToArgb, made(0).BackgroundColor.ToArgb)
        Assert.Equal(BorderStyle.None, made(0).DisplayBorderStyle)
        ' AllStyle copies the font as well, checked here by its size.
        Assert.Equal(made(1).TextFont.Size, made(0).TextFont.Size)
    End Sub

    <Fact>
    Public Sub CssStyleName_GivesTheLeadersStyle_ReadFromTheStyleSheet()
        Dim made = ScreenEditingTests.MadeLabels(New Rectangle(100, 300, 60, 30), New Rectangle(200, 300, 80, 40))
        ' Style.css in the active file folder is where StyleManager reads the named style from.
        IO.File.WriteAllText(IO.Path.Combine(SeldaVex.FileHandler.getInstance.ACTIVE_FILE_PATH, "Style.css"), "Warn { background-color: #FF0000; color: white }")
        made(1).StyleName = "Warn"
        Click("CSSStyleNameToolStripMenuItem")
        Assert.Equal("Warn", made(0).StyleName)
        Dim style = CType(SeldaVex.Styling.StyleManager.GetStyle("Warn"), SeldaVex.Styling.Style)
        made(0).ParentDisplayObject = ScreenEditingTests.Handler.MasterForm
        style.Apply(made(0))
        ' #FF0000 must come through as Red and "white" as White once the style is applied.
        Assert.Equal(Color.Red.ToArgb, made(0).BackgroundColor.ToArgb)
        Assert.Equal(Color.White.ToArgb, made(0).ForegroundColor.ToArgb)
        ' The style would be applied again on every tag refresh of these labels; they go back to their own.
        made(0).StyleName = "BeltadorLabel"
        made(1).StyleName = "BeltadorLabel"
    End Sub

    ''' <summary>Answers Yes to a message box and gives the file name to a file dialog.</summary>
    Private Shared Function AnswerFileDialogs(file As String) As Timer
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                ' Only visible modal forms are answered. The snapshot is taken
                                ' because answering one closes it during the loop.
                                For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Visible AndAlso o.Modal).ToList()
                                    ' The message box form is matched by its type name.
                                    If TypeOf f Is BeltadorMessaging.MessageDisplay OrElse f.GetType().Name = "MessageBoxForm" Then
                                        ' A box with a Yes button gets Yes; any other box gets OK.
                                        f.DialogResult = If(f.Controls.OfType(Of Button).Any(Function(b) b.Text = "Yes"), DialogResult.Yes, DialogResult.OK)
                                    ElseIf f.Controls.OfType(Of Button).Any(Function(b) b.Text = "Save" OrElse b.Text = "Open") Then
                                        ' The file-name box is the combo box whose text is not a
                                        ' "(*." filter pattern.
                                        f.Controls.OfType(Of ComboBox).First(Function(c) Not c.Text.Contains("(*.")).Text = file
                                        f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    <Fact>
    Public Sub ExportThenImportControls_BringsTheControlBackAtTheTopLeft()
        If Not ScreenEditingTests.Handler.EditMode Then ScreenEditingTests.Handler.EditMode = True
        Dim made = CType(ScreenEditingTests.MadeLabels(New Rectangle(300, 400, 60, 30))(0), SeldaVex.BeltadorLabel)
        Dim name As String = made.Name
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), name & ".xml")
        ' A click on the control selects it alone: the export takes the selection.
        ScreenEditingTests.Handler.ProcessMouseClick(made.GetDisplayPanel, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        ' The same file answers both the export's save dialog and the import's open dialog.
        Using AnswerFileDialogs(file)
            Click("ExportControlsToolStripMenuItem")
            Assert.True(IO.File.Exists(file))
            ' Exporting must leave the original control's name unchanged.
            Assert.Equal(name, made.Name)
            Dim before = ScreenEditingTests.Handler.MasterForm.DisplayControls.Cast(Of Control).ToList()
            Click("ImportControlsToolStripMenuItem")
            Dim imported = ScreenDesignerTests.Added(Of SeldaVex.BeltadorLabel)(before).Single()
            Assert.Equal(made.BaseText, imported.BaseText)
            ' The original sits at (300, 400), but the imported copy is placed at (10, 10).
            Assert.Equal(New Point(10, 10), imported.Location)
            ' The imported copy is deleted so later tests do not find an extra label on the main
            ' screen.
            ScreenEditingTests.Handler.Me_DeleteControl(imported)
        End Using
    End Sub

End Class
