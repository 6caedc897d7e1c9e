Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Table relations and annotations, cycle, recipe, output mapping (with its generator), file
''' template, print link, print mapping, print condition and the label designer's variable type
''' menu, each opened the way the program joins it (the example's host, or the editor that opens
''' it) on a copy of the example's Config folder; each test checks what the save wrote.
''' </summary>
Public Class CycleRecipeAndPrintEditorsTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "025a_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
        For Each sFile As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config"))
            File.Copy(sFile, Path.Combine(folder, Path.GetFileName(sFile)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            f.Dispose()
        Next
        Directory.Delete(folder, True)
    End Sub

    Private Function Open(ByVal sEditor As String) As Form
        Dim editor As Form = New AdministrationExample.EditorHost(sEditor, folder).Editor
        editor.Show()
        Return editor
    End Function

    ''' <summary>A control, menu item or other WithEvents member of the form.</summary>
    Private Shared Function Item(Of T)(ByVal f As Form, ByVal sName As String) As T
        Return CType(f.GetType.GetProperty(sName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), T)
    End Function

    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).Single
    End Function

    ''' <summary>Runs act on the dialog the call opens modally, once it is up.</summary>
    Private Shared Sub WithDialog(ByVal act As Action, ByVal open As Action)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 tmr.Stop()
                                 act()
                             End Sub
        tmr.Start()
        open()
    End Sub

    Private Function Saved(ByVal sFile As String) As DataSet
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(folder, sFile))
        Return ds
    End Function

    <Fact>
    Public Sub RelationAddedFromTheTableEditorIsSaved()
        Dim table As Form = Open("AdministrationTable")
        Item(Of ListView)(table, "lvTable").Items(0).Selected = True
        Item(Of ToolStripMenuItem)(table, "mnuTableRelations").PerformClick()
        Dim frm As AlveZa.AdministrationTableRelation = OpenForm(Of AlveZa.AdministrationTableRelation)()
        Item(Of ListView)(frm, "lvParentTable").Items(0).Selected = True
        Item(Of ListView)(frm, "lvChildTable").Items(0).Selected = True
        Item(Of ListView)(frm, "lvParentFields").Items(0).Selected = True
        Item(Of ListView)(frm, "lvChildFields").Items(1).Selected = True
        Item(Of Button)(frm, "cmdAdd").PerformClick()
        Item(Of Button)(frm, "cmdSave").PerformClick()

        Dim dr As DataRow = Saved("TableRelation.xml").Tables("Field").Rows(0)
        Assert.Equal({"Model_ID", "Model"}, {dr("ParentField"), dr("ChildField")})
    End Sub

    <Fact>
    Public Sub AnnotationEditedFromTheTableEditorIsSaved()
        Dim table As Form = Open("AdministrationTable")
        Item(Of ToolStripMenuItem)(table, "AnnotationsToolStripMenuItem").PerformClick()
        Dim frm As AlveZa.AdministrationTableAnnotations = OpenForm(Of AlveZa.AdministrationTableAnnotations)()
        Item(Of TextBox)(frm, "AnnotationDisplayTB").Text = "Notes"
        Item(Of ListView)(frm, "SourceDisplayColumnsLV").Items(2).Checked = True
        Item(Of Button)(frm, "SaveBtn").PerformClick()

        Dim dr As DataRow = Saved(AlveZa.Files.TABLEANNOTATIONS).Tables("ANNOTATION").Rows(0)
        Assert.Equal({"Notes", "Model;FillVolume"}, {dr("Display"), dr("SourceDisplayColumns")})
    End Sub

    ''' <summary>
    ''' New with the current row edited offers its save first; Yes writes the edit.
    ''' </summary>
    <Fact>
    Public Sub AnnotationEditedBeforeNewIsOfferedForSave()
        Dim table As Form = Open("AdministrationTable")
        Item(Of ToolStripMenuItem)(table, "AnnotationsToolStripMenuItem").PerformClick()
        Dim frm As AlveZa.AdministrationTableAnnotations = OpenForm(Of AlveZa.AdministrationTableAnnotations)()
        Item(Of TextBox)(frm, "AnnotationDisplayTB").Text = "Notes"
        Using DeviceLookupAndBackupEditorsTests.Answer("Yes")
            Item(Of Button)(frm, "NewBtn").PerformClick()
        End Using

        Assert.Equal("Notes", Saved(AlveZa.Files.TABLEANNOTATIONS).Tables("ANNOTATION").Rows(0)("Display"))
    End Sub

    <Fact>
    Public Sub CycleStartIdentityIsSaved()
        Dim editor As Form = Open("AdministrationCycle")
        Item(Of ListView)(editor, "lvCycle").Items(0).Selected = True
        Item(Of TextBox)(editor, "txtStartCycleIdentity").Text = "5"
        Item(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("5", Saved("Cycle.xml").Tables("CYCLE").Rows(0)("StartCycleIdentity"))
    End Sub

    <Fact>
    Public Sub RecipeDisplayIsSaved()
        Dim editor As Form = Open("AdministrationRecipe")
        Item(Of ListView)(editor, "lvRecipe").Items(0).Selected = True
        Item(Of TextBox)(editor, "txtDisplay").Text = "Model List"
        Item(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("Model List", Saved("Recipe.xml").Tables("RECIPE").Rows(0)("Display"))
    End Sub

    ''' <summary>
    ''' Add Field with no recipe selected adds nothing and does not throw.
    ''' </summary>
    <Fact>
    Public Sub RecipeAddFieldWithNoRecipeSelectedAddsNothing()
        Dim editor As Form = Open("AdministrationRecipe")
        Item(Of Button)(editor, "cmdAddField").PerformClick()

        Assert.Empty(Application.OpenForms.OfType(Of AlveZa.DetailRecipeField))
    End Sub

    ''' <summary>
    ''' From Scratch opens the generator on the mapping's table; its Accept replaces the mapping's
    ''' fields with one per table field but the identity column.
    ''' </summary>
    <Fact>
    Public Sub GeneratorFieldsReplaceTheOutputMapping()
        Dim editor As Form = Open("AdministrationOutputMapping")
        Item(Of ListView)(editor, "lvOutput").Items(0).Selected = True
        WithDialog(Sub() Item(Of Button)(OpenForm(Of AlveZa.Tools_OutputGenerator)(), "cmdAccept").PerformClick(),
                   Sub() Item(Of Button)(editor, "cmdFromScratch").PerformClick())
        Item(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal({"Model", "FillVolume"}, Saved("OutputMapping.xml").Tables("Mapping").Rows.Cast(Of DataRow).Select(Function(r) r("Destination").ToString))
    End Sub

    ''' <summary>
    ''' The generator takes a tag of the same name as the source of a field whose name holds an
    ''' apostrophe.
    ''' </summary>
    <Fact>
    Public Sub GeneratorFindsTheTagOfAFieldNamedWithAnApostrophe()
        File.WriteAllText(Path.Combine(folder, "Table.xml"), File.ReadAllText(Path.Combine(folder, "Table.xml")).Replace("<Name>FillVolume</Name>", "<Name>O'RingCount</Name>"))
        File.WriteAllText(Path.Combine(folder, "Tag.xml"), File.ReadAllText(Path.Combine(folder, "Tag.xml")).Replace("<Name>Counter</Name>", "<Name>O'RingCount</Name>"))
        Dim editor As Form = Open("AdministrationOutputMapping")
        Item(Of ListView)(editor, "lvOutput").Items(0).Selected = True
        WithDialog(Sub() Item(Of Button)(OpenForm(Of AlveZa.Tools_OutputGenerator)(), "cmdAccept").PerformClick(),
                   Sub() Item(Of Button)(editor, "cmdFromScratch").PerformClick())
        Item(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("TAGGROUP::Demo::TAG::O'RingCount", Saved("OutputMapping.xml").Tables("Mapping").Select("Destination = 'O''RingCount'").Single()("Source"))
    End Sub

    ''' <summary>
    ''' Parse Mappings reads the %%placeholders%% of the DOCX template (one split across runs) into
    ''' the template's mappings.
    ''' </summary>
    <Fact>
    Public Sub MappingsParsedFromTheWordTemplateAreSaved()
        Dim editor As Form = Open("AdministrationFileTemplate")
        Item(Of ListView)(editor, "lvTemplates").Items(0).Selected = True
        Item(Of Button)(editor, "ParseMappingsFromTemplateBtn").PerformClick()
        Item(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal({"Serial", "Model"}, Saved("FileTemplate.xml").Tables("TemplateMapping").Rows.Cast(Of DataRow).Select(Function(r) r("DestinationIdentifier").ToString))
    End Sub

    ''' <summary>
    ''' Parse Mappings on one template keeps the mappings of the other templates.
    ''' </summary>
    <Fact>
    Public Sub ParsingOneTemplateKeepsTheOtherTemplatesMappings()
        File.WriteAllText(Path.Combine(folder, "FileTemplate.xml"), File.ReadAllText(Path.Combine(folder, "FileTemplate.xml")).Replace("</BELTADORFILETEMPLATES>",
            "<FileTemplate><TemplateType>1</TemplateType><TemplateFilePath>Report.docx</TemplateFilePath><Description>Lot Report</Description><TemplateDestinationPath>Reports</TemplateDestinationPath><ReadSchema>false</ReadSchema><WriteSchema>false</WriteSchema>" &
            "<TemplateMapping><Source>LITERAL::7</Source><DestinationIdentifier>Lot</DestinationIdentifier><DestinationIndex>0</DestinationIndex><Destination>Lot</Destination><SampleValue>7</SampleValue></TemplateMapping></FileTemplate></BELTADORFILETEMPLATES>"))
        Dim editor As Form = Open("AdministrationFileTemplate")
        Item(Of ListView)(editor, "lvTemplates").Items(0).Selected = True
        Item(Of Button)(editor, "ParseMappingsFromTemplateBtn").PerformClick()
        Item(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal({"Lot", "Serial", "Model"}, Saved("FileTemplate.xml").Tables("TemplateMapping").Rows.Cast(Of DataRow).Select(Function(r) r("DestinationIdentifier").ToString).OrderBy(Function(x) x <> "Lot"))
    End Sub

    ''' <summary>
    ''' Generate Cached Result Mappings adds one output mapping for a template source
    ''' CACHEDRESULT('T', 'LITERAL::Length', 'Id'), named after its quoted method argument.
    ''' </summary>
    <Fact>
    Public Sub CachedResultMappingIsGenerated()
        File.WriteAllText(Path.Combine(folder, "FileTemplate.xml"), File.ReadAllText(Path.Combine(folder, "FileTemplate.xml")).Replace("</AvailableAsUnitReport>",
            "</AvailableAsUnitReport><TemplateMapping><Source>CACHEDRESULT('T', 'LITERAL::Length', 'Id')</Source><DestinationIdentifier>Len</DestinationIdentifier><DestinationIndex>0</DestinationIndex><Destination>Len</Destination><SampleValue /></TemplateMapping>"))
        Dim editor As Form = Open("AdministrationFileTemplate")
        Item(Of Button)(editor, "GenerateCachedResultOutputMappingsBtn").PerformClick()

        Assert.Equal({"Results", "CachedResult_ 'Length'"}, Saved("OutputMapping.xml").Tables("OUTPUTMAPPING").Rows.Cast(Of DataRow).Select(Function(r) r("Name").ToString))
    End Sub

    ''' <summary>
    ''' A link to the save-only printer opens (Mono has no paper sizes for it) and its copies are
    ''' saved.
    ''' </summary>
    <Fact>
    Public Sub PrintLinkCopiesAreSaved()
        Dim editor As Form = Open("AdministrationPrintLink")
        Item(Of ListView)(editor, "lvPrintLink").Items(0).Selected = True
        Item(Of NumericUpDown)(editor, "udCopies").Value = 3
        Item(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("3", Saved("PrintLink.xml").Tables("PRINTLINK").Rows(0)("COPIES"))
    End Sub

    ''' <summary>
    ''' Selecting a link shows its own Scale Vertical; setting its printer does not write the form's
    ''' earlier values into it.
    ''' </summary>
    <Fact>
    Public Sub PrintLinkSelectedKeepsItsScaleVertical()
        File.WriteAllText(Path.Combine(folder, "PrintLink.xml"), File.ReadAllText(Path.Combine(folder, "PrintLink.xml")).Replace("<YPOS>0</YPOS>", "<YPOS>0</YPOS><SCALEVERTICAL>true</SCALEVERTICAL>"))
        Dim editor As Form = Open("AdministrationPrintLink")
        Item(Of ListView)(editor, "lvPrintLink").Items(0).Selected = True

        Assert.True(Item(Of CheckBox)(editor, "chkScaleVertical").Checked)
    End Sub

    ''' <summary>
    ''' DisplayDialog opens on the data path and row it is given; OK writes the link's layout and
    ''' printer into that row.
    ''' </summary>
    <Fact>
    Public Sub PrintLinkDialogOkWritesTheGivenRow()
        Dim sPath As String = folder & Path.DirectorySeparatorChar
        Dim editor As New AlveZa.AdministrationPrintLink With {.PrintLinkDataset = AlveZa.Files.ReadDataSet("PrintLink.xml", AlveZa.Files.GetSchema("PrintLink.xml"), sPath)}
        Dim dr As DataRow = editor.PrintLinkDataset.Copy().Tables("PRINTLINK").Rows(0)
        dr("LAYOUT") = ""
        WithDialog(Sub()
                       Item(Of ListView)(editor, "lvPrintLink").Items(0).Selected = True
                       Item(Of Button)(editor, "cmdOK").PerformClick()
                       Using DeviceLookupAndBackupEditorsTests.Answer("No")
                           editor.Close()
                       End Using
                   End Sub,
                   Sub() editor.DisplayDialog(sPath, dr))
        editor.Dispose()

        Assert.Equal({"PartLabel", "DSESaveOnly"}, {CStr(dr("LAYOUT")), CStr(dr("PRINTER"))})
    End Sub

    ''' <summary>
    ''' The mapping editor opened from the label designer imports the layout's variables it lacks.
    ''' </summary>
    <Fact>
    Public Sub PrintMappingImportsTheLayoutVariables()
        Dim layout As Form = Open("AdministrationPrintLayout")
        Item(Of ToolStripMenuItem)(layout, "mnuPrintMapping").PerformClick()
        Dim frm As AlveZa.AdministrationPrintMapping = OpenForm(Of AlveZa.AdministrationPrintMapping)()
        Item(Of ListView)(frm, "lvPrintMappings").Items(0).Selected = True
        Item(Of ToolStripMenuItem)(frm, "mnuImport").DropDownItems(0).PerformClick()
        Item(Of Button)(frm, "cmdSave").PerformClick()

        Dim fields = Saved("PrintMapping.xml").Tables("FIELD").Rows.Cast(Of DataRow)
        Assert.Equal({"Serial", "Model"}, fields.Select(Function(r) r("variable").ToString))
        Assert.Equal("LITERAL::M-100", fields.Last()("source"))
    End Sub

    ''' <summary>
    ''' Edit on a circuit's print link opens the condition dialog; its Add puts the default
    ''' condition under the link, which the circuit's save writes.
    ''' </summary>
    <Fact>
    Public Sub PrintConditionAddedToACircuitLinkIsSaved()
        Dim editor As Form = Open("AdministrationCircuit")
        Item(Of ListView)(editor, "lvCircuit").Items(0).Selected = True
        Dim cbo As ComboBox = Item(Of ComboBox)(editor, "cboPrintLinks")
        cbo.SelectedIndex = 0
        Item(Of Button)(editor, "cmdAddPrintLink").PerformClick()
        Item(Of ListView)(editor, "lvPrintLink").Items(0).Selected = True
        WithDialog(Sub()
                       Dim frm As Form = OpenForm(Of AlveZa.AdministrationPrintCondition)()
                       Item(Of Button)(frm, "cmdAdd").PerformClick()
                       frm.Close()
                   End Sub,
                   Sub() Item(Of ToolStripMenuItem)(editor, "mnuEdit").PerformClick())
        Item(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal("LITERAL::1=LITERAL::1,LITERAL::TRUE,LITERAL::FALSE", Saved("Circuit.xml").Tables("PRINTCONDITION").Rows(0)("condition"))
    End Sub

    ''' <summary>
    ''' The variable's Type menu checks the type the variable has.
    ''' </summary>
    <Fact>
    Public Sub TypeMenuChecksTheVariablesType()
        Dim layout As Form = Open("AdministrationPrintLayout")
        Item(Of ListView)(layout, "lvLayouts").Items(0).Selected = True
        Item(Of ListView)(layout, "lvVariables").Items(0).Selected = True
        Item(Of ToolStripMenuItem)(layout, "SerialToolStripMenuItem").PerformClick()
        Item(Of ContextMenuStrip)(layout, "mnuVariable").Show(layout, Point.Empty)
        Item(Of ToolStripMenuItem)(layout, "TypeToolStripMenuItem").ShowDropDown()

        Dim types = Item(Of ToolStripMenuItem)(layout, "TypeToolStripMenuItem").DropDownItems.Cast(Of ToolStripMenuItem)
        Assert.Equal({"Serial"}, types.Where(Function(t) t.Checked).Select(Function(t) t.Text))
    End Sub

    ''' <summary>
    ''' An auto start added to the selected cycle is saved and leaves the auto start combo.
    ''' </summary>
    <Fact>
    Public Sub CycleAutoStartAddedIsSavedAndLeavesTheCombo()
        Dim editor As Form = Open("AdministrationCycle")
        Item(Of ListView)(editor, "lvCycle").Items(0).Selected = True
        Dim cbo As ComboBox = Item(Of ComboBox)(editor, "cboAutoStart")
        cbo.SelectedIndex = 0
        Item(Of Button)(editor, "cmdAddAutoStart").PerformClick()
        Item(Of Button)(editor, "cmdSave").PerformClick()

        Assert.Equal(1, Saved("Cycle.xml").Tables("AUTOSTART").Rows.Count)
        Assert.Empty(cbo.Items)
    End Sub

    ''' <summary>
    ''' A cycle renamed on the sample Config renames it in the screen file too.
    ''' </summary>
    <Fact>
    Public Sub CycleRenameReachesTheScreenFile()
        Dim editor As Form = Open("AdministrationCycle")
        Item(Of ListView)(editor, "lvCycle").Items(0).Selected = True
        Dim txt As TextBox = Item(Of TextBox)(editor, "txtName")
        txt.Focus()
        txt.Text = "Leak Check"
        TagTaskAndCalibrationEditorsTests.AnswerMessage("OK")
        Item(Of ListView)(editor, "lvCycle").Focus()

        Assert.Contains(".Leak Check.", File.ReadAllText(Path.Combine(folder, AlveZa.Files.SCREEN)))
    End Sub
End Class
