Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The tag, PLC, task, manual operation, calibration, auto start and environment editors opened
''' by the example's host on a copy of its Config folder; their dialogs are answered from a timer
''' while they are shown, and each test reads back the file the editor saved.
''' </summary>
Public Class TagTaskAndCalibrationEditorsTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "025b_" & Guid.NewGuid.ToString("N"))
    Private editor As Form

    Public Sub New()
        Directory.CreateDirectory(folder)
        For Each sFile As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config"))
            File.Copy(sFile, Path.Combine(folder, Path.GetFileName(sFile)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If editor IsNot Nothing Then editor.Dispose()
        Directory.Delete(folder, True)
    End Sub

    Private Function Open(ByVal sEditor As String) As Form
        editor = New AdministrationExample.EditorHost(sEditor, folder).Editor
        editor.Show()
        Return editor
    End Function

    Private Shared Function Part(Of T As Control)(ByVal f As Control, ByVal sName As String) As T
        Return CType(f.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>
    ''' Runs act on the next shown form whose class or caption is sForm (a dialog, the message box
    ''' "MessageBoxForm", an input box by its title), from a timer that ticks inside the dialog's
    ''' own loop.
    ''' </summary>
    Private Shared Sub WhenShown(ByVal sForm As String, ByVal act As Action(Of Form))
        Dim ticks As Integer = 0
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ticks += 1
                               Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) (x.GetType.Name = sForm OrElse x.Text = sForm) AndAlso x.Visible)
                               If f Is Nothing AndAlso ticks < 50 Then Exit Sub
                               t.Stop()
                               t.Dispose()
                               If f IsNot Nothing Then act(f)
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Presses the button captioned sButton on the next message box (or form sForm).</summary>
    Friend Shared Sub AnswerMessage(ByVal sButton As String, Optional ByVal sForm As String = "MessageBoxForm")
        WhenShown(sForm, Sub(f) Press(f, sButton))
    End Sub

    Private Shared Sub Press(ByVal parent As Control, ByVal sButton As String)
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = sButton Then CType(c, Button).PerformClick() : Exit Sub
            Press(c, sButton)
        Next
    End Sub

    ''' <summary>Types sText into the next input box titled sTitle and presses OK.</summary>
    Private Shared Sub AnswerInput(ByVal sTitle As String, ByVal sText As String)
        WhenShown(sTitle, Sub(f)
                              f.Controls.OfType(Of TextBox).First.Text = sText
                              f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                          End Sub)
    End Sub

    Private Function Saved(ByVal sFile As String) As DataSet
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(folder, sFile))
        Return ds
    End Function

    ''' <summary>
    ''' Import reads a controller's CSV export into the checked group, each controller family in
    ''' its own layout (the S7 one asks for its data block and goes on past a type it does not
    ''' support); Save writes the new tag to Tag.xml.
    ''' </summary>
    <Theory>
    <InlineData("Line1 Tags", "TAG,,Pump_Run,,BOOL,", "Pump_Run", "")>
    <InlineData("Cell2 Integers", "N7:4,,,pump,speed,,,", "Pump Speed", "N7:4")>
    <InlineData("Press Block", "Valve,UDT,4" & vbCrLf & "Force,REAL,12", "Force", "DB5.DBD12")>
    Public Sub ImportFromCsvAddsTagsSavedToTagXml(sGroup As String, sLine As String, sName As String, sSource As String)
        Open("AdministrationTag")
        Dim sCsv As String = Path.Combine(folder, "export.csv")
        File.WriteAllText(sCsv, sLine & vbCrLf)
        WhenShown("AdministrationTag_Import", Sub(dlg)
                                                   Part(Of TextBox)(dlg, "txtFile").Text = sCsv
                                                   Part(Of ListView)(dlg, "lvGroups").Items.Cast(Of ListViewItem).First(Function(i) i.Text = sGroup).Checked = True
                                                   If sGroup = "Press Block" Then AnswerInput("Siemens Datablock Number", "DB5") : AnswerMessage("OK")
                                                   Part(Of Button)(dlg, "cmdImport").PerformClick()
                                                   dlg.Close()
                                               End Sub)
        Part(Of Button)(editor, "cmdImport").PerformClick()
        AnswerMessage("OK")
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Dim dr As DataRow = Saved("Tag.xml").Tables("TAG").Select("Name='" & sName & "'").Single
        Assert.Equal(sGroup, dr("GroupName"))
        Assert.Equal(sSource, dr("Source").ToString)
    End Sub

    ''' <summary>
    ''' A program-scoped Logix tag imported twice with Replace is kept once, under its "Program:"
    ''' name.
    ''' </summary>
    <Fact>
    Public Sub ProgramScopedLogixTagImportedTwiceIsSavedOnce()
        Open("AdministrationTag")
        Dim sCsv As String = Path.Combine(folder, "export.csv")
        File.WriteAllText(sCsv, "TAG,Demo,Pump_Run,,BOOL," & vbCrLf)
        WhenShown("AdministrationTag_Import", Sub(dlg)
                                                   Part(Of TextBox)(dlg, "txtFile").Text = sCsv
                                                   Part(Of RadioButton)(dlg, "radReplaceCreate").Checked = True
                                                   Part(Of ListView)(dlg, "lvGroups").Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Line1 Tags").Checked = True
                                                   Part(Of Button)(dlg, "cmdImport").PerformClick()
                                                   Part(Of Button)(dlg, "cmdImport").PerformClick()
                                                   dlg.Close()
                                               End Sub)
        Part(Of Button)(editor, "cmdImport").PerformClick()
        AnswerMessage("OK")
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Single(Saved("Tag.xml").Tables("TAG").Select("Name='Program:Demo.Pump_Run'"))
    End Sub

    ''' <summary>
    ''' The alias import files a designated Logix tag under a group of its designator, made on the
    ''' checked PLC; Save writes both the new group and the tag.
    ''' </summary>
    <Fact>
    Public Sub AliasImportAddsDesignatorGroupAndTag()
        Open("AdministrationTag")
        Dim sCsv As String = Path.Combine(folder, "alias.csv")
        File.WriteAllText(sCsv, "TAG,,Preset_Speed,,REAL," & vbCrLf)
        WhenShown("AdministrationTag_Import_Alias", Sub(dlg)
                                                         Part(Of TextBox)(dlg, "txtFile").Text = sCsv
                                                         Part(Of CheckBox)(dlg, "GenerateDiffCB").Checked = False
                                                         Part(Of ListView)(dlg, "lvPLCs").Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Line1").Checked = True
                                                         WhenShown("MessageDisplay", Sub(m)
                                                                                         Press(m, "Okay")
                                                                                         dlg.Close()
                                                                                     End Sub)
                                                         Part(Of Button)(dlg, "cmdImport").PerformClick()
                                                     End Sub)
        Part(Of Button)(editor, "AliasImportBtn").PerformClick()
        AnswerMessage("OK")
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("PLC::Line1", Saved("TagGroup.xml").Tables("TAGGROUP").Select("GroupName='Preset'").Single()("GroupSource"))
        Assert.Equal("Preset", Saved("Tag.xml").Tables("TAG").Select("Name='Preset_Speed'").Single()("GroupName"))
    End Sub

    ''' <summary>
    ''' The alias import reads a file to its end: a local I/O card whose described point is the
    ''' last row gets its other points filled in, and a force word whose bit tag came earlier in the
    ''' file gets all its bit tags.
    ''' </summary>
    <Theory>
    <InlineData("TAG,,Local:3:I,,INT," & vbCrLf & "COMMENT,,Local:3:I,Start,,Local:3:I.Data.0", "Local:3:I.DATA.15")>
    <InlineData("TAG,,DSForce1.3,,BOOL," & vbCrLf & "TAG,,DSForce1,,INT,", "DSForce1.15")>
    Public Sub AliasImportReadsTheFileToItsEnd(sLines As String, sLastTag As String)
        Open("AdministrationTag")
        Dim sCsv As String = Path.Combine(folder, "alias.csv")
        File.WriteAllText(sCsv, sLines & vbCrLf)
        WhenShown("AdministrationTag_Import_Alias", Sub(dlg)
                                                         Part(Of TextBox)(dlg, "txtFile").Text = sCsv
                                                         Part(Of CheckBox)(dlg, "GenerateDiffCB").Checked = False
                                                         Part(Of ListView)(dlg, "lvPLCs").Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Line1").Checked = True
                                                         AnswerMessage("OK")
                                                         WhenShown("MessageDisplay", Sub(m)
                                                                                         Press(m, "Okay")
                                                                                         dlg.Close()
                                                                                     End Sub)
                                                         Part(Of Button)(dlg, "cmdImport").PerformClick()
                                                     End Sub)
        Part(Of Button)(editor, "AliasImportBtn").PerformClick()
        AnswerMessage("OK")
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Single(Saved("Tag.xml").Tables("TAG").Select("Name='" & sLastTag & "'"))
    End Sub

    ''' <summary>Add Many's array adds Data[0] to Data[2] to the chosen group, saved to Tag.xml.</summary>
    <Fact>
    Public Sub MultiTagCreatorArrayIsSaved()
        Open("AdministrationTag")
        Part(Of Button)(editor, "Button1").PerformClick()
        Dim creator As Form = Application.OpenForms.OfType(Of AlveZa.MultiTagCreator).Single
        Part(Of TextBox)(creator, "txtBase").Text = "Data"
        Part(Of NumericUpDown)(creator, "udStop").Value = 2
        Dim cbo As ComboBox = Part(Of ComboBox)(creator, "cboArrayGroups")
        cbo.SelectedItem = cbo.Items.Cast(Of AlveZa.ObjectComboItem).First(Function(i) i.Display = "Demo")
        Part(Of Button)(creator, "cmdAddArray").PerformClick()
        creator.Dispose()
        AnswerMessage("OK")
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Dim names = Saved("Tag.xml").Tables("TAG").Select("GroupName='Demo'").Select(Function(r) r("Name").ToString)
        Assert.Equal({"Data[0]", "Data[1]", "Data[2]"}, names.Where(Function(n) n.StartsWith("Data[")))
    End Sub

    ''' <summary>Add Many's array with no group chosen asks for a group.</summary>
    <Fact>
    Public Sub MultiTagCreatorArrayWithoutAGroupAsksForOne()
        Open("AdministrationTag")
        Part(Of Button)(editor, "Button1").PerformClick()
        Dim creator As Form = Application.OpenForms.OfType(Of AlveZa.MultiTagCreator).Single
        Part(Of TextBox)(creator, "txtBase").Text = "Data"
        Dim bAsked As Boolean = False
        WhenShown("MessageBoxForm", Sub(f)
                                        bAsked = True
                                        Press(f, "OK")
                                    End Sub)
        Part(Of Button)(creator, "cmdAddArray").PerformClick()
        creator.Dispose()

        Assert.True(bAsked)
    End Sub

    ''' <summary>The tag dialog's name and source edits reach Tag.xml on Save.</summary>
    <Fact>
    Public Sub DetailTagEditIsSaved()
        Open("AdministrationTag")
        Part(Of ListView)(editor, "lvGroups").Items(0).Selected = True
        Part(Of ListView)(editor, "lvTags").Items(0).Selected = True
        WhenShown("DetailTag", Sub(dlg)
                                   Part(Of TextBox)(dlg, "txtName").Text = "PartCounter"
                                   Part(Of TextBox)(dlg, "txtSource").Text = "N7:0"
                                   Part(Of Button)(dlg, "cmdOK").PerformClick()
                               End Sub)
        Part(Of Button)(editor, "cmdEditTag").PerformClick()
        AnswerMessage("OK")
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("N7:0", Saved("Tag.xml").Tables("TAG").Select("Name='PartCounter'").Single()("Source"))
    End Sub

    ''' <summary>
    ''' A tag that is not a lookup picks its source from the list of every tag; the pick is saved.
    ''' </summary>
    <Fact>
    Public Sub DetailTagSourcePickedFromTheTagListIsSaved()
        Open("AdministrationTag")
        Part(Of ListView)(editor, "lvGroups").Items(0).Selected = True
        Part(Of ListView)(editor, "lvTags").Items(0).Selected = True
        WhenShown("DetailTag", Sub(dlg)
                                   Part(Of Button)(dlg, "cmdTools").PerformClick()
                                   Dim cbo As ComboBox = Part(Of ComboBox)(dlg, "cboTest")
                                   cbo.SelectedIndex = cbo.FindStringExact("Demo-Message")
                                   Part(Of Button)(dlg, "cmdOK").PerformClick()
                               End Sub)
        Part(Of Button)(editor, "cmdEditTag").PerformClick()
        AnswerMessage("OK")
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("TAGGROUP::Demo::TAG::Message", Saved("Tag.xml").Tables("TAG").Select("Name='Counter'").Single()("Source"))
    End Sub

    ''' <summary>A controller added through the PLC dialog is written to PLC.xml by Save.</summary>
    <Fact>
    Public Sub PlcAddedInTheDialogIsSaved()
        Open("AdministrationPLC")
        WhenShown("DetailPLC", Sub(dlg)
                                   Dim boxes = GetAll(dlg).OfType(Of TextBox)()
                                   boxes.First(Function(b) b.Text = "Untitled").Text = "Line2"
                                   boxes.First(Function(b) b.Text.StartsWith("192.")).Text = "127.0.0.1"
                                   Press(dlg, "Save")
                               End Sub)
        Part(Of Button)(editor, "cmdAdd").PerformClick()
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Dim dr As DataRow = Saved("PLC.xml").Tables("PLC").Select("PLCName='Line2'").Single
        Assert.Equal("127.0.0.1", dr("IP"))
        Assert.Equal(CInt(CytaLio.PLC.PLC_Type.LOGIX).ToString, dr("PLCType").ToString)
    End Sub

    Friend Shared Function GetAll(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(GetAll(x)))
    End Function

    ''' <summary>
    ''' Selects the task named sTask in the task editor and returns the action panel it shows.
    ''' </summary>
    Private Function OpenTask(ByVal sTask As String) As Control
        Open("AdministrationTask")
        Part(Of ListView)(editor, "ListView1").Items.Cast(Of ListViewItem).First(Function(i) i.Text = sTask).Selected = True
        Return Part(Of Panel)(editor, "Panel1").Controls(0)
    End Function

    ''' <summary>Closing the task editor answers Yes to its save prompt; returns the saved file.</summary>
    Private Function CloseTaskEditor() As DataSet
        AnswerMessage("Yes")
        editor.Close()
        Return Saved("ScheduledTask.xml")
    End Function

    ''' <summary>A new task can be selected: its fields show what New Task stored.</summary>
    <Fact>
    Public Sub NewTaskCanBeSelected()
        Open("AdministrationTask")
        Part(Of Button)(editor, "Button1").PerformClick()
        Part(Of ListView)(editor, "ListView1").Items.Cast(Of ListViewItem).Last.Selected = True
        Assert.Equal("Weekly", Part(Of ComboBox)(editor, "mode").Text)
    End Sub

    ''' <summary>
    ''' Yes to the close prompt whose save fails (a folder holds the file's name) keeps the task
    ''' editor open with its change.
    ''' </summary>
    <Fact>
    Public Sub TaskEditorStaysOpenWhenItsSaveOnCloseFails()
        OpenTask("Reset counters")
        Part(Of TextBox)(editor, "display").Text = "Reset all"
        File.Delete(Path.Combine(folder, "ScheduledTask.xml"))
        Directory.CreateDirectory(Path.Combine(folder, "ScheduledTask.xml"))
        AnswerMessage("Yes", "Save Changes?")
        AnswerMessage("OK", "025_AlveZa")
        editor.Close()

        Assert.True(editor.Visible)
        Assert.Equal("Reset all", Part(Of ListView)(editor, "ListView1").SelectedItems(0).Text)
    End Sub

    ''' <summary>A PLC write task's panel writes the value source typed for its tag.</summary>
    <Fact>
    Public Sub PlcWriteTaskSourceIsSaved()
        Dim panel As Control = OpenTask("Reset counters")
        Part(Of ListView)(panel, "tag").Items(0).Selected = True
        Dim source As TextBox = Part(Of TextBox)(panel, "source")
        Assert.Equal("LITERAL::1", source.Text)
        source.Focus()
        source.Text = "LITERAL::0"
        Part(Of ListView)(panel, "tag").Focus()

        Assert.Equal("LITERAL::0", CloseTaskEditor().Tables("PLCWriteTag").Rows(0)("PLCWriteValueSource"))
    End Sub

    ''' <summary>
    ''' A function task's panel lists the function's parameters; a value typed over a parameter's
    ''' source (double-click, type, Enter) is saved.
    ''' </summary>
    <Fact>
    Public Sub ManualFunctionParameterSourceIsSaved()
        Dim panel As Control = OpenTask("Purge")
        Part(Of ListView)(panel, "fname").Items(0).Selected = True
        Dim fparam As ListView = Part(Of ListView)(panel, "fparam")
        Dim cell As Rectangle = fparam.Items(0).SubItems(1).Bounds
        Raise(fparam, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, cell.X + 2, cell.Y + 2, 0))
        Dim txt As TextBox = Part(Of TextBox)(panel, "TxtEdit")
        txt.Text = "TAG:PurgeTime"
        Raise(txt, "OnKeyUp", New KeyEventArgs(Keys.Enter))

        Assert.Equal("TAG:PurgeTime", CloseTaskEditor().Tables("ManualFunctionParameter").Rows(0)("ManualFunctionValueSource"))
    End Sub

    ''' <summary>A parameter name edit left unchanged or cancelled keeps the saved name.</summary>
    <Fact>
    Public Sub ManualFunctionParameterNameEditCancelledKeepsTheName()
        Dim panel As Control = OpenTask("Purge")
        Part(Of ListView)(panel, "fname").Items(0).Selected = True
        Dim fparam As ListView = Part(Of ListView)(panel, "fparam")
        ' A cancelled or unchanged label edit ends with no label.
        GetType(ListView).GetMethod("OnAfterLabelEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fparam, {New LabelEditEventArgs(0)})

        Assert.Equal("Seconds", CloseTaskEditor().Tables("ManualFunctionParameter").Rows(0)("Name"))
    End Sub

    ''' <summary>Raises a control's event as its input would (OnMouseDoubleClick, OnKeyUp...).</summary>
    Friend Shared Sub Raise(ByVal c As Control, ByVal sMethod As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>An operation's display text edited in the manual operation editor is saved.</summary>
    <Fact>
    Public Sub ManualOperationDisplayIsSaved()
        Open("AdministrationManualOperation")
        Part(Of ListView)(editor, "lvSequence").Items(0).Selected = True
        Part(Of ListView)(editor, "lvOperations").Items(0).Selected = True
        Part(Of TextBox)(editor, "txtDisplay").Text = "Begin"
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("Begin", Saved("ManualOperation.xml").Tables("OPERATION").Rows(0)("Display"))
    End Sub

    ''' <summary>
    ''' Tools imported from a lookup list and one added by the menu get tiles; a tile's unit and
    ''' description edits and the menu's Save reach FluidCalibration.xml. The tool number box
    ''' takes digits only.
    ''' </summary>
    <Fact>
    Public Sub CalibrationToolsImportedAddedAndEditedAreSaved()
        Open("AdministrationCalibration")
        Dim menu As MenuStrip = Part(Of MenuStrip)(editor, "MenuStrip1")
        CType(menu.Items("ImportToolsToolStripMenuItem"), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "Tools").PerformClick()
        menu.Items("AddNewToolToolStripMenuItem").PerformClick()
        Part(Of ComboBox)(editor, "FlowUnitCombo").SelectedItem = "Liters"
        Part(Of TextBox)(editor, "ToolDescription").Text = "Rinse Nozzle"
        Dim key As New KeyPressEventArgs("x"c)
        Raise(Part(Of TextBox)(editor, "ToolNumberBox"), "OnKeyPress", key)
        Assert.True(key.Handled)
        AnswerMessage("OK")
        menu.Items("SaveToolStripMenuItem").PerformClick()

        Dim tools As New List(Of String)
        Using reader As New StreamReader(Path.Combine(folder, "FluidCalibration.xml"))
            For Each tool As AlveZa.AdministrationCalibration.ToolConfiguration In CType(New Xml.Serialization.XmlSerializer(GetType(List(Of AlveZa.AdministrationCalibration.ToolConfiguration))).Deserialize(reader), IEnumerable)
                tools.Add(tool.Number & " " & tool.Description & " " & tool.Unit)
            Next
        End Using
        Assert.Equal({"1 Fill Nozzle Ounces", "2 Drain Nozzle Ounces", "3 Rinse Nozzle Liters"}, tools)
    End Sub

    ''' <summary>
    ''' A routine added through its dialog, and a device added to it, are written to the analog
    ''' calibration file by Save.
    ''' </summary>
    <Fact>
    Public Sub AnalogCalibrationRoutineAndDeviceAreSaved()
        Open("AdministrationAnalogCalibration")
        WhenShown("DetailAnalogCalibrationRoutine", Sub(dlg)
                                                         Part(Of TextBox)(dlg, "NameTB").Text = "Flow"
                                                         Part(Of TextBox)(dlg, "ExecuteTagTB").Text = "TAG:FlowCal"
                                                         Part(Of Button)(dlg, "cmdSave").PerformClick()
                                                     End Sub)
        Part(Of Button)(editor, "btnAddRoutine").PerformClick()
        Part(Of Button)(editor, "AddDeviceButton").PerformClick()
        Part(Of TextBox)(editor, "DeviceDisplayTB").Text = "Outlet"
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Dim ds As DataSet = Saved("AnalogCalibration.xml")
        Dim routine As DataRow = ds.Tables("Calibration").Select("Name='Flow'").Single
        Assert.Equal("TAG:FlowCal", routine("ExecuteTag"))
        Assert.Equal("Outlet", routine.GetChildRows(ds.Relations(0)).Single()("Display"))
    End Sub

    ''' <summary>
    ''' Accept on a routine with no device number tag keeps the routine's other tags.
    ''' </summary>
    <Fact>
    Public Sub AnalogCalibrationRoutineWithNoDeviceNumberTagKeepsItsTags()
        Dim sFile As String = Path.Combine(folder, "AnalogCalibration.xml")
        File.WriteAllText(sFile, File.ReadAllText(sFile).Replace("<CalibNumberTag>TAG:CalNumber</CalibNumberTag>", ""))
        Open("AdministrationAnalogCalibration")
        Dim routines As ListView = Part(Of ListView)(editor, "CalibRoutineLV")
        routines.Items(0).Selected = True
        WhenShown("DetailAnalogCalibrationRoutine", Sub(dlg) Part(Of Button)(dlg, "cmdSave").PerformClick())
        Raise(routines, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("TAG:CalExecute", Saved("AnalogCalibration.xml").Tables("Calibration").Rows(0)("ExecuteTag"))
    End Sub

    ''' <summary>
    ''' A routine whose dialog is cancelled on Add Routine is listed with the others.
    ''' </summary>
    <Fact>
    Public Sub AnalogCalibrationRoutineCancelledOnAddIsListed()
        Open("AdministrationAnalogCalibration")
        WhenShown("DetailAnalogCalibrationRoutine", Sub(dlg) Part(Of Button)(dlg, "cmdCancel").PerformClick())
        Part(Of Button)(editor, "btnAddRoutine").PerformClick()

        Assert.Equal(2, Part(Of ListView)(editor, "CalibRoutineLV").Items.Count)
    End Sub

    ''' <summary>
    ''' An analog calibration file that cannot be read is left as it is when the editor opens.
    ''' </summary>
    <Fact>
    Public Sub UnreadableAnalogCalibrationFileIsNotOverwritten()
        Dim sFile As String = Path.Combine(folder, "AnalogCalibration.xml")
        File.WriteAllText(sFile, "<AnalogCalibrations><Calibration><Name>Flow</Name>")
        ' Where an earlier test left the HMI's thread-exception handler installed, it shows the error.
        Using t As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
            AddHandler t.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "MessageDisplay").ToList.ForEach(Sub(m) Press(m, "Okay"))
            Record.Exception(Sub() Open("AdministrationAnalogCalibration"))
        End Using

        Assert.Equal("<AnalogCalibrations><Calibration><Name>Flow</Name>", File.ReadAllText(sFile))
    End Sub

    ''' <summary>
    ''' The auto start source's write-back and scan item mappings added through their dialogs are
    ''' written to AutoStart.xml when the editor closes.
    ''' </summary>
    <Fact>
    Public Sub AutoStartMappingsAddedInTheirDialogsAreSaved()
        Open("AdministrationAutoStart")
        WhenShown("DetailAutoStartWriteMapping", Sub(dlg)
                                                     Part(Of TextBox)(dlg, "TargetTB").Text = "TAG:Ready"
                                                     Part(Of TextBox)(dlg, "ValueTB").Text = "1"
                                                     Part(Of Button)(dlg, "AcceptButton").PerformClick()
                                                 End Sub)
        Part(Of ListView)(editor, "WriteBack").ContextMenuStrip.Items("AddWriteBackToolStripMenuItem").PerformClick()
        WhenShown("DetailAutoStartScanMapping", Sub(dlg)
                                                    Part(Of ComboBox)(dlg, "ScanCB").SelectedItem = "Lot"
                                                    Part(Of TextBox)(dlg, "SourceTB").Text = "TAG:Lot"
                                                    Part(Of Button)(dlg, "AcceptButton").PerformClick()
                                                End Sub)
        Part(Of ListView)(editor, "ScanItem").ContextMenuStrip.Items("AddScanItemToolStripMenuItem").PerformClick()
        editor.Close()

        Dim ds As DataSet = Saved("AutoStart.xml")
        Assert.Equal("1", ds.Tables("WRITEBACK").Select("WRITEBACKTAG='TAG:Ready'").Single()("WRITEBACKVALUE"))
        Assert.Equal("TAG:Lot", ds.Tables("SCANITEMSOURCETAG").Select("SCANITEM='Lot'").Single()("SOURCETAG"))
    End Sub

    ''' <summary>
    ''' A tag picker opened from a mapping dialog (Select) closes with that dialog.
    ''' </summary>
    <Fact>
    Public Sub TagPickerClosesWithItsMappingDialog()
        Open("AdministrationAutoStart")
        Dim earlier = Application.OpenForms.OfType(Of AlveZa.AdministrationUniversalTagPicker).ToList
        WhenShown("DetailAutoStartWriteMapping", Sub(dlg)
                                                     Part(Of Button)(dlg, "SelectButton").PerformClick()
                                                     Part(Of Button)(dlg, "AcceptButton").PerformClick()
                                                 End Sub)
        Part(Of ListView)(editor, "WriteBack").ContextMenuStrip.Items("AddWriteBackToolStripMenuItem").PerformClick()

        Assert.Empty(Application.OpenForms.OfType(Of AlveZa.AdministrationUniversalTagPicker).Except(earlier))
    End Sub

    ''' <summary>
    ''' An environment item made in the New dialog joins Environment.xml on Save with the type
    ''' chosen there.
    ''' </summary>
    <Fact>
    Public Sub NewEnvironmentItemIsSaved()
        Open("AdministrationEnvironment")
        WhenShown("DetailEnvironmentItem", Sub(dlg)
                                               Part(Of TextBox)(dlg, "txtName").Text = "LineNumber"
                                               Part(Of TextBox)(dlg, "txtValue").Text = "3"
                                               Dim cbo As ComboBox = Part(Of ComboBox)(dlg, "cboDataType")
                                               cbo.SelectedIndex = cbo.FindStringExact("Integer")
                                               Part(Of Button)(dlg, "cmdSave").PerformClick()
                                           End Sub)
        Part(Of Button)(editor, "cmdNew").PerformClick()
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Dim dr As DataRow = Saved("Environment.xml").Tables("ENVIRONMENTITEM").Select("Name='LineNumber'").Single
        Assert.Equal("3", dr("Value"))
        Assert.Equal("System.Int32", dr("DataType"))
    End Sub

    ''' <summary>
    ''' An item whose value is chosen from its lookup list saves the chosen state's value.
    ''' </summary>
    <Fact>
    Public Sub EnvironmentValueChosenFromItsListIsSaved()
        Dim sLookups As String = Path.Combine(folder, "IDLookups.xml")
        File.WriteAllText(sLookups, File.ReadAllText(sLookups).Replace("ENV::ControlHMI", "ENV::NewEnvItem"))
        Open("AdministrationEnvironment")
        WhenShown("DetailEnvironmentItem", Sub(dlg)
                                               Dim cbo As ComboBox = Part(Of ComboBox)(dlg, "cboValue")
                                               cbo.SelectedIndex = cbo.FindStringExact("1")
                                               Part(Of Button)(dlg, "cmdSave").PerformClick()
                                           End Sub)
        Part(Of Button)(editor, "cmdNew").PerformClick()
        Part(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("1", Saved("Environment.xml").Tables("ENVIRONMENTITEM").Select("Name='NewEnvItem'").Single()("Value"))
    End Sub
End Class
