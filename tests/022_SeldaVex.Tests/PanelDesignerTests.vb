' Each test opens a panel designer the way a user does: through a Form Editor menu item, a
' control's right-click menu or the Add New Control form. It then fills in the designer and checks
' what the resulting control holds or saves. Before puts the shared ControlHandler into edit mode
' and snapshots the main screen's controls, so ScreenDesignerTests.Added can pick out the new ones
' afterwards. Loaded builds a control directly from its type's CreationFields template, as a
' screen file would. Modal forms are answered by WhenShown blocks, and the action that opens each
' form runs inside its Using.
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' The panel designers as the Form Editor menu or a control's menu opens them: step panels, wire test, circuit
''' panels, tab panel tabs, the graph with its series and formula designers, the scanner box's disabled labels and
''' the animated multistate image, on the main screen StartPathTests starts.
''' </summary>
Public Class PanelDesignerTests

    Private Shared ReadOnly Property Handler As SeldaVex.ControlHandler
        Get
            ' The handler belongs to ScreenEditingTests, so any edit mode set here carries over to
            ' the other tests that use it.
            Return ScreenEditingTests.Handler
        End Get
    End Property

    Private Shared Function Before() As List(Of Control)
        If Not Handler.EditMode Then Handler.EditMode = True
        ' ToList takes a copy of the control list, so the result stays a record of what existed
        ' before the action rather than a live view.
        Return Handler.MasterForm.DisplayControls.Cast(Of Control).ToList()
    End Function

    ''' <summary>Right-clicks the control in edit mode and clicks the item of its menu.</summary>
    Private Shared Sub MenuOf(d As SeldaVex.DisplayObject, text As String)
        ' In edit mode, a right-click at (5,5) on the control's panel brings up its context menu.
        ' The menu is closed straight away and the wanted item is clicked directly.
        Handler.ProcessMouseDown(d.GetDisplayPanel, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        d.mnuContext.Close()
        d.mnuContext.Items.OfType(Of ToolStripItem).First(Function(i) i.Text = text).PerformClick()
    End Sub

    ''' <summary>Adds a control of the kind named through the main screen's Add New Control form.</summary>
    Private Shared Sub AddControl(kind As String, Optional answer As Action = Nothing)
        ' The reply to the add form selects the kind and presses Create. It cancels any tag picker
        ' that Create opens, then closes the form.
        Using WhenShown(Of SeldaVex.frmAddDataControl)(Sub(f)
                                                           Find(Of ListBox)(f, "lbAvaibleControls").SelectedItem = kind
                                                           Using pickers = WhenShown(Of SeldaVex.frmTagPicker)(Sub(p) p.DialogResult = DialogResult.Cancel)
                                                               Find(Of Button)(f, "btnCreate").PerformClick()
                                                           End Using
                                                           f.Close()
                                                       End Sub)
            ' The add form is opened from the master form's own context menu.
            MenuOf(Handler.MasterForm, "Add New Control")
        End Using
    End Sub

    Private Shared Sub DoubleClick(c As Control)
        ' Calls the control's protected OnDoubleClick through Raise, in place of a user's double
        ' click.
        Raise(c, "OnDoubleClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Puts a control of type T on the main screen as a screen file would (its template's values, changed by values),
    ''' in edit mode or, with edit False, out of it.
    ''' </summary>
    Friend Shared Function Loaded(Of T As SeldaVex.DisplayObject)(Optional values As Action(Of DataRow) = Nothing, Optional edit As Boolean = True) As T
        ' With edit True, Before turns edit mode on. Otherwise edit mode is turned off, so the
        ' control runs as it would outside the editor.
        If edit Then
            Before()
        ElseIf Handler.EditMode Then
            Handler.EditMode = False
        End If
        ' CreationFields is a shared method of T, so it is invoked with no instance. The first row
        ' of the table it returns is the template for the new control.
        Dim table = CType(GetType(T).GetMethod("CreationFields").Invoke(Nothing, Nothing), DataTable)
        ' An eight-hex-digit suffix keeps names apart on the one shared screen, for example
        ' "BeltadorTabPanel_1a2b3c4d".
        Dim name As String = GetType(T).Name & "_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        table.Rows(0)("name") = name
        table.Rows(0)("parent") = "doMainScreen"
        values?.Invoke(table.Rows(0))
        Dim ds As New DataSet
        ds.Tables.Add(table)
        Handler.LoadScreenFromDataSet(ds, False, False, False)
        ' When no display object has the name, this falls back to the handler's ScannerBox, which
        ' is how the scanner box test gets its control.
        Return CType(If(Handler.GetDisplayObject(name), Handler.ScannerBox), T)
    End Function

    <Fact>
    Public Sub StepPanels_AreMadeForTheNamedSteps_AndSaved()
        Dim was = Before()
        Click("CreateStepPanelsToolStripMenuItem")
        Dim f = Shown(Of SeldaVex.StepPanelDesigner)()
        Find(Of TextBox)(f, "StepTagTB").Text = "TAGGROUP::Demo::TAG::Mode"
        Dim rows = Find(Of TableLayoutPanel)(f, "TableLayoutPanel1")
        ' Row 0 of the grid is filled column by column: a step count of 3 in column 1, label text
        ' in column 2, units in column 3 and the value tag in column 4.
        CType(rows.GetControlFromPosition(1, 0), NumericUpDown).Value = 3
        rows.GetControlFromPosition(2, 0).Text = "Fill"
        rows.GetControlFromPosition(3, 0).Text = "psi"
        rows.GetControlFromPosition(4, 0).Text = "TAGGROUP::Demo::TAG::Counter"
        Find(Of Button)(f, "CreateStepsButton").PerformClick()
        f.Close()

        Dim panel = ScreenDesignerTests.Added(Of SeldaVex.BeltadorStepPanel)(was).Single()
        Assert.Equal({"TAGGROUP::Demo::TAG::Mode", "LITERAL::3"}, {panel.StepTag, panel.StepNumber})
        ' The test expects the label to join the text and the tag, with the tag wrapped in %% and
        ' two spaces before it. The units "psi" are not expected in the label.
        Assert.Equal("Fill  %%TAGGROUP::Demo::TAG::Counter%%", panel.DisplayControls.OfType(Of SeldaVex.BeltadorLabel).Single().BaseText)
        ' Ctrl+S on the main screen saves the screen. The check then waits until the engine's
        ' screen file holds the new panel's name.
        Raise(MainScreen(), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.S))
        Assert.True(WaitFor(Function() ScreenEditingTests.EngineScreenFile().Contains("<name>" & panel.Name & "</name>"), 10))
    End Sub

    <Fact>
    Public Sub StepPanel_StaysDisabled_WhileItsDisabledTagIsHigh()
        ' LITERAL::1 makes the disabled tag permanently high, with the panel run outside edit
        ' mode.
        Dim panel = Loaded(Of SeldaVex.BeltadorStepPanel)(Sub(r) r("tagfor_DisabledTag") = "LITERAL::1", edit:=False)
        ' Each tag update works the state out again: the panel stays disabled.
        For i = 1 To 3
            panel.ForceUpdateDisplay()
            ' sState is private, so it is read through Member and compared by its name.
            Assert.Equal("Disabled", Member(Of Object)(panel, "sState").ToString())
        Next
    End Sub

    <Fact>
    Public Sub StepPanel_ErrorTagChanged_ClearTagOnTheSameTagStillClears()
        Dim panel = Loaded(Of SeldaVex.BeltadorStepPanel)(Sub(r)
                                                              ' Step tag and step number are both literal 3, so
                                                              ' this panel is the active step. The error and clear
                                                              ' tags both start at 1.
                                                              r("tagfor_StepTag") = "LITERAL::3" : r("tagfor_StepNumber") = "LITERAL::3"
                                                              r("tagfor_ErrorTag") = "LITERAL::1" : r("tagfor_ClearTag") = "LITERAL::1"
                                                          End Sub, edit:=False)
        ' The clear tag keeps its value, so the active step still reads as cleared.
        panel.ErrorTag = "LITERAL::2"
        panel.ForceUpdateDisplay()
        ' InActive is the expected state of an active step that reads as cleared.
        Assert.Equal("InActive", Member(Of Object)(panel, "sState").ToString())
    End Sub

    <Fact>
    Public Sub WireTest_PutsAStateForEachCheckedWire()
        Dim was = Before()
        Click("CreateWireTestToolStripMenuItem")
        Dim f = Shown(Of SeldaVex.WireTestDesigner)()
        ' One X wire and one Y wire make a single wire, so exactly one wire state is expected.
        Find(Of NumericUpDown)(f, "XWiresUD").Value = 1
        Find(Of NumericUpDown)(f, "YWiresUD").Value = 1
        ' On the Preset Tags and Result Tags tabs, the first tag of the list.
        Dim tabs = Find(Of TabControl)(f, "TabControl1")
        ' TabPage2 holds the preset tags and TabPage3 the result tags. Each page has its own tag
        ' list and its own add button.
        For Each page In {"TabPage2", "TabPage3"}
            tabs.SelectedTab = Find(Of TabPage)(f, page)
            Find(Of ListView)(f, If(page = "TabPage2", "lvTagList", "lvTagList2")).Items(0).Selected = True
            Find(Of Button)(f, If(page = "TabPage2", "btnFromTaglistPreset", "btnFromTaglistResult")).PerformClick()
        Next
        Find(Of TextBox)(f, "WireTestTitleTB").Text = "Harness"
        Find(Of Button)(f, "CreateButton").PerformClick()
        f.Close()

        Dim block = ScreenDesignerTests.Added(Of SeldaVex.DisplayObject)(was).Single()
        Assert.Contains("Harness", block.DisplayControls.OfType(Of SeldaVex.BeltadorLabel).Select(Function(l) l.BaseText))
        Dim state = block.DisplayControls.OfType(Of SeldaVex.BeltadorWireTestMultiState).Single()
        ' The test expects the preset tag to be the first tag TagHandler returns, which is the
        ' item selected in lvTagList.
        Assert.Equal(SeldaVex.TagHandler.GetInstance().GetAllTags()(0).FullName, state.PresetTag)
    End Sub

    <Fact>
    Public Sub StepPanelDesigner_RemovePressedPastTheLastRow_KeepsTheEmptyRow()
        Before()
        Click("CreateStepPanelsToolStripMenuItem")
        Dim f = Shown(Of SeldaVex.StepPanelDesigner)()
        Try
            For i = 1 To 3
                ' Button2 is pressed three times while only the starting row exists.
                Find(Of Button)(f, "Button2").PerformClick()
            Next
            ' A count of 1 means the last, empty row was not removed.
            Assert.Equal(1, Find(Of TableLayoutPanel)(f, "TableLayoutPanel1").RowCount)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WireTest_RemovesAllTheSelectedPresetTags()
        Before()
        Click("CreateWireTestToolStripMenuItem")
        Dim f = Shown(Of SeldaVex.WireTestDesigner)()
        Try
            Find(Of TabControl)(f, "TabControl1").SelectedTab = Find(Of TabPage)(f, "TabPage2")
            Dim presets = Find(Of ListView)(f, "lvPresetTags")
            For Each t In {"A", "B", "C"}
                presets.Items.Add(t)
            Next
            ' The first two of the three items are selected, so removing every selected item must
            ' leave only "C".
            presets.Items(0).Selected = True
            presets.Items(1).Selected = True
            Find(Of Button)(f, "btnRemoveTagPreset").PerformClick()
            Assert.Equal({"C"}, presets.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CircuitPanel_FollowsTheCircuitStateTag()
        Dim was = Before()
        Using WhenShown(Of SeldaVex.CircuitPanelDesigner)(Sub(f)
                                                              ' The result of WaitFor is not asserted, so
                                                              ' createPanel is pressed even if the circuit list is
                                                              ' still empty when the wait runs out.
                                                              WaitFor(Function() Find(Of ListView)(f, "circuitListView").Items.Count > 0, 5)
                                                              Find(Of Button)(f, "createPanel").PerformClick()
                                                              f.Close()
                                                          End Sub)
            Click("CreateCircuitPanelToolStripMenuItem")
        End Using
        Dim panel = ScreenDesignerTests.Added(Of SeldaVex.BeltadorMultiStatePanel)(was).Single()
        ' The saved watch tag is the Fill circuit's CircuitState tag in the SpecialStreams group.
        Assert.Equal("TAGGROUP::SpecialStreams::TAG::Fill.CircuitState", panel.Save().Rows(0)("tagfor_WatchTag"))
        ' The panel is expected to hold exactly these four states, in this order.
        Assert.Equal({"Default", "Idle", "Error", "Running"}, panel.DisplayStates.Cast(Of SeldaVex.DisplayState).Select(Function(s) s.StateName))
    End Sub

    <Fact>
    Public Sub TabDesigner_AddsAndNamesATab()
        Dim panel = Loaded(Of SeldaVex.BeltadorTabPanel)()
        Using WhenShown(Of SeldaVex.TabPanelTabDesigner)(Sub(f)
                                                             Find(Of Button)(f, "Button1").PerformClick()
                                                             Dim list = Find(Of ListView)(f, "TabListView")
                                                             ' The last item in the list is the tab that Button1
                                                             ' just added; that is the item given display text
                                                             ' and a read value.
                                                             list.Items(list.Items.Count - 1).Selected = True
                                                             Find(Of TextBox)(f, "CurrentTabDisplayTextTB").Text = "Pumps"
                                                             Find(Of TextBox)(f, "CurrentTabReadValueTB").Text = "2"
                                                             Find(Of Button)(f, "Button6").PerformClick()
                                                             Find(Of Button)(f, "Button5").PerformClick()
                                                         End Sub)
            MenuOf(panel, "Tab Designer")
        End Using
        ' The read value "2" ends up as the Tag of the tab page whose text is "Pumps".
        Assert.Equal("2", panel.GetTabPageByText("Pumps").Tag)
    End Sub

    <Fact>
    Public Sub GraphDesigner_AddsASeriesWithAFormula_ToTheNewGraph()
        Dim was = Before()
        ' Each designer opens the next one modally, so each reply sets up its own WhenShown before
        ' it does the thing that opens the next form.
        Using WhenShown(Of SeldaVex.BeltadorGraphControlDesigner)(
            Sub(g)
                Find(Of Button)(g, "AddSeriesButton").PerformClick()
                Using WhenShown(Of SeldaVex.ControlGraphSeriesDesigner)(
                    Sub(s)
                        Find(Of TextBox)(s, "SeriesNameTB").Text = "Pressure"
                        Find(Of TextBox)(s, "YTagTB").Text = "TAGGROUP::Demo::TAG::Counter"
                        Find(Of Button)(s, "AddFormulaButton").PerformClick()
                        Using WhenShown(Of SeldaVex.ControlGraphSeriesFormulaDesigner)(Sub(fd)
                                                                                           Find(Of TextBox)(fd, "TextBox1").Text = "[x] * 2"
                                                                                           Find(Of Button)(fd, "OkButton").PerformClick()
                                                                                       End Sub)
                            ' AddFormulaButton is pressed outside this block. The formula designer
                            ' this block answers is opened by the double click on the selected
                            ' formula.
                            Find(Of ListView)(s, "FormulaLV").Items(0).Selected = True
                            DoubleClick(Find(Of ListView)(s, "FormulaLV"))
                        End Using
                        Find(Of Button)(s, "OkButton").PerformClick()
                    End Sub)
                    ' The series designer answered above is opened the same way, by
                    ' double-clicking the series that AddSeriesButton added.
                    Find(Of ListView)(g, "SeriesLV").Items(0).Selected = True
                    DoubleClick(Find(Of ListView)(g, "SeriesLV"))
                End Using
                Find(Of TextBox)(g, "GraphLabelTB").Text = "Line Pressure"
                Find(Of Button)(g, "OkButton").PerformClick()
            End Sub)
            AddControl("BeltadorGraphControl")
        End Using
        Dim graph = ScreenDesignerTests.Added(Of SeldaVex.BeltadorGraphControl)(was).Single()
        ' ListOfSeries is saved as a single string. The test expects it to hold the series with an
        ' empty XTag and the formula text.
        Dim saved As String = CStr(graph.Save().Rows(0)("ListOfSeries"))
        Assert.Equal("Line Pressure", graph.Graph.GraphLabel)
        Assert.Contains("SeriesName:Pressure;XTag:;YTag:TAGGROUP::Demo::TAG::Counter;", saved)
        Assert.Contains("[x] * 2", saved)
    End Sub

    <Fact>
    Public Sub DisabledLabelsDesigner_KeepsTheLabelsWhenDone()
        ' Loaded resolves this control through its ScannerBox fallback.
        Dim box = Loaded(Of SeldaVex.BeltadorScannerBox)()
        Using WhenShown(Of SeldaVex.ScannerDisabledLabelDesigner)(Sub(f)
                                                                      Find(Of TextBox)(f, "LabelDisplayTB").Text = "Door Open"
                                                                      Find(Of Button)(f, "AddButton").PerformClick()
                                                                      Find(Of Button)(f, "DoneButton").PerformClick()
                                                                  End Sub)
            MenuOf(box, "Disabled Labels Designer")
        End Using
        Assert.Contains("Door Open", CStr(box.Save().Rows(0)("tagfor_DisabledDisplayTexts")))
    End Sub

    <Fact>
    Public Sub AnimatedImageSetup_TakesTheTagAndFrames()
        Dim was = Before()
        AddControl("BeltadorMultiStateAnimatedImage")
        Dim image = ScreenDesignerTests.Added(Of SeldaVex.BeltadorAnimatedMultistateImage)(was).Single()
        Using WhenShown(Of SeldaVex.MultistateAnimatedImageDesigner)(Sub(f)
                                                                         f.Controls.OfType(Of TextBox).Single().Text = "TAGGROUP::Demo::TAG::Mode"
                                                                         ' The new grid row is "3", 0, 4, True. Later checks
                                                                         ' read "3" back as the target's Value and 4 as its
                                                                         ' EndFrame.
                                                                         f.Controls.OfType(Of DataGridView).Single().Rows.Add("3", 0, 4, True)
                                                                         f.Controls.OfType(Of Button).Single().PerformClick()
                                                                     End Sub)
            MenuOf(image, "Setup")
        End Using
        Dim saved = image.Save().Rows(0)
        Assert.Equal("TAGGROUP::Demo::TAG::Mode", saved("targetTag"))
        ' picBox holds a base64-serialized ImageTarget array, and Single requires it to contain
        ' exactly one target.
        Dim target = CType(AlveZa.Global.Functions.DeserializeFromBase64(CStr(saved("picBox"))), MeldeNor.HMI.Imaging.ImageTarget()).Single()
        Assert.Equal({"3", "4"}, {target.Value, CStr(target.EndFrame)})
    End Sub

End Class
