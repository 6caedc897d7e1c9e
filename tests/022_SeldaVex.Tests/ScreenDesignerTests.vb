Imports System.Reflection
Imports Xunit
Imports SeldaVex.Tests.StartPathTests

''' <summary>
''' The edit keys as the main window takes them, and the Form Editor's designers on the running main screen
''' (the one StartPathTests starts).
''' </summary>
Public Class ScreenDesignerTests

    Friend Shared Function Added(Of T As SeldaVex.DisplayObject)(before As IEnumerable(Of Control)) As T()
        Return ScreenEditingTests.Handler.MasterForm.DisplayControls.OfType(Of T).Except(before.OfType(Of T)).ToArray()
    End Function

    ''' <summary>A label of the main screen, selected, in edit mode.</summary>
    Private Shared Function SelectedLabel() As SeldaVex.DisplayObject
        If Not ScreenEditingTests.Handler.EditMode Then ScreenEditingTests.Handler.EditMode = True
        Dim table As DataTable = SeldaVex.BeltadorLabel.CreationFields()
        Dim name As String = "lblKeys_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        table.Rows(0)("name") = name
        table.Rows(0)("parent") = "doMainScreen"
        table.Rows(0)("x") = 400
        table.Rows(0)("y") = 300
        Dim ds As New DataSet
        ds.Tables.Add(table)
        ScreenEditingTests.Handler.ProcessMouseClick(ScreenEditingTests.Handler.MasterForm.GetDisplayPanel, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        ScreenEditingTests.Handler.LoadScreenFromDataSet(ds, False, True, False)
        Return ScreenEditingTests.Handler.GetDisplayObject(name)
    End Function

    <Fact>
    Public Sub EditKeys_ArrowsMoveTheSelection_AndCtrlSSavesOnce()
        Dim made = SelectedLabel()
        ' An arrow reaches the main window as a command key; taken there, it moves the selection and not the focus.
        Dim msg = Message.Create(MainScreen().Handle, &H100, New IntPtr(Keys.Right), IntPtr.Zero)
        Dim args As Object() = {msg, Keys.Right}
        Assert.True(CBool(GetType(SeldaVex.frmMainScreen).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(MainScreen(), args)))
        Assert.Equal(400 + ScreenEditingTests.Handler.GridSize, made.Left)

        Dim log As IO.StringWriter = EngineLog
        ' The screen's name is as the engine listed it or as the HMI upper-cased it, whichever update loaded it.
        Dim saves = Function() Text.RegularExpressions.Regex.Matches(log.ToString(), "File 'SCREEN\.xml' Saved\.", Text.RegularExpressions.RegexOptions.IgnoreCase).Count
        Dim before As Integer = saves()
        Raise(MainScreen(), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.S))
        Assert.True(WaitFor(Function() saves() > before, 10))
        WaitFor(Function() False, 1)
        Assert.Equal(before + 1, saves())
    End Sub

    <Fact>
    Public Sub InputAndOutputDesigners_CreateMultistateControlsForTheTags()
        If Not ScreenEditingTests.Handler.EditMode Then ScreenEditingTests.Handler.EditMode = True
        Dim before = ScreenEditingTests.Handler.MasterForm.DisplayControls.Cast(Of Control).ToList()
        Click("CreateInputControlsToolStripMenuItem")
        Dim input = Shown(Of SeldaVex.InputMultistateDesigner)()
        Find(Of NumericUpDown)(input, "InputLengthUD").Value = 1
        Find(Of ListView)(input, "lvReadTags").Items(0).SubItems(1).Text = "TAGGROUP::Demo::TAG::Mode"
        Find(Of Button)(input, "Button1").PerformClick()
        input.Close()
        Dim label = Added(Of SeldaVex.BeltadorMultistateLabel)(before).Single()
        Assert.Equal({"Slot 01 - Input 00 - Spare Input", "Slot 01 - Input 00 - Spare Input"}, label.DisplayStates.Cast(Of SeldaVex.DisplayState).Select(Function(s) s.DisplayText))

        Click("CreateOutputControlsToolStripMenuItem")
        Dim output = Shown(Of SeldaVex.OutputMultistateButtonDesigner)()
        Find(Of NumericUpDown)(output, "OutputLengthUD").Value = 1
        Find(Of ListView)(output, "lvReadTags").Items(0).SubItems(1).Text = "TAGGROUP::Demo::TAG::Mode"
        Find(Of ListView)(output, "LvWriteTags").Items(0).SubItems(1).Text = "TAGGROUP::Demo::TAG::Counter"
        Find(Of Button)(output, "btnCreate").PerformClick()
        output.Close()
        Dim button = Added(Of SeldaVex.BeltadorMultistateButton)(before).Single()
        ' Off writes the turn-on value and On the turn-off value; Counter holds no Boolean, so they are 1 and 0.
        Assert.Equal({"TAGGROUP::Demo::TAG::Counter=1", "TAGGROUP::Demo::TAG::Counter=0"}, button.DisplayStates.Cast(Of SeldaVex.DisplayState).Select(Function(s) s.WriteTag & "=" & s.WriteValue))
    End Sub

    <Fact>
    Public Sub HmiSettings_Apply_SavesTheColoursToTheSettingsFile()
        MainScreen()
        Dim tags = SeldaVex.TagHandler.GetInstance()
        Dim was As Color = tags.ActiveBackgroundColor
        ' A colour picked on the Colors tab goes into the tag handler; Apply writes it to the settings file.
        tags.ActiveBackgroundColor = Color.FromArgb(255, 127, 36, 28)
        Using tm As New Timer With {.Interval = 50}
            AddHandler tm.Tick, Sub()
                                    Dim f = Application.OpenForms.OfType(Of SeldaVex.frmHMISetting)().FirstOrDefault(Function(o) o.Visible)
                                    If f Is Nothing Then Return
                                    tm.Stop()
                                    Find(Of Button)(f, "btnApply").PerformClick()
                                    f.DialogResult = DialogResult.Cancel
                                End Sub
            tm.Start()
            Click("HMISettingsToolStripMenuItem")
        End Using
        Dim answer = Engine($"GetSpecialTag?SpecialTag=CONFIGURATIONDATAPATH")
        Dim settings As String = IO.Path.Combine(XDocument.Parse(answer).Descendants("ObjectData").First().Value, "HMI_Settings.xml")
        Assert.True(WaitFor(Function() IO.File.ReadAllText(settings).Contains($"<ActiveBackgroundColor>{Color.FromArgb(255, 127, 36, 28).ToArgb}</ActiveBackgroundColor>"), 10))
        tags.ActiveBackgroundColor = was
    End Sub

End Class
