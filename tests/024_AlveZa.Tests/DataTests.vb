' Tests the shared helpers in AlveZa.Global's Functions through their results: serialization and
' cloning, GZip and LZ4 compression, byte and bit conversions, string escaping and formatting,
' DataTable comparison, combo filling, lookup lists compiled from an IDLOOKUPS dataset, and tags
' appended from cycle, scanner, circuit, recipe and sampling files. Each test builds its own input
' in memory or under the temp path. LookupState.LanguageIndex is shared static state, so the
' lookup test puts it back to 1 in a Finally.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports AlveZa.Global
Imports Xunit

Public Class DataTests

    <Fact>
    Public Sub Serialization_RoundTripsThroughFileBase64AndClone()
        ' A named set with one row "x" tells a real round trip from an empty copy, and the name
        ' "S" checks that Clone keeps the set's own properties.
        Dim ds As New DataSet("S")
        ds.Tables.Add("T").Columns.Add("N")
        ds.Tables(0).Rows.Add("x")
        Dim sFile As String = Path.GetTempFileName()
        Functions.SerializeToFile(ds, sFile)
        Assert.Equal("x", CType(Functions.DeserializeFromFile(sFile), DataSet).Tables(0).Rows(0)("N"))
        Assert.Equal("x", CType(Functions.DeserializeFromBase64(Functions.SerializeToBase64(ds)), DataSet).Tables(0).Rows(0)("N"))
        Dim copy As DataSet = CType(Functions.Clone(ds), DataSet)
        Assert.NotSame(ds, copy)
        Assert.Equal("S", copy.DataSetName)
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub CleanupTempDir_DeletesOnlyTheSerializeTempFiles()
        ' The test holds CleanupTempDir to delete files named tmp, a GUID and .tmp, while a file
        ' from GetTempFileName survives.
        Dim other As String = Path.GetTempFileName()
        Dim own As String = Path.Combine(Path.GetTempPath(), "tmp" & Guid.NewGuid.ToString & ".tmp")
        File.WriteAllText(own, "x")
        Functions.CleanupTempDir()
        Assert.True(File.Exists(other))
        Assert.False(File.Exists(own))
        File.Delete(other)
    End Sub

    <Fact>
    Public Sub SerialBinder_FindsTypesWrittenUnderAnotherAssemblyName()
        Dim col As New LookupColorCollection From {New LookupColor("Error", Color.White, Color.Red)}
        Dim bytes() As Byte = Functions.SerializeToMemoryStream(col).ToArray()
        ' Code page 28591 maps every byte to one character and back, so only the assembly name
        ' changes; both names have the same length, so the stream keeps its byte count.
        Dim text As String = Encoding.GetEncoding(28591).GetString(bytes).Replace("024_AlveZa,", "999_AlveZa,")
        ' The types now name an assembly that isn't loaded, so this passes only if deserialization
        ' resolves them to the loaded types.
        Dim back = CType(Functions.DeserializeFromBytes(Encoding.GetEncoding(28591).GetBytes(text)), LookupColorCollection)
        Assert.Equal("Error", back(0).Name)
        Assert.Equal(Color.Red.ToArgb(), back(0).BackgroundColor.ToArgb())
    End Sub

    <Fact>
    Public Sub Compression_GZipAndLZ4RoundTrip()
        ' 5000 repeated characters compress far below their length, and the "end" tail shows the
        ' last bytes survive.
        Dim data() As Byte = Encoding.UTF8.GetBytes(New String("a"c, 5000) & "end")
        For Each lz4 As Boolean In {False, True}
            Dim packed() As Byte = Functions.Compress(New MemoryStream(data), lz4)
            Assert.True(packed.Length < data.Length)
            ' Bytes 31 and 139 are the GZip header, so only the non-LZ4 output may start with
            ' them.
            Assert.Equal(Not lz4, packed(0) = 31 AndAlso packed(1) = 139)
            ' Decompress gets no lz4 flag, so it must tell the format from the packed bytes
            ' themselves.
            Assert.Equal(data, CType(Functions.Decompress(packed), MemoryStream).ToArray())
        Next
        Dim sObject As String = Convert.ToBase64String(Functions.Compress(Functions.SerializeToMemoryStream("payload"), True))
        Assert.Equal("payload", Functions.DeserializeCompressedObjectFromBase64(sObject))
    End Sub

    <Fact>
    Public Sub Bytes_SplitSearchAndConvert()
        Dim data() As Byte = Encoding.UTF8.GetBytes("a,bb,c")
        Dim parts() As Array = Functions.ByteSplit(data, {AscW(","c)})
        Assert.Equal({"a", "bb", "c"}, parts.Select(Function(p) Functions.BytesToString(CType(p, Byte()))).ToArray())
        ' The search starts at index 2, past the comma at 1, and finds the one at 4.
        Assert.Equal(4, Functions.ByteIndexOf(data, {AscW(","c)}, 2))
        ' Each two hex characters make one byte: 0A is 10, B2 is 178, 34 is 52 and 21 is 33.
        Assert.Equal({CByte(10), CByte(178), CByte(52), CByte(33)}, Functions.ByteStringToByteArray("0AB23421"))
        Assert.Equal("0x0AB2", Functions.BytesToHexString({10, 178}))
        Assert.Equal({CByte(1), CByte(2), CByte(3)}, Functions.ConcatenateBytes({1}, {2, 3}))
        ' 5 is binary 101, so bit 2, counted from 0, is set.
        Assert.True(Functions.GetBitValue(5, 2))
        Assert.Equal("101", Functions.Dec2Bin(5))
        ' The first element is the lowest bit: 1 plus 4 gives 5.
        Assert.Equal({CByte(5)}, Functions.BitArrayToByteArray(New BitArray({True, False, True})))
    End Sub

    <Fact>
    Public Sub Strings_EscapeAndFormat()
        Assert.Equal("a%20b%26c", Functions.DataservEscapeDataString("a b&c"))
        ' Unlike the data-string escape above, the URI escape leaves the ampersand as it is.
        Assert.Equal("a%20b&c", Functions.DataservEscapeUriString("a b&c"))
        Assert.Equal("a b&c", Functions.DataservUnescapeUriString("a%20b%26c"))
        ' # is character 0x23, written as _x0023_ the way XML names encode it.
        Assert.Equal("Tag_x0023_1", Functions.EscapeXMLString("Tag#1"))
        Assert.Equal("Tag#1", Functions.UnescapeXMLString("Tag_x0023_1"))
        Assert.Equal("Leak Test Rate", Functions.AddSpacesToCamelCase("LeakTestRate", True))
        ' The placeholder %1.2 takes the value with two decimals, so 1.5 shows as 1.50.
        Assert.Equal("Rate 1.50 sccm", Functions.ReplacePercent("Rate %1.2 sccm", "1.5", 1))
        Assert.Equal("007", Functions.MakeLength(7, 3))
        ' % and * are wildcards in a DataTable.Select pattern; in brackets they match literally.
        Assert.Equal("a[%]b[*]", Functions.EscapeDataTableSelect("a%b*"))
        ' The search ignores case, so the lower-case b in "xbx" is replaced.
        Assert.Equal("xBx", Functions.CaseInsensitiveReplace("xbx", "B", "B"))
    End Sub

    <Fact>
    Public Sub DataTableAreDiff_SeesChangedRows()
        Dim dt As New DataTable
        dt.Columns.Add("A")
        dt.Rows.Add("1")
        ' Both copies start equal to dt, and only dtChanged's row is edited.
        Dim dtSame As DataTable = dt.Copy(), dtChanged As DataTable = dt.Copy()
        dtChanged.Rows(0)("A") = "2"
        Assert.False(Functions.DataTableAreDiff(dt, dtSame))
        Assert.True(Functions.DataTableAreDiff(dt, dtChanged))
    End Sub

    Private Enum Mode
        ''' <summary>
        ''' The Description gives the combo's display text; Manual has none.
        ''' </summary>
        <Description("Automatic Mode")> Auto = 1
        Manual = 2
    End Enum

    <Fact>
    Public Sub Combos_FillFromEnumsAndLookupColors()
        Dim cbo As New ComboBox
        ' The value 2 selects Manual, the second item, so the selection is found by enum value.
        Functions.FillEnumCombo(cbo, Mode.Auto, 2)
        Assert.Equal("Automatic Mode", CType(cbo.Items(0), ComboItem).Display)
        Assert.Equal(1, cbo.SelectedIndex)
        ' Temp has Ok's colours but not its name, and Ok is selected, so the match is by colours.
        Functions.FillObjectCombo(cbo, {New LookupColor("Error", Color.White, Color.Red), New LookupColor("Ok", Color.Black, Color.Lime)}, New LookupColor("Temp", Color.Black, Color.Lime))
        Assert.Equal("Ok", CType(cbo.SelectedItem, ObjectComboItem).Display)
    End Sub

    ''' <summary>
    ''' One list with a TABLE source and an ENV source, two items and an unknown state; colours are
    ''' ARGB integers.
    ''' </summary>
    Private Const IDLOOKUPS_XML As String =
        "<ROOT><LOOKUPLIST description=""Completion"">" &
        "<UNKNOWNSTATE display=""Unknown"" spanish=""Desconocido"" forecolor=""-1"" backcolor=""-16777216"" />" &
        "<SOURCE path=""TABLE::Output::FIELD::Code"" parameter1=""TABLE::Output::FIELD::Station"" parameter2="""" />" &
        "<SOURCE path=""ENV::Mode"" parameter1="""" parameter2="""" />" &
        "<ITEM value=""1"" display=""Pass"" spanish=""Pasa"" forecolor=""-1"" backcolor=""-16744448"" />" &
        "<ITEM value=""2"" display=""Leak at %1"" spanish=""Fuga en %1"" forecolor=""-1"" backcolor=""-65536"" />" &
        "</LOOKUPLIST></ROOT>"

    <Fact>
    Public Sub LookupLists_CompileFromIDLookupsForTheSourceTypesAsked()
        Dim ds As New DataSet
        ds.ReadXmlSchema(New StringReader(Files.GetSchema(Files.IDLOOKUPS)))
        ds.ReadXml(New StringReader(IDLOOKUPS_XML))
        ' Only sources of type TABLE are compiled, so ENV::Mode gets no list.
        Dim col As LookupListCollection = Functions.CompileLookupListCollectionFromDataset(ds, "TABLE")
        Assert.Null(col.LookupListFor("ENV::Mode"))
        ' The key is lower case here, so the collection's lookup ignores case.
        Assert.Equal(2, col("table::output::field::code").LookupStates.Count)
        Assert.Equal("TABLE::Output::FIELD::Station", col.LookupSource("TABLE::Output::FIELD::Code").Paramemter1)
        Assert.Equal("Leak at %1", col.LookupValue("TABLE::Output::FIELD::Code", 2).BaseText)
        ' No item has value 9, so the unknown state answers.
        Assert.Equal("Unknown", col.LookupValue("TABLE::Output::FIELD::Code", 9).BaseText)
        ' Index 2 selects the spanish attribute; the Finally restores 1 for the other tests.
        LookupState.LanguageIndex = 2
        Try
            Assert.Equal("Pasa", col.LookupValue("TABLE::Output::FIELD::Code", 1).BaseText)
        Finally
            LookupState.LanguageIndex = 1
        End Try
    End Sub

    <Fact>
    Public Sub SpecialTags_AreAppendedForCyclesCircuitsAndSamplings()
        ' The configuration files go into a fresh temp folder, which is passed to both the reader
        ' and AppendSpecialTags.
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "alveza" & Guid.NewGuid.ToString("N"))).FullName & Path.DirectorySeparatorChar
        File.WriteAllText(dir & "Cycle.xml", "<CYCLES><CYCLE><Name>Leak</Name><StringModeTag /><NumericModeTag /><BarcodePermissionTag /><StartCycleIdentity /></CYCLE></CYCLES>")
        File.WriteAllText(dir & "ScannerConfig.xml", "<SCANNERCONFIG>" &
            "<ScanItem><Name>Serial</Name><Type>Outgoing</Type><Source /><Start /><Stop /><Length /><ShowManual>false</ShowManual></ScanItem>" &
            "<ScanItem><Name>Model</Name><Type>Incoming</Type><Source /><Start /><Stop /><Length /><ShowManual>false</ShowManual></ScanItem></SCANNERCONFIG>")
        File.WriteAllText(dir & "Circuit.xml", "<CIRCUITS><CIRCUIT><Name>C1</Name><Cycle>Leak</Cycle><StartOn /><FinalDataTrigger /><FinalDataWriteback /><StepNumberTag /><Recipe>RECIPE::R1</Recipe></CIRCUIT></CIRCUITS>")
        File.WriteAllText(dir & "Recipe.xml", "<RECIPES><RECIPE><Name>R1</Name><Display /><ShowToUser>true</ShowToUser><SourceTable /><LookupField /><XAMLFile /><TriggerField />" &
            "<RecipeField><Source>Model</Source><Destination>M</Destination></RecipeField></RECIPE></RECIPES>")
        File.WriteAllText(dir & "StreamSampling.xml", "<STREAMSAMPLINGS><SAMPLING><Name>S1</Name><TriggerTag /><TriggerValue /><IndexingTag /><SampleType>0</SampleType><SampleInterval>0</SampleInterval></SAMPLING></STREAMSAMPLINGS>")
        Dim dt As DataTable = Files.ReadDataSet(Files.TAG, Files.GetSchema(Files.TAG), dir).Tables("TAG")
        ' The array holds one ordinary tag, and AppendSpecialTags hands back a larger one: twelve
        ' rows from the scan items, the recipe field and the sampling.
        Dim drTags() As DataRow = {dt.Rows.Add("T1", "G1", "N7:0", 3, 0)}
        Functions.AppendSpecialTags(drTags, dir)
        Dim names As String() = drTags.Select(Function(r) CStr(r("Name"))).ToArray()
        Assert.Equal(12, names.Length)
        Assert.Contains("RunningCycle.Leak.SCANITEM.Serial", names)
        Assert.Contains("RUNNINGCIRCUIT::C1::ACTIVERECIPE::Model", names)
        Assert.Contains("STREAMSAMPLING::S1::SAMPLEITEM::SampleTime", names)
        ' The last appended row is a string tag.
        Assert.Equal(CInt(AlveZa.Components.Tags.Tag.Tag_Type.STR), CInt(drTags(11)("TagType")))
    End Sub
End Class
