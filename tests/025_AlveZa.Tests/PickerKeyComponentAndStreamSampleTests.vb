Imports System.IO
Imports Xunit
Imports TagEditors = AlveZa.Tests.TagTaskAndCalibrationEditorsTests
Imports DeviceEditors = AlveZa.Tests.DeviceLookupAndBackupEditorsTests

''' <summary>
''' The colour editor behind the colour picker, the tag group and table pickers of the manual
''' operation editor, and the key component, customization, stream sample and ID lookup editors
''' edited through their own controls; each opened by the example's host on a copy of its Config
''' folder and saved its own way.
''' </summary>
Public Class PickerKeyComponentAndStreamSampleTests
    Private Shared Function Rows(ByVal sFolder As String, ByVal sFile As String, ByVal sTable As String) As DataRowCollection
        Return DeviceEditors.ReadXml(Path.Combine(sFolder, sFile)).Tables(sTable).Rows
    End Function

    ''' <summary>
    ''' Colours: the colour picker's View/Modify opens the colour editor; a background chosen for
    ''' a colour in its colour dialog is written to LookupColor.xml by Accept, and the picker then
    ''' offers each colour once.
    ''' </summary>
    <Fact>
    Public Sub ColourBackgroundChosenInTheColourEditorIsSaved()
        Dim folder As String = DeviceEditors.NewFolder()
        Dim editor As Form = DeviceEditors.Open("AdministrationIDLookups", folder)
        Dim offered As String() = Nothing
        DeviceEditors.Find(Of ListView)(editor, "lvList").Items(0).Selected = True
        DeviceEditors.Find(Of ListView)(editor, "lvItem").Items(0).Selected = True
        DeviceEditors.WhenShown(Function(f) TypeOf f Is AlveZa.Tools_ColorPicker,
                    Sub(picker)
                        DeviceEditors.Find(Of Button)(picker, "Button1").PerformClick()
                        Dim colours As Form = Application.OpenForms.OfType(Of AlveZa.AdministrationColor).Single
                        DeviceEditors.Find(Of ListView)(colours, "lvColor").Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Error").Selected = True
                        DeviceEditors.WhenShown(Function(f) f.GetType.Name = "DialogForm",
                                    Sub(f)
                                        Dim dlg As ColorDialog = CType(DeviceEditors.Member(f, "owner"), ColorDialog)
                                        dlg.Color = Color.FromArgb(0, 128, 0)
                                        CType(DeviceEditors.Member(dlg, "okButton"), Button).PerformClick()
                                    End Sub)
                        DeviceEditors.Find(Of Button)(colours, "cmdBack").PerformClick()
                        DeviceEditors.Find(Of Button)(colours, "cmdAccept").PerformClick()
                        offered = DeviceEditors.Find(Of ComboBox)(picker, "cboColor").Items.Cast(Of AlveZa.ObjectComboItem).Select(Function(i) i.Display).ToArray
                        DeviceEditors.Find(Of Button)(picker, "cmdSelectDefault").PerformClick()
                    End Sub)
        CType(DeviceEditors.Member(editor, "_mnuEditItemColors"), ToolStripMenuItem).PerformClick()
        editor.Dispose()
        Dim saved As DataRow = Rows(folder, "LookupColor.xml", "LookupColor").Cast(Of DataRow).Single(Function(r) r("Name") = "Error")
        Assert.Equal({"-1", Color.FromArgb(0, 128, 0).ToArgb.ToString}, {saved("Foreground").ToString, saved("Background").ToString})
        Assert.Equal({"Error", "Prompt", "Notice", "Good"}, offered)
    End Sub

    ''' <summary>
    ''' Manual operations: Add on a list's menu opens its picker (tag groups or tables); the entry
    ''' double-clicked there is added to the selected operation and saved to ManualOperation.xml.
    ''' </summary>
    <Theory>
    <InlineData("lvReadGroups", "lvGroups", "Line1 Tags", "ReadTagGroup", "TAGGROUP::Line1 Tags")>
    <InlineData("lvTables", "lvTable", "Models", "Table", "Models")>
    Public Sub EntryPickedForAManualOperationIsSaved(sList As String, sPicks As String, sPick As String, sTable As String, sSaved As String)
        Dim folder As String = DeviceEditors.NewFolder()
        Dim editor As Form = DeviceEditors.Open("AdministrationManualOperation", folder)
        DeviceEditors.Find(Of ListView)(editor, "lvSequence").Items(0).Selected = True
        DeviceEditors.Find(Of ListView)(editor, "lvOperations").Items(0).Selected = True
        TagEditors.Raise(DeviceEditors.Find(Of ListView)(editor, sList), "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        DeviceEditors.WhenShown(Function(f) f.GetType.Name.StartsWith("Tools_Ta"),
                    Sub(picker)
                        Dim picks As ListView = DeviceEditors.Find(Of ListView)(picker, sPicks)
                        picks.Items.Cast(Of ListViewItem).First(Function(i) i.Text = sPick).Selected = True
                        TagEditors.Raise(picks, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                        picker.Close()
                    End Sub)
        CType(DeviceEditors.Member(editor, "_mnuPopUp"), ContextMenuStrip).Items(0).PerformClick()
        DeviceEditors.Find(Of Button)(editor, "cmdSave").PerformClick()
        editor.Dispose()
        Dim ds As DataSet = DeviceEditors.ReadXml(Path.Combine(folder, "ManualOperation.xml"))
        Dim start As Object = ds.Tables("OPERATION").Select("Name='Start'")(0)("OPERATION_Id")
        Assert.Equal({sSaved}, ds.Tables(sTable).Select("OPERATION_Id=" & start.ToString).Select(Function(r) r("Name").ToString).Except({"Demo"}))
    End Sub

    ''' <summary>
    ''' Key components: a description edited in the component's dialog is written to
    ''' KeyComponent.xml when the editor closes and its save prompt is answered Yes.
    ''' </summary>
    <Fact>
    Public Sub KeyComponentEditedInItsDialogIsSavedOnClose()
        Dim folder As String = DeviceEditors.NewFolder()
        Dim editor As Form = DeviceEditors.Open("AdministrationKeyComponent", folder)
        DeviceEditors.Find(Of ListView)(editor, "lvComponents").Items(0).Selected = True
        DeviceEditors.WhenShown(Function(f) TypeOf f Is AlveZa.DetailComponent,
                    Sub(dlg)
                        TagEditors.GetAll(dlg).OfType(Of TextBox).First(Function(t) t.Text = "Inlet valve").Text = "Outlet valve"
                        TagEditors.GetAll(dlg).OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                    End Sub)
        DeviceEditors.Find(Of Button)(editor, "cmdEditComponent").PerformClick()
        DeviceEditors.Answer("Yes")
        editor.Close()
        Assert.Equal("Outlet valve", Rows(folder, "KeyComponent.xml", "COMPONENT")(0)("DISPLAY"))
    End Sub

    ''' <summary>
    ''' Customizations: a description typed into the in-place box opened by double-clicking it is
    ''' written to Customizations.xml when the editor closes and its save prompt is answered Yes.
    ''' </summary>
    <Fact>
    Public Sub CustomizationDescriptionEditedInPlaceIsSavedOnClose()
        Dim folder As String = DeviceEditors.NewFolder()
        Dim editor As Form = DeviceEditors.Open("AdministrationCustomizations", folder)
        Dim list As ListView = DeviceEditors.Find(Of ListView)(editor, "ListView1")
        Dim cell As Rectangle = list.Items(0).SubItems(1).Bounds
        TagEditors.Raise(list, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, cell.X + 5, cell.Y + 5, 0))
        Dim box As TextBox = DeviceEditors.Find(Of TextBox)(editor, "TxtEdit")
        box.Text = "Clock on the operator screen"
        TagEditors.Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Enter))
        DeviceEditors.Answer("Yes")
        editor.Close()
        Assert.Equal("Clock on the operator screen", Rows(folder, "Customizations.xml", "Customization")(0)("Description"))
    End Sub

    ''' <summary>
    ''' Stream samples: the trigger value typed for the selected sample is written to
    ''' StreamSampling.xml by Save.
    ''' </summary>
    <Fact>
    Public Sub StreamSampleTriggerValueIsSaved()
        Dim folder As String = DeviceEditors.NewFolder()
        Dim editor As Form = DeviceEditors.Open("AdministrationStreamSample", folder)
        DeviceEditors.Find(Of ListView)(editor, "lvSample").Items(0).Selected = True
        DeviceEditors.Find(Of TextBox)(editor, "txtTriggerValue").Text = "0"
        DeviceEditors.Find(Of Button)(editor, "cmdSave").PerformClick()
        editor.Dispose()
        Assert.Equal("0", Rows(folder, "StreamSampling.xml", "SAMPLING")(0)("TriggerValue"))
    End Sub

    ''' <summary>
    ''' Stream samples: a trigger tag put in the tag box, as the tag picker does, is written to
    ''' StreamSampling.xml by Save.
    ''' </summary>
    <Fact>
    Public Sub StreamSampleTriggerTagIsSaved()
        Dim folder As String = DeviceEditors.NewFolder()
        Dim editor As Form = DeviceEditors.Open("AdministrationStreamSample", folder)
        DeviceEditors.Find(Of ListView)(editor, "lvSample").Items(0).Selected = True
        DeviceEditors.Find(Of TextBox)(editor, "TriggerTagTB").Text = "TAGGROUP::Line1 Tags::TAG::Pump_Run"
        DeviceEditors.Find(Of Button)(editor, "cmdSave").PerformClick()
        editor.Dispose()
        Assert.Equal("TAGGROUP::Line1 Tags::TAG::Pump_Run", Rows(folder, "StreamSampling.xml", "SAMPLING")(0)("TriggerTag"))
    End Sub

    ''' <summary>
    ''' ID lookups saved on close go to the one file the engine and the other editors read
    ''' (IDLookups.xml), not to a second file whose name differs in letter case.
    ''' </summary>
    <Fact>
    Public Sub IdLookupsAreSavedToTheFileTheEngineReads()
        Dim folder As String = DeviceEditors.NewFolder()
        Dim editor As Form = DeviceEditors.Open("AdministrationIDLookups", folder)
        DeviceEditors.Find(Of ListView)(editor, "lvList").Items(0).Selected = True
        DeviceEditors.Find(Of TextBox)(editor, "txtUnknown").Text = "Not read"
        DeviceEditors.Answer("Yes")
        editor.Close()
        Dim lookups = Directory.GetFiles(folder).Select(AddressOf Path.GetFileName).Where(Function(n) n.Equals(AlveZa.Files.IDLOOKUPS, StringComparison.OrdinalIgnoreCase))
        Assert.Equal({"IDLookups.xml"}, lookups)
        Assert.Equal("Not read", Rows(folder, "IDLookups.xml", "UNKNOWNSTATE")(0)("display"))
    End Sub
End Class
