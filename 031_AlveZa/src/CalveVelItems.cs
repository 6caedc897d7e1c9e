/*
 * Holds named environment settings, each built from a DataRow with Name, Value, Display, DataType
 * and optional Location columns, and gathers them in a lockable collection searchable by position
 * or by name. GetDefaultEnvironment and GetDefaultDashboardEnvironment build DataSets from one
 * inline schema whose ENVIRONMENTITEM table holds string columns, then fill it with default rows
 * that the CalveVelItem constructor can read. The constructor keeps Value as the row's raw text,
 * while the Value setter converts assigned values to the type named in DataType, so DataType has
 * to be set before Value is assigned.
 */
using System;
using System.Data;
using System.IO;
using System.Collections;

namespace AlveZa
{
    /// <summary>
    /// Collection of CalveVelItem settings that can be looked up by position or by name. Adding and
    /// positional access take the same lock; lookup by name does not.
    /// </summary>
    [Serializable()]
	public class CalveVelItemCollection : System.Collections.CollectionBase
	{
        /// <summary>
        /// Private lock object taken by Add and both accessors of the integer indexer, so those
        /// calls on one collection run one at a time; because it is private, outside code cannot
        /// take the same lock.
        /// </summary>
        private readonly object ObjSyncLock = new object();

        public CalveVelItemCollection()
        {
        }

        /// <summary>
        /// Appends to the underlying CollectionBase list and returns the new item's zero-based
        /// index; Name is not compared against existing items, so two items may share a name.
        /// </summary>
        public virtual int Add(CalveVelItem value)
        {
            lock(ObjSyncLock)
                return List.Add(value);
        }

		/// <summary>
		/// Positional access; an index outside 0..Count-1 throws ArgumentOutOfRangeException from
		/// the underlying list, and the getter casts the stored object back to CalveVelItem.
		/// </summary>
		public virtual CalveVelItem this[int index]
        {
            get
            {
                lock (ObjSyncLock)
                    return (CalveVelItem)(List[index]);
            }
            set 
            {
                lock (ObjSyncLock)
                    List[index] = value;
            }
        }	//indexer


        public virtual CalveVelItem this[string sName]
        {
            get
            {
                CalveVelItem item = null;
                // The scan does not stop at a match, so when names repeat the last matching item
                // is returned; comparison is the case-sensitive string ==, and null comes back
                // when nothing matches or the collection is empty.
                for (int i = 0; i <= List.Count - 1; i++)
                {
                    if (((CalveVelItem)(List[i])).Name == sName)
                        item = (CalveVelItem)(List[i]);
                }
                return item;
            }
        }	//indexer
	}

    [Serializable()]
    public class CalveVelItem
    {
        /// <summary>
        /// Public static array naming three settings.
        /// </summary>
        public static string[] REQUIRED_ENVIRONMENT_ITEMS = new string[] { "SIQSerial", "ControlHMI", "CurrentLanguage" };

        private string sName;

        /// <summary>
        /// Holds the row's text as read by the constructor until the Value setter stores a
        /// converted value.
        /// </summary>
        private object oValue;

        private string sDisplay;

        private string sLocation;

        /// <summary>
        /// Type resolved from the row's DataType text; it decides which branch the Value setter
        /// takes.
        /// </summary>
        private Type dtDataType;

        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }

        public object Value
        {
            get { return oValue; }
            // For an enum DataType the incoming value is cast to string and parsed as an integer,
            // so "2" stores the int 2 (not an enum member) and "abc" stores null; a non-string
            // value throws InvalidCastException at the cast. Other types go through
            // Convert.ChangeType, e.g. "300" with System.Int32 becomes the int 300 and "True" with
            // System.Boolean becomes true, while "abc" to Int32 throws FormatException.
            set 
            {
                //if its an enum we need to convert from its int value
                if (dtDataType != null && dtDataType.IsEnum)
                {
                    // The -999 start value is overwritten by TryParse on success and on failure
                    // alike, so it never reaches oValue.
                    int outValue = -999;
                    if (Int32.TryParse((string)value, out outValue))
                        oValue = outValue;
                    else
                        oValue = null;
                }
                else //otherwise, convert it to the data type that it is assigned to
                    oValue = Convert.ChangeType(value, dtDataType); 
            }

        }

        public string Display
        {
            get { return sDisplay; }
            set { sDisplay = value; }
        }

        public Type DataType
        {
            get { return dtDataType; }
            set { dtDataType = value; }
        }

        public string Location
        {
            get { return sLocation; }
            set { sLocation = value; }
        }

        /// <summary>
        /// Copies Name, Value, Display and DataType from the row with string casts, so a DBNull in
        /// any of them throws InvalidCastException. Value is stored directly, skipping the setter's
        /// conversion, so it stays text until reassigned.
        /// </summary>
        public CalveVelItem(DataRow dr)
        {
            sName = (string)dr["Name"];
            oValue = (string)dr["Value"];
            sDisplay = (string)dr["Display"];

            // The column check comes first because indexing a column the table lacks throws; a
            // missing column or a null cell both fall back to "Generic", the group most default
            // rows use.
            if (!dr.Table.Columns.Contains("Location") || dr["Location"] == DBNull.Value)
                sLocation = "Generic";
            else
                sLocation = (string)dr["Location"];

            // Type.GetType returns null for a name it cannot resolve, which later makes the Value
            // setter throw.
            dtDataType = Type.GetType((string)dr["DataType"]);
        }

        /// <summary>
        /// Returns the held value's text, e.g. "True" for a freshly read ControlHMI row, or "300"
        /// after the setter has turned UnitSkipTime into an int.
        /// </summary>
        public override string ToString()
        {
            return oValue.ToString();
        }

        /// <summary>
        /// Builds a new DataSet on each call: the inline schema defines an ENVIRONMENTITEM table
        /// whose columns are all strings, with Location and the two RangeValidation columns
        /// optional, and rows are added in the order written. RangeValidationMin and
        /// RangeValidationMax are not filled here, so they stay null in every row.
        /// </summary>
        public static DataSet GetDefaultEnvironment()
        {
            DataSet ds = new DataSet();
            // ReadXmlSchema has to run before any row is built, because it is what creates the
            // ENVIRONMENTITEM table and the columns the indexers below refer to.
            ds.ReadXmlSchema(new StringReader(
                            "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" targetNamespace=\"http://tempuri.org/DataEngineEnvironment.xsd\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"ENVIRONMENT\">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=\"unbounded\" name=\"ENVIRONMENTITEM\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element name=\"Value\" type=\"xs:string\" />              <xs:element name=\"Display\" type=\"xs:string\" />              <xs:element name=\"DataType\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"Location\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"RangeValidationMin\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"RangeValidationMax\" type=\"xs:string\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"
                            ));

            // Each setting follows the same steps: NewRow, fill the columns, then Rows.Add; a row
            // that is built but not added does not become part of the table.
            DataRow dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "SIQSerial";
            dr["Display"] = "CyreTor Serial Number";
            dr["DataType"] = "System.String";
            dr["Value"] = "S1015XXX";
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "ControlHMI";
            dr["Display"] = "Engine Controls HMI Display";
			dr["DataType"] = "System.Boolean";
            dr["Value"] = "True";
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "EnableNotification";
            dr["Display"] = "Enable Notification For This System.";
			dr["DataType"] = "System.Boolean";
            dr["Value"] = "False";
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "EnablePrinting";
            dr["Display"] = "Enable Printing Configuration and Utilites For This System.";
			dr["DataType"] = "System.Boolean";
            dr["Value"] = "False";
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "EnableOPIDValidation";
            dr["Display"] = "Enable Operator ID Validation On the HMI.";
            dr["DataType"] = "System.Boolean";
            dr["Value"] = "False";
            // Location groups settings; the OPID rows here share one group.
            dr["Location"] = "OPID";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "OPIDValidationParameter";
            dr["Display"] = "OPID Validation Parameter (REGEX,QUERY, etc.)";
            dr["DataType"] = "System.String";
            dr["Value"] = "";
            dr["Location"] = "OPID";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "OPIDValidationConnectionString";
            dr["Display"] = "OPID Validation Connection String. (Used for QUERY style.)";
            dr["DataType"] = "System.String";
            dr["Value"] = "";
            dr["Location"] = "OPID";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "OPIDLogoutType";
            // The codes are explained only in this Display text; by that text the default 1 means
            // automatic logout is disabled.
            dr["Display"] = "OPID Automatic Logout Type (1 = disabled, 2 = shifts, 3 = timeout)";
            dr["DataType"] = "System.Int32";
            dr["Value"] = "1";
            dr["Location"] = "OPID";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "OPIDLogoutInfo";
            dr["Display"] = "OPID Automatic Logout Parameter Info. (Shifts is a comma seperated list of 24hr:min values; Timeout is number of minutes to timeout)";
            dr["DataType"] = "System.String";
            dr["Value"] = "False";
            dr["Location"] = "OPID";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "FailedToWriteHistoryPromptTag";
            dr["Display"] = "Failed To Write History Prompt Tag";
            dr["DataType"] = "System.String";
            // Values like this are stored as given; nothing in this class parses them.
            dr["Value"] = "TAGGROUP::StreamBlock::TAG::Stream Beltador Did Not Reset";
            dr["Location"] = "History";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "FailedToWriteHistoryPromptValue";
            dr["Display"] = "Failed To Write History Prompt Value";
            dr["DataType"] = "System.String";
            dr["Value"] = "Literal::1";
            dr["Location"] = "History";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "FailedToWriteHistoryPromptFunction";
            dr["Display"] = "Failed To Write History Prompt Result Function";
            dr["DataType"] = "System.String";
            dr["Value"] = "TAGGROUP::FunctionBlock::TAG::Simple Function Override Reset";
            dr["Location"] = "History";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "BitmapQuality";
            dr["Display"] = "Quality of networked bitmaps";
            dr["DataType"] = "System.String";
            // BitmapQuality is typed System.String, so the Value setter keeps "35" as text rather
            // than turning it into a number.
            dr["Value"] = "35";
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "SnifferTestEnabled";
            dr["Display"] = "Sniffer Test Enabled";
            dr["DataType"] = "System.Boolean";
            // Value gets a bool here instead of text; the schema makes the column string-typed, so
            // the row holds the text form "False".
            dr["Value"] = false;
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "AggressiveHMIFocus";
            dr["Display"] = "Aggressive HMI Focus Enabled";
            dr["DataType"] = "System.Boolean";
            dr["Value"] = false;
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);
            
            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "ScannerAllowTabAccept";
            dr["Display"] = "HMI - Scanner Accept on Tab";
            dr["DataType"] = "System.Boolean";
            dr["Value"] = false;
            dr["Location"] = "HMI";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            return ds;
        }


        /// <summary>
        /// Uses the same schema as GetDefaultEnvironment but fills it with dashboard settings; the
        /// two methods return separate DataSets that share no rows.
        /// </summary>
        public static DataSet GetDefaultDashboardEnvironment()
        {
            DataSet ds = new DataSet();
            ds.ReadXmlSchema(new StringReader(
                            "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" targetNamespace=\"http://tempuri.org/DataEngineEnvironment.xsd\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"ENVIRONMENT\">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=\"unbounded\" name=\"ENVIRONMENTITEM\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element name=\"Value\" type=\"xs:string\" />              <xs:element name=\"Display\" type=\"xs:string\" />              <xs:element name=\"DataType\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"Location\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"RangeValidationMin\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"RangeValidationMax\" type=\"xs:string\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"
                ));

            DataRow dr = null;

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "UnitSkipTime";
            dr["Display"] = "Unit Skip Time (seconds)";
            dr["DataType"] = "System.Int32";
            // Int32 settings carry their numbers as text; "300" becomes the int 300 only once it
            // passes through the Value setter.
            dr["Value"] = "300";
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "MonitorTimeFrame";
            dr["Display"] = "Default System Monitor Time Frame";
            dr["DataType"] = "System.Int32";
            dr["Value"] = "1";
            dr["Location"] = "Monitor";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "MonitorIncludesStations";
            dr["Display"] = "Show Individual Stations in System Monitor";
            dr["DataType"] = "System.Boolean";
            dr["Value"] = "True"; 
            dr["Location"] = "Monitor";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "MonitorIncludesProcesses";
            dr["Display"] = "Show Processes in System Monitor";
            dr["DataType"] = "System.Boolean";
            dr["Value"] = "True";
            dr["Location"] = "Monitor";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "MonitorIncludesGroups";
            dr["Display"] = "Show Groups in System Monitor";
            dr["DataType"] = "System.Boolean";
            dr["Value"] = "True";
            dr["Location"] = "Monitor";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "SystemIconSize";
            dr["Display"] = "Menu Item Icon Size";
            dr["DataType"] = "System.Int32";
            dr["Value"] = "48";
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "LiveFPS";
            dr["Display"] = "Frames Per Second On Live Screen";
            dr["DataType"] = "System.Int32";
            dr["Value"] = "4";
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "SecurityTimeout";
            dr["Display"] = "Security Timeout (milliseconds)";
            dr["DataType"] = "System.Int32";
            // The unit is stated only in the Display text: 60000 milliseconds is one minute.
            dr["Value"] = "60000";
            dr["Location"] = "Generic";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            dr = ds.Tables["ENVIRONMENTITEM"].NewRow();
            dr["Name"] = "IgnoreVersion";
            dr["Display"] = "Ignore system version";
            dr["DataType"] = "System.Boolean";
            dr["Value"] = "False";
            // This is the only row in either default set that uses the Compatibility group.
            dr["Location"] = "Compatibility";
            ds.Tables["ENVIRONMENTITEM"].Rows.Add(dr);

            return ds;
        }
    }
}
