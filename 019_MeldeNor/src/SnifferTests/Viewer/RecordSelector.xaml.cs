/*
 * Lets a user pick one test record held by a remote data service. The chosen table, a day range, a
 * search text and an optional circuit id become query criteria that are sent over HTTP, and the
 * rows that come back become a set of CircuitRecord objects for the view. Setters drive the flow:
 * setting ValidTables can select the first table, a new SelectedTable reloads records, and changes
 * to SearchText or SearchDays run the query again. OutputTable, Host and Port must be set before a
 * query can run, and LoadLookups should run first so records get readable completion text.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using DataservData = AlveZa.FenbeTro;
using GlobalFunctions = AlveZa.Global.Functions;

namespace MeldeNor.SnifferTests.Viewer
{
    public partial class RecordSelector : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// The change callback raises PropertyChanged even when the value is set through a binding
        /// or SetValue and the CLR setter is skipped. A change made through the setter therefore
        /// raises the event twice.
        /// </summary>
        public static readonly DependencyProperty SelectedRecordProperty = DependencyProperty.Register(
                                                                                                        "SelectedRecord",
                                                                                                        typeof (CircuitRecord),
                                                                                                        typeof (RecordSelector),
                                                                                                        new PropertyMetadata(default (CircuitRecord),
                                                                                                                             (sender, args) =>
                                                                                                                             {
                                                                                                                                 var control = sender as RecordSelector;
                                                                                                                                 control?.NotifyOfChange("SelectedRecord");
                                                                                                                             })
                                                                                               );

        /// <summary>
        /// Works like SelectedRecordProperty. The callback only raises PropertyChanged; the reload
        /// in TableChanged happens only when the CLR setter is used.
        /// </summary>
        public static readonly DependencyProperty SelectedTableProperty = DependencyProperty.Register(
                                                                                                      "SelectedTable",
                                                                                                      typeof (DataservData.Table),
                                                                                                      typeof (RecordSelector),
                                                                                                      new PropertyMetadata(default (DataservData.Table),
                                                                                                                           (sender, args) =>
                                                                                                                           {
                                                                                                                               var control = sender as RecordSelector;
                                                                                                                               control?.NotifyOfChange("SelectedTable");
                                                                                                                           })
                                                                                             );
        private List<DataservData.Table> _validTables;
        /// <summary>
        /// A value of -1 means no single circuit is requested. Any value of zero or more switches
        /// LoadCircuits and QueryRecords to a lookup by circuit id.
        /// </summary>
        private long                     _circuitId    = -1;
        private HashSet<CircuitRecord>   _loadedCircuits;
        private string                   _searchText;
        /// <summary>
        /// Kept as text because it binds to a chosen entry of _searchIntervals. LoadCircuits parses
        /// it into a day count.
        /// </summary>
        private string                   _searchDays = "30";
        private string                   _host;
        private string                   _port;
        private DataservData.Table       _outputTable;
        /// <summary>
        /// "All" does not parse as an int, so it leaves days at -1 and no date criterion is added.
        /// </summary>
        private string[]                 _searchIntervals = {"1", "7", "30", "90", "365", "All"};
        /// <summary>
        /// Stays null until LoadLookups succeeds. While it is null, every CompletionString comes
        /// back null.
        /// </summary>
        private AlveZa.LookupListCollection _lookups;

        public RecordSelector()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Reads the lookup lists into _lookups, which QueryRecords uses to turn completion codes
        /// into text. Any failure is swallowed, so _lookups keeps its previous value, which is null
        /// if it never loaded.
        /// </summary>
        internal void LoadLookups()
        {
            try
            {
                var lookups = new DataSet();
                // The schema must be read before ReadXml so the incoming XML maps onto typed
                // tables and columns.
                lookups.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-16\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"ROOT\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"LOOKUPLIST\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"UNKNOWNSTATE\">                <xs:complexType>                  <xs:attribute name=\"display\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"spanish\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"forecolor\" type=\"xs:int\" use=\"required\" />                  <xs:attribute name=\"backcolor\" type=\"xs:int\" use=\"required\" />                </xs:complexType>              </xs:element>              <xs:element name=\"SOURCE\">                <xs:complexType>                  <xs:attribute name=\"path\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"parameter1\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"parameter2\" type=\"xs:string\" use=\"required\" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=\"unbounded\" name=\"ITEM\">                <xs:complexType>                  <xs:attribute name=\"value\" type=\"xs:decimal\" use=\"required\" />                  <xs:attribute name=\"display\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"spanish\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"forecolor\" type=\"xs:int\" use=\"required\" />                  <xs:attribute name=\"backcolor\" type=\"xs:int\" use=\"required\" />                  <xs:attribute name=\"isDefault\" type=\"xs:boolean\" default=\"false\" />                  <xs:attribute name=\"isSubmitable\" type=\"xs:boolean\" default=\"true\" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=\"description\" type=\"xs:string\" use=\"required\" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
                // The host and port come from the PART_Selector element, not from this control's
                // Host and Port properties.
                lookups.ReadXml($"http://{PART_Selector.Host}:{PART_Selector.Port}/%%SPECIAL::CONFIGURATIONDATAPATH%%IdLookups.xml");
                // Only lists under the "TABLE" prefix are compiled. QueryRecords later looks them
                // up by keys of the form TABLE::name::FIELD::field.
                _lookups = GlobalFunctions.CompileLookupListCollectionFromDataset(lookups, new [] {"TABLE"});
            }
            catch (Exception)
            {
                //nada
            }
        }

        public CircuitRecord SelectedRecord
        {
            get => (CircuitRecord) GetValue(SelectedRecordProperty);
            set
            {
                // CircuitRecord equality compares Id only. Assigning another object with the same
                // Id is ignored.
                if (Equals(SelectedRecord, value))
                    return;

                SetValue(SelectedRecordProperty, value);
                NotifyOfChange();
            }
        }

        public HashSet<CircuitRecord> LoadedCircuits
        {
            get => _loadedCircuits;
            set
            {
                if (Equals(_loadedCircuits, value))
                    return;

                _loadedCircuits = value;
                NotifyOfChange();
            }
        }

        /// <summary>
        /// A new value re-queries at once using the current SearchText. If SearchText is null, the
        /// query is the plain one and the first record gets selected.
        /// </summary>
        public string SearchDays
        {
            get => _searchDays;
            set
            {
                if (string.Equals(_searchDays, value, StringComparison.Ordinal))
                    return;

                _searchDays = value;
                LoadCircuits(SearchText);
                NotifyOfChange();
            }
        }

        public string[] SearchIntervals
        {
            get => _searchIntervals;
            set
            {
                if (Equals(_searchIntervals, value))
                    return;

                _searchIntervals = value;
            }
        }

        public string SearchText
        {
            get => _searchText;
            set
            {
                if (string.Equals(_searchText, value, StringComparison.Ordinal))
                    return;

                _searchText = value;
                // The selection is cleared before reloading because the old record may not be in
                // the filtered results. The text search branch of LoadCircuits never picks a new
                // record.
                SelectedRecord = null;
                LoadCircuits(SearchText);
                NotifyOfChange();
            }
        }

        public DataservData.Table OutputTable
        {
            get => _outputTable;
            set
            {
                if (_outputTable == value)
                    return;

                _outputTable = value;
                NotifyOfChange();
            }
        }

        /// <summary>
        /// When a list arrives and nothing is selected yet, its first table is selected. That goes
        /// through the SelectedTable setter, so it also triggers a load. An empty list leaves
        /// SelectedTable null.
        /// </summary>
        public List<DataservData.Table> ValidTables
        {
            get => _validTables;
            set
            {
                if (Equals(_validTables, value))
                    return;

                _validTables = value;

                if ((value != null) && (SelectedTable == null))
                {
                    if (_validTables.Count > 0)
                        SelectedTable = _validTables[0];
                }

                NotifyOfChange();
            }
        }

        /// <summary>
        /// Compares by reference. Setting the same table again does not reload.
        /// </summary>
        public DataservData.Table SelectedTable
        {
            get => (DataservData.Table) GetValue(SelectedTableProperty);
            set
            {
                if (SelectedTable == value)
                    return;

                SetValue(SelectedTableProperty, value);
                NotifyOfChange();
                // Runs after the notification, so listeners already see the new table when the
                // reload starts.
                TableChanged();
            }
        }

        public string Host
        {
            get => _host;
            set
            {
                if (string.Equals(_host, value, StringComparison.Ordinal))
                    return;

                _host = value;
                NotifyOfChange();
            }
        }

        public string Port
        {
            get => _port;
            set
            {
                if (string.Equals(_port, value, StringComparison.Ordinal))
                    return;

                _port = value;
                NotifyOfChange();
            }
        }

        /// <summary>
        /// Changing the id does not reload by itself. The new id takes effect at the next
        /// LoadCircuits call.
        /// </summary>
        public long CircuitId
        {
            get => _circuitId;
            set
            {
                if (_circuitId == value)
                    return;

                _circuitId = value;
                NotifyOfChange();
            }
        }

        /// <summary>
        /// Loads the unfiltered set for the new table and selects its first record.
        /// </summary>
        private void TableChanged()
        {
            if (SelectedTable == null)
                return;

            LoadCircuits();
        }

        /// <summary>
        /// A null filterText means load without a text filter. A non-null one, even an empty
        /// string, takes the search path.
        /// </summary>
        private void LoadCircuits(string filterText = null)
        {
            // Stays -1 when SearchDays is null or "All". QueryRecords adds a date criterion only
            // for a positive count.
            var days = -1;
            if (int.TryParse(SearchDays, out var parsedDays))
                days = parsedDays;

            // Both tables must be set. Otherwise nothing is queried and LoadedCircuits is left as
            // it was.
            if ((SelectedTable == null) || (OutputTable == null))
                return;

            // With a circuit id, the day range is dropped by passing -1, so that circuit is found
            // however old it is. Without an id and without a filter, the day range applies. The
            // first record of the set becomes the selection, or null if the query failed.
            if ((CircuitId >= 0) || (filterText == null))
            {
                LoadedCircuits = QueryRecords(CircuitId >= 0 ? -1 : days);
                SelectedRecord = LoadedCircuits?.FirstOrDefault();
                return;
            } 

            // The search text is matched against the serial field and then against the model
            // field. This takes two requests because QueryRecords filters on only one field per
            // call.
            var serialResults = QueryRecords(days, SearchText, OutputTable.SerialField);
            var modelResults = QueryRecords(days, SearchText, OutputTable.ModelField);
            // Both queries must succeed. If either returns null, the previous LoadedCircuits
            // stays. Records found by both searches collapse into one entry because CircuitRecord
            // equality and hashing use only Id.
            if ((serialResults != null) && (modelResults != null))
            {
                var newHashSet = new HashSet<CircuitRecord>();
                foreach (var entry in serialResults.Concat(modelResults))
                    newHashSet.Add(entry);

                LoadedCircuits = newHashSet;
            }
        }

        /// <summary>
        /// Builds a criteria collection, sends it to the GetData endpoint sorted by the output
        /// table's date field, and maps each returned row to a CircuitRecord. It returns null when
        /// the service reports a status other than 1, the payload does not deserialize to a
        /// DataSet, or mapping any row throws.
        /// </summary>
        public HashSet<CircuitRecord> QueryRecords(int days, string filterText = null, string filterField = null)
        {
            var criteria = new DataservData.CriterionCollection();            
            // For example, days = 7 keeps rows whose date field is on or after the current local
            // time minus seven days. Zero or a negative count adds no date limit.
            if (days > 0)
            {
                var startCriterion = new DataservData.Criterion(OutputTable.Fields[OutputTable.DateField], DataservData.Criterion.CompareType.GreaterThanOrEqual, DateTime.Now.Subtract(TimeSpan.FromDays(days)));
                criteria.Add(startCriterion);
            }

            // Uses the fixed column name Circuit_ID rather than a field named by OutputTable.
            if (CircuitId >= 0)
            {
                var idCriterion = new DataservData.Criterion(OutputTable.Fields["Circuit_ID"], DataservData.Criterion.CompareType.Equal, CircuitId);
                criteria.Add(idCriterion);
            }

            // Only exactly -1 counts as no circuit here. An empty or null filterText adds no text
            // criterion, so the serial and model searches in LoadCircuits then return the same
            // rows.
            if ((CircuitId == -1) && (!string.IsNullOrEmpty(filterText)))
            {
                var filterCriterion = new DataservData.Criterion(OutputTable.Fields[filterField], DataservData.Criterion.CompareType.Contains, filterText);
                criteria.Add(filterCriterion);
            }

            // The criteria travel as a Base64 string in the query string of the URL.
            string path = $"http://{Host}:{Port}/GetData?Table={OutputTable.Name}&Criteria={GlobalFunctions.SerializeToBase64(criteria)}&SortField={OutputTable.DateField}";

            var response = new DataSet();
            // The response envelope is read against a fixed schema, so ResponseStatus, ObjectData
            // and ObjectCompressed come back typed. The casts below rely on those types.
            response.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"DataServ_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            response.ReadXml(path);

            // Assumes the envelope has at least one row. A status of 1 is the only one treated as
            // success.
            if ((int)response.Tables[0].Rows[0]["ResponseStatus"] == 1)
            {
                var result = new DataSet();
                var serialized = response.Tables[0].Rows[0]["ObjectData"] as string;
                // ObjectCompressed picks which decoder turns the Base64 ObjectData back into an
                // object. A result that is not a DataSet becomes null and gives a null return.
                if ((bool)response.Tables[0].Rows[0]["ObjectCompressed"]) result = GlobalFunctions.DeserializeCompressedObjectFromBase64(serialized) as DataSet;
                else result = GlobalFunctions.DeserializeFromBase64(serialized) as DataSet;

                if (result != null)
                {
                    try
                    {
                        // The preset column is found by name prefix, so a column named
                        // PresetGlobalLeakRate followed by a suffix is still picked up. Only the
                        // first match is used.
                        var presetColumnName = result.Tables[0]?.Columns.Cast<DataColumn>().FirstOrDefault(x => x.ColumnName.StartsWith("PresetGlobalLeakRate"))?.ColumnName;
                        return new HashSet<CircuitRecord>(result.Tables[0].Rows.Cast<DataRow>().Select(row =>
                                                                                                       {
                                                                                                            // Every cast must match the column type. One
                                                                                                            // mismatched row throws inside the projection, the
                                                                                                            // catch swallows it, and the whole call returns
                                                                                                            // null. CompletionString is set to null when the
                                                                                                            // lookup list or the code's state is missing, which
                                                                                                            // replaces the "Unknown" default.
                                                                                                            // PresetGlobalLeakRate becomes -1 when the column is
                                                                                                            // absent or the cell is DBNull.
                                                                                                            return new CircuitRecord
                                                                                                            {
                                                                                                                Id = (long)row["Circuit_ID"],
                                                                                                                Serial = (string) row[OutputTable.SerialField] ,
                                                                                                                Model = (string)row[OutputTable.ModelField],
                                                                                                                CompletionCode = Convert.ToSingle(row[OutputTable.CodeField]),
                                                                                                                CompletionString = _lookups?.get_LookupListFor($"TABLE::{OutputTable.Name}::FIELD::{OutputTable.CodeField}")?.get_CurrentState(Convert.ToDecimal(row[OutputTable.CodeField]))?.BaseText,
                                                                                                                RunDate = (DateTime) row[OutputTable.DateField],
                                                                                                                PresetGlobalLeakRate = Convert.ToSingle((presetColumnName != null) && (row.Table.Columns.Contains(presetColumnName)) && (row[presetColumnName] != DBNull.Value) ? row[presetColumnName] : -1f)
                                                                                                            };
                                                                                                        }));
                    }
                    catch (Exception)
                    {

                    }
                }
            }

            // Reached on a non-success status, an undecodable payload or a row mapping failure.
            // Callers treat null as leaving their state unchanged.
            return null;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// CallerMemberName fills in the calling property's name, so setters can call this with no
        /// argument.
        /// </summary>
        private void NotifyOfChange([CallerMemberName] string propertyName = "")
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }

    /// <summary>
    /// One test run as shown in the selector. Its identity is Id alone, which lets HashSet merge
    /// duplicate rows from separate queries.
    /// </summary>
    public class CircuitRecord
    {
        public long Id { get; set; }
        public float CompletionCode { get; set; }
        /// <summary>
        /// Kept only when the object is built without an initializer that sets CompletionString.
        /// QueryRecords always assigns it.
        /// </summary>
        public string CompletionString { get; set; } = "Unknown";
        public DateTime RunDate { get; set; }
        public string Serial { get; set; }
        public string Model { get; set; }

        public float PresetGlobalLeakRate { get; set; }

        /// <summary>
        /// Called only after the public overload has ruled out null and a differing type.
        /// </summary>
        protected bool Equals(CircuitRecord other)
        {
            return Id == other.Id;
        }

        public override bool Equals(object obj)
        {
            if (obj is null)
                return false;
            if (ReferenceEquals(this, obj))
                return true;
            // Exact runtime types must match, so a subclass instance never equals a base
            // CircuitRecord with the same Id.
            if (obj.GetType() != this.GetType())
                return false;
            return Equals((CircuitRecord) obj);
        }

        /// <summary>
        /// Hashes the same Id that Equals compares, so equal records land in the same HashSet
        /// bucket.
        /// </summary>
        public override int GetHashCode()
        {
            return Id.GetHashCode();
        }

        
    }
}
