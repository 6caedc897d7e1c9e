using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;

namespace DorsaTia
{
    /// <summary>
    /// EventArgs extension that includes details of the Offline/Online state change
    /// </summary>
    public class OnlineStateChangedEventArgs : EventArgs
    {
        /// <summary>
        /// The previous state, which lets handlers react only to a real transition.
        /// </summary>
        public bool OldState { get; }
        public bool NewState { get; }

        /// <summary>
        /// Both states are fixed at construction, since the properties have no setters.
        /// </summary>
        public OnlineStateChangedEventArgs(bool bOld, bool bNew)
        {
            OldState = bOld;
            NewState = bNew;
        }
    }
    /// <summary>
    /// EventArgs extension for the DatatoolBelt events
    /// </summary>
    public class CollectionChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Flag for type of update occured
        /// </summary>
        public ChangeEvent Event { get; }

        public enum ChangeEvent
        {
            Add,
            Remove
        }
        /// <summary>
        /// The changed item travels with the event. For Remove, it is the item that was taken out.
        /// </summary>
        public PropertyNotifier Data { get; private set; }
        public CollectionChangedEventArgs(ChangeEvent CurrentEvent, PropertyNotifier data)
        {
            Event = CurrentEvent;
            Data = data;
        }
    }
    /// <summary>
    /// Data structure that gives flags for the operations occuring in the extraction of data
    /// from the server to the client local storage
    /// </summary>
    public class DataCachedEventArgs : EventArgs
    {
        public enum DataCachingOperations
        {
            TableSkipped_NonLocal,
            FileChecked,
            FileRead,
            DataReadFromServer,
            CacheFileWritten
        }

        /// <summary>
        /// These are public fields, not properties, so setting them raises no change notification.
        /// </summary>
        public DataCachingOperations CacheEvent;
        public AlveZa.FenbeTro.Table BeltadorTable;
    }
    /// <summary>
    /// CalveVelSetting 
    /// </summary>
    public class CalveVelSetting : PropertyNotifier
    {
        private string sName; //System name
        private object oValue; //System value
        private string sDisplay; //System friendly display name
        private Type tDataType; //Type of data

        /// <summary>
        /// Flag for the ListView view of the collection (name as key value)
        /// </summary>
        public override string Identity
        {
            get
            {
                // The identity is the system name, so settings with the same Name share one
                // identity.
                return Name;
            }
        }

        /// <summary>
        /// Data type of the value
        /// </summary>
        public Type DataType
        {
            // get value of data type
            get
            { return tDataType; }

            // set value of data type
            set
            { SetField(ref tDataType, value, "DataType"); }
        }

        /// <summary>
        /// System friendly 'browser' name
        /// </summary>
        public string Display
        {
            // get value for display
            get
            { return sDisplay; }

            // set value for display
            set
            { SetField(ref sDisplay, value, "Display"); }
        }

        /// <summary>
        /// System value (stored as object)
        /// </summary>
        public object Value
        {
            // get value for value
            get
            { return oValue; }

            // set value for value
            set
            { SetField(ref oValue, value, "Value"); }
        }

        /// <summary>
        /// Name of the system
        /// </summary>
        public string Name
        {
            // get name value
            get
            { return sName; }
            
            // set name value
            set
            { SetField(ref sName, value, "Name"); }
        }

        /// <summary>
        /// track created datarow
        /// </summary>
        public DataRow DataRow
        {
            get; //get datarow
            set; //update datarow
        }

        /// <summary>
        /// Given a data row for the environment system construct the class
        /// </summary>
        /// <param name="dr">Datarow of the table that belongs to the Environment set (potentially user environment)</param>
        public CalveVelSetting(DataRow dr) //From a datarow construct a live item
        {
            // The DataRow is kept so the setting can be traced back to its row. Value, by
            // contrast, is copied into the object, so later changes made through the properties do
            // not reach the row from here.
            DataRow = dr; //update datarow
            // Name and Display must be non-null strings in the row, or the cast throws
            // InvalidCastException.
            sName = (string)dr["Name"]; //cast name
            sDisplay = (string)dr["Display"]; //case display
            // Type.GetType returns null when the name cannot be resolved, for example when it is
            // not assembly-qualified and the type lives outside the calling assembly and mscorlib.
            tDataType = Type.GetType((string)dr["DataType"]); //cast datatype
            // The raw cell is stored as is, so a database null arrives as DBNull.Value, not null.
            oValue = dr["Value"]; //capture data
        }

        /// <summary>
        /// Create a system variable manually if not yet available .
        /// </summary>
        /// <param name="name">Name of the system </param>
        /// <param name="value">System Value</param>
        /// <param name="display">Friendly Name</param>
        /// <param name="type">Type as System.Type</param>
        public CalveVelSetting(string name, object value, string display, string type)
        {
            // A setting created manually has no DataRow until one is assigned.
            sName = name; //Update System name
            oValue = value; //Update system value
            sDisplay = display; //Update system friendly 'display' name
            // The type arrives as a name string and is resolved here, with the same null result
            // for an unresolvable name.
            tDataType = Type.GetType(type); //current type
        }
    }

    /// <summary>
    /// Object within the cache used to store live and historical datapoints
    /// </summary>
    [Serializable]
    public class Line : PropertyNotifier
    { 
        /// <summary>
        /// Contained shift collecction within the line ex "Shift1", "Shift 2", "Shift 3, etc"
        /// </summary>
        public NotifiableCollection<Shift> Shifts
        {
            get
            {
                return cShifts;
            }
            // Replacing the collection raises a "Shifts" notification. Items added to the existing
            // collection do not go through this setter.
            set { SetField(ref cShifts, value, "Shifts"); }
        }
        private string sGUID; //Unique id of the Line
        public string GUID
        {
            get { return sGUID; }
            set { SetField(ref sGUID, value, "GUID"); }
        }
        /// <summary>
        /// Unique identifier for the line
        /// </summary>
        public override string Identity => GUID;
        /// <summary>
        /// Line GUI display
        /// </summary>
        public string Name
        {
            get { return sName; }
            set { SetField(ref sName, value, "Name"); }
        }

        private string sName; //Name of the Line

        /// <summary>
        /// The datarow that makes up the line entity in the Line table
        /// </summary>
        public DataRow DataRow
        {
            get { return drLine; }
            // Unlike the other properties, the row is set without a change notification.
            set { drLine = value; }
        }
        private DataRow drLine;

        /// <summary>
        /// New Lineobject from LINE Datarow - populates shifts as created.
        /// </summary>
        /// <param name="dr">Datarow of a row in the Line table</param>
        public Line(DataRow dr)
        {
            // Fields are assigned directly rather than through the properties, so construction
            // raises no change notifications. A DBNull in GUID or NAME makes the string cast throw
            // InvalidCastException.
            sGUID = (string)dr["GUID"];
            sName = (string)dr["NAME"];
            drLine = dr;
            // The filter expression is built by concatenating the row's LINE_Id. The id must
            // therefore render as a plain value that DataTable.Select can parse, and the DataSet
            // must contain a SHIFT table.
            DataRow[] drs = dr.Table.DataSet.Tables["SHIFT"].Select("LINE_Id=" + dr["LINE_Id"]?.ToString());
            // One Shift is built per matching SHIFT row, in the order Select returns them. If no
            // row matches, the collection is left empty.
            foreach (DataRow d in drs)
            {
                cShifts.Add(new Shift(d));
            }
        }

        /// <summary>
        /// New Line Object based off just a Name - used for generation of new line
        /// </summary>
        /// <param name="name">Name of the Line</param>
        public Line(string name)
        {
            // A line created by name gets a fresh GUID and has no DataRow. Its Shifts collection
            // stays empty until shifts are added.
            sGUID = Guid.NewGuid().ToString();
            sName = name;
        }

        /// <summary>
        /// The collection is initialised at declaration, so both constructors can add to it and
        /// Shifts is never null unless it is set to null.
        /// </summary>
        private NotifiableCollection<Shift> cShifts = new NotifiableCollection<Shift>();
    }

    /// <summary>
    /// Each Process definition in the Cycle consists of one or more systems.
    /// ProcessSystem Allows the associate of Process(s) with their
    /// Recipe and output (product) tables.
    /// </summary>
    [Serializable]
    public class Process : PropertyNotifier
    {
        private string sName; //Name of the Process step
        private int iPosition; //Position of the Process step
        private string sGUID; //UniqueID Of the System Step
        private DataRow dr; //DataRow
       
        /// <summary>
        /// Unique Identifier for the Process step
        /// </summary>
        public override string Identity => GUID;

        private NotifiableCollection<ProcessSystem> pscProcessSystems = new NotifiableCollection<ProcessSystem>();

        /// <summary>
        /// Constructs a Process Step (as described in the Cycle Table).
        /// </summary>
        /// <param name="dr">Input Process Datarow record.</param>
        public Process(DataRow dr)
        {
            this.dr = dr;
            sName = (string)dr["NAME"];
            iPosition = (int)dr["POSITION"];
            sGUID = (string)dr["GUID"];
            // PROCESS_Id must be stored as an int, or the unboxing cast throws
            // InvalidCastException. The same applies to POSITION above.
            int id = (int)dr["PROCESS_Id"];
            // Every SYSTEM row whose PROCESS_Id matches becomes a ProcessSystem. Each of those
            // constructors looks the PROCESS table up again to find its parent row.
            DataRow[] drs = dr.Table.DataSet.Tables["SYSTEM"].Select("PROCESS_Id=" + id.ToString());
            foreach (DataRow drr in drs)
            {
                pscProcessSystems.Add(new ProcessSystem(drr));
            }
        }

        /// <summary>
        /// Constructs new row to be inserted into the Process Table of the Cycle DataSet.
        /// </summary>
        /// <param name="name">Name of Process Step.</param>
        /// <param name="pos">Position of the Process Step.</param>
        public Process(string name,int pos)
        {
            sName = name;
            iPosition = pos;
            // A step created by name and position gets a new GUID. Its DataRow stays null until it
            // is assigned.
            sGUID = Guid.NewGuid().ToString();
        }

        /// <summary>
        /// The Underlying DataRow used to construct the object
        /// </summary>
        public DataRow DataRow
        {
            get { return dr; }
            // Replacing the row raises a "DataRow" notification. This differs from Line,
            // RecipeGroup and Shift, whose DataRow setters notify nothing.
            set { SetField(ref dr, value, "DataRow"); }
        }

        /// <summary>
        /// Gets or Sets the NAME field in Process
        /// </summary>
        public string Name
        {
            get { return sName; }
            set { SetField(ref sName, value, "Name"); }
        }

        /// <summary>
        /// Gets or Sets the POSITION field in Process
        /// </summary>
        public int Position
        {
            get { return iPosition; }
            set { SetField(ref iPosition, value, "Position"); }
        }

        /// <summary>
        /// Property for the GUID to identify the Process table Instance
        /// </summary>
        public string GUID
        {
            get { return sGUID; }
            set { SetField(ref sGUID, value, "GUID"); }
        }

        /// <summary>
        /// Collection of ProcessSystems for the Process step
        /// </summary>
        public NotifiableCollection<ProcessSystem> ProcessSystems
        {
            get
            {
                return pscProcessSystems;
            }
            set
            {
                SetField(ref pscProcessSystems, value, "ProcessSystems");
            }
        }

    }

    /// <summary>
    /// System within a Process step - associates the recipe and output tables with the step
    /// </summary>
    public class ProcessSystem : PropertyNotifier
    {
        private string sGUID; //Unique id of the System
        private string sRecipeTable; //recipe table name
        private string sRecipeModelField; //recipe model field name
        private string sOutputTable; //output table name
        private DataRow drProcessSystem; //system table datarow

        /// <summary>
        /// Unique Identifier for the Process system
        /// </summary>
        public override string Identity => GUID;

        /// <summary>
        /// Creates a process system from a System Datarow
        /// </summary>
        /// <param name="dr">Datarow of a row in the System table</param>
        public ProcessSystem(DataRow dr)
        {
            sGUID = (string)dr["GUID"];
            sRecipeTable = (string)dr["RECIPETABLE"];
            sRecipeModelField = (string)dr["RECIPEMODELFIELD"];
            sOutputTable = (string)dr["OUTPUTTABLE"];
            drProcessSystem = dr;
            // Each system looks up its owning PROCESS row by id. Taking the first element throws
            // IndexOutOfRangeException when no PROCESS row matches.
            DataRow[] drs = dr.Table.DataSet.Tables["PROCESS"].Select("PROCESS_Id=" + dr["PROCESS_Id"].ToString());
            // Only the first match is kept, so a duplicate PROCESS_Id would silently resolve to
            // whichever row Select returns first.
            ParentRow = drs[0];
        }

        /// <summary>
        /// Datarow of the owning Process step
        /// </summary>
        public DataRow ParentRow
        {
            get; //get parent row
            set; //update parent row
        }

        /// <summary>
        /// New process system from its recipe and output tables
        /// </summary>
        /// <param name="RecipeTable">Recipe table name</param>
        /// <param name="RecipeModelField">Recipe model field name</param>
        /// <param name="OutputTable">Output table name</param>
        /// <param name="sysGUID">Unique id of the System</param>
        public ProcessSystem(string RecipeTable, string RecipeModelField, string OutputTable, string sysGUID)
        {
            // A system built from names has no DataRow and no ParentRow; both stay null until set.
            sRecipeTable = RecipeTable;
            sRecipeModelField = RecipeModelField;
            sOutputTable = OutputTable;
            sGUID = sysGUID;
        }

        /// <summary>
        /// Data row that created the process system.
        /// </summary>
        public DataRow DataRow
        {
            get { return drProcessSystem; }
            set { SetField(ref drProcessSystem, value, "DataRow"); }
        }

        /// <summary>
        /// Unique Identifier
        /// </summary>
        public string GUID
        {
            get { return sGUID; }
            set { SetField(ref sGUID, value, "GUID"); }
        }

        /// <summary>
        /// Recipe table of the system
        /// </summary>
        public string RecipeTable
        {
            get { return sRecipeTable; }
            set { SetField(ref sRecipeTable, value, "RecipeTable"); }
        }

        /// <summary>
        /// Recipe model field of the system
        /// </summary>
        public string RecipeModelField
        {
            get { return sRecipeModelField; }
            set { SetField(ref sRecipeModelField, value, "RecipeModelField"); }
        }

        /// <summary>
        /// Output table of the system
        /// </summary>
        public string OutputTable
        {
            get { return sOutputTable; }
            set { SetField(ref sOutputTable, value, "OutputTable"); }
        }
    }

    /// <summary>
    /// Object to control a Group of Systems. The associate the RecipeToOutputMappings with the Systems
    /// </summary>
    [Serializable]
    public class RecipeGroup : PropertyNotifier
    {
        private string sName; //Group Name this Object represents
        private DataRow drRow; //Underlying row of the object
        private string sMasterSystem; //ProductionSystem which is the 'Master' of the group.
        /// <summary>
        /// Unique identifier for the Recipe Group
        /// </summary>
        public override string Identity => Name;

        /// <summary>
        /// Track creating datarow
        /// </summary>
        public DataRow DataRow
        {
            get { return drRow; }
            // The row is set without a change notification.
            set { drRow = value; }
        }

        /// <summary>
        /// Collection of group members
        /// </summary>
        public NotifiableCollection<RecipeGroupMember> Members //Contains the Child mappings
        {
            get { return colMembers; }
            set { SetField(ref colMembers, value, "Members"); }
        }

        public string MasterSystem
        {
            get { return sMasterSystem; }
            set { SetField(ref sMasterSystem, value, "MasterSystem"); }
        }

        /// <summary>
        /// Unique Group Name
        /// </summary>
        public string Name
        {
            get { return sName; }
            set { SetField(ref sName, value, "Name"); }
        }
        private NotifiableCollection<RecipeGroupMember> colMembers = new NotifiableCollection<RecipeGroupMember>();

        /// <summary>
        /// Creates a recipegroup based upon its datarow attributes
        /// </summary>
        /// <param name="dr">Datarow to be used to construct the RecipeGroup class</param>
        public RecipeGroup(DataRow dr) //From Datarow
        {
            // MASTERSYSTEM is cast to string, so a DBNull there throws InvalidCastException. A
            // group built by name uses an empty string instead.
            sName = (string)dr["NAME"];
            sMasterSystem = (string)dr["MASTERSYSTEM"];
            drRow = dr;
            // Members are read from the SYSTEM table filtered by RECIPEGROUP_Id, and each matching
            // row becomes one RecipeGroupMember.
            DataRow[] members = dr.Table.DataSet.Tables["SYSTEM"].Select("RECIPEGROUP_Id=" + dr["RECIPEGROUP_Id"]?.ToString());
            foreach (DataRow d in members)
            {
                colMembers.Add(new RecipeGroupMember(d));
            }
        }

        /// <summary>
        /// Create a manual name for the group
        /// </summary>
        /// <param name="RecipeGroupName">Name of the group</param>
        public RecipeGroup(string RecipeGroupName) //from a group name
        {
            sName = RecipeGroupName;
            // The master system starts as an empty string rather than null.
            sMasterSystem = "";
        }
    }
    /// <summary>
    /// Member of a Recipe Group - links a system to its process step
    /// </summary>
    [Serializable]
    public class RecipeGroupMember : PropertyNotifier
    {
        private string sSystemGUID;
        private string sProcessGUID;
        private DataRow drRow;
        /// <summary>
        /// Datarow that created RecipeGroupMember
        /// </summary>
        public DataRow DataRow
        {
            get { return drRow; }
            set { drRow = value; }
        }

        /// <summary>
        /// ProcessGUID of the member
        /// </summary>
        public string ProcessGUID
        {
            get { return sProcessGUID; }
            set { SetField(ref sProcessGUID, value, "ProcessGUID"); }
        }

        /// <summary>
        /// SystemGUID of the member
        /// </summary>
        public string SystemGUID
        {
            get { return sSystemGUID; }
            set { SetField(ref sSystemGUID, value, "SystemGUID"); }
        }

        /// <summary>
        /// From a datarow of the SYSTEM table construct the RecipeGroupMember class
        /// </summary>
        /// <param name="dr">Datarow of the SYSTEM table</param>
        public RecipeGroupMember(DataRow dr)
        {
            drRow = dr;
            // The row must carry SYSTEMGUID and PROCESSGUID columns, and both must be non-null
            // strings.
            sSystemGUID = (string)dr["SYSTEMGUID"];
            sProcessGUID = (string)dr["PROCESSGUID"];
        }

        public RecipeGroupMember(string sysGUID, string procGUID)
        {
            sSystemGUID = sysGUID;
            sProcessGUID = procGUID;
        }
        /// <summary>
        /// Members are identified by system GUID only, so the same system under two processes
        /// shares one identity.
        /// </summary>
        public override string Identity => SystemGUID;
    }
    /// <summary>
    /// Control the associated recipe and product table to a ProcessSystem
    /// </summary>
    public class RecipeToOutputField : PropertyNotifier
    {
        public string Type //Used to denote behavior of identifier of RecipeOutput field or values
        {
            get
            {
                return sType;
            }
            set
            {
                SetField(ref sType, value, "Type");
            }
        }
        private string sMaxRecipeField; //Upper limit
        /// <summary>
        /// The name of the RecipeModel field to observe to feed the MaxRecipe parameter, of set to fixed it
        /// will pick up the numeric specified in the string.
        /// </summary>
        public string MaxRecipeField
        {
            get { return sMaxRecipeField; }
            set { SetField(ref sMaxRecipeField, value, "MaxRecipeField"); }
        }

        private string sMinRecipeField; //Lower limit
        /// <summary>
        /// The name of the RecipeModel field to observe to feed the MinRecipe parameter, of set to fixed it
        /// will pick up the numeric specified in the string.
        /// </summary>
        public string MinRecipeField
        {
            get { return sMinRecipeField; }
            set { SetField(ref sMinRecipeField, value, "MinRecipeField"); }
        }

        private string sRecipeTable; //recipe table name
        /// <summary>
        /// The Recipe table we are to use to base the system off
        /// </summary>
        public string RecipeTable
        {
            get { return sRecipeTable; }
            set { SetField(ref sRecipeTable, value, "RecipeTable"); }
        }

        private string sOutputField; //The name of the output field
        /// <summary>
        /// Name of the output field for the system to control - Asset Id only at the moment
        /// but I allow for arbitrary control if need be
        /// </summary>
        public string OutputField
        {
            get { return sOutputField; }
            set { SetField(ref sOutputField, value, "OutputField"); }
        }

        private string sOutputTable; //output table to write the permutated data to -
        /// <summary>
        /// The table to write the datapoints in the system fields to.
        /// </summary>
        public string OutputTable
        {
            get { return sOutputTable; }
            set { SetField(ref sOutputTable, value, "OutputTable"); }
        }
        /// <summary>
        /// The Datarow the constructed the item (if applicable)
        /// </summary>
        public DataRow DataRow
        {
            get; //get datarow object
            set; //update datarow object
        }
        /// <summary>
        /// the 'Flag' for rule type TARGET+THRESHOLD
        /// </summary>
        private string sType = "TARGET";
        public RecipeToOutputField(DataRow dr)
        {
            DataRow = dr;
            sType = (string)dr["TYPE"];
            sMaxRecipeField = (string)dr["MAXRECIPE"];
            sMinRecipeField = (string)dr["MINRECIPE"];
            // Unlike its neighbours, RecipeTable is set through its property, so this assignment
            // raises a change notification during construction.
            RecipeTable = (string)dr["RECIPETABLE"];
            sOutputField = (string)dr["OUTPUT"];
            sOutputTable = (string)dr["OUTPUTTABLE"];
        }

        /// <summary>
        /// New RecipeToOutput Mapping
        /// </summary>
        /// <param name="type">Rule type</param>
        /// <param name="maxrecipe">Upper limit field</param>
        /// <param name="minrecipe">Lower limit field</param>
        /// <param name="recipetable">Recipe table name</param>
        /// <param name="outputfield">Output field name</param>
        /// <param name="outputtable">Output table name</param>
        public RecipeToOutputField(string type,string maxrecipe, string minrecipe, string recipetable, string outputfield, string outputtable)
        {
            sType = type;
            sMaxRecipeField = maxrecipe;
            sMinRecipeField = minrecipe;
            sRecipeTable = recipetable;
            sOutputField = outputfield;
            sOutputTable = outputtable;
        }
        /// <summary>
        /// Unique identifier for Recipe-to-Output Fields
        /// </summary>
        public override string Identity => Type;
    }
    /// <summary>
    /// System that is pegged in under a ProcessSystem - used to control the resulting recipe as sent to the
    /// PartData/Product tables
    /// </summary>
    public class RecipeToOutputMappingSystem : PropertyNotifier
    {
        /// <summary>
        /// Collection of RecipeToOutputFields
        /// </summary>
        public NotifiableCollection<RecipeToOutputField> Fields
        {
            get { return colFields; }
            set { SetField(ref colFields, value, "Fields"); }
        }
        /// <summary>
        /// Note this is unique to the end user application - As you can have more than one system per process
        /// you require a unique item to observe rather than the Identity - noy normally an issue as only one system
        /// per process that we are observing.
        /// </summary>
        public string SystemGUID
        {
            get
            { return sSystemGUID; }
            set { SetField(ref sSystemGUID, value, "SystemGUID"); }
        }
        /// <summary>
        /// Unique identifier - the SystemGUID
        /// </summary>
        public override string Identity => SystemGUID;

        public DataRow DataRow
        {
            get; //get row
            set; //update row
        }
        /// <summary>
        /// Initialised to an empty string, so Identity is "" rather than null until a GUID is
        /// assigned.
        /// </summary>
        private string sSystemGUID = "";
        private NotifiableCollection<RecipeToOutputField> colFields = new NotifiableCollection<RecipeToOutputField>();

        /// <summary>
        /// Maps a system from a datarow to a notifiable object that can control the recipe and output tables
        /// </summary>
        /// <param name="dr">Datarow of the SYSTEM table</param>
        public RecipeToOutputMappingSystem(DataRow dr)
        {
            DataRow = dr;
            sSystemGUID = (string)dr["GUID"];
            // Fields are read from the FIELD table filtered by this row's SYSTEM_Id. The SYSTEM
            // row must therefore carry a SYSTEM_Id column as well as GUID.
            DataRow[] drs = dr.Table.DataSet.Tables["FIELD"].Select("SYSTEM_Id=" + dr["SYSTEM_Id"].ToString());
            foreach (DataRow d in drs)
            {
                colFields.Add(new RecipeToOutputField(d));
            }
        }

        /// <summary>
        /// New control element (identity) for GUI manipulation
        /// </summary>
        /// <param name="GUID">Unique id of the System</param>
        public RecipeToOutputMappingSystem(string GUID)
        {
            // A system created from a GUID only has no DataRow and starts with an empty Fields
            // collection.
            sSystemGUID = GUID;
        }
    }
    /// <summary>
    /// Shift within a Line - name and start/end clock times
    /// </summary>
    [Serializable]
    public class Shift : PropertyNotifier
    {
        private string sGUID; //Unique id of the Shift
        /// <summary>
        /// Unique Identifier
        /// </summary>
        public string GUID
        {
            get { return sGUID; }
            set { SetField(ref sGUID, value, "GUID"); }
        }

        /// <summary>
        /// Enforce the uniqueness of the GUID
        /// </summary>
        public override string Identity => GUID;

        private string sName; //Name of the Shift

        /// <summary>
        /// Name
        /// </summary>
        public string Name
        {
            get { return sName; }
            set { SetField(ref sName, value, "Name"); }
        }

        private string sStartTime; //Starttime of Shift @ 00:00 - 24:00 real clock time
        /// <summary>
        /// Starttime for shift as a 00:00 (24 hour clock) - in a string format (lenient)
        /// </summary>
        public string StartTime
        {
            get { return sStartTime; }
            set { SetField(ref sStartTime, value, "StartTime"); }
        }

        private string sEndTime; //Endtime of Shift @ 00:00 - 24:00 real clock time

        /// <summary>
        /// Endtime for shift as 00:00 (24 hour clock) - in a string format (lenient)
        /// </summary>
        public string EndTime //Time string (2000-01-01 hh:mm:ss or hh:mm:ss
        {
            get { return sEndTime; }
            set { SetField(ref sEndTime, value, "EndTime"); }
        }

        private DataRow drShift; //shift table datarow
        /// <summary>
        /// Data row that created the shift.
        /// </summary>
        public DataRow DataRow
        {
            get { return drShift; }
            // The row is set without a change notification.
            set { drShift = value; }
        }

        /// <summary>
        /// Creates a shift class from a shift Datarow
        /// </summary>
        /// <param name="dr">Datarow of a row in the Shift table</param>
        public Shift(DataRow dr)
        {
            sGUID = (string)dr["GUID"];
            sName = (string)dr["NAME"];
            // Start and end times are kept as raw strings, and nothing here validates their
            // format.
            sStartTime = (string)dr["STARTTIME"];
            sEndTime = (string)dr["ENDTIME"];
            drShift = dr;
            // The parent LINE rows are looked up by LINE_Id, which therefore must be present in
            // the SHIFT row and parseable in the filter.
            DataRow[] drs = dr.Table.DataSet.Tables["LINE"].Select("LINE_Id=" + dr["LINE_Id"].ToString());
        }

        public Shift(string sName,string sStartTime,string sEndTime)
        {
            // A shift created by hand gets a new GUID and has no DataRow. The times are stored
            // exactly as given, without parsing.
            sGUID = Guid.NewGuid().ToString();
            this.sName = sName;
            this.sStartTime = sStartTime;
            this.sEndTime = sEndTime;
        }
    }

    /// <summary>
    /// Core data tranfer between mapping recipe and output tables that are exported to the server
    /// </summary>
    public class TableCrossReference : PropertyNotifier
    {
        private string _parentTable; //recipe table name
        private string _parentGUID; //GUID associated with the recipe
        private string _destinationTable; //output table name
        private string _destinationGUID; //GUID to associate the calculated values from recipe table
        /// <summary>
        /// Keys are column names of the reference table and values are the matching column names in
        /// the other table (see Normalize).
        /// </summary>
        private AlveZa.ObservableDictionary<string, string> _mappedFields; // collection of fields projected from recipe
        //to output (HUGELY important as recipe tables can have duplicate col names, these objects
        //insulate against this and specify which columns in recipe table maps to which columns in output table
        /// <summary>
        /// Unique identifier for the recipe-to-output grouping
        /// </summary>
        public override string Identity
        {
            // The identity is the recipe table name, so two cross references with the same
            // ParentTable share one identity.
            get
            {
                return ParentTable;
            }
        }

        /// <summary>
        /// Primary observable for the GUID used to constuct the Table mappings.
        /// </summary>
        public string ParentGUID
        {
            get { return _parentGUID; }
            set
            {
                SetField(ref _parentGUID, value, "ParentGUID");
            }
        }

        /// <summary>
        /// Primary observable for the GUID used to constuct the Table mappings.
        /// </summary>
        public string DestinationGUID
        {
            get { return _destinationGUID; }
            set { SetField(ref _destinationGUID, value, "DestinationGUID"); }
        }

        /// <summary>
        /// Primary observable for the ParentTable associated with the mapping process.
        /// </summary>
        public string ParentTable
        {
            get { return _parentTable; }
            set { SetField(ref _parentTable, value, "ParentTable"); }
        }

        /// <summary>
        /// Primary observable for the DestinationTable associated with the mapping process.
        /// </summary>
        public string DestinationTable
        {
            get { return _destinationTable; }
            set { SetField(ref _destinationTable, value, "DestinationTable"); }
        }

        /// <summary>
        /// Construct the mapping between the 'parent' and 'destination' tables
        /// </summary>
        /// <param name="parent">Recipe table name</param>
        /// <param name="pguid">Recipe GUID</param>
        /// <param name="destination">Output table name</param>
        /// <param name="dguid">Output GUID</param>
        public TableCrossReference(string parent, string pguid, string destination, string dguid)
        {
            // These assignments go through the property setters, so each one raises its own change
            // notification during construction.
            ParentGUID = pguid;
            DestinationGUID = dguid;
            ParentTable = parent;
            DestinationTable = destination;
            // The dictionary starts empty. Normalize throws until an entry exists for every
            // reference column.
            MappedFields = new AlveZa.ObservableDictionary<string, string>();
        }

        /// <summary>
        /// Report the mappings as debug ooutput
        /// </summary>
        /// <returns>Text of the mapping</returns>
        public override string ToString()
        {
            // The dictionary is embedded through its own ToString, so the text depends on how
            // ObservableDictionary formats itself.
            return $"{ParentTable}->{DestinationTable} {MappedFields}";
        }
        /// <summary>
        /// Renames the columns of a copy of Rogue to the mapped column names of Standard
        /// </summary>
        /// <param name="Standard">Table whose column names are the reference</param>
        /// <param name="Rogue">Table whose columns are renamed in the copy</param>
        /// <returns>Renamed copy of Rogue</returns>
        public DataTable Normalize(DataTable Standard, DataTable Rogue)
        {
            // Renaming happens on a copy, so the Rogue table passed in keeps its own column names.
            DataTable delta = Rogue.Copy();
            // Every column of Standard must have an entry in MappedFields, or the whole call fails
            // with KeyNotFoundException. Rogue columns that no entry points at keep their names.
            // Example: with MappedFields {"ASSET" -> "ASSET_ID"}, a Standard column ASSET and a
            // Rogue column ASSET_ID, the copy comes back with a column named ASSET.
            foreach (DataColumn dc in Standard.Columns)
            {
                string original = dc.ColumnName;
                if (!MappedFields.ContainsKey(original))
                {
                    throw new KeyNotFoundException("Colmun could not be located");
                }
                // The dictionary maps a Standard (reference) column name to the name that column
                // has in Rogue. The lookup runs key to value, not the other way round.
                string correct = MappedFields[original];
                // The match is exact and case-sensitive. If the target name already exists in the
                // copy, DataColumnCollection raises DuplicateNameException.
                foreach (DataColumn col in delta.Columns)
                {
                    if (col.ColumnName.Equals(correct))
                    {
                        col.ColumnName = original;
                    }
                }
            }
            return delta;
        }

        /// <summary>
        /// Collection of mapped tables
        /// </summary>
        public AlveZa.ObservableDictionary<string,string> MappedFields
        {
            get { return _mappedFields; }
            set { SetField(ref _mappedFields, value, "MappedFields"); }
        }
    }
}
