' Applies option codes through CheckOptionCodes and drives the option code designer and bypass
' forms. All tests share one customization handler and the one Config\OptionCodes.xml beside the
' test program. The constructor gives each test fresh work folders and copies the test codes file
' into Config. UseProvider then writes a Customizations.xml that names the provider and the
' folders, and points the handler's singleton at it. Directory-provider tests write per-unit files
' with WriteUnitFile, while the form tests serve a copy of the sample data from an in-process
' Engine started by StartEngine. Dispose removes only the work folder; the Config file is
' overwritten by the next constructor.
Imports System.IO
Imports System.Text
Imports AlveZa
Imports AlveZa.Components.Communications
Imports LanvoVo
Imports PriveTra.PriveTra
Imports Xunit

''' <summary>
''' Option codes as the engine applies them (customization "OptionCodes", Config\OptionCodes.xml beside the program) and
''' the two forms against the engine stand-in. One class: the customization handler and Config folder are shared.
''' </summary>
Public Class OptionCodeTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID makes the folder unique to each instance, so one test's unit files never reach
    ''' another's.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "PriveTraTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly optionDir As String = Path.Combine(work, "Options")
    Private ReadOnly sourceDir As String = Path.Combine(work, "Source")
    ''' <summary>
    ''' This path sits outside the work folder, so every test writes to the same file, which
    ''' CreateOptionCodeFile_ deletes and restores.
    ''' </summary>
    Private ReadOnly configFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config", "OptionCodes.xml")
    Private ReadOnly testData As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData")

    Public Sub New()
        Directory.CreateDirectory(optionDir)
        Directory.CreateDirectory(sourceDir)
        Directory.CreateDirectory(Path.GetDirectoryName(configFile))
        File.Copy(Path.Combine(testData, "OptionCodes.xml"), configFile, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(work, True)
    End Sub

    Private Sub UseProvider(provider As String)
        Dim file As String = Path.Combine(work, "Customizations.xml")
        ' CustomData is a pipe-separated list of key and value pairs; each folder ends with "/"
        ' and unit files older than KeepDays 30 are eligible for pruning.
        Dim data As String = String.Format("Provider|{0}|OptionDirectory|{1}/|SourceDirectory|{2}/|KeepDays|30", provider, optionDir, sourceDir)
        Call New XElement("Beltador_Customization", New XElement("Customization",
            New XElement("Name", "OptionCodes"), New XElement("Enabled", "true"), New XElement("Location", 0), New XElement("Type", 0),
            New XElement("Description", ""), New XElement("CustomData", data), New XElement("License", "_"))).Save(file)
        ' GetInstance returns the shared handler, so every later customization lookup in the
        ' process reads this file.
        TelraNix.CustomizationHandler.GetInstance().FilePath = file
    End Sub

    ''' <summary>
    ''' Writes optionDir\&lt;serial&gt;.xml holding one OPTIONCODE per code given; with no codes,
    ''' the unit has none.
    ''' </summary>
    Private Sub WriteUnitFile(serial As String, ParamArray codes As String())
        Call New XElement("UNITS", New XElement("UNIT", New XAttribute("UniqueID", serial),
            codes.Select(Function(c) New XElement("OPTIONCODE", New XAttribute("code", c))))).Save(Path.Combine(optionDir, serial & ".xml"))
    End Sub

    ''' <summary>The sample recipe (field FillVolume) at 250, with a table value Speed of 1.</summary>
    Private Function SampleRecipe() As Recipe
        ' Reads the recipe DataSet from the SampleData folder; the path needs its trailing
        ' separator.
        Dim ds As DataSet = Files.ReadDataSet(Files.RECIPE, Files.GetSchema(Files.RECIPE), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData") & Path.DirectorySeparatorChar)
        Dim dr As DataRow = ds.Tables("RECIPE").Rows(0)
        Dim rcp As New Recipe(dr, ds.Tables("RecipeField").Select("RECIPE_Id=" & dr("RECIPE_Id")))
        rcp.RecipeFields("FillVolume").Value = 250
        rcp.RecipeTableValues("Speed") = 1
        Return rcp
    End Function

    <Fact>
    Public Sub DirectoryCodes_ChangeTheRecipeAsTheirEffectsSay()
        UseProvider("Directory")
        WriteUnitFile("SN100", "BIG", "HD", "SLOW")
        Dim rcp As Recipe = SampleRecipe()
        Dim response As String = ""

        ' 1 means the codes were applied and 0 means they were not, with the reason in response.
        Assert.Equal(1, CheckOptionCodes("SN100", "A100", rcp, Nothing, response))
        ' New base 300, then +50; SLOW overrides Speed because HD is active too; XL is not active.
        Assert.Equal(350.0, CDbl(rcp.RecipeFields("FillVolume").Value))
        Assert.Equal("5", rcp.RecipeTableValues("Speed"))

        ' SN999 has no unit file, so the check fails and response names that serial.
        Assert.Equal(0, CheckOptionCodes("SN999", "A100", SampleRecipe(), Nothing, response))
        Assert.Contains("SN999", response)
    End Sub

    <Fact>
    Public Sub EffectsThatCannotBeApplied_FailTheCheck()
        UseProvider("Directory")
        ' A unit carrying only BAD, whose effects cannot be applied according to the codes file.
        WriteUnitFile("SN101", "BAD")
        Dim response As String = ""

        Assert.Equal(0, CheckOptionCodes("SN101", "A100", SampleRecipe(), Nothing, response))
        Assert.Contains("Failed to apply effects", response)
    End Sub

    <Fact>
    Public Sub ByPassRequest_TakesTheCodesFromItsQueryString()
        UseProvider("SQL")
        ' The Request is built from raw HTTP bytes; ByPassActiveOptions lists HD with a trailing
        ' comma, as the bypass form sends it.
        Dim request As New Request(Nothing, Encoding.UTF8.GetBytes("GET /StartCycle?Serial=SN7&ByPassOptionCodes=1&ByPassModel=A100&ByPassActiveOptions=HD, HTTP/1.1"))
        Dim rcp As Recipe = SampleRecipe()
        Dim response As String = ""

        Assert.Equal(1, CheckOptionCodes("SN7", "A100", rcp, Nothing, response, request))
        ' HD alone sets the new base of 300 without the +50 of the first test.
        Assert.Equal(300.0, CDbl(rcp.RecipeFields("FillVolume").Value))
        ' Without a request, the SQL provider throws NotImplementedException.
        Assert.Throws(Of NotImplementedException)(Function() CheckOptionCodes("SN7", "A100", SampleRecipe(), Nothing, response))
    End Sub

    <Fact>
    Public Sub Import_WritesUnitFilesFromPrpFiles_AndPrunesOldOnes()
        UseProvider("Directory")
        ' SN100.prp in the source folder is what the import turns into SN100.xml.
        File.Copy(Path.Combine(testData, "SN100.prp"), Path.Combine(sourceDir, "SN100.prp"))
        Dim oldFile As String = Path.Combine(optionDir, "OLD1.xml")
        Dim kept As String = Path.Combine(optionDir, "Do Not Delete", "OLD2.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(kept))
        For Each f In {oldFile, kept}
            File.WriteAllText(f, "<UNITS />")
            ' Dating both files 40 days back places them beyond KeepDays 30.
            File.SetCreationTime(f, Now.AddDays(-40))
            ' Under Mono on Linux SetCreationTime does nothing and CreationTime reads the earlier of the change and write times.
            File.SetLastWriteTime(f, Now.AddDays(-40))
        Next

        ' BeginImport returns at once; the loop waits up to 10 s for the new file to appear and
        ' the old one to go.
        BeginImport()
        Dim unitFile As String = Path.Combine(optionDir, "SN100.xml")
        Dim waited As Integer = 0
        While (Not File.Exists(unitFile) OrElse File.Exists(oldFile)) AndAlso waited < 10000
            Threading.Thread.Sleep(100) : waited += 100
        End While

        ' The codes come from SN100.prp in the order it lists them.
        Assert.Equal({"HD", "SLOW"}, XElement.Load(unitFile).Descendants("OPTIONCODE").Select(Function(x) x.Attribute("code").Value))
        Assert.False(File.Exists(oldFile))
        ' Files in the "Do Not Delete" subfolder survive pruning despite their age.
        Assert.True(File.Exists(kept))
    End Sub

    <Fact>
    Public Sub CreateOptionCodeFile_WritesAnEmptyCodesFileOnlyWhenMissing()
        ' With no file present, the call writes one with no MODEL elements; with an existing file,
        ' the second call leaves its models in place.
        File.Delete(configFile)
        CreateOptionCodeFileOnEngine()
        Assert.Empty(XElement.Load(configFile).Elements("MODEL"))

        File.Copy(Path.Combine(testData, "OptionCodes.xml"), configFile, True)
        CreateOptionCodeFileOnEngine()
        Assert.NotEmpty(XElement.Load(configFile).Elements("MODEL"))
    End Sub

    ''' <summary>A copy of the engine sample data served by an in-process engine stand-in; returns its port.</summary>
    Private Function StartEngine() As Integer
        Dim sample As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleData")
        For Each f In Directory.GetFiles(sample)
            File.Copy(f, Path.Combine(work, Path.GetFileName(f)))
        Next
        Return New EngineStandIn.Engine(work).Listen(0)
    End Function

    ''' <summary>
    ''' Searches the whole control tree by name; Single fails if no control, or more than one, has
    ''' that name.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub Designer_AddedAndRemovedCodes_AreSavedOnTheEngine()
        Dim port As Integer = StartEngine()
        ' Opens the designer for model A100 of the Models recipe on the engine at this port.
        Using frm As New OptionCodeDesignerForm("A100", "Models", "127.0.0.1", port)
            frm.Show()
            Application.DoEvents()
            Dim list As ListView = Find(Of ListView)(frm, "OptionCodesListView")
            Assert.Equal({"HD"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))

            Find(Of TextBox)(frm, "NewOptionCodeTB").Text = "XL"
            Find(Of Button)(frm, "AddCodeButton").PerformClick()
            ' Adding a code saves at once to the engine's OptionCodes.xml in the work folder.
            Assert.Equal({"HD", "XL"}, XElement.Load(Path.Combine(work, "OptionCodes.xml")).Descendants("OPTION").Select(Function(x) x.Attribute("code").Value))

            list.Items(0).Selected = True
            Find(Of Button)(frm, "RemoveCodeButton").PerformClick()
            ' Removing the selected HD leaves only XL in the saved file.
            Assert.Equal({"XL"}, XElement.Load(Path.Combine(work, "OptionCodes.xml")).Descendants("OPTION").Select(Function(x) x.Attribute("code").Value))

            ' Closed as the user closes it: all saved, so no prompt, and the form goes.
            frm.Close()
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub Designer_AnAdjustmentOnALookupField_ShowsAType_AndSaves()
        Dim port As Integer = StartEngine()
        ' FillVolume gets a lookup list, so HD's Adjustment (type 2) is not offered for it.
        Dim lookups As String = Path.Combine(work, "IDLookups.xml")
        ' Replaces the ENV::ControlHMI reference with FillVolume, so the lookup list now applies
        ' to the recipe field.
        File.WriteAllText(lookups, File.ReadAllText(lookups).Replace("ENV::ControlHMI", "TABLE::Models::FIELD::FillVolume"))
        Using frm As New OptionCodeDesignerForm("A100", "Models", "127.0.0.1", port), tmr As New Timer With {.Interval = 100}
            ' The shown type differs from the stored one, so leaving the code asks to save; No keeps the file.
            AddHandler tmr.Tick, Sub()
                                     ' Answers No to any other visible window, which is the save
                                     ' prompt.
                                     For Each dlg As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot frm AndAlso f.Visible).ToList()
                                         dlg.DialogResult = DialogResult.No
                                     Next
                                 End Sub
            tmr.Start()
            frm.Show()
            Application.DoEvents()
            Dim list As ListView = Find(Of ListView)(frm, "OptionCodesListView")
            ' Deselecting and then selecting again raises the selection change that loads HD's
            ' effect panel.
            list.Items(0).Selected = False
            list.Items(0).Selected = True
            Dim effect As OptionCodeEffectPanel = Find(Of Control)(frm, "EffectDisplayPanel").Controls.OfType(Of OptionCodeEffectPanel).Single()
            Assert.Equal("New Base Value", Find(Of ComboBox)(effect, "TypeComboBox").Text)

            Find(Of Button)(frm, "EffectSaveButton").PerformClick()
            ' After Save the stored type is 1, the New Base Value shown, in place of the stored
            ' Adjustment of type 2.
            Assert.Equal(1, CInt(effect.EffectRow("type")))
            frm.Close()
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

    <Theory>
    <InlineData("SN100", "SN100")>
    <InlineData("LOT#5", "LOT%235")>
    Public Sub ByPassForm_StartsACycleWithTheEnteredCodes(scan As String, sent As String)
        Dim port As Integer = StartEngine()
        Dim engineLog As New StringWriter
        Dim console As TextWriter = System.Console.Out
        ' The engine writes each request and its result to Console, so the output is captured to
        ' check the URL.
        System.Console.SetOut(engineLog)
        Try
            Dim frm As New OptionCodeByPassForm("127.0.0.1", port)
            frm.Show()
            Application.DoEvents()
            Find(Of Panel)(frm, "ScanningPanel").Controls.OfType(Of TextBox).Single().Text = scan
            Find(Of Panel)(frm, "ModelPanel").Controls.OfType(Of ListView).Single().Items(0).Selected = True
            Find(Of TextBox)(frm, "EnterOptionCodeTB").Text = "HD"
            Find(Of Button)(frm, "EnterOptionCodeButton").PerformClick()
            Find(Of Button)(frm, "StartCycleButton").PerformClick()

            Assert.True(frm.IsDisposed)
            ' The log line carries the full request and the engine's answer, 1, after " -> ".
            Assert.Contains("StartCycle?Serial=" & sent & "&ByPassOptionCodes=1&ByPassModel=A100&ByPassActiveOptions=HD, -> 1", engineLog.ToString())
        Finally
            System.Console.SetOut(console)
        End Try
    End Sub
End Class
