' Holds shared lookup values and a few Work Order tag-naming helpers. Every field is Public
' Shared, so its initialiser runs once, in textual order, when Constants is first used, and the
' same instance is then seen by all callers. The arrays cover value type names, reserved
' configuration file names, per-application mutex GUIDs paired by position with an enum, UTF-8
' forms of HTTP and multipart tokens, and a color table. The Work Order functions form a chain:
' the full-name helper calls the relative-name helper, which calls the sanitiser, so every OPEN
' tag name gets the same cleaning. A C# plugin source template with a placeholder token ends the
' class.
Namespace [Global]
Partial Public Class Constants
  ''' <summary>
  ''' Ten fully qualified .NET type names in the exact form Type.FullName returns, so an ordinal
  ''' string comparison against a value's GetType().FullName matches directly. Types such as
  ''' System.Double, System.SByte, System.UInt32 and System.Guid are not in the list, so a lookup
  ''' for them finds nothing.
  ''' </summary>
  Public Shared SUPPORTED_TYPES() As String = { _
    "System.String", _
    "System.Byte", _
    "System.Int16", _
    "System.Int32", _
    "System.Int64", _
    "System.Single", _
    "System.Decimal", _
    "System.Boolean", _
    "System.DateTime", _
    "System.DateTimeOffset"}

  ''' <summary>
  ''' Eighteen configuration file names, all upper-case with a .XML extension. Array.IndexOf and
  ''' Contains compare with case-sensitive default string equality here, so a candidate like
  ''' "Tag.xml" must be upper-cased before it will match "TAG.XML".
  ''' </summary>
  Public Shared RESERVED_FILES() As String = { _
  "KEYCOMPONENT.XML", _
  "CIRCUIT.XML", _
  "CYCLE.XML", _
  "ENVIRONMENT.XML", _
  "IDLOOKUPS.XML", _
  "LOOKUPCOLOR.XML", _
  "MANUALOPERATION.XML", _
  "OUTPUTMAPPING.XML", _
  "PLC.XML", _
  "RECIPE.XML", _
  "SCANNERCONFIG.XML", _
  "SYSTEM.XML", _
  "TABLE.XML", _
  "TAG.XML", _
  "TAGGROUP.XML", _
  "PRINTLAYOUT.XML", _
  "PRINTMAPPING.XML", _
  "PRINTLINK.XML"}

  ''' <summary>
  ''' Entries are positional: item i belongs to the BeltadorApplicationIndex member whose value is
  ''' i.
  ''' </summary>
  Public Shared BeltadorApplicationMutexGUID() As String = _
    {"E0D6359D - 42A-4AEE-92E0-8DEA318BDC05", _
    "8936CECB-2B40-4CC2-932E-2261744CC0B2", _
    "C10F7607-B917-4FA6-8E9E-547B7DD2A0CC", _
    "21482F87-9462-4581-81FF-F12E9A3FD6E7"}
  ''' <summary>
  ''' Members take the implicit values 0 to 3, in the same order and count as
  ''' BeltadorApplicationMutexGUID. Adding or reordering a member without moving the matching GUID
  ''' shifts the pairing.
  ''' </summary>
  Public Enum BeltadorApplicationIndex
    ''' <summary>
    ''' With implicit values, CInt(BeltadorApplicationIndex.BeltadorEngine) is 0 and selects the
    ''' first GUID string, and BeltadorScoreBoard is 3 and selects the fourth. A fifth member would
    ''' have value 4 and indexing the four-entry array with it throws IndexOutOfRangeException.
    ''' </summary>
    BeltadorEngine
    SeldaVex
    BeltadorDashboard
    BeltadorScoreBoard
  End Enum


  ''' <summary>
  ''' Each GetBytes call runs once when the type initialises. All these strings are plain ASCII, so
  ''' their UTF-8 byte count equals their character count. For example, "Content-Length: " is 16
  ''' bytes including the trailing space, so a match ends exactly where the header value begins.
  ''' </summary>
  Public Shared btCONTENT_LENGTH() As Byte = System.Text.Encoding.UTF8.GetBytes("Content-Length: ")
  Public Shared btCONTENT_TYPE() As Byte = System.Text.Encoding.UTF8.GetBytes("Content-Type: ")
  ''' <summary>
  ''' Only the bare media types are stored, with no parameters. In a header such as "Content-Type:
  ''' multipart/form-data; boundary=xyz", the boundary value comes after the btSEMI_COLON and
  ''' btBOUNDARY bytes further along the same line.
  ''' </summary>
  Public Shared btMULTIPART_FORM_DATA() As Byte = System.Text.Encoding.UTF8.GetBytes("multipart/form-data")
  Public Shared btURL_FORM_ENCODED() As Byte = System.Text.Encoding.UTF8.GetBytes("application/x-www-form-urlencoded")
  Public Shared btGET_REQUEST() As Byte = System.Text.Encoding.UTF8.GetBytes("GET /")
  Public Shared btPOST_REQUEST() As Byte = System.Text.Encoding.UTF8.GetBytes("POST /")
  Public Shared btOPTIONS_REQUEST() As Byte = System.Text.Encoding.UTF8.GetBytes("OPTIONS /")
  Public Shared btPUT_REQUEST() As Byte = System.Text.Encoding.UTF8.GetBytes("PUT /")
  Public Shared btPATCH_REQUEST() As Byte = System.Text.Encoding.UTF8.GetBytes("PATCH /")
  Public Shared btDELETE_REQUEST() As Byte = System.Text.Encoding.UTF8.GetBytes("DELETE /")
  Public Shared btHEAD_REQUEST() As Byte = System.Text.Encoding.UTF8.GetBytes("HEAD /")
  ''' <summary>
  ''' Four bytes, CR LF CR LF, the blank line that ends an HTTP header block. btVBCRLF on the next
  ''' line is the two-byte single line break, so the header block end is btVBCRLF repeated twice.
  ''' </summary>
  Public Shared btEND_OF_PACKET() As Byte = System.Text.Encoding.UTF8.GetBytes(vbCrLf & vbCrLf)
  Public Shared btVBCRLF() As Byte = System.Text.Encoding.UTF8.GetBytes(vbCrLf)
  ''' <summary>
  ''' Under the multipart/form-data standard, each part delimiter in the body is "--" followed by
  ''' the boundary value taken after "boundary=". The final delimiter adds another "--" after the
  ''' boundary.
  ''' </summary>
  Public Shared btBOUNDARY() As Byte = System.Text.Encoding.UTF8.GetBytes("boundary=")
  Public Shared btSEMI_COLON() As Byte = System.Text.Encoding.UTF8.GetBytes(";")
  Public Shared btDOUBLE_DASH() As Byte = System.Text.Encoding.UTF8.GetBytes("--")
  ''' <summary>
  ''' btNAME and btPOST_FILENAME end with an opening double quote, and btCHR34 is the single byte
  ''' 34. A field value therefore runs from the end of either token to the next btCHR34. The bytes
  ''' of btNAME are also the tail of btPOST_FILENAME, so a search for btNAME that starts inside
  ''' "filename=" lands in the middle of that token.
  ''' </summary>
  Public Shared btNAME() As Byte = System.Text.Encoding.UTF8.GetBytes("name=""")
  Public Shared btCHR34() As Byte = System.Text.Encoding.UTF8.GetBytes("""")
  Public Shared btPOST_FILENAME() As Byte = System.Text.Encoding.UTF8.GetBytes("filename=""")



  ''' <summary>
  ''' Sixteen Integer entries written in hex; every one is at most &amp;HFFFFFF, so the high byte of
  ''' each value is zero.
  ''' </summary>
  Public Shared Color_Material_Customs() As Integer = { _
                               &HF1F0EC, _
                               &HB7B7AB, _
                               &H503E2C, _
                               &H8D8C7F, _
                               &HDEC4B0, _
                               &HEEEEEE, _
                               &H2B39C0, _
                               &H5E4934, _
                               &H85A016, _
                               &HEAE8CD, _
                               &H9F58E7, _
                               &H3A405E, _
                               &H292016, _
                               &H1524AA, _
                               &H4BD1EA, _
                               &HE17E3B _
  }


    ''' <summary>
    ''' DateTimeKind.Utc makes the Kind match DateTime.UtcNow and other UTC values. For example,
    ''' (DateTime.UtcNow - UnixEpoch).TotalSeconds gives whole and fractional seconds since
    ''' 1970-01-01 00:00 UTC.
    ''' </summary>
    Public Shared UnixEpoch As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)

    ' Returns the full Tag.FullName of the Work Order catalog's IsUpdated flag.
    Public Shared Function WorkOrderCatalogIsUpdatedFullName() As String
        ' The literal repeats the "TAGGROUP::WorkOrder::TAG::" prefix that
        ' WorkOrderOpenTagFullName also builds by hand. Renaming the catalog group needs both
        ' strings changed to keep the two helpers pointing into the same group.
        Return "TAGGROUP::WorkOrder::TAG::IsUpdated"
    End Function

    ' === Work Order OPEN tag naming ==========================================
    ' Each Work Order has an OPEN flag tag inside the catalog group
    ' "TAGGROUP::WorkOrder", named "<WOID>-Open".

    ' Sanitises a raw WoId so it's safe to embed in a Tag name segment.
    ' Replaces any character that is not a letter, digit, '-' or '_' with '_',
    ' trims leading/trailing '_', and caps at 80 chars.
    Public Shared Function SanitizeWorkOrderTagNamePart(rawId As String) As String
        ' Null and empty input both short-circuit to the fallback "WO" before any character is
        ' examined.
        If String.IsNullOrEmpty(rawId) Then Return "WO"
        ' The capacity is the input length because each input character adds exactly one output
        ' character. The builder never grows until after the trim and cap.
        Dim sb As New System.Text.StringBuilder(rawId.Length)
        For Each c As Char In rawId
            ' Char.IsLetterOrDigit is Unicode-aware, so accented letters such as "é" and non-Latin
            ' letters or digits are kept unchanged, not only A-Z and 0-9.
            If Char.IsLetterOrDigit(c) OrElse c = "-"c Then
                sb.Append(c)
            ElseIf c = "_"c Then
                sb.Append(c)
            Else
                ' Every other character, including space, '/', '.' and ':', becomes '_'. For
                ' example, "WO 12/A" becomes "WO_12_A". Different raw IDs can therefore produce
                ' the same name: "A B" and "A/B" both give "A_B".
                sb.Append("_"c)
            End If
        Next
        ' The trim runs after replacement, so replaced characters at the edges disappear too. For
        ' example, "#42#" becomes "_42_" and then "42". Underscores inside the ID stay as they
        ' are.
        Dim tagPart As String = sb.ToString().Trim("_"c)
        ' The 80-character cap is applied after trimming, so a longer result cut at 80 can end
        ' with '_' again if character 80 was a replaced one. Two IDs that share their first 80
        ' cleaned characters also map to the same name.
        If tagPart.Length > 80 Then tagPart = tagPart.Substring(0, 80)
        ' This second fallback catches input made only of replaced characters or underscores. For
        ' example, "###" becomes "___" and then "" after the trim, so "###", "__" and "" all
        ' return "WO".
        If String.IsNullOrEmpty(tagPart) Then Return "WO"
        Return tagPart
    End Function

    ' Returns the Tag.Name (relative within TAGGROUP::WorkOrder) for a
    ' WO's OPEN flag. Pattern "<wo>-Open".
    Public Shared Function WorkOrderOpenTagName(workOrderId As String) As String
        ' A null ID becomes "" and then "WO" in the sanitiser, giving "WO-Open". For example,
        ' "12/34" gives "12_34-Open". The suffix is added after the 80-character cap, so the name
        ' can reach 85 characters.
        Return SanitizeWorkOrderTagNamePart(If(workOrderId, "")) & "-Open"
    End Function

    ' Returns the full Tag.FullName of a WO's OPEN flag.
    ' Matches the WorkOrderCatalogIsUpdatedFullName helper's shape.
    Public Shared Function WorkOrderOpenTagFullName(workOrderId As String) As String
        ' For "12/34", the result is "TAGGROUP::WorkOrder::TAG::12_34-Open", the same shape as the
        ' IsUpdated name, with a group segment and then a tag segment.
        Return "TAGGROUP::WorkOrder::TAG::" & WorkOrderOpenTagName(workOrderId)
    End Function

    ''' <summary>
    ''' C# source for a plugin derived from AbstractPlugin. The token %%PluginNameReplace%% appears
    ''' in the plugin name, the class name, and the circuit, cycle and tag-group names, and '%' is
    ''' not legal in a C# identifier, so the text compiles only after the token is replaced.
    ''' OnEngineLoaded adds any missing PRESET, STREAM and FINAL groups and tags, zeroes them, and
    ''' writes TAGGROUP and TAG rows only if something was added. LoopTask sets ScanEnable to 0
    ''' while the named circuit runs, otherwise 1. StartCycle 1 sets step 1; step 1 sleeps 5 seconds
    ''' and then sets step 2; step 2 sets 98 and CompletionCode 1; step 98 raises FDT.
    ''' </summary>
    Public Shared ProcessSimulatorPluginTemplate As String = "" & _
     "using ZenraNex;" & vbCrLf &
     "using System.Windows.Forms;" & vbCrLf &
     "using AlveZa;" & vbCrLf &
     "using System;" & vbCrLf &
     "using AlveZa.Components.Tags;" & vbCrLf &
     "using LanvoVo;" & vbCrLf &
     "using System.Data;" & vbCrLf &
     "using System.IO;" & vbCrLf &
     "" & vbCrLf &
     "namespace BeltadorExamples {" & vbCrLf &
     "  [PluginData(" & vbCrLf &
     "    Name = ""%%PluginNameReplace%% Process Simulator""," & vbCrLf &
     "    Author = ""Alex Example""," & vbCrLf &
     "    Description = ""State Logic for Interfacing Plugin with Engine as Cycle/Circuit""" & vbCrLf &
     "  )]" & vbCrLf &
     "  public class ProcessSimulator_%%PluginNameReplace%% : AbstractPlugin" & vbCrLf &
     "  {" & vbCrLf &
     "	private object tagUpdateLock = new object();" & vbCrLf &
     "	" & vbCrLf &
     "	//cycle and circuit this simulator is to control" & vbCrLf &
     "	private static string CircuitName = ""%%PluginNameReplace%%Circuit"";" & vbCrLf &
     "	private static string CycleName = ""%%PluginNameReplace%%Cycle"";" & vbCrLf &
     "	" & vbCrLf &
     "	//all tags relevent to this simulator should be in this group" & vbCrLf &
     "	private static string TagGroupPrefix = ""%%PluginNameReplace%%Tags"";" & vbCrLf &
     "	private static string PresetGroup = $""{TagGroupPrefix}_PRESET"";" & vbCrLf &
     "	private static string StreamGroup = $""{TagGroupPrefix}_STREAM"";" & vbCrLf &
     "	private static string FinalGroup = $""{TagGroupPrefix}_FINAL"";" & vbCrLf &
     "	" & vbCrLf &
     "	//these shouldn't really need to be changed, but can be if we decide on a different term :shrug:" & vbCrLf &
     "	private static string StepTag = ""StepNumber"";" & vbCrLf &
     "	private static string FDTTag = ""FDT"";" & vbCrLf &
     "	private static string FDTResetTag = ""FDTReset"";" & vbCrLf &
     "	private static string StartCycleTag = ""StartCycle"";" & vbCrLf &
     "	private static string ScanEnableTag = ""ScanEnable"";" & vbCrLf &
     "	private static string CompletionCodeTag = ""CompletionCode"";" & vbCrLf &
     "	private static string ModeTag = ""Mode"";" & vbCrLf &
     "	private static string ErrorStepTag = ""ErrorStepNumber"";" & vbCrLf &
     "	" & vbCrLf &
     "	" & vbCrLf &
     "	public override string[] SubscribedTagNames { get; set; } = {$""TAGGROUP::{StreamGroup}::TAG::{FDTTag}"", $""TAGGROUP::{StreamGroup}::TAG::{FDTResetTag}"", $""TAGGROUP::{StreamGroup}::TAG::{StepTag}"", $""TAGGROUP::{PresetGroup}::TAG::{StartCycleTag}"" };" & vbCrLf &
     "	  " & vbCrLf &
     "    public override void OnEngineLoaded() {" & vbCrLf &
     "		bool requireSave = false;" & vbCrLf &
     "		//check for the base groups and tags to working taglist" & vbCrLf &
     "		try{" & vbCrLf &
     "			//Groups" & vbCrLf &
     "			if(Context.BeltadorTaglist.TagGroups[PresetGroup] == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups.Add(new TagGroup(PresetGroup,"""",1000,""""));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			if(Context.BeltadorTaglist.TagGroups[StreamGroup] == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups.Add(new TagGroup(StreamGroup,"""",1000,""""));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			if(Context.BeltadorTaglist.TagGroups[FinalGroup] == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups.Add(new TagGroup(FinalGroup,"""",1000,""""));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			" & vbCrLf &
     "			//Tags" & vbCrLf &
     "			//Preset" & vbCrLf &
     "			if(GetTag(PresetGroup,StartCycleTag) == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups[PresetGroup].Tags.Add(new Tag(StartCycleTag,PresetGroup,""N/A"",Tag.Tag_Type.Real, -1, """"));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			" & vbCrLf &
     "			//Stream" & vbCrLf &
     "			if(GetTag(StreamGroup,FDTTag) == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups[StreamGroup].Tags.Add(new Tag(FDTTag,StreamGroup,""N/A"",Tag.Tag_Type.Real, -1, """"));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			if(GetTag(StreamGroup,StepTag) == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups[StreamGroup].Tags.Add(new Tag(StepTag,StreamGroup,""N/A"",Tag.Tag_Type.Real, -1, """"));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			if(GetTag(StreamGroup,FDTResetTag) == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups[StreamGroup].Tags.Add(new Tag(FDTResetTag,StreamGroup,""N/A"",Tag.Tag_Type.Real, -1, """"));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			if(GetTag(StreamGroup,ScanEnableTag) == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups[StreamGroup].Tags.Add(new Tag(ScanEnableTag,StreamGroup,""N/A"",Tag.Tag_Type.Real, -1, """"));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			" & vbCrLf &
     "			if(GetTag(StreamGroup,ModeTag) == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups[StreamGroup].Tags.Add(new Tag(ModeTag,StreamGroup,""N/A"",Tag.Tag_Type.Real, -1, """"));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			if(GetTag(StreamGroup,ErrorStepTag) == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups[StreamGroup].Tags.Add(new Tag(ErrorStepTag,StreamGroup,""N/A"",Tag.Tag_Type.Real, -1, """"));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			" & vbCrLf &
     "			//Final" & vbCrLf &
     "			if(GetTag(FinalGroup,CompletionCodeTag) == null){" & vbCrLf &
     "				Context.BeltadorTaglist.TagGroups[FinalGroup].Tags.Add(new Tag(CompletionCodeTag,FinalGroup,""N/A"",Tag.Tag_Type.Real, -1, """"));" & vbCrLf &
     "				requireSave = true;" & vbCrLf &
     "			}" & vbCrLf &
     "			//Set all managed tags to 0 initial value" & vbCrLf &
     "			foreach (Tag t in Context.BeltadorTaglist.TagGroups[PresetGroup].Tags.Values){" & vbCrLf &
     "				AddLogItem($""Accessing '{t.FullName}' with value '{t.Value}', Attempting to set to '0'"");" & vbCrLf &
     "				t.Value = 0;" & vbCrLf &
     "			}" & vbCrLf &
     "			foreach (Tag t in Context.BeltadorTaglist.TagGroups[StreamGroup].Tags.Values){" & vbCrLf &
     "				AddLogItem($""Accessing '{t.FullName}' with value '{t.Value}', Attempting to set to '0'"");" & vbCrLf &
     "				t.Value = 0;" & vbCrLf &
     "			}" & vbCrLf &
     "			foreach (Tag t in Context.BeltadorTaglist.TagGroups[FinalGroup].Tags.Values){" & vbCrLf &
     "				AddLogItem($""Accessing '{t.FullName}' with value '{t.Value}', Attempting to set to '0'"");" & vbCrLf &
     "				t.Value = 0;" & vbCrLf &
     "			}" & vbCrLf &
     "					" & vbCrLf &
     "			" & vbCrLf &
     "		} catch(Exception ex){" & vbCrLf &
     "			AddLogItem($""Failled to Add Groups and Tags. {ex.Message}"");" & vbCrLf &
     "		}" & vbCrLf &
     "		" & vbCrLf &
     "		//save them to to disk so they can be added to/manipulated as needed through standard designer" & vbCrLf &
     "		//TODO: implement" & vbCrLf &
     "		" & vbCrLf &
     "		try{" & vbCrLf &
     "			if(requireSave == true){" & vbCrLf &
     "				AddLogItem(""Save Required for New Tag and Groups"");" & vbCrLf &
     "				" & vbCrLf &
     "				//load" & vbCrLf &
     "				DataSet dsTagGroups = Files.ReadDataSet(Files.TAGGROUP, Files.GetSchema(Files.TAGGROUP), AlveZa.Global.Configuration.ConfigurationDataPath);" & vbCrLf &
     "				DataSet dsTags = Files.ReadDataSet(Files.TAG, Files.GetSchema(Files.TAG), AlveZa.Global.Configuration.ConfigurationDataPath);" & vbCrLf &
     "				" & vbCrLf &
     "				DataSet dsTagGroups_Original = dsTagGroups.Copy();" & vbCrLf &
     "				DataSet dsTags_Original = dsTags.Copy();" & vbCrLf &
     "				" & vbCrLf &
     "				//update" & vbCrLf &
     "				//check groups" & vbCrLf &
     "				if(dsTagGroups.Tables[""TAGGROUP""].Select($""GroupName = '{PresetGroup}'"").Length == 0){" & vbCrLf &
     "					DataRow dr = dsTagGroups.Tables[""TAGGROUP""].NewRow();" & vbCrLf &
     "					dr.SetField(""GroupName"",PresetGroup);" & vbCrLf &
     "					dr.SetField(""GroupSource"",""IDLOOKUP"");" & vbCrLf &
     "					dr.SetField(""PollFrequency"",""1000"");" & vbCrLf &
     "					dr.SetField(""Designator"","""");" & vbCrLf &
     "					dsTagGroups.Tables[""TAGGROUP""].Rows.Add(dr);" & vbCrLf &
     "				}" & vbCrLf &
     "				if(dsTagGroups.Tables[""TAGGROUP""].Select($""GroupName = '{StreamGroup}'"").Length == 0){" & vbCrLf &
     "					DataRow dr = dsTagGroups.Tables[""TAGGROUP""].NewRow();" & vbCrLf &
     "					dr.SetField(""GroupName"",StreamGroup);" & vbCrLf &
     "					dr.SetField(""GroupSource"",""IDLOOKUP"");" & vbCrLf &
     "					dr.SetField(""PollFrequency"",""1000"");" & vbCrLf &
     "					dr.SetField(""Designator"","""");" & vbCrLf &
     "					dsTagGroups.Tables[""TAGGROUP""].Rows.Add(dr);" & vbCrLf &
     "				}" & vbCrLf &
     "				if(dsTagGroups.Tables[""TAGGROUP""].Select($""GroupName = '{FinalGroup}'"").Length == 0){" & vbCrLf &
     "					DataRow dr = dsTagGroups.Tables[""TAGGROUP""].NewRow();" & vbCrLf &
     "					dr.SetField(""GroupName"",FinalGroup);" & vbCrLf &
     "					dr.SetField(""GroupSource"",""IDLOOKUP"");" & vbCrLf &
     "					dr.SetField(""PollFrequency"",""1000"");" & vbCrLf &
     "					dr.SetField(""Designator"","""");" & vbCrLf &
     "					dsTagGroups.Tables[""TAGGROUP""].Rows.Add(dr);" & vbCrLf &
     "				}" & vbCrLf &
     "				" & vbCrLf &
     "				//check tags" & vbCrLf &
     "				foreach (Tag t in Context.BeltadorTaglist.TagGroups[PresetGroup].Tags.Values){" & vbCrLf &
     "					if(dsTags.Tables[""TAG""].Select($""Name = '{t.Name}' AND GroupName = '{PresetGroup}'"").Length == 0){" & vbCrLf &
     "						DataRow dr = dsTags.Tables[""TAG""].NewRow();" & vbCrLf &
     "						dr.SetField(""Name"",t.Name);" & vbCrLf &
     "						dr.SetField(""GroupName"",t.GroupName);" & vbCrLf &
     "						dr.SetField(""Source"",t.Source);" & vbCrLf &
     "						dr.SetField(""TagType"",t.Type);" & vbCrLf &
     "						dr.SetField(""BitPos"",t.BitPosition);" & vbCrLf &
     "						dr.SetField(""Alias"",t.Alias);" & vbCrLf &
     "						dsTags.Tables[""TAG""].Rows.Add(dr);" & vbCrLf &
     "					}" & vbCrLf &
     "				}" & vbCrLf &
     "				foreach (Tag t in Context.BeltadorTaglist.TagGroups[StreamGroup].Tags.Values){" & vbCrLf &
     "					if(dsTags.Tables[""TAG""].Select($""Name = '{t.Name}' AND GroupName = '{StreamGroup}'"").Length == 0){" & vbCrLf &
     "						DataRow dr = dsTags.Tables[""TAG""].NewRow();" & vbCrLf &
     "						dr.SetField(""Name"",t.Name);" & vbCrLf &
     "						dr.SetField(""GroupName"",t.GroupName);" & vbCrLf &
     "						dr.SetField(""Source"",t.Source);" & vbCrLf &
     "						dr.SetField(""TagType"",t.Type);" & vbCrLf &
     "						dr.SetField(""BitPos"",t.BitPosition);" & vbCrLf &
     "						dr.SetField(""Alias"",t.Alias);" & vbCrLf &
     "						dsTags.Tables[""TAG""].Rows.Add(dr);" & vbCrLf &
     "					}" & vbCrLf &
     "				}" & vbCrLf &
     "				foreach (Tag t in Context.BeltadorTaglist.TagGroups[FinalGroup].Tags.Values){" & vbCrLf &
     "					if(dsTags.Tables[""TAG""].Select($""Name = '{t.Name}' AND GroupName = '{FinalGroup}'"").Length == 0){" & vbCrLf &
     "						DataRow dr = dsTags.Tables[""TAG""].NewRow();" & vbCrLf &
     "						dr.SetField(""Name"",t.Name);" & vbCrLf &
     "						dr.SetField(""GroupName"",t.GroupName);" & vbCrLf &
     "						dr.SetField(""Source"",t.Source);" & vbCrLf &
     "						dr.SetField(""TagType"",t.Type);" & vbCrLf &
     "						dr.SetField(""BitPos"",t.BitPosition);" & vbCrLf &
     "						dr.SetField(""Alias"",t.Alias);" & vbCrLf &
     "						dsTags.Tables[""TAG""].Rows.Add(dr);" & vbCrLf &
     "					}" & vbCrLf &
     "				}" & vbCrLf &
     "				//save" & vbCrLf &
     "				AlveZa.Global.Functions.WriteDatasetWithBackup(AlveZa.Global.Configuration.ConfigurationDataPath,Files.TAGGROUP, dsTagGroups, dsTagGroups_Original);" & vbCrLf &
     "				AlveZa.Global.Functions.WriteDatasetWithBackup(AlveZa.Global.Configuration.ConfigurationDataPath,Files.TAG, dsTags, dsTags_Original);" & vbCrLf &
     "				" & vbCrLf &
     "				AddLogItem(""Save Completed for New Tag and Groups"");" & vbCrLf &
     "			}				" & vbCrLf &
     "		} catch (Exception ex2){" & vbCrLf &
     "			AddLogItem($""Could Not Save Added Tags. {ex2.Message} -  {ex2.StackTrace}"");" & vbCrLf &
     "		}" & vbCrLf &
     "		" & vbCrLf &
     "    }" & vbCrLf &
     "" & vbCrLf &
     "    public override int LoopTask() {" & vbCrLf &
     "		try{" & vbCrLf &
     "			//this is the step transition logic" & vbCrLf &
     "			//if our designated cycle/circuit is not in the list of running circuits, then the scan can be true." & vbCrLf &
     "			" & vbCrLf &
     "			" & vbCrLf &
     "			Tag workingScanTag = GetTag(StreamGroup,ScanEnableTag);" & vbCrLf &
     "			Tag workingStepTag = GetTag(StreamGroup,StepTag);" & vbCrLf &
     "			" & vbCrLf &
     "			Cycle myCycle = Context.RunningCycles[CycleName];" & vbCrLf &
     "			" & vbCrLf &
     "			//these may not exist yet, if we're responsible for adding them" & vbCrLf &
     "			if((workingScanTag != null && workingStepTag != null)){" & vbCrLf &
     "			" & vbCrLf &
     "				if(myCycle != null && myCycle.RunningCircuits[CircuitName] != null ){" & vbCrLf &
     "					workingScanTag.Value = 0;" & vbCrLf &
     "				}else{" & vbCrLf &
     "					workingScanTag.Value = 1;" & vbCrLf &
     "				}" & vbCrLf &
     "				" & vbCrLf &
     "				" & vbCrLf &
     "			}" & vbCrLf &
     "			return 100;" & vbCrLf &
     "		} catch (Exception ex){" & vbCrLf &
     "			AddLogItem($""{ex.Message}"");" & vbCrLf &
     "			return -1;" & vbCrLf &
     "		}" & vbCrLf &
     "	  return -1; // <0 indicates we want to stop looping" & vbCrLf &
     "    }" & vbCrLf &
     "	" & vbCrLf &
     "	public override void OnTagChanged(Tag tag, object previousValue){" & vbCrLf &
     "		lock(tagUpdateLock){" & vbCrLf &
     "			AddLogItem($""OnTagChanged Triggered for '{tag.FullName}' with Value: '{tag.Value}'"");" & vbCrLf &
     "			//if I want these to be configurable, I can't use a switch :sigh:			" & vbCrLf &
     "			if(tag.FullName.Equals($""TAGGROUP::{PresetGroup}::TAG::{StartCycleTag}"")){" & vbCrLf &
     "				ProcessStartCycle(tag);" & vbCrLf &
     "			}else if(tag.FullName.Equals($""TAGGROUP::{StreamGroup}::TAG::{StepTag}"")){" & vbCrLf &
     "				ProcessStepNumber(tag);" & vbCrLf &
     "			}else if(tag.FullName.Equals($""TAGGROUP::{StreamGroup}::TAG::{FDTResetTag}"")){" & vbCrLf &
     "				ProcessFDTReset(tag);" & vbCrLf &
     "			}else{" & vbCrLf &
     "				AddLogItem($""Subscribed Tag '{tag.FullName}' is not implemented yet."");" & vbCrLf &
     "			}							" & vbCrLf &
     "		}" & vbCrLf &
     "	}" & vbCrLf &
     "	" & vbCrLf &
     "	private void ProcessStartCycle(Tag WorkingStartCycleTag) {" & vbCrLf &
     "		try{" & vbCrLf &
     "			switch(Convert.ToInt32(WorkingStartCycleTag.Value)){" & vbCrLf &
     "				case 0:" & vbCrLf &
     "					//don't think we really care when it goes to 0" & vbCrLf &
     "					break;" & vbCrLf &
     "					" & vbCrLf &
     "				case 1:" & vbCrLf &
     "					//it wants to start, set step to 1 (will this trigger the step changed event?" & vbCrLf &
     "					Tag WorkingStepNumber = GetTag(StreamGroup,StepTag);					" & vbCrLf &
     "					Tag WorkingCompCode = GetTag(FinalGroup,CompletionCodeTag);" & vbCrLf &
     "					WorkingStartCycleTag.Value = 0;" & vbCrLf &
     "					WorkingCompCode.Value = 0;" & vbCrLf &
     "					WorkingStepNumber.Value = 1;					" & vbCrLf &
     "					break;" & vbCrLf &
     "					" & vbCrLf &
     "				default:" & vbCrLf &
     "					break;" & vbCrLf &
     "			}" & vbCrLf &
     "		} catch (Exception ex){" & vbCrLf &
     "			AddLogItem($""Failed Processing Start Cycle Tag. Ex: '{ex.Message}'. Stack: '{ex.StackTrace}'."");" & vbCrLf &
     "		}" & vbCrLf &
     "	}" & vbCrLf &
     "	" & vbCrLf &
     "	private void ProcessFDTReset(Tag WorkingFDTResetTag) {" & vbCrLf &
     "		try{" & vbCrLf &
     "			switch(Convert.ToInt32(WorkingFDTResetTag.Value)){" & vbCrLf &
     "				case 0:" & vbCrLf &
     "					//don't think we really care when it goes to 0" & vbCrLf &
     "					break;" & vbCrLf &
     "					" & vbCrLf &
     "				case 1:" & vbCrLf &
     "					//it wants to start, set step to 1 (will this trigger the step changed event?" & vbCrLf &
     "					Tag WorkingStepNumber = GetTag(StreamGroup,StepTag);" & vbCrLf &
     "					Tag WorkingFDT = GetTag(StreamGroup,FDTTag);" & vbCrLf &
     "					WorkingStepNumber.Value = 0;" & vbCrLf &
     "					WorkingFDT.Value = 0;" & vbCrLf &
     "					WorkingFDTResetTag.Value = 0;" & vbCrLf &
     "					break;" & vbCrLf &
     "					" & vbCrLf &
     "				default:" & vbCrLf &
     "					break;" & vbCrLf &
     "			}" & vbCrLf &
     "		} catch (Exception ex){" & vbCrLf &
     "			AddLogItem($""Failed Processing Start Cycle Tag. Ex: '{ex.Message}'. Stack: '{ex.StackTrace}'."");" & vbCrLf &
     "		}" & vbCrLf &
     "	}" & vbCrLf &
     "	" & vbCrLf &
     "	private void ProcessStepNumber(Tag WorkingStepNumberTag) {" & vbCrLf &
     "		try{" & vbCrLf &
     "			switch(Convert.ToInt32(WorkingStepNumberTag.Value)){" & vbCrLf &
     "				case 0:" & vbCrLf &
     "					//don't think we really care when it goes to 0" & vbCrLf &
     "					break;" & vbCrLf &
     "					" & vbCrLf &
     "				case 1:" & vbCrLf &
     "					//it wants to start, set step to 1 (will this trigger the step changed event?" & vbCrLf &
     "					System.Threading.Thread.Sleep(5000);" & vbCrLf &
     "					WorkingStepNumberTag.Value = 2;" & vbCrLf &
     "					break;" & vbCrLf &
     "					" & vbCrLf &
     "				case 2:" & vbCrLf &
     "					//do actual logic things, for this we're just going to pop up a message box for now?" & vbCrLf &
     "					AddLogItem(""Step is 2!"");" & vbCrLf &
     "					WorkingStepNumberTag.Value = 98;" & vbCrLf &
     "					Tag WorkingCompCode = GetTag(FinalGroup,CompletionCodeTag);" & vbCrLf &
     "					WorkingCompCode.Value = 1;" & vbCrLf &
     "					break;" & vbCrLf &
     "					" & vbCrLf &
     "				case 98:" & vbCrLf &
     "					//we're done, set the trigger high" & vbCrLf &
     "					//add this delay so the engine has a chance to scrape changes" & vbCrLf &
     "					Tag WorkingFDT = GetTag(StreamGroup,FDTTag);" & vbCrLf &
     "					" & vbCrLf &
     "					WorkingFDT.Value = 1;" & vbCrLf &
     "					break;" & vbCrLf &
     "					" & vbCrLf &
     "				default:" & vbCrLf &
     "					break;" & vbCrLf &
     "			}" & vbCrLf &
     "		} catch (Exception ex){" & vbCrLf &
     "			AddLogItem($""Failed Processing Start Cycle Tag. Ex: '{ex.Message}'. Stack: '{ex.StackTrace}'."");" & vbCrLf &
     "		}" & vbCrLf &
     "	}" & vbCrLf &
     "	" & vbCrLf &
     "	//use this to get internal tags, just slightly nicer syntax" & vbCrLf &
     "	private Tag GetTag(string TagGroup, string TagName){" & vbCrLf &
     "		return Context.BeltadorTaglist.Tag($""TAGGROUP::{TagGroup}::TAG::{TagName}"");" & vbCrLf &
     "	}" & vbCrLf &
     "	" & vbCrLf &
     "	//use this to get any tag" & vbCrLf &
     "	private Tag GetTag(string FullName){" & vbCrLf &
     "		return Context.BeltadorTaglist.Tag(FullName);" & vbCrLf &
     "	}" & vbCrLf &
     "  }" & vbCrLf &
     "}" & vbCrLf
End Class
End Namespace
