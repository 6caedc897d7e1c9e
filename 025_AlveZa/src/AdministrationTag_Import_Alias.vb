Public Class AdministrationTag_Import_Alias
    ''' <summary>
    ''' Raised by cmdImport_Click after the import task ends as RanToCompletion. It passes the same
    ''' tag DataSet object that DisplayDialog received, which ImportTags has already changed in
    ''' place, and it is raised after TagGroupsUpdated.
    ''' </summary>
    Public Event TaglistUpdated(sender As Object, dsTagList As DataSet)
    ''' <summary>
    ''' Raised just before TaglistUpdated with the tag-group DataSet from DisplayDialog, whose
    ''' TAGGROUP rows ImportTags has added, reused and pruned.
    ''' </summary>
    Public Event TagGroupsUpdated(sender As Object, dsTagGroup As DataSet)

#Region "Declarations"

    'Parse CSV Line Helper
    Private Enum LOGIX_CSV_COLUMNS
        ''' <summary>
        ''' Zero-based field indexes into the array ParseCSVLine returns for one line. Type is
        ''' compared with TAG, ALIAS and COMMENT. Scope, when not blank, becomes a
        ''' "Program:&lt;Scope&gt;." prefix. Name is the tag name on TAG rows and the alias name on
        ''' ALIAS rows, and Description becomes the Alias column. Specifier holds the member path on
        ''' COMMENT rows and the alias target on ALIAS rows. A line with fewer fields than an index
        ''' a branch reads raises IndexOutOfRangeException in that branch.
        ''' </summary>
        Type = 0
        Scope = 1
        Name = 2
        Description = 3
        DataType = 4
        Specifier = 5
        Attributes = 6
    End Enum

    ''' <summary>
    ''' Set by DisplayDialog to the caller's tag-group DataSet. Its TAGGROUP table is read and
    ''' written through the GroupName, GroupSource, PollFrequency and Designator columns, and
    ''' Designator is the second key by which an existing group is found again.
    ''' </summary>
    Private dsTagGroup As DataSet
    ''' <summary>
    ''' Set by DisplayDialog to the caller's tag DataSet. Its TAG table is written through Name,
    ''' GroupName, Source, TagType, BitPos and Alias, and rows are always looked up by Name with
    ''' DataTable.Select.
    ''' </summary>
    Private dsTagList As DataSet
    ''' <summary>
    ''' Filled by DisplayDialog from PLC.xml under a fixed schema. The Load handler lists the rows
    ''' of its one table, and cmdImport_Click hands the checked row to loadBalancePLCs.
    ''' </summary>
    Private dsPLC As DataSet
    ''' <summary>
    ''' Becomes True in the Load handler only when at least one PLC row has the PLC type the handler
    ''' checks for. It stays False when dsPLC is missing or does not hold exactly one table, and
    ''' cmdImport_Click refuses to import while it is False.
    ''' </summary>
    Private hasValidConfiguredPLC As Boolean = False

    ''' <summary>
    ''' PLC rows whose PLCName goes into each new group's GroupSource as "PLC::&lt;PLCName&gt;",
    ''' chosen round robin by GroupCreationCount Mod Count. cmdImport_Click clears the list and adds
    ''' only the first checked PLC, so in this form every new group gets that one PLC. The list must
    ''' hold at least one row while ImportTags runs, because Mod by a zero Count throws
    ''' DivideByZeroException.
    ''' </summary>
    Private loadBalancePLCs As New List(Of DataRow) 'List of DataRows


    'Modules, DS_Array, DSVF and PF are custom data types with sub tags that will need to be mapped to sub groups
    Private CustomDataTypes As List(Of String) = {"DS_Array", "DSArray", "DSPF", "DSVF", "DSACCharge", "DSLeakTest", "DSRunTest", "DSCoolant", "DSBrake", "DSAC", "DSPS", "DSEvac", "DSOilPrep", "DSHydraulic", "DSHydrostat", "DSLeftHubs", "DSRightHubs", "DSBase", "DSStation1", "DSStation2", "DSClutch", "DSHydrocarbonSafetySystem", "DS_Data", "DS_Data_Array"}.ToList
    ''' <summary>
    ''' Compared exactly and case-sensitively against the unmodified DataType column. A match sends
    ''' the row to the branch that generates numbered input, output and force status-word bits from
    ''' the three counters on the form, not from the CSV.
    ''' </summary>
    Private IODataTypes As List(Of String) = {"DSIO"}.ToList
    ''' <summary>
    ''' Matches a DataType that contains udtANLG_IN followed by a bracketed index, in any case, such
    ''' as "udtANLG_IN[4]". Each COMMENT member of a matching row expands into one tag per entry of
    ''' AnalogIORegisters.
    ''' </summary>
    Private AnalogIODataTypeRegex As New System.Text.RegularExpressions.Regex("udtANLG_IN\[\d+\]", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
    ''' <summary>
    ''' Matches any DataType containing udtLinearAnalogIn, in any case. This test comes after the
    ''' udtANLG_IN one, so a type matching both would take the first branch. Members expand with
    ''' AnalogIORegisters2.
    ''' </summary>
    Private AnalogIODataTypeRegex2 As New System.Text.RegularExpressions.Regex("udtLinearAnalogIn", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
    ''' <summary>
    ''' Suffix-to-type table for the udtANLG_IN branch. For a COMMENT row with Specifier "AI[2]" in
    ''' scope "Main", each key gives one tag: "Program:Main.AI[2].Scaled" typed Real, "…Status"
    ''' typed Int, "…SensorFail" typed Bool, and so on, nine tags per member in all.
    ''' </summary>
    Private AnalogIORegisters As New Dictionary(Of String, AlveZa.Components.Tags.Tag.Tag_Type) From {{"Scaled", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                          {"Raw", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                          {"RawLow", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                          {"RawHigh", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                          {"EULow", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                          {"EUHigh", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                          {"Offset", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                          {"Status", AlveZa.Components.Tags.Tag.Tag_Type.Int},
                                                          {"SensorFail", AlveZa.Components.Tags.Tag.Tag_Type.Bool}}

    'Analog In Linear
    Private AnalogIORegisters2 As New Dictionary(Of String, AlveZa.Components.Tags.Tag.Tag_Type) From {{"EnableIn", AlveZa.Components.Tags.Tag.Tag_Type.Bool},
                                                                                                 {"EnableOut", AlveZa.Components.Tags.Tag.Tag_Type.Bool},
                                                                                                 {"Actual_TagValue", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                                                                 {"Input_Max", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                                                                 {"Input_Min", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                                                                 {"Scaled_Max", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                                                                 {"Scaled_Min", AlveZa.Components.Tags.Tag.Tag_Type.Real},
                                                                                                 {"Scaled_Value", AlveZa.Components.Tags.Tag.Tag_Type.Real}}


    ''' <summary>
    ''' Name prefixes for the last TAG branch, matched with a case-insensitive StartsWith against
    ''' the Name column. The first matching entry, taking SystemDesignators before ForceDesignators,
    ''' becomes both the group name and its Designator. So "SimpleFunction7" files under
    ''' "SimpleFunction" and "FunctionA" under "Function". "Env" is the exception and goes to the
    ''' group PLC_Environment.
    ''' </summary>
    Private SystemDesignators As List(Of String) = {"CalFunction", "Function", "Preset", "Stream", "Final", "BeltadorForce", "SimpleFunction", "Input", "Output", "DSSwitch", "Env"}.ToList
    ''' <summary>
    ''' Also tested in the last TAG branch. A name that starts with one of these, in any case, gets
    ''' the normal single tag plus one tag per bit when its data type is INT, DINT or LINT.
    ''' </summary>
    Private ForceDesignators As List(Of String) = {"DSForce", "Service_Mode_Control"}.ToList
    ''' <summary>
    ''' Exact, case-sensitive matches on DataType. A match selects the branch that builds one group
    ''' per SystemArrayNames entry.
    ''' </summary>
    Private SystemCustomDataTypes As List(Of String) = {"DSSystem", "DS_System_Data_Array"}.ToList

    ''' <summary>
    ''' Suffixes for the system branch, in the order it walks them. For a tag "Sys1" it makes the
    ''' groups "Sys1_ALL", "Sys1_CHARGE" and so on, with the designators "Sys1.ALL" and so on, and
    ''' it expects the COMMENT members in this same order. ImportTags also builds SystemArrayRegexes
    ''' from this list.
    ''' </summary>
    Private SystemArrayNames As List(Of String) = {"ALL", "CHARGE", "LEAKTEST", "RUNTEST", "EVAC", "CALIBRATION"}.ToList
    ''' <summary>
    ''' Rebuilt at the start of every ImportTags call, with one pattern per SystemArrayNames entry
    ''' that matches ".&lt;NAME&gt;[&lt;digits&gt;]" in any case.
    ''' </summary>
    Private SystemArrayRegexes As New List(Of System.Text.RegularExpressions.Regex)

#Region "Regex Declarations"
    ''' <summary>
    ''' These four patterns route a custom data type's COMMENT member to a group by the array it
    ''' belongs to, in any case and anywhere in the full name. "Program:Main.VF1.Stream[3].Speed"
    ''' matches the stream pattern and goes to &lt;Name&gt;_STREAM. They are tried in preset,
    ''' stream, final, info order, and a member matching none gets an empty GroupName.
    ''' </summary>
    Private presetArrayRegex As New System.Text.RegularExpressions.Regex("\.PRESET\[\d+\]", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
    Private streamArrayRegex As New System.Text.RegularExpressions.Regex("\.STREAM\[\d+\]", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
    Private finalArrayRegex As New System.Text.RegularExpressions.Regex("\.FINAL\[\d+\]", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
    Private infoArrayRegex As New System.Text.RegularExpressions.Regex("\.INFO\[\d+\]", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)

    Private localIORegex As New System.Text.RegularExpressions.Regex("^\w*?:\d+:[IO]", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
    Private ArrayIORegex As New System.Text.RegularExpressions.Regex("^\w*?:[IO]\.[Dd][Aa][Tt][Aa]\[\d+\]", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)

    ''' <summary>
    ''' Matches a Name that starts with word characters followed by "Skip", then later "Bits" and a
    ''' digit, such as "Station1SkipTestBits2". The match ignores case and is anchored only at the
    ''' start.
    ''' </summary>
    Private SkipBitsRegex As New System.Text.RegularExpressions.Regex("^\w*?Skip.*?Bits(\d)", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)



    ''' <summary>
    ''' Matches "IO_", then word characters and another underscore, anywhere in the Name and in any
    ''' case, so both "IO_Valve_Cmd" and "StnIO_A_1" qualify. Such rows go to the fixed group
    ''' MappedIO.
    ''' </summary>
    Private IOMappedTagRegex As New System.Text.RegularExpressions.Regex("IO_\w*?_", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)

    ''' <summary>
    ''' A local I/O data type that starts with this text, compared ignoring case, gets its filler
    ''' point names in the form "&lt;Name&gt;.PT00.DATA" instead of "&lt;Name&gt;.DATA.0".
    ''' </summary>
    Private Const SmallEmbededIODataTypePrefix As String = "AB:5000_"
    ''' <summary>
    ''' Captures the digits after _AI, _AO, _DI or _DO in a data type name. For a type containing
    ''' "_DI16" the capture is "16", which becomes the number of points the TAG local I/O branch
    ''' fills in when the CSV describes fewer.
    ''' </summary>
    Private SmallEmbededIODataTypeSizeRegex As New System.Text.RegularExpressions.Regex("_[AD][IO](\d+).*?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
    Private AirManifoldDataTypeRegex As New System.Text.RegularExpressions.Regex("SM:EX260_SEN\d+:[IO]:\d+", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
    Private Const RemoteIODataTypePrefix As String = ""
#End Region

#End Region

    ''' <summary>
    ''' Builds the designer controls only. DisplayDialog must be called next, so that dsPLC and the
    ''' two DataSets are set before the form's Load handler runs.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#Region "Main"
    ''' <summary>
    ''' TagGroup must contain a TAGGROUP table and Taglist a TAG table. DataPath must end with a
    ''' path separator, because "PLC.xml" is appended directly: "D:\Data\" gives "D:\Data\PLC.xml".
    ''' The PLC file read and the three tag searches sit outside the Try, so a missing file or table
    ''' raises out of this method before the form is shown.
    ''' </summary>
    Public Sub DisplayDialog(ByVal TagGroup As DataSet, ByVal Taglist As DataSet, ByVal DataPath As String)
        'Set PLC
        'Limit PLC list to determine which ones are available to the user.
        dsPLC = New DataSet
        ' Loading the schema first gives dsPLC a single PLC table whose PLCType and DriverType
        ' columns are typed Integer. That lets the Load handler compare PLCType with the PLC type
        ' enum and look up its name.
        dsPLC.ReadXmlSchema(New System.IO.StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PLCS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PLC"">          <xs:complexType>            <xs:sequence>              <xs:element name=""PLCName"" type=""xs:string"" />              <xs:element name=""PLCType"" type=""xs:int"" />              <xs:element name=""DriverType"" type=""xs:int"" />              <xs:element name=""IP"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        dsPLC.ReadXml(DataPath & "PLC.xml")

        ' These are references, not copies, so everything ImportTags does lands directly in the
        ' caller's DataSets.
        dsTagGroup = TagGroup
        dsTagList = Taglist

        ' LIKE with % on both sides finds any name that contains the text, so
        ' "Program:Main.IO.InputStatusWord03.07" is found. These three searches feed the counters
        ' below and the force check.
        Dim InputRows = dsTagList.Tables("TAG").Select("Name like '%InputStatusWord%'")
        Dim OutputRows = dsTagList.Tables("TAG").Select("Name like '%OutputStatusWord%'")
        Dim ForceRows = dsTagList.Tables("TAG").Select("Name like '%BeltadorForceWord%'")
        Dim InputWordSize As Integer = 0
        Dim NumInputs As Integer = 0
        Dim NumOutputs As Integer = 0

        Try
            ' The diff is switched on each time the dialog is opened.
            GenerateDiffCB.Checked = True

            ' Only a station that already has a "BeltadorIO" group gets its counts read from the
            ' tags. Otherwise all three are set to 0, and with 0 words the DSIO branch creates no
            ' status-word tags unless the user raises the counts.
            If (dsTagGroup.Tables("TAGGROUP").Select("Groupname = 'BeltadorIO'").Count > 0) Then


                If (ForceRows.Count = 0) Then
                    IOForceCB.Checked = False
                End If
                'We need to find the Highest Input
                'Determine Word Size
                For i = 0 To InputRows.Count - 1
                    ' Names follow the pattern written by the DSIO branch of ImportTags, ending in
                    ' "<word>.<bit>" with two digits each. For "…InputStatusWord03.07" the last
                    ' two characters give bit "07", and the two characters starting five from the
                    ' end give word "03". Every selected name contains the 15-character search
                    ' text, so both Substring calls stay in range.
                    Dim name As String = InputRows(i).Item("Name")

                    Dim wordTag As String = name.Substring(name.Length - 2, 2)
                    Dim inputTag As String = name.Substring(name.Length - 5, 2)

                    ' Bits are zero-based, so the highest bit plus one is the word size: bits up
                    ' to 07 give 8. IsNumeric skips names whose last characters are not digits.
                    If (IsNumeric(wordTag)) Then
                        'Collect the Number of Columns of Input
                        If ((Integer.Parse(wordTag) + 1) > InputWordSize) Then
                            InputWordSize = Integer.Parse(wordTag) + 1
                        End If
                    End If


                    ' Words are one-based as ImportTags writes them, so the highest word number is
                    ' the word count: words 01 to 03 give 3.
                    If (IsNumeric(inputTag)) Then
                        'Collect the Number of Rows of Input
                        If (Integer.Parse(inputTag) > NumInputs) Then
                            NumInputs = Integer.Parse(inputTag)
                        End If
                    End If

                Next

                'Determine Word Size
                For x = 0 To OutputRows.Count - 1
                    ' Output names are read the same way. Their highest bit also widens
                    ' InputWordSize, because input, output and force words share the one word-size
                    ' control.
                    Dim name As String = OutputRows(x).Item("Name")

                    Dim wordTag As String = name.Substring(name.Length - 2, 2)
                    Dim outputTag As String = name.Substring(name.Length - 5, 2)

                    If (IsNumeric(wordTag)) Then
                        If ((Integer.Parse(wordTag) + 1) > InputWordSize) Then
                            InputWordSize = Integer.Parse(wordTag) + 1
                        End If
                    End If


                    If (IsNumeric(outputTag)) Then
                        If (Integer.Parse(outputTag) > NumOutputs) Then
                            NumOutputs = Integer.Parse(outputTag)
                        End If
                    End If
                Next

                ' A NumericUpDown throws ArgumentOutOfRangeException for a value outside its
                ' Minimum and Maximum. That exception goes to the empty Catch and leaves this
                ' control and the later ones at their previous values.
                IOInputWordsUD.Value = NumInputs
                IOOutputWordsUD.Value = NumOutputs
                IOWordSizeUD.Value = InputWordSize
            Else
                IOForceCB.Checked = False
                IOInputWordsUD.Value = 0
                IOOutputWordsUD.Value = 0
                IOWordSizeUD.Value = 0
            End If
        Catch ex As Exception

        End Try

        ' When the application's first open form is an MDI container, the dialog becomes its
        ' modeless child and this method returns at once. Otherwise ShowDialog blocks until the
        ' user closes the dialog.
        If (Application.OpenForms.Item(0).IsMdiContainer = True) Then
            Me.MdiParent = Application.OpenForms.Item(0)
            Me.Show()
        Else
            Me.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Runs on a task started by cmdImport_Click, after loadBalancePLCs has been filled and
    ''' DisplayDialog has set the DataSets. It snapshots the tag list, reads the whole file,
    ''' optionally clears imported tags, then walks the lines once, dispatching TAG rows and
    ''' deferring ALIAS rows. Afterwards it applies the deferred aliases, removes groups without
    ''' tags, adds FINAL copies of STREAM tags and writes the diff. Problems are reported in message
    ''' boxes, and rows already changed are not rolled back.
    ''' </summary>
    Private Sub ImportTags(ByVal pathText As String)
        ' Rebuilt on every call from SystemArrayNames, so a change to that list takes effect at
        ' the next import.
        SystemArrayRegexes = New List(Of System.Text.RegularExpressions.Regex)

        For Each s In SystemArrayNames
            SystemArrayRegexes.Add(New System.Text.RegularExpressions.Regex(String.Format("\.{0}\[\d+\]", s), System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled))
        Next

        ' DataSet.Copy copies structure and rows, so this snapshot keeps the pre-import tag list
        ' while dsTagList changes. It is the old side of the diff.
        Dim cloneTagList As DataSet = Nothing 'Used for Generating a Diff between the Before and After Tag Lists.

        If Not (dsTagList Is Nothing) Then
            cloneTagList = dsTagList.Copy
        End If

        Dim lines() As String
        Try
            ' Strips surrounding double quotes, so a path typed with quotes around it still opens.
            pathText = pathText.Trim(""""c)

            'Copy the file to the temp folder and read it from there
            Dim tempFile As String = IO.Path.Combine(IO.Path.GetTempPath, String.Format("rensanor_import_{0}.csv", Guid.NewGuid.ToString))
            System.IO.File.Copy(pathText, tempFile)
            lines = System.IO.File.ReadAllLines(tempFile)
            System.IO.File.Delete(tempFile)
        Catch exFileAccess As Exception
            MsgBox("Could not read file, '" & exFileAccess.Message & "'.", MsgBoxStyle.Exclamation, "File not Readable")
            Exit Sub
        End Try

        ' Holds the raw ALIAS lines whose Name is not a local I/O address. They are parsed again
        ' and applied after the main loop, once every TAG row has created its tags and groups.
        Dim failedDesignators As New List(Of String)
        ' Designators such as "VF1.PRESET" or "Sys1.CHARGE" whose groups this import set up. The
        ' deferred alias pass creates a missing tag only when the target's designator is in this
        ' list, compared ignoring case, and the stream-mirroring step reads the ".STREAM" entries.
        Dim parseableDesignators As New List(Of String)
        ' Counts the groups created in this import and picks the next PLC from loadBalancePLCs.
        ' With PLCs A and B and a count of 3, 3 Mod 2 = 1 selects B.
        Dim GroupCreationCount As Integer = 0

        ' Groups whose tags were already removed in total-refresh mode. Several CSV rows can map
        ' to one group: "Local:1:I" and "Local:2:I" both map to "Local_Input". Without this list
        ' the second row would delete the tags the first row had just written.
        Dim DeletedTagGroups As New List(Of String)

        Try

            ' Total refresh first removes every tag of each group whose GroupSource is not
            ' "IDLOOKUP", so the import rebuilds those groups' tags from the file. Groups with
            ' that source keep their tags, and the group rows themselves stay until the pruning
            ' step.
            If (radTotalRefersh.Checked = True) Then
                For Each Dr As DataRow In dsTagGroup.Tables("TAGGROUP").Rows
                    Dim lineUDTDataRows = (From tg In dsTagGroup.Tables("TAGGROUP") Where tg("GroupName") = Dr("GroupName") AndAlso Dr("GroupSource") <> "IDLOOKUP").Select(Function(dr2) dr2).ToArray

                    If (lineUDTDataRows.Count > 0) Then

                        For Each jTag In lineUDTDataRows
                            ' The filter is built by text substitution, so a group name containing
                            ' a single quote makes the expression invalid. Select then throws, and
                            ' the outer Catch ends the import.
                            Dim tagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", jTag("GroupName")))

                            'Remove the tags that are already there that we are now going to import
                            For Each tRow In tagRows
                                dsTagList.Tables("TAG").Rows.Remove(tRow)
                            Next
                        Next
                    End If
                Next

            End If

            ' Lines are walked by index because branches read ahead from ln + 1 to consume COMMENT
            ' rows. Those rows are not skipped: the loop visits them again, and since their Type
            ' is COMMENT they match neither case and do nothing.
            For ln = 0 To lines.Length - 1

                ' For an empty line TextFieldParser has nothing to read and returns Nothing; the
                ' line is then reported with its zero-based index and skipped. A line with an
                ' unbalanced quote instead throws MalformedLineException, and the outer Catch ends
                ' the import.
                Dim csvRow As String() = ParseCSVLine(lines(ln))

                If csvRow Is Nothing Then
                    MessageBox.Show(String.Format("ln{0} is malformed, may require fixing and re-import", ln))
                    Continue For
                End If

                ' Upper-casing makes the Type test ignore case, so "tag" and "Tag" both select the
                ' TAG case.
                Dim csvType As String = csvRow(LOGIX_CSV_COLUMNS.Type).ToUpper
                'If we don't have a tag or alias of the same name, create it.

                Select Case csvType
                    ' Branches are tried in a fixed order and the first match wins: custom data
                    ' types, DSIO, system data types, local I/O names, the two analog data types,
                    ' skip-bit names, IO_ mapped names, and finally designator prefixes. So a row
                    ' named "IO_Main_" with data type DSIO takes the DSIO branch. A row that
                    ' matches none of them adds nothing.
                    Case "TAG"
                        'Logix DataType is named in programs like so
                        'Program:uProgramName.TypeName - RX Logix Prefix if Program, followed by the Program Name, Followed by the User Defined Data Type Name (Spec Section)
                        Dim lineDataType As String = csvRow(LOGIX_CSV_COLUMNS.DataType)
                        ' Removes trailing digits so numbered variants share one entry:
                        ' "DS_Array3" becomes "DS_Array". Only this first test uses the stripped
                        ' type; the later tests read the DataType column as given.
                        lineDataType = System.Text.RegularExpressions.Regex.Replace(lineDataType, "\d+$", "")

                        If CustomDataTypes.Contains(lineDataType) Then
                            'User Input FB Case
                            'DS_Array
                            'DSPF
                            'DSVF
                            Try
                                'Determine the Group Names for this UDT Tags Components
                                Dim GroupPreset As String = String.Format("{0}_PRESET", csvRow(LOGIX_CSV_COLUMNS.Name))
                                ' For a tag named "VF1" the four groups are VF1_PRESET,
                                ' VF1_STREAM, VF1_FINAL and VF1_INFO, with the designators
                                ' VF1.PRESET and so on.
                                Dim GroupStream As String = String.Format("{0}_STREAM", csvRow(LOGIX_CSV_COLUMNS.Name))
                                Dim GroupFinal As String = String.Format("{0}_FINAL", csvRow(LOGIX_CSV_COLUMNS.Name))
                                Dim GroupInfo As String = String.Format("{0}_INFO", csvRow(LOGIX_CSV_COLUMNS.Name))

                                'Make sure we don't prompt for something as unparseable and deal with it as not to bother the user.
                                If Not parseableDesignators.Contains(String.Format("{0}.PRESET", csvRow(LOGIX_CSV_COLUMNS.Name))) Then
                                    ' The Contains guard keeps each designator once when the same
                                    ' tag name appears on more than one TAG row.
                                    parseableDesignators.Add(String.Format("{0}.PRESET", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                End If
                                If Not parseableDesignators.Contains(String.Format("{0}.STREAM", csvRow(LOGIX_CSV_COLUMNS.Name))) Then
                                    parseableDesignators.Add(String.Format("{0}.STREAM", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                End If
                                If Not parseableDesignators.Contains(String.Format("{0}.FINAL", csvRow(LOGIX_CSV_COLUMNS.Name))) Then
                                    parseableDesignators.Add(String.Format("{0}.FINAL", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                End If
                                If Not parseableDesignators.Contains(String.Format("{0}.INFO", csvRow(LOGIX_CSV_COLUMNS.Name))) Then
                                    parseableDesignators.Add(String.Format("{0}.INFO", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                End If

                                ' Kept apart from the group names, because those may be replaced
                                ' below by the name of an existing group.
                                Dim csvRowTagName As String = csvRow(LOGIX_CSV_COLUMNS.Name)

                                ' A group is reused when it has the expected name or carries the
                                ' expected designator. So a group renamed by the user but still
                                ' designated "VF1.PRESET" keeps receiving this tag's members under
                                ' its own name. When several rows match, the first one wins.
                                Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}' OR Designator = '{1}.PRESET' ", GroupPreset, csvRow(LOGIX_CSV_COLUMNS.Name)))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", GroupPreset)
                                    ' New groups take the next PLC round robin. PRESET and FINAL
                                    ' groups get a PollFrequency of 1000, and STREAM and INFO
                                    ' groups get 250.
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    newGroup.SetField("PollFrequency", 1000)
                                    newGroup.SetField("Designator", String.Format("{0}.PRESET", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    ' From here on, members are filed under the reused group's
                                    ' name.
                                    GroupPreset = selectedRows(0)("GroupName")
                                End If

                                selectedRows = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}' OR Designator = '{1}.STREAM' ", GroupStream, csvRow(LOGIX_CSV_COLUMNS.Name)))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", GroupStream)
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    newGroup.SetField("PollFrequency", 250)
                                    newGroup.SetField("Designator", String.Format("{0}.STREAM", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    GroupStream = selectedRows(0)("GroupName")
                                End If

                                selectedRows = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}' OR Designator = '{1}.FINAL' ", GroupFinal, csvRow(LOGIX_CSV_COLUMNS.Name)))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", GroupFinal)
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    newGroup.SetField("PollFrequency", 1000)
                                    newGroup.SetField("Designator", String.Format("{0}.FINAL", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    GroupFinal = selectedRows(0)("GroupName")
                                End If

                                selectedRows = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}' OR Designator = '{1}.INFO' ", GroupInfo, csvRow(LOGIX_CSV_COLUMNS.Name)))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", GroupInfo)
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    newGroup.SetField("PollFrequency", 250)
                                    newGroup.SetField("Designator", String.Format("{0}.INFO", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    GroupInfo = selectedRows(0)("GroupName")
                                End If

                                ' In total-refresh mode the four groups' current tags are cleared
                                ' before the members are written again. These removals are not
                                ' recorded in DeletedTagGroups.
                                If (radTotalRefersh.Checked = True) Then
                                    selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", GroupPreset))

                                    For Each Row In selectedRows
                                        dsTagList.Tables("TAG").Rows.Remove(Row)
                                    Next


                                    selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", GroupStream))

                                    For Each Row In selectedRows
                                        dsTagList.Tables("TAG").Rows.Remove(Row)
                                    Next
                                    selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", GroupFinal))

                                    For Each Row In selectedRows
                                        dsTagList.Tables("TAG").Rows.Remove(Row)
                                    Next
                                    selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", GroupInfo))

                                    For Each Row In selectedRows
                                        dsTagList.Tables("TAG").Rows.Remove(Row)
                                    Next
                                End If

                                ' The members are the COMMENT lines right after the TAG line, so a
                                ' next line must exist. On the last line of the file, or before a
                                ' blank line, the read or the indexing throws and the branch Catch
                                ' shows its message.
                                Dim NewLineIndex As Integer = ln + 1
                                Dim newLine As String() = ParseCSVLine(lines(NewLineIndex))

                                ' Consumes COMMENT rows whose Name equals the tag name, ignoring
                                ' case, and stops at the first other row. For "TAG,Main,VF1,,DSVF"
                                ' followed by "COMMENT,Main,VF1,Speed,,VF1.Stream[0]", it writes
                                ' the tag "Program:Main.VF1.Stream[0]" in VF1_STREAM with Alias
                                ' "Speed". When the block runs to the end of the file, the read
                                ' past the last line throws into the branch Catch after the
                                ' members are written.
                                While ((newLine(LOGIX_CSV_COLUMNS.Type).Equals("COMMENT", StringComparison.CurrentCultureIgnoreCase)) AndAlso newLine(LOGIX_CSV_COLUMNS.Name).Equals(csvRowTagName, StringComparison.CurrentCultureIgnoreCase))
                                    Dim programName As String = newLine(LOGIX_CSV_COLUMNS.Scope)
                                    ' A blank Scope leaves the name controller-scoped with no
                                    ' prefix. IIf evaluates both arms, which has no effect here
                                    ' because neither arm has side effects.
                                    Dim AliasFullName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & newLine(LOGIX_CSV_COLUMNS.Specifier)
                                    ' Select compares names ignoring case by default, so an
                                    ' existing "vf1.stream[0]" is found. The next steps rename it
                                    ' to the casing in the file, and the diff then lists it as a
                                    ' case change.
                                    Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", AliasFullName))
                                    Dim GroupSelected As String 'Re-Map back to New Group Names.

                                    ' A member such as "VF1.Status" matches none of the four
                                    ' patterns and is stored with an empty GroupName.
                                    If (presetArrayRegex.IsMatch(AliasFullName)) Then
                                        GroupSelected = GroupPreset
                                    ElseIf (streamArrayRegex.IsMatch(AliasFullName)) Then
                                        GroupSelected = GroupStream
                                    ElseIf (finalArrayRegex.IsMatch(AliasFullName)) Then
                                        GroupSelected = GroupFinal
                                    ElseIf (infoArrayRegex.IsMatch(AliasFullName)) Then
                                        GroupSelected = GroupInfo
                                    Else
                                        GroupSelected = ""
                                    End If

                                    ' The pattern used in every branch: reuse the first row with
                                    ' the same name or make a new one, set its fields, and add a
                                    ' new row to the table only after its fields are filled.
                                    Dim tagItem As DataRow = Nothing
                                    Dim tagItemAdd As Boolean = False

                                    If (selectedTagRows.Length = 0) Then
                                        tagItem = dsTagList.Tables("TAG").NewRow
                                        tagItemAdd = True
                                    Else
                                        tagItem = selectedTagRows(0)
                                    End If
                                    With tagItem
                                        .SetField("Name", AliasFullName)
                                        .SetField("GroupName", GroupSelected)
                                        .SetField("Source", "")
                                        ' Every member of these data types is stored as Real,
                                        ' whatever its type in the controller. BitPos is set to 0
                                        ' everywhere in this importer.
                                        .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Real))
                                        .SetField("BitPos", 0)
                                        Try
                                            ' An empty Description leaves any alias the row
                                            ' already had. The inner Catch drops errors from this
                                            ' one field, so the member is still written.
                                            Dim aliasName As String = String.Format("{0}", newLine(LOGIX_CSV_COLUMNS.Description))
                                            If Not (String.IsNullOrEmpty(aliasName)) Then
                                                .SetField("Alias", aliasName)
                                            End If
                                        Catch exAlias As Exception

                                        End Try
                                    End With
                                    If tagItemAdd Then
                                        dsTagList.Tables("TAG").Rows.Add(tagItem)
                                    End If

                                    NewLineIndex = NewLineIndex + 1
                                    newLine = ParseCSVLine(lines(NewLineIndex))
                                End While


                            Catch ex As Exception
                                ' The message names the exception. The main loop continues with
                                ' the next line, and groups and tags written before the failure
                                ' stay.
                                MsgBox("Something went horrible wrong importing." & vbNewLine & "Ex: " & ex.Message)
                            End Try
                            'End of Custom Datatype (UDT) Import 'DS_ARRAY, DSPF, DSVF, DSArray(HC)
                        ElseIf IODataTypes.Contains(csvRow(LOGIX_CSV_COLUMNS.DataType)) Then
                            ' Any error in this branch is dropped by its empty Catch, and the main
                            ' loop continues without a message.
                            Try
                                ' The group takes the tag's own name, and its designator is the
                                ' name with a trailing dot: "StnIO" and "StnIO.".
                                Dim groupName As String = String.Format("{0}", csvRow(LOGIX_CSV_COLUMNS.Name))
                                Dim csvRowTagName As String = csvRow(LOGIX_CSV_COLUMNS.Name)
                                Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}' OR Designator = '{1}.' ", groupName, csvRow(LOGIX_CSV_COLUMNS.Name)))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", groupName)
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    newGroup.SetField("PollFrequency", 1000)
                                    newGroup.SetField("Designator", String.Format("{0}.", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    groupName = selectedRows(0)("GroupName")
                                End If


                                ' In total-refresh mode each group is cleared once per import, as
                                ' DeletedTagGroups records.
                                If (radTotalRefersh.Checked = True) Then
                                    If Not (DeletedTagGroups.Contains(groupName)) Then
                                        selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", groupName))

                                        For Each Row In selectedRows
                                            dsTagList.Tables("TAG").Rows.Remove(Row)
                                        Next
                                        DeletedTagGroups.Add(groupName)
                                    End If
                                End If

                                ' These bits are generated rather than read from COMMENT rows, so
                                ' this branch reads no further lines.
                                Dim programName As String = csvRow(LOGIX_CSV_COLUMNS.Scope)

                                ' Words run from 1 to IOInputWordsUD and bits from 0 to
                                ' IOWordSizeUD − 1. With 2 words of 16 bits in scope "Main", this
                                ' makes 32 Bool tags from
                                ' "Program:Main.StnIO.InputStatusWord01.00" to
                                ' "…InputStatusWord02.15". That is exactly the pattern
                                ' DisplayDialog reads back as 2 words of size 16. A word size of 0
                                ' makes the inner loop empty.
                                For x As Integer = 1 To CInt(IOInputWordsUD.Value)

                                    For z As Integer = 0 To CInt(IOWordSizeUD.Value - 1)
                                        ' PadLeft(2) keeps each field at two digits only up to 99.
                                        ' From 100 on a field has three digits, and DisplayDialog,
                                        ' which reads fixed two-character slices, would no longer
                                        ' recover the same numbers.
                                        Dim TagName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & csvRowTagName & ".InputStatusWord" & x.ToString.PadLeft(2, "0"c) & "." & z.ToString.PadLeft(2, "0"c)


                                        Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", TagName))
                                        Dim GroupSelected As String = groupName

                                        Dim tagItem As DataRow = Nothing
                                        Dim tagItemAdd As Boolean = False

                                        If (selectedTagRows.Length = 0) Then
                                            tagItem = dsTagList.Tables("TAG").NewRow
                                            tagItemAdd = True
                                        Else
                                            tagItem = selectedTagRows(0)
                                        End If
                                        With tagItem
                                            .SetField("Name", TagName)
                                            .SetField("GroupName", GroupSelected)
                                            .SetField("Source", "")
                                            .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Bool))
                                            .SetField("BitPos", 0)
                                        End With
                                        If tagItemAdd Then
                                            dsTagList.Tables("TAG").Rows.Add(tagItem)
                                        End If
                                    Next
                                Next


                                ' Output words follow the same rule with IOOutputWordsUD and go
                                ' into the same group.
                                For x As Integer = 1 To CInt(IOOutputWordsUD.Value)

                                    For z As Integer = 0 To CInt(IOWordSizeUD.Value - 1)
                                        Dim TagName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & csvRowTagName & ".OutputStatusWord" & x.ToString.PadLeft(2, "0"c) & "." & z.ToString.PadLeft(2, "0"c)


                                        Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", TagName))
                                        Dim GroupSelected As String = groupName

                                        Dim tagItem As DataRow = Nothing
                                        Dim tagItemAdd As Boolean = False

                                        If (selectedTagRows.Length = 0) Then
                                            tagItem = dsTagList.Tables("TAG").NewRow
                                            tagItemAdd = True
                                        Else
                                            tagItem = selectedTagRows(0)
                                        End If
                                        With tagItem
                                            .SetField("Name", TagName)
                                            .SetField("GroupName", GroupSelected)
                                            .SetField("Source", "")
                                            .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Bool))
                                            .SetField("BitPos", 0)
                                        End With
                                        If tagItemAdd Then
                                            dsTagList.Tables("TAG").Rows.Add(tagItem)
                                        End If
                                    Next
                                Next

                                ' Force words are generated only while the box is checked: one per
                                ' output word, with the same word size, named BeltadorForceWord.
                                ' These are the names DisplayDialog searches for when it decides
                                ' whether to clear the box.
                                If IOForceCB.Checked = True Then
                                    For x As Integer = 1 To CInt(IOOutputWordsUD.Value)

                                        For z As Integer = 0 To CInt(IOWordSizeUD.Value - 1)
                                            Dim TagName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & csvRowTagName & ".BeltadorForceWord" & x.ToString.PadLeft(2, "0"c) & "." & z.ToString.PadLeft(2, "0"c)


                                            Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", TagName))
                                            Dim GroupSelected As String = groupName

                                            Dim tagItem As DataRow = Nothing
                                            Dim tagItemAdd As Boolean = False

                                            If (selectedTagRows.Length = 0) Then
                                                tagItem = dsTagList.Tables("TAG").NewRow
                                                tagItemAdd = True
                                            Else
                                                tagItem = selectedTagRows(0)
                                            End If
                                            With tagItem
                                                .SetField("Name", TagName)
                                                .SetField("GroupName", GroupSelected)
                                                .SetField("Source", "")
                                                .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Bool))
                                                .SetField("BitPos", 0)
                                            End With
                                            If tagItemAdd Then
                                                dsTagList.Tables("TAG").Rows.Add(tagItem)
                                            End If
                                        Next
                                    Next
                                End If

                            Catch ex As Exception

                            End Try

                        ElseIf SystemCustomDataTypes.Contains(csvRow(LOGIX_CSV_COLUMNS.DataType)) Then
                            'DS_System_Data_Array
                            'DSSystem
                            Try
                                ' The system branch keeps one read position across all six
                                ' suffixes, and each pass starts where the previous one stopped.
                                ' Members must therefore appear in SystemArrayNames order: ALL,
                                ' CHARGE, LEAKTEST, RUNTEST, EVAC, then CALIBRATION. A suffix
                                ' whose members come out of order ends its pass at once, and those
                                ' rows are not imported.
                                Dim LineCount As Integer = ln + 1

                                ' The same patterns as SystemArrayRegexes, built locally for each
                                ' system row.
                                Dim localArrayRegex As New List(Of System.Text.RegularExpressions.Regex)

                                For Each s In SystemArrayNames
                                    localArrayRegex.Add(New System.Text.RegularExpressions.Regex(String.Format("\.{0}\[\d+\]", s), System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled))
                                Next

                                ' Each pass creates or reuses the group for one suffix and records
                                ' its designator as parseable. Tag "Sys1" gives "Sys1_CHARGE",
                                ' with designator "Sys1.CHARGE" and polled at 1000.
                                For Each s In SystemArrayNames

                                    'Determine the Group Names for this UDT Tags Components
                                    Dim groupName As String = String.Format("{0}_{1}", csvRow(LOGIX_CSV_COLUMNS.Name), s)
                                    Dim groupPrefixName As String = csvRow(LOGIX_CSV_COLUMNS.Name)
                                    'Make sure we don't prompt for something as unparseable and deal with it as not to bother the user.

                                    If Not parseableDesignators.Contains(String.Format("{0}.{1}", csvRow(LOGIX_CSV_COLUMNS.Name), s)) Then
                                        parseableDesignators.Add(String.Format("{0}.{1}", csvRow(LOGIX_CSV_COLUMNS.Name), s))
                                    End If

                                    Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}' OR Designator = '{1}.{2}' ", groupName, csvRow(LOGIX_CSV_COLUMNS.Name), s))
                                    If (selectedRows.Length < 1) Then
                                        Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                        newGroup.SetField("GroupName", groupName)
                                        newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                        newGroup.SetField("PollFrequency", 1000)
                                        newGroup.SetField("Designator", String.Format("{0}.{1}", csvRow(LOGIX_CSV_COLUMNS.Name), s))
                                        dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                        GroupCreationCount += 1
                                    Else
                                        groupName = selectedRows(0)("GroupName")
                                    End If

                                    If (radTotalRefersh.Checked = True) Then
                                        If Not (DeletedTagGroups.Contains(groupName)) Then
                                            selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", groupName))
                                            For Each Row In selectedRows
                                                dsTagList.Tables("TAG").Rows.Remove(Row)
                                            Next
                                            DeletedTagGroups.Add(groupName)
                                        End If
                                    End If


                                    ' Reading at the shared position throws once it is past the
                                    ' end of the file. The branch Catch then reports it, and the
                                    ' tags written by earlier passes stay.
                                    Dim newLine As String() = ParseCSVLine(lines(LineCount))
                                    ' The member prefix comes from the group name after any reuse,
                                    ' with every underscore turned into a dot. "Sys1_CHARGE" gives
                                    ' "Sys1.CHARGE", matched ignoring case against the Specifier,
                                    ' and a tag named "Sys_1" would give "Sys.1.CHARGE".
                                    Dim newLineArrayName As String = Replace(groupName, "_", ".") 'Use the first line to determine Array Name.

                                    'Burn the comments until we hit the end of this UDT definition.
                                    While ((newLine(LOGIX_CSV_COLUMNS.Type).Equals("COMMENT", StringComparison.CurrentCultureIgnoreCase) AndAlso newLine(LOGIX_CSV_COLUMNS.Name).Equals(groupPrefixName, StringComparison.CurrentCultureIgnoreCase)) AndAlso newLine(LOGIX_CSV_COLUMNS.Specifier).StartsWith(newLineArrayName, StringComparison.CurrentCultureIgnoreCase))
                                        Dim programName As String = newLine(LOGIX_CSV_COLUMNS.Scope)
                                        Dim AliasFullName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & newLine(LOGIX_CSV_COLUMNS.Specifier)
                                        Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", AliasFullName))
                                        Dim GroupSelected As String = ""


                                        ' A member is filed under this pass's group when its name
                                        ' matches any of the six ".<NAME>[n]" patterns; the prefix
                                        ' test has already limited members to this suffix. A
                                        ' member with no index, such as "Sys1.ALL.Count", is
                                        ' stored with an empty GroupName.
                                        For Each streamDataTypeArrayName In localArrayRegex
                                            If (streamDataTypeArrayName.IsMatch(AliasFullName)) Then
                                                GroupSelected = groupName
                                                Exit For
                                            End If
                                        Next

                                        Dim tagItem As DataRow = Nothing
                                        Dim tagItemAdd As Boolean = False

                                        If (selectedTagRows.Length = 0) Then
                                            tagItem = dsTagList.Tables("TAG").NewRow
                                            tagItemAdd = True
                                        Else
                                            tagItem = selectedTagRows(0)
                                        End If
                                        With tagItem
                                            .SetField("Name", AliasFullName)
                                            .SetField("GroupName", GroupSelected)
                                            .SetField("Source", "")
                                            .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Real))
                                            .SetField("BitPos", 0)
                                        End With
                                        If tagItemAdd Then
                                            dsTagList.Tables("TAG").Rows.Add(tagItem)
                                        End If
                                        LineCount = LineCount + 1
                                        newLine = ParseCSVLine(lines(LineCount))
                                    End While
                                Next


                            Catch ex As Exception
                                MsgBox("Something went horrible wrong importing." & vbNewLine & "Ex: " & ex.Message)
                            End Try
                            'End of Custom DataArray (UDT) Import

                        ElseIf localIORegex.IsMatch(csvRow(LOGIX_CSV_COLUMNS.Name)) Then
                            'Local I/O card: the slot number precedes the I/O Designator (I or O)
                            Dim LineCount As Integer = ln + 1
                            ' Handles a TAG row whose Name is a local I/O address. Splitting
                            ' "Local:3:I" on colons gives "Local", "3" and "I". The slot part is
                            ' not used, so every slot of one direction shares a group.
                            Dim localIOComponents As String() = csvRow(LOGIX_CSV_COLUMNS.Name).Split(":"c)
                            ' Part 2 is compared case-sensitively. "I" gives "Local_Input" and "O"
                            ' gives "Local_Output", while a lower-case "i", which the
                            ' case-insensitive regex accepts, gives "Local_Unknown".
                            Dim groupName As String = String.Format("{0}_{1}", localIOComponents(0), If(localIOComponents(2).Equals("I"), "Input", If(localIOComponents(2).Equals("O"), "Output", "Unknown")))
                            Dim tagPrefixName As String = csvRow(LOGIX_CSV_COLUMNS.Name) 'Tag Name
                            Dim tagDataType As String = csvRow(LOGIX_CSV_COLUMNS.DataType) 'Tag DataType

                            ' Only the group name is looked up here, and a new group gets an empty
                            ' Designator, so deferred aliases cannot reach it by designator.
                            Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}'", groupName))
                            If (selectedRows.Length < 1) Then
                                Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                newGroup.SetField("GroupName", groupName)
                                newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                newGroup.SetField("PollFrequency", 1000)
                                newGroup.SetField("Designator", "")
                                dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                GroupCreationCount += 1
                            Else
                                groupName = selectedRows(0)("GroupName")
                            End If


                            If (radTotalRefersh.Checked = True) Then
                                If Not (DeletedTagGroups.Contains(groupName)) Then
                                    selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", groupName))

                                    For Each Row In selectedRows
                                        dsTagList.Tables("TAG").Rows.Remove(Row)
                                    Next
                                    DeletedTagGroups.Add(groupName)
                                End If
                            End If

                            ' tagSize is the number of points the data type holds, and it sets how
                            ' many filler tags are made below. It is 16, 32 or 64 for INT, DINT or
                            ' LINT; otherwise it is the digits the size pattern finds in the type
                            ' name, or 0.
                            Dim tagSize As Integer = 0

                            Select Case tagDataType.ToUpper
                                Case "INT"
                                    tagSize = 16
                                Case "DINT"
                                    tagSize = 32
                                Case "LINT"
                                    tagSize = 64
                                Case Else
                                    'Small embedded I/O carries its point count in the data type name
                                    If SmallEmbededIODataTypeSizeRegex.IsMatch(tagDataType) Then
                                        ' TryParse leaves 0 when the capture is not a valid
                                        ' Integer, which switches the filler off.
                                        Integer.TryParse(SmallEmbededIODataTypeSizeRegex.Match(tagDataType).Groups(1).Value.ToString, tagSize)
                                    Else
                                        tagSize = 0
                                    End If
                            End Select

                            ' This read checks the bound and the Nothing result, so a block that
                            ' ends the file or reaches a blank line ends the loop without
                            ' throwing.
                            Dim newLine As String() = If(LineCount < lines.Length, ParseCSVLine(lines(LineCount)), Nothing)
                            ' Members are COMMENT rows for this exact Name whose Specifier starts
                            ' with part 0 of the address, such as "Local:3:I.Data.5" for "Local".
                            Dim newLineArrayName As String = localIOComponents(0)

                            'Burn the comments until we hit the end of this UDT definition.
                            Dim descCount As Integer = 0
                            ' This branch has no Try of its own. Any error here goes to the outer
                            ' Catch and ends the import, and the changes made so far are kept.
                            While (newLine IsNot Nothing AndAlso (newLine(LOGIX_CSV_COLUMNS.Type).Equals("COMMENT", StringComparison.CurrentCultureIgnoreCase) AndAlso newLine(LOGIX_CSV_COLUMNS.Name).Equals(tagPrefixName, StringComparison.CurrentCultureIgnoreCase)) AndAlso newLine(LOGIX_CSV_COLUMNS.Specifier).StartsWith(newLineArrayName, StringComparison.CurrentCultureIgnoreCase))
                                ' Counts the points the file describes; it is compared with
                                ' tagSize after the loop.
                                descCount += 1

                                Dim programName As String = newLine(LOGIX_CSV_COLUMNS.Scope)
                                Dim AliasFullName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & newLine(LOGIX_CSV_COLUMNS.Specifier)
                                Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", AliasFullName))
                                Dim GroupSelected As String = groupName

                                Dim tagItem As DataRow = Nothing
                                Dim tagItemAdd As Boolean = False

                                If (selectedTagRows.Length = 0) Then
                                    tagItem = dsTagList.Tables("TAG").NewRow
                                    tagItemAdd = True
                                Else
                                    tagItem = selectedTagRows(0)
                                End If
                                With tagItem
                                    .SetField("Name", AliasFullName)
                                    .SetField("GroupName", GroupSelected)
                                    .SetField("Source", "")
                                    .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Bool))
                                    .SetField("BitPos", 0)
                                    ' Each described point becomes a Bool whose Alias is its
                                    ' Description, with every "$N" replaced by " - ".
                                    .SetField("Alias", newLine(LOGIX_CSV_COLUMNS.Description).Replace("$N", " - "))
                                End With
                                If tagItemAdd Then
                                    dsTagList.Tables("TAG").Rows.Add(tagItem)
                                End If
                                LineCount = LineCount + 1
                                newLine = If(LineCount < lines.Length, ParseCSVLine(lines(LineCount)), Nothing)
                            End While

                            ' When the file describes fewer points than the type holds, every
                            ' point from 0 to tagSize − 1 is upserted, not only the missing ones.
                            ' For an INT with 5 described points this gives the 16 names
                            ' "Local:3:I.DATA.0" to "Local:3:I.DATA.15". A name that equals a
                            ' described point's name, ignoring case, updates that row and keeps
                            ' its Alias, since no Alias is set here.
                            If (descCount < tagSize) Then
                                For i = 0 To tagSize - 1
                                    Dim tagItemName As String = ""
                                    ' For types with the small embedded prefix, point i is named
                                    ' ".PT<ii>.DATA" with two digits, so point 3 is "…PT03.DATA".
                                    ' Other types use ".DATA.<i>", so point 3 is "…DATA.3". A
                                    ' non-blank Scope adds the Program: prefix.
                                    If (tagDataType.StartsWith(SmallEmbededIODataTypePrefix, StringComparison.CurrentCultureIgnoreCase)) Then
                                        tagItemName = IIf(Not String.IsNullOrWhiteSpace(csvRow(LOGIX_CSV_COLUMNS.Scope)), String.Format("Program:{0}.", csvRow(LOGIX_CSV_COLUMNS.Scope)), "") & csvRow(LOGIX_CSV_COLUMNS.Name) & String.Format(".PT{0}.DATA", i.ToString("00"))
                                    Else
                                        tagItemName = IIf(Not String.IsNullOrWhiteSpace(csvRow(LOGIX_CSV_COLUMNS.Scope)), String.Format("Program:{0}.", csvRow(LOGIX_CSV_COLUMNS.Scope)), "") & csvRow(LOGIX_CSV_COLUMNS.Name) & String.Format(".DATA.{0}", i)
                                    End If

                                    Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", tagItemName))
                                    Dim GroupSelected As String = groupName

                                    Dim tagItem As DataRow = Nothing
                                    Dim tagItemAdd As Boolean = False

                                    If (selectedTagRows.Length = 0) Then
                                        tagItem = dsTagList.Tables("TAG").NewRow
                                        tagItemAdd = True
                                    Else
                                        tagItem = selectedTagRows(0)
                                    End If
                                    With tagItem
                                        .SetField("Name", tagItemName)
                                        .SetField("GroupName", GroupSelected)
                                        .SetField("Source", "")
                                        .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Bool))
                                        .SetField("BitPos", 0)
                                    End With
                                    If tagItemAdd Then
                                        dsTagList.Tables("TAG").Rows.Add(tagItem)
                                    End If
                                Next
                            End If

                        ElseIf AnalogIODataTypeRegex.IsMatch(csvRow(LOGIX_CSV_COLUMNS.DataType)) Then
                            ' Errors in this branch show a message naming the analog branch, and
                            ' the main loop continues.
                            Try
                                Dim LineCount As Integer = ln + 1

                                'Determine the Group Names for this UDT Tags Components
                                Dim groupName As String = String.Format("{0}", csvRow(LOGIX_CSV_COLUMNS.Name))
                                ' The group, its designator and the member prefix are all the
                                ' tag's own name, and a new group is polled at 250.
                                Dim groupPrefixName As String = csvRow(LOGIX_CSV_COLUMNS.Name)

                                'Make sure we don't prompt for something as unparseable and deal with it as not to bother the user.

                                If Not parseableDesignators.Contains(String.Format("{0}", csvRow(LOGIX_CSV_COLUMNS.Name))) Then
                                    parseableDesignators.Add(String.Format("{0}", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                End If

                                Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}' OR Designator = '{1}' ", groupName, csvRow(LOGIX_CSV_COLUMNS.Name)))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", groupName)
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    newGroup.SetField("PollFrequency", 250)
                                    newGroup.SetField("Designator", String.Format("{0}", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    groupName = selectedRows(0)("GroupName")
                                End If

                                If (radTotalRefersh.Checked = True) Then
                                    If Not (DeletedTagGroups.Contains(groupName)) Then
                                        selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", groupName))
                                        For Each Row In selectedRows
                                            dsTagList.Tables("TAG").Rows.Remove(Row)
                                        Next
                                        DeletedTagGroups.Add(groupName)
                                    End If
                                End If

                                Dim tagNameMatch As New System.Text.RegularExpressions.Regex(String.Format("{0}\[\d+\]", csvRow(LOGIX_CSV_COLUMNS.Name)), System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)

                                ' This read is not bounds-checked, so a member block that ends the
                                ' file throws into the branch Catch after its tags are written.
                                Dim newLine As String() = ParseCSVLine(lines(LineCount))
                                ' Uses the group name after reuse. If an existing group was found
                                ' by designator under a different name, the members must start
                                ' with that group's name instead.
                                Dim newLineArrayName As String = groupName

                                'Burn the comments until we hit the end of this UDT definition.
                                While ((newLine(LOGIX_CSV_COLUMNS.Type).Equals("COMMENT", StringComparison.CurrentCultureIgnoreCase) AndAlso newLine(LOGIX_CSV_COLUMNS.Name).Equals(groupPrefixName, StringComparison.CurrentCultureIgnoreCase)) AndAlso newLine(LOGIX_CSV_COLUMNS.Specifier).StartsWith(newLineArrayName, StringComparison.CurrentCultureIgnoreCase))
                                    ' Each member row expands to one tag per AnalogIORegisters
                                    ' entry. Specifier "AI[2]" with Description "Oven Temp" gives
                                    ' "AI[2].Scaled" with Alias "Oven Temp.Scaled", and so on
                                    ' through SensorFail. An empty Description gives aliases such
                                    ' as ".Scaled".
                                    Dim programName As String = newLine(LOGIX_CSV_COLUMNS.Scope)

                                    For Each analogRegister In AnalogIORegisters
                                        'Build the full alias and add the Analog In Register Name
                                        Dim AliasFullName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & newLine(LOGIX_CSV_COLUMNS.Specifier) & String.Format(".{0}", analogRegister.Key)
                                        Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", AliasFullName))
                                        Dim GroupSelected As String = groupName

                                        Dim tagItem As DataRow = Nothing
                                        Dim tagItemAdd As Boolean = False

                                        If (selectedTagRows.Length = 0) Then
                                            tagItem = dsTagList.Tables("TAG").NewRow
                                            tagItemAdd = True
                                        Else
                                            tagItem = selectedTagRows(0)
                                        End If
                                        With tagItem
                                            .SetField("Name", AliasFullName)
                                            .SetField("GroupName", GroupSelected)
                                            .SetField("Source", "")
                                            ' The tag type comes from the table, so Status is Int,
                                            ' SensorFail is Bool and the rest are Real.
                                            .SetField("TagType", CInt(analogRegister.Value))
                                            .SetField("BitPos", 0)
                                            .SetField("Alias", String.Format("{0}.{1}", newLine(LOGIX_CSV_COLUMNS.Description), analogRegister.Key))
                                        End With
                                        If tagItemAdd Then
                                            dsTagList.Tables("TAG").Rows.Add(tagItem)
                                        End If
                                    Next

                                    LineCount = LineCount + 1
                                    newLine = ParseCSVLine(lines(LineCount))
                                End While
                            Catch ex As Exception
                                MsgBox("Something went horrible wrong importing Analog Input UDT." & vbNewLine & "Ex: " & ex.Message)
                            End Try

                        ElseIf AnalogIODataTypeRegex2.IsMatch(csvRow(LOGIX_CSV_COLUMNS.DataType)) Then
                            ' Same flow as the udtANLG_IN branch, using the eight members of
                            ' AnalogIORegisters2.
                            Try
                                Dim LineCount As Integer = ln + 1

                                'Determine the Group Names for this UDT Tags Components
                                Dim groupName As String = String.Format("{0}", csvRow(LOGIX_CSV_COLUMNS.Name))
                                Dim groupPrefixName As String = csvRow(LOGIX_CSV_COLUMNS.Name)

                                'Make sure we don't prompt for something as unparseable and deal with it as not to bother the user.

                                If Not parseableDesignators.Contains(String.Format("{0}", csvRow(LOGIX_CSV_COLUMNS.Name))) Then
                                    parseableDesignators.Add(String.Format("{0}", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                End If

                                Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}' OR Designator = '{1}' ", groupName, csvRow(LOGIX_CSV_COLUMNS.Name)))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", groupName)
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    newGroup.SetField("PollFrequency", 250)
                                    newGroup.SetField("Designator", String.Format("{0}", csvRow(LOGIX_CSV_COLUMNS.Name)))
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    groupName = selectedRows(0)("GroupName")
                                End If

                                If (radTotalRefersh.Checked = True) Then
                                    If Not (DeletedTagGroups.Contains(groupName)) Then
                                        selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", groupName))
                                        For Each Row In selectedRows
                                            dsTagList.Tables("TAG").Rows.Remove(Row)
                                        Next
                                        DeletedTagGroups.Add(groupName)
                                    End If
                                End If

                                Dim tagNameMatch As New System.Text.RegularExpressions.Regex(String.Format("{0}\[\d+\]", csvRow(LOGIX_CSV_COLUMNS.Name)), System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)

                                Dim newLine As String() = ParseCSVLine(lines(LineCount))
                                Dim newLineArrayName As String = groupName

                                'Burn the comments until we hit the end of this UDT definition.
                                While ((newLine(LOGIX_CSV_COLUMNS.Type).Equals("COMMENT", StringComparison.CurrentCultureIgnoreCase) AndAlso newLine(LOGIX_CSV_COLUMNS.Name).Equals(groupPrefixName, StringComparison.CurrentCultureIgnoreCase)) AndAlso newLine(LOGIX_CSV_COLUMNS.Specifier).StartsWith(newLineArrayName, StringComparison.CurrentCultureIgnoreCase))
                                    Dim programName As String = newLine(LOGIX_CSV_COLUMNS.Scope)

                                    For Each analogRegister In AnalogIORegisters2
                                        'Build the full alias and add the Analog In Register Name
                                        Dim AliasFullName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & newLine(LOGIX_CSV_COLUMNS.Specifier) & String.Format(".{0}", analogRegister.Key)
                                        Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", AliasFullName))
                                        Dim GroupSelected As String = groupName

                                        Dim tagItem As DataRow = Nothing
                                        Dim tagItemAdd As Boolean = False

                                        If (selectedTagRows.Length = 0) Then
                                            tagItem = dsTagList.Tables("TAG").NewRow
                                            tagItemAdd = True
                                        Else
                                            tagItem = selectedTagRows(0)
                                        End If
                                        With tagItem
                                            .SetField("Name", AliasFullName)
                                            .SetField("GroupName", GroupSelected)
                                            .SetField("Source", "")
                                            .SetField("TagType", CInt(analogRegister.Value))
                                            .SetField("BitPos", 0)
                                            ' Replace runs on the finished "<Description>.<Key>"
                                            ' text, turning each "$N" into a single space.
                                            .SetField("Alias", String.Format("{0}.{1}", newLine(LOGIX_CSV_COLUMNS.Description), analogRegister.Key).Replace("$N", " "))
                                        End With
                                        If tagItemAdd Then
                                            dsTagList.Tables("TAG").Rows.Add(tagItem)
                                        End If
                                    Next

                                    LineCount = LineCount + 1
                                    newLine = ParseCSVLine(lines(LineCount))
                                End While
                            Catch ex As Exception
                                MsgBox("Something went horrible wrong importing Analog Input UDT." & vbNewLine & "Ex: " & ex.Message)
                            End Try

                        ElseIf SkipBitsRegex.IsMatch(csvRow(LOGIX_CSV_COLUMNS.Name)) Then
                            ' Handles skip-bit names. Errors show a message naming the skip bits,
                            ' and the main loop continues.
                            Try
                                Dim programName As String() = csvRow(LOGIX_CSV_COLUMNS.Name).Split(":"c)


                                ' Every skip-bit row goes to one fixed group named DSSwitch,
                                ' created with an empty Designator when it is absent. The
                                ' designator branch also finds a group by that name for names
                                ' starting with "DSSwitch", so both kinds of row can end up in the
                                ' same group.
                                Dim groupName As String = "DSSwitch"

                                ' Unlike the other branches, this one takes the tag name without a
                                ' Program: prefix even when Scope is set.
                                Dim tagName As String = csvRow(LOGIX_CSV_COLUMNS.Name)
                                Dim tagType As String = csvRow(LOGIX_CSV_COLUMNS.DataType)

                                Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}'", groupName))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", groupName)
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    newGroup.SetField("PollFrequency", 1000)
                                    newGroup.SetField("Designator", "")
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    groupName = selectedRows(0)("GroupName")
                                End If


                                If (radTotalRefersh.Checked = True) Then
                                    If Not (DeletedTagGroups.Contains(groupName)) Then
                                        selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", groupName))

                                        For Each Row In selectedRows
                                            dsTagList.Tables("TAG").Rows.Remove(Row)
                                        Next
                                        DeletedTagGroups.Add(groupName)
                                    End If
                                End If


                                ' INT, DINT and LINT hold 16, 32 and 64 bits. Any other type gives
                                ' 0, and then a single tag is written instead of bits.
                                Dim tagSize As Integer = 0
                                Dim descOrNameStr As String = tagType.ToUpper

                                Select Case descOrNameStr
                                    Case "INT"
                                        tagSize = 16
                                    Case "DINT"
                                        tagSize = 32
                                    Case "LINT"
                                        tagSize = 64
                                    Case Else
                                        tagSize = 0
                                End Select

                                ' For a DINT named "Stn1SkipBits1" this makes 32 rows,
                                ' "Stn1SkipBits1.0" to "Stn1SkipBits1.31", and no row for the
                                ' whole word. tagFound is True when the row is new and has to be
                                ' added.
                                If (tagSize > 0) Then

                                    For i = 0 To tagSize - 1
                                        Dim tagFound As Boolean = False
                                        Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}.{1}'", tagName, i))
                                        Dim tagItem As DataRow
                                        If (selectedTagRows.Length = 0) Then
                                            tagItem = dsTagList.Tables("TAG").NewRow
                                            tagFound = True
                                        Else
                                            tagItem = selectedTagRows(0)
                                        End If
                                        With tagItem
                                            .SetField("Name", String.Format("{0}.{1}", tagName, i))
                                            .SetField("GroupName", groupName)
                                            .SetField("Source", "")

                                            ' Each bit row takes the type of its container word.
                                            ' Only INT, DINT and LINT reach this loop, since
                                            ' tagSize is 0 for every other type, so the other
                                            ' cases cannot occur here.
                                            Select Case tagType.ToUpper
                                                Case "REAL"
                                                    tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Real
                                                Case "BOOL"
                                                    tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Bool
                                                Case "INT"
                                                    tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Int
                                                Case "DINT"
                                                    tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.DInt
                                                Case "LINT"
                                                    tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.LInt
                                                Case "STRING"
                                                    tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.STR
                                                Case Else
                                                    tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Raw
                                            End Select

                                            .SetField("BitPos", 0)
                                        End With
                                        If tagFound Then
                                            dsTagList.Tables("TAG").Rows.Add(tagItem)
                                        End If
                                    Next

                                Else
                                    ' Types other than INT, DINT and LINT give one tag named
                                    ' exactly as the row. REAL, BOOL, INT, DINT, LINT and STRING
                                    ' map to their tag types, and any other type maps to Raw.
                                    Dim tagFound As Boolean = False
                                    Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", tagName))
                                    Dim tagItem As DataRow
                                    If (selectedTagRows.Length = 0) Then
                                        tagItem = dsTagList.Tables("TAG").NewRow
                                        tagFound = True
                                    Else
                                        tagItem = selectedTagRows(0)
                                    End If
                                    With tagItem
                                        .SetField("Name", String.Format("{0}", tagName))
                                        .SetField("GroupName", groupName)
                                        .SetField("Source", "")

                                        Select Case tagType.ToUpper
                                            Case "REAL"
                                                tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Real
                                            Case "BOOL"
                                                tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Bool
                                            Case "INT"
                                                tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Int
                                            Case "DINT"
                                                tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.DInt
                                            Case "LINT"
                                                tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.LInt
                                            Case "STRING"
                                                tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.STR
                                            Case Else
                                                tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Raw
                                        End Select

                                        .SetField("BitPos", 0)
                                    End With
                                    If tagFound Then
                                        dsTagList.Tables("TAG").Rows.Add(tagItem)
                                    End If
                                End If


                            Catch ex As Exception
                                MsgBox(String.Format("Something went horrible wrong importing Skip Bit.{0} Ex: {1}", vbNewLine, ex.Message))
                            End Try

                        ElseIf IOMappedTagRegex.IsMatch(csvRow(LOGIX_CSV_COLUMNS.Name)) Then

                            ' Handles IO_ mapped names. Errors show a message naming mapped I/O,
                            ' and the main loop continues.
                            Try
                                Dim LineCount As Integer = ln + 1
                                ' All such rows share the fixed group MappedIO, created with an
                                ' empty Designator and polled at 1000.
                                Dim groupName As String = "MappedIO"

                                Dim tagName As String = csvRow(LOGIX_CSV_COLUMNS.Name)
                                Dim tagType As String = csvRow(LOGIX_CSV_COLUMNS.DataType)

                                Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}'", groupName))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", groupName)
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    newGroup.SetField("PollFrequency", 1000)
                                    newGroup.SetField("Designator", "")
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    groupName = selectedRows(0)("GroupName")
                                End If


                                If (radTotalRefersh.Checked = True) Then
                                    If Not (DeletedTagGroups.Contains(groupName)) Then
                                        selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", groupName))

                                        For Each Row In selectedRows
                                            dsTagList.Tables("TAG").Rows.Remove(Row)
                                        Next
                                        DeletedTagGroups.Add(groupName)
                                    End If
                                End If
                                Dim tagSize As Integer = 0
                                Dim descOrNameStr As String = tagType.ToUpper

                                Select Case descOrNameStr
                                    Case "INT"
                                        tagSize = 16
                                    Case "DINT"
                                        tagSize = 32
                                    Case "LINT"
                                        tagSize = 64
                                    Case Else
                                        tagSize = 0
                                End Select

                                ' Not bounds-checked: a member block at the end of the file throws
                                ' into the branch Catch once its tags are written.
                                Dim newLine As String() = ParseCSVLine(lines(LineCount))
                                ' Members are COMMENT rows with the same Name whose Specifier
                                ' starts with the full tag name, such as "IO_Valve_Cmd.0". Each
                                ' becomes a Bool, named with the Program: prefix when Scope is
                                ' set, with "$N" in its Description replaced by " - ".
                                Dim newLineArrayName As String = tagName

                                Dim descCount As Integer = 0

                                'Burn the comments until we hit the end of this UDT definition.
                                While ((newLine(LOGIX_CSV_COLUMNS.Type).Equals("COMMENT", StringComparison.CurrentCultureIgnoreCase) AndAlso newLine(LOGIX_CSV_COLUMNS.Name).Equals(tagName, StringComparison.CurrentCultureIgnoreCase)) AndAlso newLine(LOGIX_CSV_COLUMNS.Specifier).StartsWith(newLineArrayName, StringComparison.CurrentCultureIgnoreCase))
                                    descCount = descCount + 1

                                    Dim programName As String = newLine(LOGIX_CSV_COLUMNS.Scope)
                                    Dim AliasFullName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & newLine(LOGIX_CSV_COLUMNS.Specifier)
                                    Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", AliasFullName))
                                    Dim GroupSelected As String = groupName

                                    Dim tagItem As DataRow = Nothing
                                    Dim tagItemAdd As Boolean = False

                                    If (selectedTagRows.Length = 0) Then
                                        tagItem = dsTagList.Tables("TAG").NewRow
                                        tagItemAdd = True
                                    Else
                                        tagItem = selectedTagRows(0)
                                    End If
                                    With tagItem
                                        .SetField("Name", AliasFullName)
                                        .SetField("GroupName", GroupSelected)
                                        .SetField("Source", "")
                                        .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Bool))
                                        .SetField("BitPos", 0)
                                        .SetField("Alias", newLine(LOGIX_CSV_COLUMNS.Description).Replace("$N", " - "))
                                    End With
                                    If tagItemAdd Then
                                        dsTagList.Tables("TAG").Rows.Add(tagItem)
                                    End If
                                    LineCount = LineCount + 1
                                    newLine = ParseCSVLine(lines(LineCount))
                                End While


                                ' When fewer bits are described than the word holds, every bit
                                ' from "<Name>.0" to "<Name>.<size − 1>" is upserted as a Bool,
                                ' without a Program: prefix. A DINT with 4 described bits gives 32
                                ' names.
                                If (descCount < tagSize) Then
                                    'Parse the Mapping into IO_
                                    'Grab the databit after the mapped tag
                                    For i = 0 To tagSize - 1
                                        Dim bitName As String = String.Format("{0}.{1}", tagName, i)
                                        Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", bitName))
                                        Dim groupSelected As String = groupName

                                        Dim tagItem As DataRow = Nothing
                                        Dim tagItemAdd As Boolean = False

                                        If (selectedTagRows.Length = 0) Then
                                            tagItem = dsTagList.Tables("TAG").NewRow
                                            tagItemAdd = True
                                        Else
                                            tagItem = selectedTagRows(0)
                                        End If
                                        With tagItem
                                            .SetField("Name", bitName)
                                            .SetField("GroupName", groupSelected)
                                            .SetField("Source", "")
                                            .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Bool))
                                            .SetField("BitPos", 0)
                                        End With
                                        If tagItemAdd Then
                                            dsTagList.Tables("TAG").Rows.Add(tagItem)
                                        End If
                                    Next
                                End If


                            Catch ex As Exception
                                MsgBox(String.Format("Something went horrible wrong importing mapped IO tags.{0} Ex: {1}", vbNewLine, ex.Message))
                            End Try


                        Else
                            'Determine if we are a blank custom designated (Ex: SimpleFunction)
                            Dim designatorMatches = From desig As String In SystemDesignators.Union(ForceDesignators) Where csvRow(LOGIX_CSV_COLUMNS.Name).StartsWith(desig, StringComparison.CurrentCultureIgnoreCase) Select desig
                            If designatorMatches.Count > 0 Then
                                Dim groupCandidateName As String = designatorMatches(0)
                                ' Applies only to a designator that ends in an underscore, and
                                ' none of those listed above do.
                                If groupCandidateName.EndsWith("_"c) Then 'Trim Off Trailing Underscores
                                    groupCandidateName = groupCandidateName.Substring(0, groupCandidateName.Length - 1)
                                End If
                                Dim groupName As String = String.Format("{0}", groupCandidateName)

                                ' "Env", in any case, maps to the group PLC_Environment, while its
                                ' Designator stays "Env".
                                If groupCandidateName.ToUpper = "ENV" Then
                                    groupName = "PLC_Environment"
                                End If

                                Dim programName As String = csvRow(LOGIX_CSV_COLUMNS.Scope)
                                ' The tag keeps its own name, with the Program: prefix when Scope
                                ' is set, and becomes one tag in the designator's group.
                                Dim FullTagName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & csvRow(LOGIX_CSV_COLUMNS.Name)

                                ' Reuses a group that has the computed name or carries the
                                ' designator, so "Preset" tags join any group designated "Preset".
                                Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}' OR Designator = '{1}' ", groupName, groupCandidateName))
                                If (selectedRows.Length < 1) Then
                                    Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                    newGroup.SetField("GroupName", groupName)
                                    newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                    ' Groups whose designator contains STREAM in any case are
                                    ' polled at 250, and all others at 1000. Among the listed
                                    ' prefixes only "Stream" does.
                                    newGroup.SetField("PollFrequency", IIf(groupCandidateName.ToUpper.Contains("STREAM"), 250, 1000))
                                    newGroup.SetField("Designator", String.Format("{0}", groupCandidateName))
                                    dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                    GroupCreationCount += 1
                                Else
                                    groupName = selectedRows(0)("GroupName")
                                End If


                                Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", FullTagName))
                                Dim GroupSelected As String = groupName


                                Dim tagItem As DataRow = Nothing
                                Dim tagItemAdd As Boolean = False

                                If (selectedTagRows.Length = 0) Then
                                    tagItem = dsTagList.Tables("TAG").NewRow
                                    tagItemAdd = True
                                Else
                                    tagItem = selectedTagRows(0)
                                End If
                                With tagItem
                                    .SetField("Name", FullTagName)
                                    .SetField("GroupName", GroupSelected)
                                    .SetField("Source", "")
                                    ' REAL, BOOL, INT, DINT, LINT and STRING map to their tag
                                    ' types. Any other data type, user-defined ones included, is
                                    ' stored as Raw.
                                    Select Case csvRow(LOGIX_CSV_COLUMNS.DataType).ToUpper
                                        Case "REAL"
                                            tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Real
                                        Case "BOOL"
                                            tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Bool
                                        Case "INT"
                                            tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Int
                                        Case "DINT"
                                            tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.DInt
                                        Case "LINT"
                                            tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.LInt
                                        Case "STRING"
                                            tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.STR
                                        Case Else
                                            tagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Raw
                                    End Select
                                    .SetField("BitPos", 0)
                                End With
                                If tagItemAdd Then
                                    dsTagList.Tables("TAG").Rows.Add(tagItem)
                                End If


                                'Implications of adding a bool at [x].  This will alias the bool to a create Int/DInt/LInt that accesses the bits
                                If (From desig As String In ForceDesignators Where csvRow(LOGIX_CSV_COLUMNS.Name).StartsWith(desig, StringComparison.CurrentCultureIgnoreCase) Select desig).Count > 0 Then
                                    ' A name starting with DSForce or Service_Mode_Control whose
                                    ' word is INT, DINT or LINT also gets one tag per bit, each
                                    ' typed like the word and in the same group.
                                    ' "Program:P.DSForceMain" typed DINT adds
                                    ' "Program:P.DSForceMain.0" to "….31".
                                    Dim Force As Integer = 0

                                    Select Case csvRow(LOGIX_CSV_COLUMNS.DataType).ToUpper
                                        Case "INT"
                                            Force = 16
                                        Case "DINT"
                                            Force = 32
                                        Case "LINT"
                                            Force = 64
                                        Case Else
                                            Force = 0
                                    End Select

                                    ' tagItemAdd is reused from the word above and set again for
                                    ' each bit, True only when that bit row is new.
                                    For i = 0 To Force - 1

                                        Dim bitTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}.{1}'", FullTagName, i))
                                        Dim bitTagItem As DataRow

                                        If (bitTagRows.Length = 0) Then
                                            bitTagItem = dsTagList.Tables("TAG").NewRow
                                            tagItemAdd = True
                                        Else
                                            bitTagItem = bitTagRows(0)
                                            tagItemAdd = False
                                        End If
                                        With bitTagItem
                                            .SetField("Name", String.Format("{0}.{1}", FullTagName, i))
                                            .SetField("GroupName", GroupSelected)
                                            .SetField("Source", "")

                                            ' Only INT, DINT and LINT give a non-zero bit count,
                                            ' so only those three cases are reached here.
                                            Select Case csvRow(LOGIX_CSV_COLUMNS.DataType).ToUpper
                                                Case "REAL"
                                                    bitTagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Real
                                                Case "BOOL"
                                                    bitTagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Bool
                                                Case "INT"
                                                    bitTagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Int
                                                Case "DINT"
                                                    bitTagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.DInt
                                                Case "LINT"
                                                    bitTagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.LInt
                                                Case "STRING"
                                                    bitTagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.STR
                                                Case Else
                                                    bitTagItem("TagType") = AlveZa.Components.Tags.Tag.Tag_Type.Raw
                                            End Select

                                            .SetField("BitPos", 0)
                                        End With
                                        If tagItemAdd Then
                                            dsTagList.Tables("TAG").Rows.Add(bitTagItem)
                                        End If
                                    Next
                                End If
                            End If
                        End If

                    ' ALIAS rows are handled here only when their Name is a local I/O address.
                    ' Every other ALIAS line is kept in failedDesignators for the second pass.
                    Case "ALIAS"
                        'Special Case, if we have a local I/O, that is for an I/O card, we must parse this out manually as we're not handling them
                        'natively.
                        If (localIORegex.IsMatch(csvRow(LOGIX_CSV_COLUMNS.Name))) Then
                            'Attempt to Parse out the Local IO
                            'Assume that it's local, and in the slot number precedes the I/O Designator (I or O) (For now must assume that there are no extended reaches)
                            Dim LineCount As Integer = ln + 1
                            ' Builds the group and members exactly as the TAG local I/O branch
                            ' does, from the alias's Name and the COMMENT rows after it, with the
                            ' same bound and Nothing checks on each read.
                            Dim localIOComponents As String() = csvRow(LOGIX_CSV_COLUMNS.Name).Split(":"c)
                            'We don't need to determine the Slot, it's assumed that the module is defined. (Safest Bet)
                            Dim groupName As String = String.Format("{0}_{1}", localIOComponents(0), If(localIOComponents(2).Equals("I"), "Input", If(localIOComponents(2).Equals("O"), "Output", "Unknown")))
                            Dim tagPrefixName As String = csvRow(LOGIX_CSV_COLUMNS.Name) 'Tag Name
                            Dim tagDataType As String = csvRow(LOGIX_CSV_COLUMNS.DataType) 'Tag DataType

                            Dim selectedRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("GroupName = '{0}'", groupName))
                            If (selectedRows.Length < 1) Then
                                Dim newGroup As DataRow = dsTagGroup.Tables("TAGGROUP").NewRow
                                newGroup.SetField("GroupName", groupName)
                                newGroup.SetField("GroupSource", String.Format("PLC::{0}", loadBalancePLCs(GroupCreationCount Mod loadBalancePLCs.Count)("PLCName")))
                                newGroup.SetField("PollFrequency", 1000)
                                newGroup.SetField("Designator", "")
                                dsTagGroup.Tables("TAGGROUP").Rows.Add(newGroup)
                                GroupCreationCount += 1
                            Else
                                groupName = selectedRows(0)("GroupName")
                            End If


                            If (radTotalRefersh.Checked = True) Then
                                If Not (DeletedTagGroups.Contains(groupName)) Then
                                    selectedRows = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", groupName))

                                    For Each Row In selectedRows
                                        dsTagList.Tables("TAG").Rows.Remove(Row)
                                    Next
                                    DeletedTagGroups.Add(groupName)
                                End If
                            End If

                            Dim newLine As String() = If(LineCount < lines.Length, ParseCSVLine(lines(LineCount)), Nothing)
                            Dim newLineArrayName As String = localIOComponents(0)

                            'Burn the comments until we hit the end of this UDT definition.
                            Dim descCount As Integer = 0
                            While (newLine IsNot Nothing AndAlso (newLine(LOGIX_CSV_COLUMNS.Type).Equals("COMMENT", StringComparison.CurrentCultureIgnoreCase) AndAlso newLine(LOGIX_CSV_COLUMNS.Name).Equals(tagPrefixName, StringComparison.CurrentCultureIgnoreCase)) AndAlso newLine(LOGIX_CSV_COLUMNS.Specifier).StartsWith(newLineArrayName, StringComparison.CurrentCultureIgnoreCase))
                                descCount += 1

                                Dim programName As String = newLine(LOGIX_CSV_COLUMNS.Scope)
                                Dim AliasFullName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & newLine(LOGIX_CSV_COLUMNS.Specifier)
                                Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", AliasFullName))
                                Dim GroupSelected As String = groupName

                                Dim tagItem As DataRow = Nothing
                                Dim tagItemAdd As Boolean = False

                                If (selectedTagRows.Length = 0) Then
                                    tagItem = dsTagList.Tables("TAG").NewRow
                                    tagItemAdd = True
                                Else
                                    tagItem = selectedTagRows(0)
                                End If
                                With tagItem
                                    .SetField("Name", AliasFullName)
                                    .SetField("GroupName", GroupSelected)
                                    .SetField("Source", "")
                                    .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Bool))
                                    .SetField("BitPos", 0)
                                    .SetField("Alias", newLine(LOGIX_CSV_COLUMNS.Description).Replace("$N", " - "))
                                End With
                                If tagItemAdd Then
                                    dsTagList.Tables("TAG").Rows.Add(tagItem)
                                End If
                                LineCount = LineCount + 1
                                newLine = If(LineCount < lines.Length, ParseCSVLine(lines(LineCount)), Nothing)
                            End While

                            'descCount is the current last bit in the I/O Card Declared.
                            If (descCount < 16) Then 'We want to add any missing I/O at the end of the card, any missing IO in the Middle represent a code bug and wont' be compensated here.
                                ' This filler always assumes a 16-point card, whatever the data
                                ' type, and adds only the points from descCount to 15. With 10
                                ' described points it adds DATA.10 to DATA.15, or PT10.DATA to
                                ' PT15.DATA. Nothing is added when 16 or more are described.
                                For i = descCount To 15
                                    Dim tagItemName As String = ""
                                    If (tagDataType.StartsWith(SmallEmbededIODataTypePrefix, StringComparison.CurrentCultureIgnoreCase)) Then
                                        tagItemName = IIf(Not String.IsNullOrWhiteSpace(csvRow(LOGIX_CSV_COLUMNS.Scope)), String.Format("Program:{0}.", csvRow(LOGIX_CSV_COLUMNS.Scope)), "") & csvRow(LOGIX_CSV_COLUMNS.Name) & String.Format(".PT{0}.DATA", i.ToString("00"))
                                    Else
                                        tagItemName = IIf(Not String.IsNullOrWhiteSpace(csvRow(LOGIX_CSV_COLUMNS.Scope)), String.Format("Program:{0}.", csvRow(LOGIX_CSV_COLUMNS.Scope)), "") & csvRow(LOGIX_CSV_COLUMNS.Name) & String.Format(".DATA.{0}", i)
                                    End If

                                    Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", tagItemName))
                                    Dim GroupSelected As String = groupName

                                    Dim tagItem As DataRow = Nothing
                                    Dim tagItemAdd As Boolean = False

                                    If (selectedTagRows.Length = 0) Then
                                        tagItem = dsTagList.Tables("TAG").NewRow
                                        tagItemAdd = True
                                    Else
                                        tagItem = selectedTagRows(0)
                                    End If
                                    With tagItem
                                        .SetField("Name", tagItemName)
                                        .SetField("GroupName", GroupSelected)
                                        .SetField("Source", "")
                                        .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Bool))
                                        .SetField("BitPos", 0)
                                    End With
                                    If tagItemAdd Then
                                        dsTagList.Tables("TAG").Rows.Add(tagItem)
                                    End If
                                Next
                            End If
                        Else
                            ' The whole raw line is stored and parsed again in the second pass.
                            failedDesignators.Add(lines(ln))
                        End If
                End Select
            Next

                'Apply the aliases that could not be parsed directly.
                For Each failedLine As String In failedDesignators
                    ' Each deferred ALIAS line is handled in its own Try, so one bad line shows a
                    ' message and the rest are still applied.
                    Try
                        Dim aliasLine As String() = ParseCSVLine(failedLine)
                        ' The alias target is the Specifier, prefixed with "Program:<Scope>." when
                        ' Scope is set. With neither Scope nor Specifier there is nothing to
                        ' apply, and the line is skipped.
                        Dim aliasTagName As String = IIf(Not String.IsNullOrWhiteSpace(aliasLine(LOGIX_CSV_COLUMNS.Scope)), String.Format("Program:{0}.", aliasLine(LOGIX_CSV_COLUMNS.Scope)), "") & aliasLine(LOGIX_CSV_COLUMNS.Specifier)
                        If String.IsNullOrEmpty(aliasTagName) Then
                            Continue For
                        End If

                        Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", aliasTagName))
                        ' The designator is the Specifier up to its first "[", so "VF1.PRESET[4]"
                        ' gives "VF1.PRESET". A "[" at position 0, or none at all, keeps the whole
                        ' Specifier.
                        Dim arrayIndex As Integer = aliasLine(LOGIX_CSV_COLUMNS.Specifier).IndexOf("[")
                        Dim aliasDesignator As String = aliasLine(LOGIX_CSV_COLUMNS.Specifier)
                        If arrayIndex > 0 Then
                            aliasDesignator = aliasLine(LOGIX_CSV_COLUMNS.Specifier).Substring(0, arrayIndex)
                        End If

                        ' When the target tag exists, its Alias becomes the ALIAS row's Name.
                        ' "ALIAS,Main,PumpSpeed,,,VF1.Preset[2]" sets Alias "PumpSpeed" on
                        ' "Program:Main.VF1.Preset[2]".
                        If selectedTagRows.Count > 0 Then
                            selectedTagRows(0).SetField("Alias", aliasLine(LOGIX_CSV_COLUMNS.Name))
                        ElseIf parseableDesignators.Contains(aliasDesignator, StringComparer.CurrentCultureIgnoreCase) Then
                            ' A missing target is created only when its designator was set up by
                            ' this import. It becomes a Real tag with no Alias, in the group
                            ' carrying that designator, or with GroupName "Unknown" when no group
                            ' does; no such group is created. Targets under other designators are
                            ' left alone.
                            Dim programName As String = aliasLine(LOGIX_CSV_COLUMNS.Scope)
                            Dim AliasFullName As String = IIf(Not String.IsNullOrWhiteSpace(programName), String.Format("Program:{0}.", programName), "") & aliasLine(LOGIX_CSV_COLUMNS.Specifier)
                            Dim tagItem As DataRow
                            Dim GroupSelected As String
                            Dim groupRows As DataRow() = dsTagGroup.Tables("TAGGROUP").Select(String.Format("Designator = '{0}' ", aliasDesignator))
                            If (groupRows.Length > 0) Then
                                GroupSelected = groupRows(0)("GroupName")
                            Else
                                GroupSelected = "Unknown"
                            End If

                            Dim tagItemAdd As Boolean = False
                            If (selectedTagRows.Length = 0) Then
                                tagItem = dsTagList.Tables("TAG").NewRow
                                tagItemAdd = True
                            Else
                                tagItem = selectedTagRows(0)
                            End If
                            With tagItem
                                .SetField("Name", AliasFullName)
                                .SetField("GroupName", GroupSelected)
                                .SetField("Source", "")
                                .SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Real))
                                .SetField("BitPos", 0)
                            End With
                            If tagItemAdd Then
                                dsTagList.Tables("TAG").Rows.Add(tagItem)
                            End If
                        End If
                    Catch ex As Exception
                        ' The message shows the line, the error and its stack trace, and then the
                        ' next deferred line is tried.
                        MessageBox.Show(String.Format("Alias Processing Failed on line '{0}' - {1} - {2}", failedLine, ex.Message, ex.StackTrace))
                    End Try
                Next


            'Collapse down to only those groups that exist in tags.

            Try
                ' Removes every group, imported or not, that no TAG row names, such as a VF1_INFO
                ' group created for a tag without INFO members. Rows are collected first and
                ' removed afterwards, because removing them during the index walk would shift the
                ' rows still to be checked.
                Dim index As Integer = 0
                Dim removeList As New List(Of DataRow)
                While index < dsTagGroup.Tables("TAGGROUP").Rows.Count
                    Dim tRow As DataRow = dsTagGroup.Tables("TAGGROUP").Rows(index)
                    Dim rowValid As Boolean = dsTagList.Tables("TAG").Select(String.Format("GroupName = '{0}'", tRow("GroupName"))).Count > 0
                    If Not (rowValid) Then removeList.Add(tRow)
                    index += 1
                End While

                For Each row In removeList
                    dsTagGroup.Tables("TAGGROUP").Rows.Remove(row)
                Next
            Catch ex As Exception

            End Try

            'End of tag group collapse.

            Try
                'Replicate all Stream Tag Groups to Final Tag Groups, respectively.
                Dim toCreateStreamGroups As New List(Of DataRow)()

                'Get all streams
                For Each grp As String In parseableDesignators.Where(Function(x) x.Contains(".STREAM"))

                    ' For each designator containing ".STREAM" (case-sensitive), copies to FINAL
                    ' the tags whose GroupName equals that designator with dots turned into
                    ' underscores, so "VF1.STREAM" selects "VF1_STREAM". A reused STREAM group
                    ' with a different name does not match this text.
                    For Each stream As DataRow In dsTagList.Tables("TAG").AsEnumerable.Where(Function(x) x("GroupName").ToString().Equals(grp.Replace(".", "_")))
                        ' "Program:Main.VF1.Stream[3]" becomes "Program:Main.VF1.Final[3]". Only
                        ' the ".Stream" and ".STREAM" spellings are replaced, and the group
                        ' "VF1_STREAM" becomes "VF1_FINAL".
                        Dim streamTagName As String = stream("Name").ToString().Replace(".Stream", ".Final").Replace(".STREAM", ".FINAL")
                        Dim streamGroupName As String = stream("GroupName").Replace("_STREAM", "_FINAL")

                        Dim selectedTagRows As DataRow() = dsTagList.Tables("TAG").Select(String.Format("Name = '{0}'", streamTagName))
                        Dim tagItem As DataRow
                        Dim tagItemAdd As Boolean = False

                        ' Only missing FINAL tags are created, as Real with BitPos 0. An existing
                        ' FINAL tag is left unchanged, however it was made.
                        If (selectedTagRows.Length = 0) Then
                            tagItem = dsTagList.Tables("TAG").NewRow
                            tagItemAdd = True

                            'Name and groups don't change for streams/finals.
                            tagItem.SetField("Name", streamTagName)
                            tagItem.SetField("GroupName", streamGroupName)
                            tagItem.SetField("Source", "")
                            tagItem.SetField("TagType", CInt(AlveZa.Components.Tags.Tag.Tag_Type.Real))
                            tagItem.SetField("BitPos", 0)
                            ' The alias swaps Stream for Final in any case, so "Speed Stream"
                            ' becomes "Speed Final".
                            tagItem.SetField("Alias", System.Text.RegularExpressions.Regex.Replace(stream("Alias").ToString(), "Stream", "Final", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
                        End If

                        ' New rows are collected first and added after the walk, because adding to
                        ' the TAG table while AsEnumerable is enumerating it would invalidate the
                        ' enumeration.
                        If tagItemAdd Then toCreateStreamGroups.Add(tagItem)
                    Next
                Next

                For Each tag As DataRow In toCreateStreamGroups
                    dsTagList.Tables("TAG").Rows.Add(tag)
                Next

            Catch ex As Exception

            End Try

            'End of Creating Stream Tags

        Catch ex As Exception
            ' An error that escapes the branch Catches ends the import here. Later lines are not
            ' processed, and changes already made stay in the DataSets.
            MessageBox.Show(String.Format("Import Failed - {0} - {1}", ex.Message, ex.StackTrace))

        End Try

        Try
            ' Runs even after an import error, as long as the box is checked and both DataSets
            ' exist. Copy gives the diff its own snapshots of the new and old lists.
            If GenerateDiffCB.Checked AndAlso Not (cloneTagList Is Nothing) AndAlso Not (dsTagList Is Nothing) Then
                GenerateTagListDiff(dsTagList.Copy, cloneTagList.Copy)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Diff Generation Failed - {0} - {1}", ex.Message, ex.StackTrace))
        End Try


    End Sub

    ''' <summary>
    ''' Compares two tag lists by Name and writes the result through OutputTaglistDiffDocument.
    ''' Matching ignores case. New rows are names with no match in the old list, and removed rows
    ''' are old names with no match in the new one. A match whose names differ only in case is a
    ''' case change. A match whose Alias text differs, or is null on one side only, is an alias
    ''' change, so one name can appear as both.
    ''' </summary>
    Private Shared Sub GenerateTagListDiff(ByVal newTagList As DataSet, ByVal oldTagList As DataSet)
        ' One stopwatch runs through all phases, and each recorded value is its elapsed total, so
        ' the message shows cumulative times. Values of 40 and 55 mean the removal scan took 15.
        Dim TotalTimer As Diagnostics.Stopwatch = New Diagnostics.Stopwatch
        TotalTimer.Start()
        Dim newRows_Timespan As String = ""
        Dim removedRows_Timespan As String = ""
        Dim Doc_Timespan As String = ""

        Dim tempData As New DataSet

        ' The new and removed lists hold TAG rows, so their sheets show the TAG columns.
        Dim newRows As New List(Of DataRow)
        Dim removedRows As New List(Of DataRow)
        Dim caseChangedRows As New List(Of DataRow)
        Dim aliasChangedRows As New List(Of DataRow)

        ' Case and alias changes are written as rows of this four-column table holding the new and
        ' old name and alias, so their sheets show these four columns.
        Dim diffTable As New DataTable
        diffTable.Columns.Add("Name")
        diffTable.Columns.Add("Old Name")
        diffTable.Columns.Add("Alias")
        diffTable.Columns.Add("Old Alias")

        ''For Name Tracking Against the Tag DataTable
        Dim oldNameRowDict As New Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)
        ' Keys ignore case, so names that differ only in case share one key. When a name appears
        ' twice, the last row wins.
        Dim newNameRowDict As New Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)

        ' An error while loading either dictionary ends this step quietly, and the comparison runs
        ' on whatever was loaded.
        Try
            ''Load the Old Name Tracking Dictionary...
            For Each r As DataRow In oldTagList.Tables("TAG").Rows
                If (oldNameRowDict.ContainsKey(r("Name"))) Then
                    oldNameRowDict(r("Name")) = r
                Else
                    oldNameRowDict.Add(r("Name"), r)
                End If

            Next

            ''Load the New Name Tracking Dictionary...
            For Each r As DataRow In newTagList.Tables("TAG").Rows
                If (newNameRowDict.ContainsKey(r("Name"))) Then
                    newNameRowDict(r("Name")) = r
                Else
                    newNameRowDict.Add(r("Name"), r)
                End If

            Next
        Catch ex As Exception

        End Try
        ''For each row in the new tagDataTable, check if we have a name or case match based diff
        Try

            For Each r As DataRow In newTagList.Tables("TAG").Rows

                ' Holds at most one pair: the new row and the old row with the same name, ignoring
                ' case.
                Dim matchedNewRows As New List(Of Tuple(Of DataRow, DataRow)) 'Pattern is Newvalue,Oldvalue.

                If (oldNameRowDict.ContainsKey(r("Name"))) Then
                    matchedNewRows.Add(New Tuple(Of DataRow, DataRow)(r, oldNameRowDict(r("Name"))))
                End If

                If matchedNewRows.Count > 0 Then
                    'We have a matched row, check for the Alias Changing

                    If Not (matchedNewRows(0).Item1("Name").ToString.Equals(matchedNewRows(0).Item2("Name").ToString, StringComparison.CurrentCulture)) Then


                        ' With old "Pump.Run" and new "PUMP.RUN", the dictionary lookup matches
                        ' but the exact CurrentCulture comparison fails, so a row records both
                        ' spellings.
                        Dim newTagNameRow As DataRow = diffTable.NewRow
                        newTagNameRow.ItemArray = {matchedNewRows(0).Item1("Name").ToString, matchedNewRows(0).Item2("Name").ToString, matchedNewRows(0).Item1("Alias").ToString, matchedNewRows(0).Item2("Alias").ToString}
                        diffTable.Rows.Add(newTagNameRow)

                        caseChangedRows.Add(newTagNameRow)
                    End If

                    'We have an Alias Mismatch
                    If Not (IsDBNull(matchedNewRows(0).Item1("Alias")) OrElse IsDBNull(matchedNewRows(0).Item2("Alias"))) Then
                        ' When both aliases are present they are compared exactly under the
                        ' current culture, so a change of case alone also counts. When both are
                        ' null nothing is recorded.
                        If Not (matchedNewRows(0).Item1("Alias").ToString.Equals(matchedNewRows(0).Item2("Alias").ToString, StringComparison.CurrentCulture)) Then

                            Dim newAliasRow As DataRow = diffTable.NewRow
                            newAliasRow.ItemArray = {matchedNewRows(0).Item1("Name").ToString, matchedNewRows(0).Item2("Name").ToString, matchedNewRows(0).Item1("Alias").ToString, matchedNewRows(0).Item2("Alias").ToString}
                            diffTable.Rows.Add(newAliasRow)
                            aliasChangedRows.Add(newAliasRow)
                        End If
                        'We have an Alias Mismatch - NULL on ONe side only
                    ElseIf (IsDBNull(matchedNewRows(0).Item1("Alias")) AndAlso Not IsDBNull(matchedNewRows(0).Item2("Alias"))) OrElse (Not IsDBNull(matchedNewRows(0).Item1("Alias")) AndAlso IsDBNull(matchedNewRows(0).Item2("Alias"))) Then
                        ' Null on one side only. ToString of DBNull gives an empty string, so an
                        ' alias added where there was none shows an empty Old Alias.
                        Dim newAliasRow As DataRow = diffTable.NewRow
                        newAliasRow.ItemArray = {matchedNewRows(0).Item1("Name").ToString, matchedNewRows(0).Item2("Name").ToString, matchedNewRows(0).Item1("Alias").ToString, matchedNewRows(0).Item2("Alias").ToString}
                        diffTable.Rows.Add(newAliasRow)
                        aliasChangedRows.Add(newAliasRow)
                    End If

                Else
                    'We have a new row that has not been checked for caseratios. 
                    '     This row needs to just be a straight new row grab.
                    newRows.Add(r)
                End If

            Next

            newRows_Timespan = TotalTimer.ElapsedMilliseconds.ToString

            ''Find all rows that need to be deleted
            ''split into the old TagList, record all rows that have been removed and no longer exist in the new datavblie
            ''this table has now become the removed tag dataTable
            For Each r As DataRow In oldTagList.Tables("TAG").Rows

                ' Removed rows are old names with no new row of the same name, ignoring case, so a
                ' row that only changed case is not listed as removed.
                Dim matchedNewRows As New List(Of Tuple(Of DataRow, DataRow)) 'Pattern is Newvalue,Oldvalue.

                If (newNameRowDict.ContainsKey(r("Name"))) Then
                    matchedNewRows.Add(New Tuple(Of DataRow, DataRow)(newNameRowDict(r("Name")), r))
                End If

                If matchedNewRows.Count <= 0 Then
                    removedRows.Add(r)
                End If
            Next

            removedRows_Timespan = TotalTimer.ElapsedMilliseconds.ToString
        Catch ex As Exception

        End Try

        ' -The changed rows are recorded, and still exist in the tagList we have not removed them as the newTagList was copied from this tagList and these new rows are undone.
        Dim path As String = ""
        'Generate the document
        path = OutputTaglistDiffDocument(newRows:=newRows,
                                         removedRows:=removedRows,
                                         caseChangedRows:=caseChangedRows,
                                         aliasChangedRows:=aliasChangedRows)

        ' Taken after the spreadsheet is written, so it includes the document time.
        Doc_Timespan = TotalTimer.ElapsedMilliseconds.ToString


        TotalTimer.Stop()

        ' path holds the written document, because a failure to write it is passed to the caller.
        MsgBox(String.Format("Diff Document Generated @ {0} {1} New Rows = {2}ms {3} Remove Rows = {4}ms {5} Doc Generation = {6}ms",
                path,
                vbNewLine,
                newRows_Timespan,
                vbNewLine,
                removedRows_Timespan,
                vbNewLine,
                Doc_Timespan))
    End Sub

    ''' <summary>
    ''' Writes the four row lists to a new workbook in the process's current directory and returns
    ''' its path. The file name uses the sortable "s" date format with colons replaced by
    ''' underscores, which keeps the name free of a character Windows file names cannot contain. The
    ''' sheets come in the order New Rows, Removed Rows, Case Changed Rows and Alias Rows, with
    ''' SheetIds 1 to 4.
    ''' </summary>
    Private Shared Function OutputTaglistDiffDocument(ByVal newRows As List(Of DataRow), ByVal removedRows As List(Of DataRow), ByVal caseChangedRows As List(Of DataRow), ByVal aliasChangedRows As List(Of DataRow)) As String
        Dim path As String = System.IO.Path.Combine(Environment.CurrentDirectory, String.Format("TagDiff_{0}.xlsx", DateTime.Now.ToString("s").Replace(":", "_"))) 'To Support Network UNC Paths
        ' Using disposes the document when the block is left, also after an exception, which
        ' closes the file.
        Using diffDoc As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Create(path, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)

            'Add our Workbook Part
            Dim workbookpart As DocumentFormat.OpenXml.Packaging.WorkbookPart = diffDoc.AddWorkbookPart()
            ' The Workbook root must exist before the Sheets element can be appended to it.
            workbookpart.Workbook = New DocumentFormat.OpenXml.Spreadsheet.Workbook

            'Add Sheets
            Dim sheets As DocumentFormat.OpenXml.Spreadsheet.Sheets = diffDoc.WorkbookPart.Workbook.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Sheets)(New DocumentFormat.OpenXml.Spreadsheet.Sheets())
            ' Each SheetId must be unique within the workbook, hence the running counter starting
            ' at 1.
            Dim sheetID As Integer = 1
            OutputTagListDiffDocument_AppendSheet(diffDoc, workbookpart, sheets, newRows, "New Rows", sheetID)
            sheetID = sheetID + 1
            OutputTagListDiffDocument_AppendSheet(diffDoc, workbookpart, sheets, removedRows, "Removed Rows", sheetID)
            sheetID = sheetID + 1
            OutputTagListDiffDocument_AppendSheet(diffDoc, workbookpart, sheets, caseChangedRows, "Case Changed Rows", sheetID)
            sheetID = sheetID + 1
            OutputTagListDiffDocument_AppendSheet(diffDoc, workbookpart, sheets, aliasChangedRows, "Alias Rows", sheetID)
            sheetID = sheetID + 1
            workbookpart.Workbook.Save()

            ' Close the document.
            diffDoc.Dispose()
        End Using

        Return path
    End Function

    ''' <summary>
    ''' Adds one worksheet. It creates a WorksheetPart holding an empty SheetData, adds a Sheet
    ''' entry to the workbook that names the part and points to it by relationship id, then fills in
    ''' the rows. The Sheet entry is what makes the part appear as a tab.
    ''' </summary>
    Private Shared Sub OutputTagListDiffDocument_AppendSheet(ByRef diffDoc As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument, ByRef workbookpart As DocumentFormat.OpenXml.Packaging.WorkbookPart, ByRef sheets As DocumentFormat.OpenXml.Spreadsheet.Sheets, ByVal listData As List(Of DataRow), ByVal sheetName As String, ByVal sheetID As Integer)
        'Add Shared Sheet Data Headers - column name.

        Dim shData As New DocumentFormat.OpenXml.Spreadsheet.SheetData
        Dim Part As DocumentFormat.OpenXml.Packaging.WorksheetPart = diffDoc.WorkbookPart.AddNewPart(Of DocumentFormat.OpenXml.Packaging.WorksheetPart)()
        Part.Worksheet = New DocumentFormat.OpenXml.Spreadsheet.Worksheet(shData)

        Dim sheet As DocumentFormat.OpenXml.Spreadsheet.Sheet = New DocumentFormat.OpenXml.Spreadsheet.Sheet()
        ' GetIdOfPart returns the relationship id under which the part was added to the workbook
        ' part, which is the value Sheet.Id must hold.
        sheet.Id = diffDoc.WorkbookPart.GetIdOfPart(Part)
        sheet.SheetId = sheetID
        sheet.Name = sheetName
        sheets.Append(sheet)

        ' The SheetData is already attached to the worksheet, so rows appended to it now end up in
        ' this sheet.
        OutputTaglistDiffDocument_AppendSheetData(shData:=shData, listData:=listData)
    End Sub


    ''' <summary>
    ''' Writes one header row, then one row per DataRow. Headers come from the first row's table
    ''' columns. With an empty list a fixed six-column header of the TAG columns is written, so an
    ''' empty sheet still shows the layout. Every cell is a string cell built with ToString, so
    ''' numbers and types appear as text and a DBNull becomes empty.
    ''' </summary>
    Private Shared Sub OutputTaglistDiffDocument_AppendSheetData(ByRef shData As DocumentFormat.OpenXml.Spreadsheet.SheetData, ByVal listData As List(Of DataRow))
        'Get the column headers from the table.
        Dim dataRow As New DocumentFormat.OpenXml.Spreadsheet.Row
        If (listData.Count > 0) AndAlso Not listData(0).Table Is Nothing Then
            For Each col As DataColumn In listData(0).Table.Columns
                dataRow.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Cell)(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.DataType = DocumentFormat.OpenXml.Spreadsheet.CellValues.String, .CellValue = New DocumentFormat.OpenXml.Spreadsheet.CellValue(col.ColumnName)})
            Next
        Else
            dataRow.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Cell)(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.DataType = DocumentFormat.OpenXml.Spreadsheet.CellValues.String, .CellValue = New DocumentFormat.OpenXml.Spreadsheet.CellValue("Name")})
            dataRow.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Cell)(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.DataType = DocumentFormat.OpenXml.Spreadsheet.CellValues.String, .CellValue = New DocumentFormat.OpenXml.Spreadsheet.CellValue("GroupName")})
            dataRow.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Cell)(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.DataType = DocumentFormat.OpenXml.Spreadsheet.CellValues.String, .CellValue = New DocumentFormat.OpenXml.Spreadsheet.CellValue("Source")})
            dataRow.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Cell)(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.DataType = DocumentFormat.OpenXml.Spreadsheet.CellValues.String, .CellValue = New DocumentFormat.OpenXml.Spreadsheet.CellValue("TagType")})

            dataRow.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Cell)(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.DataType = DocumentFormat.OpenXml.Spreadsheet.CellValues.String, .CellValue = New DocumentFormat.OpenXml.Spreadsheet.CellValue("BitPos")})
            dataRow.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Cell)(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.DataType = DocumentFormat.OpenXml.Spreadsheet.CellValues.String, .CellValue = New DocumentFormat.OpenXml.Spreadsheet.CellValue("Alias")})


        End If

        shData.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Row)(dataRow)

        'add rows
        For Each r As DataRow In listData
            Dim oRow As New DocumentFormat.OpenXml.Spreadsheet.Row
            ' Values follow ItemArray order, which matches the header because every list passed in
            ' holds rows of a single table: the new TAG list, the old TAG list, or the diff table.
            For Each c As Object In r.ItemArray

                oRow.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Cell)(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.DataType = DocumentFormat.OpenXml.Spreadsheet.CellValues.String, .CellValue = New DocumentFormat.OpenXml.Spreadsheet.CellValue(c.ToString)})
            Next

            shData.AppendChild(Of DocumentFormat.OpenXml.Spreadsheet.Row)(oRow)
        Next
    End Sub

    ''' <summary>
    ''' Splits one CSV line into fields with TextFieldParser, comma-delimited and honouring quoted
    ''' fields, so TAG,Main,"A,B",x gives four fields with A,B as one of them. It returns Nothing
    ''' for an empty line and throws MalformedLineException for a field with unbalanced quotes.
    ''' </summary>
    Private Function ParseCSVLine(s As String) As String()
        Dim MyParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(New System.IO.StringReader(s))
        MyParser.TextFieldType = FileIO.FieldType.Delimited
        MyParser.SetDelimiters(",")
        MyParser.HasFieldsEnclosedInQuotes = True
        Return MyParser.ReadFields()
    End Function
#End Region

    ''' <summary>
    ''' Runs when the form is shown, after DisplayDialog has loaded dsPLC. It reports the form title
    ''' to the analytics component, then lists each PLC with its name, type name and IP, and stores
    ''' the DataRow in the item's Tag for cmdImport_Click.
    ''' </summary>
    Private Sub AdministrationTag_Import_Alias_Load(sender As Object, e As EventArgs) Handles Me.Load
        DataservAnalytics.Analytics.Instance.Form(Me.Text)
        'Set PLC Selection
        If dsPLC IsNot Nothing AndAlso dsPLC.Tables.Count = 1 Then
            ' Reset before the scan, so it reflects only the rows listed now.
            hasValidConfiguredPLC = False
            For Each r As DataRow In dsPLC.Tables(0).Rows
                Dim lvi As New ListViewItem(r.Item("PLCName").ToString)
                lvi.SubItems.Add([Enum].GetName(GetType(CytaLio.PLC.PLC_Type), r("PLCType")))
                lvi.SubItems.Add(r("IP"))
                lvi.Tag = r
                lvPLCs.Items.Add(lvi)
                ' PLCType is an Integer column under the schema loaded in DisplayDialog, so it
                ' compares directly with the enum member.
                If r("PLCType") = CytaLio.PLC.PLC_Type.Logix Then hasValidConfiguredPLC = True
            Next

            ' A single configured PLC is checked automatically, so the user can import without
            ' picking one.
            If lvPLCs.Items.Count = 1 Then
                lvPLCs.Items(0).Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the PLC configuration, the file path and the PLC choice, then runs ImportTags with
    ''' the path. When the task has completed, it raises both update events. The button is disabled
    ''' while the task runs, so a second import cannot start during the first.
    ''' </summary>
    Private Async Sub cmdImport_Click(sender As Object, e As EventArgs) Handles cmdImport.Click
        If Not (hasValidConfiguredPLC) Then
            cmdImport.Text = "Cannot Import, PLCs Invalid"
            MsgBox("There is no configured LOGIX PLC.")
            Exit Sub
        End If

        If (String.IsNullOrEmpty(txtFile.Text)) Then
            MsgBox("You must select a file.")
            Exit Sub
        End If

        cmdImport.Text = "Importing..."

        'Select the PLC:
        loadBalancePLCs.Clear()
        ' Only the first checked PLC is taken, because the loop exits after it; further checked
        ' PLCs do not join loadBalancePLCs.
        For Each i As ListViewItem In lvPLCs.Items
            If i.Checked Then
                loadBalancePLCs.Add(i.Tag)
                Exit For
            End If
        Next

        ' Stopping here when no PLC is checked keeps ImportTags from running with an empty
        ' loadBalancePLCs, where the round-robin Mod would divide by zero.
        If (loadBalancePLCs.Count = 0) Then
            MsgBox("At Least One PLC Must Be Selected.", MsgBoxStyle.Exclamation, "Invalid Data")
            Exit Sub
        End If

        cmdImport.Enabled = False
        ' The Task constructor takes a delegate with one Object argument, through which ImportTags
        ' receives the path text. Start queues the task on the current scheduler, and Await
        ' resumes this handler on the UI thread afterwards.
        Dim importTagsTask As New Task(AddressOf ImportTags, txtFile.Text)
        importTagsTask.Start()
        Await importTagsTask
        cmdImport.Enabled = True
        ' ImportTags reports its own errors in message boxes, so the task normally ends as
        ' RanToCompletion. Only an exception that escapes ImportTags leaves it Faulted and shows
        ' "Error...".
        If importTagsTask.Status = TaskStatus.RanToCompletion Then
            cmdImport.Text = "Finished"

            ' Group rows are announced before tag rows.
            RaiseEvent TagGroupsUpdated(Me, dsTagGroup)
            RaiseEvent TaglistUpdated(Me, dsTagList)

            Dim m As New BeltadorMessaging.MessageDisplay("Alias Tags Imported.", BeltadorMessaging.Theme.Themes.Informative)
        Else
            cmdImport.Text = "Error..."
        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick one .csv or .txt file, starting in the first of two fixed drive roots
    ''' that exists. A cancelled dialog leaves the path box unchanged.
    ''' </summary>
    Private Sub cdBrowse_Click(sender As Object, e As EventArgs) Handles cdBrowse.Click
        Dim open As New System.Windows.Forms.OpenFileDialog
        open.Filter = "Text Files|*.csv;*.txt;"
        open.Multiselect = False
        open.Title = "Select CSV"
        open.DefaultExt = ".csv"
        open.RestoreDirectory = True
        open.Multiselect = False
        If System.IO.Directory.Exists("H:\") Then
            open.InitialDirectory = "H:\"
        Else
            open.InitialDirectory = "C:\"
        End If
        If open.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtFile.Text = open.FileName
        End If
    End Sub

    ''' <summary>
    ''' Checking the box ticks every PLC whose type column, upper-cased, equals the type name the
    ''' Load handler requires; unchecking clears all ticks. cmdImport_Click takes only the first
    ''' ticked PLC, so ticking several still imports to one.
    ''' </summary>
    Private Sub chkPLCs_CheckedChanged(sender As Object, e As EventArgs) Handles chkPLCs.CheckedChanged
        If chkPLCs.Checked Then
            'Check logix only
            For Each plc As ListViewItem In lvPLCs.Items
                If plc.SubItems(1).Text.ToUpper = "LOGIX" Then plc.Checked = True
            Next
        Else
            'Reset all
            For Each i As ListViewItem In lvPLCs.Items
                i.Checked = False
            Next
        End If

    End Sub
End Class
