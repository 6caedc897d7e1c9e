/*
 * Builds cycle definitions from configuration and holds a cycle's runtime state. The first
 * constructor copies the cycle's tag strings from its row, loads watchdog rules from Watchdog.xml
 * matched against the cycle's WATCHDOGRULE rows, and collects sniffer names. It then reads
 * Circuit.XML and OutputMapping.xml from the configuration data path to build the circuits whose
 * Cycle column equals this cycle's name. The second constructor takes circuit rows and an output
 * mapping DataSet from the caller and loads no watchdog rules or sniffers. Circuits and
 * RunningCircuits share one collection, and assigning Request also fixes the GUID string.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using LanvoVo;
using AlveZa;
using AlveZa.Components.Communications;
using AlveZa.FenbeTro;
using IxvoNix;
using Rule = IxvoNix.Rule;
using Global = AlveZa.Global;

namespace LanvoVo;

[Serializable]
public class CycleCollection : RestrictedCollection<Cycle>
{
    /// <summary>
    /// Returns the first cycle whose Name equals sName exactly, or null when none matches.
    /// </summary>
    public virtual Cycle this[string sName]
    {
        get { return List.Cast<Cycle>().FirstOrDefault(cycle => cycle.Name == sName); }
    }
}

[Serializable]
public class Cycle
{
    /// <summary>
    /// Declares the WATCHDOG/RULE layout: each rule has a name, an Active flag and a LOCATION
    /// holding query settings plus repeating CRITERIA and PARAMETER elements. Loading it before the
    /// file gives the RULE table its typed columns even when the file is empty or unreadable.
    /// </summary>
    private const string WatchdogSchema = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"WATCHDOG\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"RULE\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element name=\"Active\" type=\"xs:boolean\" />              <xs:element name=\"LOCATION\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"Name\" type=\"xs:string\" />                    <xs:element name=\"TestPosition\" type=\"xs:int\" />                    <xs:element name=\"BeltadorTable\" type=\"xs:string\" />                    <xs:element name=\"FieldList\" type=\"xs:string\" />                    <xs:element name=\"SortField\" type=\"xs:string\" />                    <xs:element name=\"SortDirection\" type=\"xs:string\" />                    <xs:element maxOccurs=\"unbounded\" name=\"CRITERIA\">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=\"Criterion\" type=\"xs:string\" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                    <xs:element maxOccurs=\"unbounded\" name=\"PARAMETER\">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=\"Name\" type=\"xs:string\" />                          <xs:element name=\"ScanItem\" type=\"xs:string\" />                          <xs:element name=\"Direction\" type=\"xs:int\" />                          <xs:element name=\"DataType\" type=\"xs:string\" />                          <xs:element minOccurs=\"0\" name=\"UsedInQuery\" type=\"xs:string\" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>";

    /// <summary>
    /// Describes the Circuit.XML layout. Nested OUTPUTMAPPING, PRINTLINK, FILETEMPLATE and
    /// SPAWNEDCIRCUIT elements become child tables linked by generated CIRCUIT_Id columns, and
    /// conditions by PRINTLINK_Id and FILETEMPLATE_Id. The Select calls here and in Circuit depend
    /// on these columns, and Name is declared unique across CIRCUIT elements.
    /// </summary>
    private const string CircuitsSchema = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"CIRCUITS\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"CIRCUIT\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element name=\"Cycle\" type=\"xs:string\" />              <xs:element name=\"StartOn\" type=\"xs:string\" />              <xs:element name=\"FinalDataTrigger\" type=\"xs:string\" />              <xs:element name=\"FinalDataWriteback\" type=\"xs:string\" />              <xs:element name=\"StepNumberTag\" type=\"xs:string\" />              <xs:element name=\"ErrorStepNumberTag\" type=\"xs:string\" default=\"\" />              <xs:element name=\"CaptureManualCircuits\" type=\"xs:boolean\" default=\"false\" />              <xs:element name=\"SkipConditional\" type=\"xs:string\" minOccurs=\"0\" />              <xs:element name=\"Recipe\" type=\"xs:string\" />              <xs:element name=\"SerialScanItem\" minOccurs=\"0\" type=\"xs:string\" />              <xs:element name=\"CircuitIDTag\" type=\"xs:string\" default=\"\" />              <xs:element name=\"FailedToWriteHistoryPromptTag\" type=\"xs:string\" default=\"\" />              <xs:element name=\"FailedToWriteHistoryPromptValue\" type=\"xs:string\" default=\"\" />              <xs:element name=\"FailedToWriteHistoryPromptFunction\" type=\"xs:string\" default=\"\" />              <xs:element maxOccurs=\"unbounded\" name=\"OUTPUTMAPPING\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"Name\" type=\"xs:string\" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=\"PRINTLINK\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"name\" type=\"xs:string\" />                    <xs:element name=\"PRINTCONDITION\">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=\"condition\" type=\"xs:string\" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element name=\"FILETEMPLATE\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"name\" type=\"xs:string\" />                    <xs:element name=\"FILESAVECONDITION\">                      <xs:complexType>                        <xs:sequence>                          <xs:element name=\"condition\" type=\"xs:string\" />                        </xs:sequence>                      </xs:complexType>                    </xs:element>                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=\"unbounded\" name=\"SPAWNEDCIRCUIT\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"Name\" type=\"xs:string\" />                    <xs:element name=\"SpawnStyle\" type=\"xs:int\" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=\"Constraint2\">\r\n              <xs:selector xpath=\".//CIRCUIT\" />\r\n              <xs:field xpath=\"Name\" />\r\n              </xs:unique> </xs:element></xs:schema>";

    /// <summary>
    /// Describes OutputMapping.xml: each OUTPUTMAPPING has a name, display text, a target table and
    /// repeating Mapping source/destination pairs linked by a generated OUTPUTMAPPING_Id, with Name
    /// unique.
    /// </summary>
    private const string OutputMappingSchema = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"OUTPUTMAPPINGS\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"OUTPUTMAPPING\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element name=\"Display\" type=\"xs:string\" />              <xs:element name=\"Table\" type=\"xs:string\" />              <xs:element maxOccurs=\"unbounded\" name=\"Mapping\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"Source\" type=\"xs:string\" />                    <xs:element name=\"Destination\" type=\"xs:string\" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=\"Constraint2\">\r\n              <xs:selector xpath=\".//OUTPUTMAPPING\" />\r\n              <xs:field xpath=\"Name\" />\r\n              </xs:unique>  </xs:element></xs:schema>";

    /// <summary>
    ///     Create A New Cycle Object
    /// </summary>
    /// <param name="dr">Dataset Row of the Cycle to create</param>
    /// <param name="AllDataservTables">Dataserv Database Schema Object</param>
    public Cycle(DataRow dr, TableCollection AllDataservTables)
    {
        // sName must be set before AddCircuits runs, because circuits are selected by this name;
        // all five columns must hold strings, or the cast throws.
        sName = (string)dr["Name"];
        sStringModeTag = (string)dr["StringModeTag"];
        sNumericModeTag = (string)dr["NumericModeTag"];
        sBarcodePermissionTag = (string)dr["BarcodePermissionTag"];
        sStartCycleIdentity = (string)dr["StartCycleIdentity"];
        AddWatchdogRules(dr);
        AddSniffers(dr);
        AddCircuits(AllDataservTables);
    }

    public Cycle(DataRow dr, DataRow[] drCircuit, TableCollection AllDataservTables, DataSet dsOutputMappings)
    {
        sName = (string)dr["Name"];
        sStringModeTag = (string)dr["StringModeTag"];
        sNumericModeTag = (string)dr["NumericModeTag"];
        sBarcodePermissionTag = (string)dr["BarcodePermissionTag"];
        sStartCycleIdentity = (string)dr["StartCycleIdentity"];

        // Each supplied circuit row finds its output mapping names in the OUTPUTMAPPING table of
        // its own DataSet by CIRCUIT_Id; Circuit then looks up their definitions in
        // dsOutputMappings.
        foreach (DataRow drRow in drCircuit)
        {
            var outputMappings = drRow.Table.DataSet!.Tables["OUTPUTMAPPING"]!.Select("CIRCUIT_Id=" +
                drRow["CIRCUIT_Id"]);
            Circuits.Add(new Circuit(drRow, dsOutputMappings, outputMappings, AllDataservTables));
        }
    }
    

    private void AddSniffers(DataRow drCycle)
    {
        // Sniffer names come from BELTADORINFICON rows tied to this cycle by CYCLE_Id.
        foreach (var drSniffer in drCycle.Table.DataSet!.Tables["BELTADORINFICON"]!.Select("CYCLE_Id=" +
                     Convert.ToString((int)drCycle["CYCLE_Id"])))
            sSniffers.Add((string)drSniffer["Name"]);
    }

    private void AddWatchdogRules(DataRow drCycle)
    {
        // Because the schema is loaded first, the RULE table exists with its columns even if
        // reading the file fails, and the loop below then runs over zero rows.
        var dsWatchdogRules = new DataSet();
        dsWatchdogRules.ReadXmlSchema(new StringReader(WatchdogSchema));
        // If Watchdog.xml cannot be read, the cycle gets no rules, and where none exists an empty
        // file is written with the schema's structure. An existing file is left as it is.
        try
        {
            // The path is joined by plain concatenation, so ConfigurationDataPath must end with a
            // directory separator.
            dsWatchdogRules.ReadXml(Global.Configuration.ConfigurationDataPath + "Watchdog.xml");
        }
        catch
        {
            if (!File.Exists(Global.Configuration.ConfigurationDataPath + "Watchdog.xml"))
                dsWatchdogRules.WriteXml(Global.Configuration.ConfigurationDataPath + "Watchdog.xml");
        }

        // A rule from the file is kept only when exactly one WATCHDOGRULE row of this cycle has
        // the same Name; zero or several matches skip it without notice. The index returned by Add
        // is used to set that row's Action and Prompt on the new Rule.
        foreach (DataRow dr in dsWatchdogRules.Tables["RULE"].Rows)
        {
            // Single quotes in the rule name are doubled for the filter expression, so Leak'Test
            // is matched as 'Leak''Test'.
            var drWatchdog = drCycle.Table.DataSet!.Tables["WATCHDOGRULE"]!.Select("CYCLE_Id=" +
                Convert.ToString((int)drCycle["CYCLE_Id"]) + " AND Name='" + Convert.ToString(dr["Name"]).Replace("'", "''") + "'");
            if (drWatchdog.Length == 1)
            {
                var ruleIndex = wrWatchdogRules.Add(new Rule(dr));
                // Action must unbox to Rule.RuleActions or its underlying type, and Prompt must be
                // a non-null string.
                wrWatchdogRules[ruleIndex].Action = (Rule.RuleActions)drWatchdog[0]["Action"];
                wrWatchdogRules[ruleIndex].Prompt = (string)drWatchdog[0]["Prompt"];
            }
        }
    }

    private void AddCircuits(TableCollection AllDataservTables)
    {
        // Unlike Watchdog.xml, a missing or unreadable Circuit.XML or OutputMapping.xml is not
        // caught here, so the exception propagates out of the Cycle constructor.
        var dsCircuits = new DataSet();
        dsCircuits.ReadXmlSchema(new StringReader(CircuitsSchema));
        dsCircuits.ReadXml(Global.Configuration.ConfigurationDataPath + "Circuit.XML");

        var dsOutputMappings = new DataSet();
        dsOutputMappings.ReadXmlSchema(new StringReader(OutputMappingSchema));
        dsOutputMappings.ReadXml(Global.Configuration.ConfigurationDataPath + "OutputMapping.xml");

        // Selects circuits whose Cycle column equals this cycle's name, doubling quotes as for
        // watchdog rules; a null name gives the filter Cycle=''.
        foreach (DataRow dr in dsCircuits.Tables["CIRCUIT"].Select("Cycle='" + sName?.Replace("'", "''") + "'"))
        {
            if (dr["SerialScanItem"] == null) dr["SerialScanItem"] = "";
            // Output mapping names come from the Circuit.XML DataSet, while their definitions come
            // from dsOutputMappings, which is read once and shared by all circuits of this cycle.
            var drOutputMapping = dsCircuits.Tables["OUTPUTMAPPING"].Select("CIRCUIT_Id=" + dr["CIRCUIT_Id"]);
            Circuits.Add(new Circuit(dr, dsOutputMappings, drOutputMapping, AllDataservTables));
        }
    }
    /// <summary>
    /// Starts as true, and nothing in this class changes it.
    /// </summary>
    public bool KeyComponentsVerified { get; set; } = true;

    /// <summary>
    ///     Gets Or Sets The time the cycle last started.
    /// </summary>
    public DateTime RunDate { get; set; }

    /// <summary>
    ///     Gets Or Sets The Wrapped Request Object For Thsi Cycle
    /// </summary>
    public Request Request
    {
        get => rqRequest;
        set
        {
            // The value must not be null, since its GUID is read at once; until the first
            // assignment, GUID stays null.
            rqRequest = value;
            sGUID = rqRequest.GUID.ToString();
        }
    }

    /// <summary>
    ///     Gets The Grouping ID Of This Cycle, Taken From The GUID Of Its Request.
    /// </summary>
    public string GUID => sGUID;

    /// <summary>
    ///     Gets Or Sets The Circuits That Are Running In This Cycle.
    /// </summary>
    /// <remarks></remarks>
    public CircuitCollection RunningCircuits
    {
        // Shares colCircuits with Circuits, so assigning either one replaces what both return.
        get => colCircuits;
        set => colCircuits = value;
    }

    /// <summary>
    ///     Gets Or Sets The Scan Items Specific To This Cycle.
    /// </summary>
    /// <remarks></remarks>
    public ScanItemCollection ScanItems
    {
        get => sicScanItems;
        set => sicScanItems = value;
    }

    public long CycleID
    {
        get => iCycleID;
        set => iCycleID = value;
    }

    public List<string> Sniffers
    {
        get => sSniffers;
        set => sSniffers = value;
    }

    /// <summary>
    ///     Gets or sets the collection of recipes for only this model.
    /// </summary>
    public RecipeCollection RunThisModelRecipes
    {
        get => rcRunThisModelRecipes;
        set => rcRunThisModelRecipes = value;
    }

    public bool IsRunThisModel
    {
        get => bIsRunThisModel;
        set => bIsRunThisModel = value;
    }

    /// <summary>
    ///     Gets or sets the watchdog rules associated with this cycle.
    /// </summary>
    public RuleCollection WatchdogRules
    {
        get => wrWatchdogRules;
        set => wrWatchdogRules = value;
    }

    /// <summary>
    ///     Gets or Sets the current Watchddog Status
    /// </summary>
    public Rule.RuleCheckStatus WatchdogStatus
    {
        get => eWatchdogStatus;
        set => eWatchdogStatus = value;
    }

    /// <summary>
    ///     Gets or sets the Identity used to start the cycle.
    /// </summary>
    public string StartCycleIdentity
    {
        get => sStartCycleIdentity;
        set => sStartCycleIdentity = value;
    }

    public CircuitCollection Circuits
    {
        get => colCircuits;
        set => colCircuits = value;
    }

    public string Name
    {
        get => sName;
        set => sName = value;
    }

    public bool Started
    {
        get => bStarted;
        set => bStarted = value;
    }

    public string StringModeTag
    {
        get => sStringModeTag;
        set => sStringModeTag = value;
    }

    public string NumericModeTag
    {
        get => sNumericModeTag;
        set => sNumericModeTag = value;
    }

    public string BarcodePermissionTag
    {
        get => sBarcodePermissionTag;
        set => sBarcodePermissionTag = value;
    }


    /// <summary>
    /// Defaults for the five configuration strings; both constructors overwrite all of them from
    /// the cycle row.
    /// </summary>
    private string sName = "CYCLE 1";
    private string sStringModeTag = "TAG:StreamModeName";
    private string sNumericModeTag = "TAG:StreamMode";
    private string sBarcodePermissionTag = "Tag:StreamScannerEnable";
    private string sStartCycleIdentity = "";
    private CircuitCollection colCircuits = new();
    /// <summary>
    /// There is no initializer, so this is null until assigned, as are rqRequest, sicScanItems and
    /// sGUID.
    /// </summary>
    private RecipeCollection rcRunThisModelRecipes;

    private bool bIsRunThisModel;

    /// <summary>
    /// Sniffer names are kept in row order; duplicate BELTADORINFICON names stay as repeated
    /// entries.
    /// </summary>
    private List<string> sSniffers = new();
    /// <summary>
    /// Only the first constructor fills this; the second leaves it empty.
    /// </summary>
    private RuleCollection wrWatchdogRules = new();
    private Rule.RuleCheckStatus eWatchdogStatus;
    private Request rqRequest;
    private ScanItemCollection sicScanItems;
    private string sGUID;
    private long iCycleID;
    private bool bStarted;
}
