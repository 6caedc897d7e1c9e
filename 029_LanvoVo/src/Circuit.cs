/*
 * Builds circuit definitions from configuration DataSet rows and tracks a circuit's runtime state.
 * The Circuit constructor copies its tag and recipe strings from one CIRCUIT row and resolves each
 * named output mapping against the OUTPUTMAPPING and Mapping tables of a separate DataSet. It also
 * gathers spawned circuits, print links and file templates from sibling tables of the row's own
 * DataSet by CIRCUIT_Id. Setting CircuitStartTime starts a timer that keeps MillisElapsed current.
 * CircuitPrintLink and CircuitFileTemplate each collect their condition strings from a child table
 * keyed by their own id.
 */
using System;
using System.Data;
using System.Linq;
using System.Timers;
using LanvoVo;
using AlveZa;
using AlveZa.Components.Tags;
using AlveZa.FenbeTro;
using Timer = System.Timers.Timer;

namespace LanvoVo;

[Serializable]
public class CircuitCollection : RestrictedCollection<Circuit>
{
    /// <summary>
    /// Returns the first circuit whose Name matches exactly, or null when none does; with duplicate
    /// names, the later entries are never reached.
    /// </summary>
    public virtual Circuit this[string name] => List.Cast<Circuit>().FirstOrDefault(c => c.Name == name);
}

[Serializable]
public class Circuit
{
    /// <summary>
    /// Unknown is the zero value, so PassFail starts as Unknown.
    /// </summary>
    public enum PassFailState
    {
        Unknown,
        Pass,
        Fail
    }

    /// <summary>
    ///     Create a new circuit object
    /// </summary>
    /// <param name="drCircuit">Circuit Record to use</param>
    /// <param name="dsOutputMappings">Dataset for the Output Mappings</param>
    /// <param name="drOutputMapping">Output mapings</param>
    /// <param name="AllDataservTables">Dataserv Database Object Schema</param>
    public Circuit(DataRow drCircuit, DataSet dsOutputMappings, DataRow[] drOutputMapping,
        TableCollection AllDataservTables)
    {
        // These six columns, and Recipe below, must exist and hold strings, or the cast throws.
        sName = (string)drCircuit["Name"];
        sCycle = (string)drCircuit["Cycle"];
        sStartOn = (string)drCircuit["StartOn"];
        sFinalDataTrigger = (string)drCircuit["FinalDataTrigger"];
        sFinalDataWriteback = (string)drCircuit["FinalDataWriteback"];
        sStepNumberTag = (string)drCircuit["StepNumberTag"];

        // These are optional columns: a missing column or a DBNull value gives an empty tag, so a
        // table without these columns still loads.
        if (drCircuit.Table.Columns.Contains("ErrorStepNumberTag") &&
            drCircuit["ErrorStepNumberTag"] != DBNull.Value) sErrorStepNumberTag = (string)drCircuit["ErrorStepNumberTag"];
        else sErrorStepNumberTag = "";
        if (drCircuit.Table.Columns.Contains("CircuitIDTag") && drCircuit["CircuitIDTag"] != DBNull.Value)
            sCircuitIDTag = (string)drCircuit["CircuitIDTag"];
        else sCircuitIDTag = "";

        // Same optional handling, defaulting to false; a value that is present must be a boolean.
        if (drCircuit.Table.Columns.Contains("CaptureManualCircuits") &&
            drCircuit["CaptureManualCircuits"] != DBNull.Value)
            CaptureManualCircuits = (bool)drCircuit["CaptureManualCircuits"];
        else CaptureManualCircuits = false;

        sRecipe = (string)drCircuit["Recipe"];

        // DBNull gives an empty string and any non-empty string is taken, but an empty string
        // leaves the field at its initializer value "Serial".
        if (drCircuit["SerialScanItem"] == null || DBNull.Value.Equals(drCircuit["SerialScanItem"]))
            sSerialScanItem = "";
        else if ((string)drCircuit["SerialScanItem"] != "") sSerialScanItem = (string)drCircuit["SerialScanItem"];

        // When the value is DBNull, SkipConditional keeps its empty-string initializer.
        if (!DBNull.Value.Equals(drCircuit["SkipConditional"])) sSkipConditional = (string)drCircuit["SkipConditional"];
        if (drOutputMapping != null)
        {
            // For each mapping name listed for this circuit, the first OUTPUTMAPPING row with that
            // name whose built OutputMapping has a non-empty Name is added, and the search stops.
            // A name with no such row adds nothing, so the collection can end up shorter than
            // drOutputMapping.
            for (var i = 0; i <= drOutputMapping.Length - 1; i++)
            {
                var sOutputMappingName = (string)drOutputMapping[i]["Name"];
                // Find the outputmapping to add:
                foreach (DataRow drOutputMap in dsOutputMappings.Tables["OUTPUTMAPPING"].Rows)
                    if ((string)drOutputMap["Name"] == sOutputMappingName)
                    {
                        // Collects the Mapping rows that belong to this output mapping (for
                        // example OUTPUTMAPPING_Id=2) and passes them to OutputMapping together
                        // with the named table from AllDataservTables.
                        var drTables = dsOutputMappings.Tables["Mapping"]!.Select("OUTPUTMAPPING_Id=" +
                            (int)drOutputMap["OUTPUTMAPPING_Id"]);
                        var outputMapping = new OutputMapping(AllDataservTables[(string)drOutputMap["Table"]],
                            (string)drOutputMap["Name"], drTables);
                        if (!string.IsNullOrEmpty(outputMapping.Name))
                        {
                            omOutputMappings.Add(outputMapping);
                            break;
                        }
                    }
            }
        }
        else
        {
            // With no mapping rows at all, an error is logged and construction goes on with empty
            // OutputMappings.
            Log.GetInstance().AddLogItem("Outputmapping for circuit " + sName + " is invalid.",
                LogItem.BeltadorEvents.Circuit,
                LogLevel.Error);
        }

        // Add spawned Circuits:
        var drrSpawnedCircuits = drCircuit.Table.DataSet!.Tables["SPAWNEDCIRCUIT"]!.Select("CIRCUIT_Id=" +
            drCircuit["CIRCUIT_Id"]);
        // Every SPAWNEDCIRCUIT row sharing this circuit's CIRCUIT_Id becomes a SpawnedCircuit.
        // SPAWNEDCIRCUIT, PRINTLINK and FILETEMPLATE must exist in the row's DataSet, or the null
        // table makes Select throw.
        foreach (var dr in drrSpawnedCircuits)
            scSpawnedCircuits.Add(new SpawnedCircuit(dr));

        var drrPrintLinks = drCircuit.Table.DataSet.Tables["PRINTLINK"]!.Select("CIRCUIT_Id=" + drCircuit["CIRCUIT_Id"]);
        foreach (var drPrintLink in drrPrintLinks)
            plcPrintLinks.Add(new CircuitPrintLink(drPrintLink));

        var drFileTemplates = drCircuit.Table.DataSet.Tables["FILETEMPLATE"]!.Select("Circuit_Id=" + drCircuit["CIRCUIT_Id"]);
        foreach (var drTemplate in drFileTemplates)
            ftcFileTemplates.Add(new CircuitFileTemplate(drTemplate));
    }

    public string SkipConditional
    {
        get => sSkipConditional;
        set => sSkipConditional = value;
    }

    public bool KeyComponentsVerified { get; set; } = true;
    public bool ExpectingOutput { get; set; }
    public bool Started { get; set; }
    public Recipe ActiveRecipe { get; set; }

    /// <summary>
    ///     Get the file templates for this circuit
    /// </summary>
    public RestrictedCollection<CircuitFileTemplate> FileTemplates => ftcFileTemplates;

    /// <summary>
    ///     Gets the print links for this circuit.
    /// </summary>
    public RestrictedCollection<CircuitPrintLink> PrintLinks => plcPrintLinks;

    /// <summary>
    ///     Gets or sets the spawned circuits of this circuit.
    /// </summary>
    public SpawnedCircuitCollection SpawnedCircuits
    {
        get => scSpawnedCircuits;
        set => scSpawnedCircuits = value;
    }

    public long CircuitID { get; set; }
    private DateTime dtCircuitStartTime = DateTime.Now;

    public DateTime CircuitStartTime
    {
        get => dtCircuitStartTime;
        set
        {
            dtCircuitStartTime = value;

            // The timer is created on the first set and reused afterwards. Because it is not
            // serialized, it is null again after deserialization and is recreated on the next set;
            // within this class, only this setter starts it.
            if (ElapsedUpdateTimer == null)
            {
                ElapsedUpdateTimer = new Timer();
                // MillisElapsed is refreshed every 250 ms; System.Timers.Timer raises Elapsed on a
                // thread-pool thread, so the value is written off the caller's thread.
                ElapsedUpdateTimer.Interval = 250;
                ElapsedUpdateTimer.Elapsed += ElapsedUpdateTimer_Tick;
            }
            if (!ElapsedUpdateTimer.Enabled) ElapsedUpdateTimer.Start();
        }
    }

    /// <summary>
    /// This field is not serialized, so after deserialization it holds default(DateTime), which
    /// equals DateTime.MinValue.
    /// </summary>
    [NonSerialized] 
    private DateTime dtCircuitRecipeWriteTime = DateTime.MinValue;

    public DateTime CircuitRecipeWriteTime
    {
        get => dtCircuitRecipeWriteTime;
        set => dtCircuitRecipeWriteTime = value;
    }

    private void ElapsedUpdateTimer_Tick(object sender, EventArgs e)
    {
        // Measured from the current start time, so a start set 1.5 seconds ago yields 1500; moving
        // the start time later makes the next tick count from the new value.
        MillisElapsed = (long)DateTime.Now.Subtract(CircuitStartTime).TotalMilliseconds;
    }

    public Tag FinalDataTriggerTag { get; set; }
    public int LastFinalDataTriggerValue { get; set; }

    public bool FinalDataWritten { get; set; }
    [NonSerialized]
    public Timer ElapsedUpdateTimer;


    public OutputMappingCollection OutputMappings
    {
        get => omOutputMappings;
        set => omOutputMappings = value;
    }

    public string Name
    {
        get => sName;
        set => sName = value;
    }

    public string Cycle
    {
        get => sCycle;
        set => sCycle = value;
    }

    public string StartOn
    {
        get => sStartOn;
        set => sStartOn = value;
    }

    public string FinalDataTrigger
    {
        get => sFinalDataTrigger;
        set => sFinalDataTrigger = value;
    }

    public string FinalDataWriteback
    {
        get => sFinalDataWriteback;
        set => sFinalDataWriteback = value;
    }

    public string StepNumberTag
    {
        get => sStepNumberTag;
        set => sStepNumberTag = value;
    }

    public string ErrorStepNumberTag
    {
        get => sErrorStepNumberTag;
        set => sErrorStepNumberTag = value;
    }

    public string CircuitIDTag
    {
        get => sCircuitIDTag;
        set => sCircuitIDTag = value;
    }


    public string Recipe
    {
        get => sRecipe;
        set => sRecipe = value;
    }

    public string SerialScanItem
    {
        get => sSerialScanItem;
        set => sSerialScanItem = value;
    }

    public long MillisElapsed { get; set; }
    /// <summary>
    /// The constructor overwrites every default from sName through sRecipe; only sSkipConditional
    /// and sSerialScanItem can keep theirs.
    /// </summary>
    private string sName = "Circuit 1";
    private string sCycle = "Cycle 1";
    private string sStartOn = "Scan";
    private string sFinalDataTrigger = "TAG:FinalDataTrigger";
    private string sFinalDataWriteback = "TAG:SimpleFunctionsFinalDataTriggerReset";
    private string sStepNumberTag = "TAG:StreamStepNumber";
    private string sErrorStepNumberTag = "TAG::ErrorStepNumber";
    private string sCircuitIDTag = "TAG:CircuitID";
    private string sRecipe = "RECIPE:ChargeRecipe";
    private OutputMappingCollection omOutputMappings = new();
    private SpawnedCircuitCollection scSpawnedCircuits = new();
    private RestrictedCollection<CircuitPrintLink> plcPrintLinks = new();
    private RestrictedCollection<CircuitFileTemplate> ftcFileTemplates = new();
    private string sSkipConditional = "";
    private string sSerialScanItem = "Serial";

    public PassFailState PassFail { get; set; }

    public bool CaptureManualCircuits { get; set; }
}

[Serializable]
public class CircuitFileTemplate
{
    public CircuitFileTemplate(DataRow dr)
    {
        FileTemplateName = (string)dr["name"];

        // Each FILESAVECONDITION row under this template adds its condition; the as cast turns a
        // DBNull condition into a null entry rather than throwing.
        foreach (DataRow condition in dr.Table.DataSet!.Tables["FILESAVECONDITION"]!.Select("FILETEMPLATE_Id=" +
                     dr["FILETEMPLATE_Id"]))
            sConditions.Add(condition["condition"] as string);
    }

    public string FileTemplateName { get; set; }

    public System.Collections.Generic.List<string> Conditions => sConditions;
    private System.Collections.Generic.List<string> sConditions = new();
}

[Serializable]
public class CircuitPrintLink
{
    public CircuitPrintLink(DataRow dr)
    {
        PrintLinkName = (string)dr["name"];

        // Unlike file templates, a DBNull condition here makes the string cast throw.
        Array.ForEach(dr.Table.DataSet!.Tables["PRINTCONDITION"]!.Select("PRINTLINK_Id=" + dr["PRINTLINK_Id"]),
            row => { Conditions.Add((string)row["condition"]); });
    }

    public string PrintLinkName { get; set; }
    public System.Collections.Generic.List<string> Conditions { get; set; } = new();
}
