/*
 * Models one station read from a DataRow. It polls the station's HTTP status endpoint and mirrors
 * the station's configuration and table data into a folder named after host and port under the
 * global BasePath. The timer from BeginPolling calls UpdateSystemState, which reports through
 * SetField. The "Online" branch of SetField triggers FillTableList, which reads Table.xml into
 * Tables and builds one SQLite cache definition per table in CacheTables. A caching pass then
 * fills either LZ4-compressed XML .dat files or .db3 stores in 1000-row pages, and SystemData and
 * SystemData_SQLite read them back. Environment, recipe, lookup and customization data load lazily
 * from the station or from offline copies.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Xml;

namespace DorsaTia {
    /// <summary>
    /// One station's live state and local cache. Every property setter routes through SetField
    /// below, so change notifications and the online/offline side effects happen in one place.
    /// Fields written directly, as several methods here do, raise no notification.
    /// </summary>
    [Serializable()]
    public class DataservSystem : PropertyNotifier {
        /// <summary>
        /// Identity backing fields, filled by the DataRow constructor from the Display, SIQSerial,
        /// HostName, IP, ListenPort, SystemType and GUID columns. An empty sIP makes the next
        /// status tick resolve an address instead of polling.
        /// </summary>
        protected string sDisplay;
        protected string sSerialNumber;
        protected string sHostName;
        protected string sListenPort;
        protected string sIP;
        protected string sSystemType;
        protected DataRow drStation;
        protected string sGUID;
        protected string sLine;

        /// <summary>
        /// Null until FetchTableDefinitions finishes reading Table.xml, and set back to null when
        /// that read fails. SetField and CacheOutputData test it to decide whether definitions must
        /// be fetched again and whether caching can start.
        /// </summary>
        protected AlveZa.FenbeTro.TableCollection dtcTables;
        /// <summary>
        /// Status poll timer created by BeginPolling. Its Elapsed handler stops it before each
        /// check and restarts it afterwards, so ticks do not overlap.
        /// </summary>
        protected System.Timers.Timer tmrOnline;

        protected DataservSystem.SystemGeneration eGeneration;

        #region Identity Implementation
        /// <summary>
        /// Identity is the GUID, so two instances built from rows with the same GUID report the
        /// same identity.
        /// </summary>
        public override string Identity {
            get { return GUID; }
        }
        #endregion

        #region Caching
        /// <summary>
        /// When true, definitions, recipes, lookups and environment are read from files saved under
        /// BasePath instead of from the station. The SQLite caching path skips network fetches, and
        /// the poll timer is not restarted.
        /// </summary>
        private bool workingOffline = false;
        /// <summary>
        /// Progress of the current caching pass, from 0 upward toward 100. FetchTableData(object)
        /// gives each table a share of 100/N, and each per-table method adds that share in fifths.
        /// With 4 tables each table is worth 25, so each step adds 5.
        /// </summary>
        public float PercentCached { get; set; }

        /// <summary>
        /// True until a caching pass finishes, and set back to true whenever the system comes
        /// online again.
        /// </summary>
        public bool FirstTimeCache {
            get { return bFirstTimeCache; }
            private set {; }
        }

        /// <summary>
        /// The "WorkingOffline" branch of SetField also calls FillTableList, so the table
        /// definitions are reread from the source that matches the new mode.
        /// </summary>
        public bool WorkingOffline {
            get { return workingOffline; }
            set {
                SetField(ref workingOffline, value);
            }
        }

        /// <summary>
        /// True only for the duration of the SetField call in ResolveIPAddress, so handlers of the
        /// IP change notification raised inside that call see it set.
        /// </summary>
        public bool PerformingAutoIPUpdate { get; private set; }

        /// <summary>
        /// Result of a .dat cache read. HasValidData is false when the file is missing or
        /// unreadable or yields no DataSet. For a null DataSet, CacheDate is the default DateTime
        /// rather than a file time.
        /// </summary>
        public struct CachedSystemDataTable {
            public bool HasValidData;
            public DataSet DataSet;
            public DateTime CacheDate;

        }

        /// <summary>
        /// Reads one table's cache. When the global CacheUseSQLite environment item parses as true,
        /// the SQLite store is read in full ("ALL"). Otherwise DataCache\&lt;TableName&gt;.dat
        /// under CachePath is decompressed and parsed.
        /// </summary>
        public CachedSystemDataTable SystemData(string TableName) {
            // bool.Parse accepts only true/false text in any case; other text throws to the
            // caller.
            if (DorsaTia.GetInstance().EnvironmentItems["CacheUseSQLite"] != null && bool.Parse(DorsaTia.GetInstance().EnvironmentItems["CacheUseSQLite"].Value.ToString())) {
                return SystemData_SQLite(TableName, "ALL", "1");
            }

            CachedSystemDataTable cached = new CachedSystemDataTable();

            // PathInFolder runs before the try, so a table name that resolves outside DataCache
            // throws ArgumentException to the caller instead of returning HasValidData false.
            System.IO.FileInfo fi = new System.IO.FileInfo(PathInFolder(Path.Combine(this.CachePath, "DataCache"), TableName + ".dat"));

            if (fi.Exists) {
                try {
                    DataSet ds = GetCachedData(fi.FullName);
                    cached.DataSet = ds;
                    // GetCachedData returns null for a corrupt file after deleting it, so the next
                    // caching pass rebuilds that table from scratch.
                    if (ds == null) {
                        cached.CacheDate = new DateTime();
                        cached.HasValidData = false;
                    }
                    else {
                        // The file's modification time stands for when the data was cached,
                        // because FetchTableData rewrites the whole file on every pass.
                        cached.CacheDate = fi.LastWriteTime;
                        cached.HasValidData = true;
                    }
                }
                catch {
                    cached.HasValidData = false;
                }
            }
            else
                cached.HasValidData = false;

            return cached;
        }

        /// <summary>
        /// SQLite counterpart that carries the cache Table definition in place of a DataSet.
        /// </summary>
        public struct CachedSystemDataTable_SQLite {
            public bool HasValidData;
            public AlveZa.FenbeTro.Table CacheTable;
            public DateTime CacheDate;
        }

        /// <summary>
        /// Validity here depends on CacheTables holding the name, which happens only after
        /// FetchTableDefinitions has run, not on the .db3 file existing. Any NumberOfRows value
        /// other than "All" returns the newest 1000 rows.
        /// </summary>
        public CachedSystemDataTable SystemData_SQLite(string TableName, string NumberOfRows = "1000", string PageID = "1") {

            CachedSystemDataTable cached = new CachedSystemDataTable();
            // CacheDate comes from the .db3 file's write time. A failure reading it falls back to
            // the default DateTime while the data still counts as valid.
            System.IO.FileInfo fi = new System.IO.FileInfo(Path.Combine(CachePath, "DataCache", TableName + ".db3"));

            // Creating DataCache here lets the SQLite interface open its file path even before any
            // caching pass has run.
            if (!Directory.Exists(Path.Combine(CachePath, "DataCache"))) {
                Directory.CreateDirectory(Path.Combine(CachePath, "DataCache"));
            }

            // Unknown names report HasValidData false without touching the disk. This includes
            // every name before the definitions load.
            if (CacheTables.ContainsKey(TableName)) {
                try {
                    DataSet ds = GetCachedData_SQLite(TableName, NumberOfRows, PageID);
                    cached.DataSet = ds;
                    if (ds == null) {
                        cached.CacheDate = new DateTime();
                        cached.HasValidData = false;
                    }
                    else {
                        try {
                            cached.CacheDate = fi.LastWriteTime;
                        }
                        catch (Exception) {
                            cached.CacheDate = new DateTime();
                        }
                        cached.HasValidData = true;
                    }
                }
                catch {
                    cached.HasValidData = false;
                }
            }
            else {
                cached.HasValidData = false;
            }

            return cached;
        }

        /// <summary>
        /// Returns the write time of the first entry GetFiles lists. No sorting is applied, so
        /// which table's file that is depends on the listing order. DateTime.MinValue means the
        /// folder is missing or empty.
        /// </summary>
        public DateTime GetLastCacheDateTime() {
            DirectoryInfo dir = new DirectoryInfo(CachePath + "\\DataCache");

            if (dir.Exists) {
                FileInfo[] files = dir.GetFiles();
                if (files.Length >= 1)
                    return files[0].LastWriteTime;
            }

            return DateTime.MinValue;
        }
        #endregion

        /// <summary>
        /// Changes only through SetField with the "Online" name, called from UpdateSystemState.
        /// </summary>
        public bool Online {
            get { return bOnline; }
        }

        /// <summary>
        /// Filled from the AssemblyVersion item of a status response, and keeps its last value
        /// while offline.
        /// </summary>
        public string AssemblyVersion { get; private set; }

        /// <summary>
        /// Returns the last date/time the system status was checked
        /// </summary>
        public DateTime LastStatusCheck {
            get { return dtLastStatusCheck; }
            set {
                SetField(ref dtLastStatusCheck, value);
            }
        }

        /// <summary>
        /// triggers the SystemTablesLoaded event whenever set.  this is so everything is properly initialized
        /// </summary>
        public bool TablesReady {
            get { return bTablesReady; }
            set {
                // The event fires after the change notification and even when the value is
                // unchanged. When set at the end of a caching pass it is raised on that pass's
                // thread-pool thread.
                SetField(ref bTablesReady, value);
                SystemTablesLoaded?.Invoke(this, EventArgs.Empty);
            }
        }

        public string CachePath {
            get {
                // Concatenates BasePath, HostName (which falls back to IP) and ListenPort with no
                // separator after BasePath, so BasePath has to end with one. For BasePath
                // C:\Cache\, host st1 and port 8080 the result is C:\Cache\st1_8080.
                return DorsaTia.GetInstance().BasePath + HostName + "_" + ListenPort;
            }
        }

        /// <summary>
        /// HTTP and SQL addresses use the IP when it is known and fall back to the host name.
        /// CachePath and the saved file paths use HostName instead, so the folder name does not
        /// change once an IP is resolved.
        /// </summary>
        public string HostToRead {
            get {
                if (!String.IsNullOrEmpty(sIP)) {
                    return sIP;
                }
                else {
                    return sHostName;
                }
            }
        }

        /// <summary>
        /// FetchTableDefinitions assigns dtcTables directly, so rebuilding the definitions raises
        /// no Tables change notification; only this setter does.
        /// </summary>
        public AlveZa.FenbeTro.TableCollection Tables {
            get { return dtcTables; }
            set {
                SetField(ref dtcTables, value);
            }
        }

        public string GUID {
            get { return sGUID; }
            set {
                SetField(ref sGUID, value);
            }
        }

        public DataRow DataRow {
            get { return this.drStation; }
            set {
                SetField(ref drStation, value);
            }
        }

        public string ListenPort {
            get { return sListenPort; }
            set {
                SetField(ref sListenPort, value);
            }
        }

        public string SystemType {
            get { return sSystemType; }
            set {
                SetField(ref sSystemType, value);
            }
        }

        public string IP {
            get { return sIP; }
            set {
                SetField(ref sIP, value);
            }
        }

        /// <summary>
        /// Reading falls back to IP when no host name is set, but writing stores only the host
        /// name, so setting an empty name makes the getter return the IP.
        /// </summary>
        public string HostName {
            get {
                string sHost = sHostName;
                if (String.IsNullOrEmpty(sHost)) {
                    sHost = IP;
                }
                return sHost;
            }
            set {
                SetField(ref sHostName, value);
            }
        }

        public string SerialNumber {
            get { return sSerialNumber; }
            set {
                SetField(ref sSerialNumber, value);
            }
        }

        public string Display {
            get { return this.sDisplay; }
            set {
                SetField(ref sDisplay, value);
            }
        }

        public string Line {
            get { return sLine; }
            set {
                SetField(ref sLine, value);

            }
        }

        private LanvoVo.RecipeCollection rcpRecipes;
        /// <summary>
        /// Loaded on first read and kept afterwards, even if WorkingOffline later changes. An
        /// exception from LoadRecipes reaches the caller with the field still null, so the next
        /// read tries again.
        /// </summary>
        public LanvoVo.RecipeCollection RcpRecipes {
            get {
                if (rcpRecipes == null)
                    LoadRecipes();

                return rcpRecipes;
            }
        }

        private AlveZa.LookupListCollection llcIDLookups;
        /// <summary>
        /// Same lazy pattern. LoadIDLookups catches nothing, so a failed read or write throws out
        /// of this getter and the next read retries.
        /// </summary>
        public AlveZa.LookupListCollection IDLookups {
            get {
                if (llcIDLookups == null)
                    LoadIDLookups();

                return llcIDLookups;
            }
        }

        public DataservSystem.SystemGeneration Generation {
            get { return eGeneration; }
            set {
                SetField(ref eGeneration, value);
            }
        }

        public event EventHandler SystemTablesLoaded;
        public event DataservSystem.DataCacheOperationEventHandler DataCacheEventHappened;

        private AlveZa.CalveVelItemCollection eicEnvItems;
        /// <summary>
        /// Every read reloads. LoadEnvironmentItems clears and refills the same collection
        /// instance, so each access costs a download, and references returned earlier see the new
        /// contents.
        /// </summary>
        public AlveZa.CalveVelItemCollection EnvironmentItems {
            get {
                LoadEnvironmentItems();
                return eicEnvItems;
            }
        }

        private Dictionary<string, TelraNix.CustomizationItem> _SystemCustomizations = null;
        /// <summary>
        /// Presence in the dictionary means enabled, because LoadCustomizations adds only enabled
        /// rows. Any exception gives false. The dictionary is created before the server read, so a
        /// load that fails midway is not retried here, and later calls see only the entries added
        /// before the failure.
        /// </summary>
        public bool CustomizationIsEnabled(string CustomizationName) {
            bool Result = false;
            try {
                if (_SystemCustomizations == null) {
                    this.LoadCustomizations();
                }
                if (_SystemCustomizations.ContainsKey(CustomizationName)) {
                    Result = true;
                }
            }
            catch (Exception) {
                //do nothing...
            }
            return Result;

        }

        /// <summary>
        /// Signature for DataCacheEventHappened, carrying DataCachedEventArgs.
        /// </summary>
        public delegate void DataCacheOperationEventHandler(
            object sender, DataCachedEventArgs e);

        /// <summary>
        /// Values are stored as integers in the station row's Generation column and cast straight
        /// back; the Description text is the display label. A missing column or DBNull selects
        /// Dataserv_ThreeZero.
        /// </summary>
        public enum SystemGeneration {
            [Description("Dataserv 3.0")]
            Dataserv_ThreeZero = 1,
            [Description("Legacy Dataserv 2.0-2.5")]
            Dataserv_TwoFive = 2,
            [Description("DataView")]
            DataView = 3
        }

        /// <summary>
        /// Written through SetField by reference, so the "Online" branch sees the new state right
        /// after assignment.
        /// </summary>
        protected bool bOnline;
        private DateTime dtLastStatusCheck;
        /// <summary>
        /// Per-table criteria for the next incremental SQL pull in FetchTableData. Each is a &gt;=
        /// condition on the largest date or identity value seen so far. Keys are Table objects
        /// rather than names.
        /// </summary>
        protected Dictionary<
        AlveZa.FenbeTro.Table,
        AlveZa.FenbeTro.CriterionCollection
        > LastCacheObject = new Dictionary<
        AlveZa.FenbeTro.Table,
        AlveZa.FenbeTro.CriterionCollection>();

        /// <summary>
        /// Maps each table name to its SQLite cache definition. It is cleared and refilled by every
        /// FetchTableDefinitions run, and the SQLite read and write paths look tables up here by
        /// name.
        /// </summary>
        protected Dictionary<string, AlveZa.FenbeTro.Table> CacheTables
            = new Dictionary<string, AlveZa.FenbeTro.Table>();

        /// <summary>
        /// Table names the station reported as "database unreachable/corrupt".
        /// FetchTableData_SQLite skips them until the system next turns online, which clears the
        /// list.
        /// </summary>
        protected List<string> ConnectionFailureTables = new List<string>();

        /// <summary>
        /// Static, so one lock serializes .dat reads and writes across every DataservSystem
        /// instance, not only within one.
        /// </summary>
        private static Object lockObject = new Object();
        /// <summary>
        /// Static queue shared by all instances to limit concurrent caching passes. A pass that
        /// finds one entry removes it and adds itself, so the count normally stays at one. The wait
        /// loop in FetchTableData engages only when two entries are present.
        /// </summary>
        private static System.Collections.Generic.Queue<DataservSystem> CacheQueue
            = new System.Collections.Generic.Queue<DataservSystem>();
        private bool bTablesReady;
        /// <summary>
        /// Set true before a pass starts and false when it ends. The "Online" branch of SetField
        /// checks it so that a poll does not start a second pass on top of a running one.
        /// </summary>
        public bool isCaching = false;
        private bool bFirstTimeCache = true;
        /// <summary>
        /// Time the last full pass finished. DateTime.MinValue makes the 60-minute gate in SetField
        /// pass at once, and reaching online resets it to that value.
        /// </summary>
        private DateTime dLastCacheTime = DateTime.MinValue;

        /// <summary>
        /// Shared setter. For most names, a value equal under the default comparer returns false
        /// with no effect; otherwise it stores the value and raises the change notification. The
        /// property name comes from the caller unless passed, and "Online" and "WorkingOffline" add
        /// extra behavior. Any exception is shown in a message box and reported as a change (true).
        /// </summary>
        protected bool SetField<T>(ref T field, T value,
            [CallerMemberName] string propertyName = null) {
            #region My Try Catch
            try {
                // Reached on every status tick, whether or not the state changed. While the old
                // state is online and definitions exist, each call may start a background pass, if
                // the global AutoCacheData item is true and more than 60 minutes have passed since
                // the last pass. When the system first comes online, bOnline still holds false
                // here, so this check first runs on the following tick.
                if (propertyName == "Online") {
                    //if we are coming back online, the tables may not exist, check
                    if (bOnline && dtcTables != null) {
                        if (!isCaching)
                            Task.Run(() => {
                                if (Convert.ToBoolean(DorsaTia.GetInstance().EnvironmentItems["AutoCacheData"].Value)) {
                                    if ((DateTime.Now - dLastCacheTime).TotalMinutes > 60) {
                                        // Set here ahead of CacheOutputData;
                                        // FetchTableData(object) sets it again and clears it when
                                        // its pass ends.
                                        isCaching = true;
                                        CacheOutputData();
                                    }
                                }
                            });
                    }
                    if (EqualityComparer<T>.Default.Equals(field, value))
                        return false;

                    // field is bOnline passed by reference, so from here bOnline holds the new
                    // state.
                    field = value;

                    // Only the offline-to-online edge reaches here with bOnline true. Missing
                    // definitions are fetched again, which also starts caching when AutoCacheData
                    // is on. Failed tables get another chance, and the hourly gate reopens.
                    if (bOnline) {
                        if (dtcTables == null) {
                            FillTableList();
                        }
                        ConnectionFailureTables.Clear();
                        bFirstTimeCache = true;
                        dLastCacheTime = DateTime.MinValue;
                    }

                    // Raised on both edges, before the Online property notification.
                    this.OnOnlineStateChanged();

                    OnPropertyChanged(propertyName);
                    return true;
                }
                else if (propertyName == "WorkingOffline") {
                    if (EqualityComparer<T>.Default.Equals(field, value))
                        return false;
                    field = value;
                    OnPropertyChanged(propertyName);
                    FillTableList();
                    return true;
                }
                else {
                    if (EqualityComparer<T>.Default.Equals(field, value))
                        return false;

                    field = value;
                    OnPropertyChanged(propertyName);
                    return true;
                }
            }
            catch (Exception e) {
                // Runs on whichever thread called the setter, including timer and task threads.
                MessageBox.Show(e.Message + " " + e.StackTrace);
            }
            return true;
            #endregion
        }

        /// <summary>
        /// Builds a system from a station row. Display, SIQSerial, HostName, IP, ListenPort,
        /// SystemType and GUID are cast to string, so DBNull in any of them throws. Line may be
        /// DBNull, and the Generation column may be absent altogether. Pass bPollStatus false for
        /// an instance that never polls.
        /// </summary>
        public DataservSystem(DataRow dr, bool bPollStatus = true) {
            //sets up polling of system
            this.drStation = dr;
            this.sDisplay = (string)dr["Display"];
            this.sSerialNumber = (string)dr["SIQSerial"];
            this.sHostName = (string)dr["HostName"];
            this.sIP = (string)dr["IP"];
            this.sListenPort = (string)dr["ListenPort"];
            this.sSystemType = (string)dr["SystemType"];
            this.sGUID = (string)dr["GUID"];
            if (dr["Line"] != DBNull.Value) {
                this.sLine = (string)dr["Line"];
            }
            if (dr.Table.Columns.Contains("Generation") && dr["Generation"] != DBNull.Value) {
                // The value is unboxed straight into the enum, so it has to be a boxed Int32 or
                // the enum itself. Other numeric types throw InvalidCastException.
                this.eGeneration = (DataservSystem.SystemGeneration)dr["Generation"];
            }
            else {
                this.eGeneration = DataservSystem.SystemGeneration.Dataserv_ThreeZero;
            }
            if (bPollStatus)
                this.BeginPolling();
        }

        /// <summary>
        /// Blank system with a fresh GUID. Nothing is polled, and host, port and IP stay null until
        /// set.
        /// </summary>
        public DataservSystem() {
            this.sGUID = Guid.NewGuid().ToString();
        }

        /// <summary>
        /// begin watching for connectivity changes, and as a worker thread in .NET, raise updated system events when noticed
        /// </summary>
        public virtual void BeginPolling() {
            // Calling again stops the earlier timer, so only the new one ticks.
            if (tmrOnline != null) {
                tmrOnline.Stop();
            }
            // The first interval is one second; UpdateSystemState switches it to ten seconds on
            // the first tick.
            tmrOnline = new System.Timers.Timer {
                Interval = 1000
            };
            tmrOnline.Elapsed += new System.Timers.ElapsedEventHandler(this.UpdateSystemState);
            // The start is delayed 200 ms on a pool thread and skipped while working offline, so
            // an offline instance created with polling never ticks.
            ThreadPool.QueueUserWorkItem((o) => {
                Thread.Sleep(200);
                if (!workingOffline)
                    tmrOnline.Start();
            });
        }

        /// <summary>
        /// can be called to stop the neighborhood from trying to wrangle this system
        /// </summary>
        public void HaltPolling() {
            // Needs BeginPolling to have run, since tmrOnline is null otherwise. A later
            // BeginPolling builds a new timer.
            tmrOnline.Stop();
            tmrOnline.Dispose();
        }

        /// <summary>
        /// Returns at once. Tables and CacheTables are rebuilt on a background task, and the end of
        /// the caching pass that follows is signalled through TablesReady.
        /// </summary>
        public void FillTableList() {
            Task.Run(() => { FetchTableDefinitions(null); });
        }

        /// <summary>
        /// Rebuilds Tables and CacheTables from Table.xml, then either starts caching or reports
        /// 100 percent, and finally copies the station's configuration files.
        /// </summary>
        private void FetchTableDefinitions(object stateInfo) {
            #region TableDefinitions
            //            Define tables for use in the cache
            string url = "";

            // Offline reads the copy saved by an earlier online run. Online requests the file from
            // the station, with the %%SPECIAL::CONFIGURATIONDATAPATH%% token sent as part of the
            // path.
            if (workingOffline) {
                url = DorsaTia.GetInstance().BasePath + HostName + "_" + ListenPort + "\\Table.xml";
            } else {
                url = "http://" + HostToRead + ":" + sListenPort + "/%%SPECIAL::CONFIGURATIONDATAPATH%%Table.xml";
            }

            // Both collections are emptied before the read. During the fetch Tables is empty, and
            // after a failure it is null while CacheTables keeps whatever was added before the
            // failure.
            dtcTables = new AlveZa.FenbeTro.TableCollection();
            CacheTables.Clear();
            DataSet dsTables = new DataSet();
            // Loading the schema first types the columns and supplies defaults for optional
            // elements. Nested Field and KeyField elements become child tables linked through a
            // generated Table_Id column.
            dsTables.ReadXmlSchema(new StringReader(
                S_TABLE));
            try {
                dsTables.ReadXml(url);
                // The online copy is saved under the same folder name CachePath uses, which is
                // what the offline branch above reads.
                if (!workingOffline) {
                    string sLocation = DorsaTia.GetInstance().BasePath + HostName + "_" + ListenPort + "\\Table.xml";
                    System.IO.Directory.CreateDirectory(Path.GetDirectoryName(sLocation));
                    dsTables.WriteXml(sLocation);
                }

                foreach (DataRow drTable in dsTables.Tables["Table"].Rows) {
                    // Table_Id is the relation column ADO.NET generates for the nesting, so these
                    // selects return exactly this table's fields and key fields.
                    int iTable_Id = (int)drTable["Table_Id"];
                    DataRow[] drFields = dsTables.Tables["Field"].Select("Table_Id=" + iTable_Id.ToString());
                    DataRow[] drKeyFields = dsTables.Tables["KeyField"].Select("Table_Id=" + iTable_Id.ToString());
                    AlveZa.FenbeTro.Table table = new AlveZa.FenbeTro.Table(drTable, drFields, drKeyFields);
                    this.dtcTables.Add(table);

                    //make a copy of this data and point it to a cache table
                    DataRow drCacheTable = dsTables.Tables["Table"].NewRow();
                    // The new row belongs to the same DataTable but is never added to it. It
                    // carries a copy of the station's values, which the following lines override
                    // for the local store.
                    drCacheTable.ItemArray = (drTable.ItemArray.Clone()) as object[];

                    drCacheTable.SetField("StorageType", AlveZa.FenbeTro.Table.DataStoreType.SQLite);
                    // The .db3 path goes through PathInFolder, so a table name that escapes
                    // DataCache throws. That ends the loop in the catch below, with dtcTables set
                    // to null.
                    drCacheTable.SetField("ConnectionString", "datasource=" + PathInFolder(Path.Combine(CachePath, "DataCache"), drTable["Name"]?.ToString() + ".db3"));
                    if (!Directory.Exists(Path.Combine(CachePath, "DataCache"))) {
                        Directory.CreateDirectory(Path.Combine(CachePath, "DataCache"));
                    }
                    // InsertCreateNew is what lets FetchTableData_SQLite create the cache table
                    // when it does not exist yet.
                    drCacheTable.SetField("AppendMethod", AlveZa.FenbeTro.Table.AppendMethods.InsertCreateNew);
                    drCacheTable.SetField("SchemaStyle", AlveZa.FenbeTro.Table.SchemaStyle.NotApplicable);
                    drCacheTable.SetField("CommandType", CommandType.Text);
                    AlveZa.FenbeTro.Table CacheTableDefs = new AlveZa.FenbeTro.Table(drCacheTable, drFields, drKeyFields);
                    // Dictionary.Add throws on a duplicate name within one read; the schema's
                    // unique constraint already prevents duplicates within a single file.
                    CacheTables.Add(table.Name, CacheTableDefs);
                    // StorageType was just set to SQLite, so only that branch is reached from
                    // here. The switch attaches the matching database interface to the cache
                    // definition.
                    switch (CacheTableDefs.StorageType) {
                        case AlveZa.FenbeTro.Table.DataStoreType.SQL:
                            CacheTableDefs.Database = new AlveZa.FenbeTro.BeltadorSQLInterface(CacheTableDefs.ConnectionString);
                            CacheTableDefs.StorageType = AlveZa.FenbeTro.Table.DataStoreType.SQL;
                            break;
                        case AlveZa.FenbeTro.Table.DataStoreType.SQLite:
                            CacheTableDefs.Database = new AlveZa.FenbeTro.BeltadorSQLiteInterface(CacheTableDefs.ConnectionString);
                            CacheTableDefs.StorageType = AlveZa.FenbeTro.Table.DataStoreType.SQLite;
                            break;
                        default:
                            throw new NotImplementedException("That storage type has not been implemented as a cachedatabase yet.");
                    }

                }

                // The switch is read from the global DorsaTia instance's environment, not from
                // this system's EnvironmentItems. With caching off, progress is reported as
                // complete straight away.
                if (Convert.ToBoolean(DorsaTia.GetInstance().EnvironmentItems["AutoCacheData"].Value)) {
                    this.isCaching = true;
                    this.CacheOutputData();
                }
                else {
                    isCaching = false;
                    this.PercentCached = 100;
                }
            }
            catch (Exception) {
                //swallowed - no tables available, connection issue etc...
                dtcTables = null;
            }

            // Runs after success and failure alike, and always over HTTP, even when working
            // offline.
            LoadFilesForCache();
            #endregion
        }

        /// <summary>
        /// Copies four configuration files from the station into the root of CachePath, one DataSet
        /// read and write each, so each is saved in DataSet XML form. A failure on one file is
        /// written to the console and does not stop the others.
        /// </summary>
        private void LoadFilesForCache() {
            string baseURL = "http://" + HostToRead + ":" + sListenPort + "/%%SPECIAL::CONFIGURATIONDATAPATH%%";
            // TABLE.XML is the same path FetchTableDefinitions writes, on a case-insensitive file
            // system.
            string[] file = {
                "OUTPUTMAPPING.XML",
                "CIRCUIT.XML",
                "TABLE.XML",
                "IDLOOKUPS.XML"
            };

            foreach (string fileName in file) {
                try {
                    DataSet ds = new DataSet();
                    ds.ReadXml(baseURL + fileName);
                    ds.WriteXml(CachePath + "\\" + fileName);
                } catch (Exception e) {
                    Console.WriteLine(e.Message);
                }
            }
        }

        /// <summary>
        /// Does nothing while definitions are missing. Otherwise the pass runs on a background task
        /// and this returns immediately.
        /// </summary>
        public void CacheOutputData() {
            if (dtcTables != null)
                Task.Run(() => {
                    FetchTableData(dtcTables);
                });
        }

        /// <summary>
        /// Picks the first IPv4 address of the host name that answers a ping whose status text
        /// contains SUCCESS, and stores it through SetField so the IP change is announced. If none
        /// answers, sIP stays empty and the next tick resolves again.
        /// </summary>
        private void ResolveIPAddress(Object stateInfo) {
            try {
                IPAddress[] ipArray = System.Net.Dns.GetHostAddresses(sHostName);
                foreach (IPAddress ip in ipArray) {
                    if (!ip.ToString().Contains(":")) {
                        // IPV4 ? = string doesn't contain ':'
                        if ((!AlveZa.Global.Functions.PingAddress(ip.ToString())
                            .Status.ToString().ToUpper().Contains("SUCCESS")))
                            continue;

                        PerformingAutoIPUpdate = true;
                        SetField(ref sIP, ip.ToString());
                        PerformingAutoIPUpdate = false;
                        break;
                    }
                }
            }
            catch (Exception) {
                // A lookup failure resets the address to empty by direct write, so no IP
                // notification is raised and the next tick tries resolution again.
                sIP = "";
            }
        }
        /// <summary>
        /// Runs on a timer thread. It pauses the timer, moves the interval to ten seconds, and
        /// either starts an address lookup or performs one status request.
        /// </summary>
        private void UpdateSystemState(object sender, System.Timers.ElapsedEventArgs e) {
            //pause the timer while we do this
            ((System.Timers.Timer)sender).Stop();
            ((System.Timers.Timer)sender).Interval = 10000;

            // An empty IP turns the tick into a background address lookup with no status request.
            // A null IP, as left by the parameterless constructor, is not equal to "" and goes
            // straight to the status request using the host name.
            if (sIP == "") {
                ThreadPool.QueueUserWorkItem(ResolveIPAddress);
            }
            else {
                // The request reports this program's version to the station; EscapeUriString
                // escapes the whole URL at once.
                string sAddress = Uri.EscapeUriString("http://" + HostToRead + ":" + this.ListenPort + "/Status?Type=DASHBOARD&AssemblyVersion=" + this.GetVersionString());
                try {
                    WebRequest req = WebRequest.Create(sAddress);

                    req.Timeout = 10000;
                    WebResponse wr = req.GetResponse();

                    DataSet dsData = new DataSet();
                    // CloseInput makes disposing the reader close the response stream.
                    using (XmlReader xmlreader = XmlReader.Create(wr.GetResponseStream(), new XmlReaderSettings { CloseInput = true }))
                    {
                        // The schema types ResponseStatus as int, so the (int) cast below unboxes
                        // correctly.
                        dsData.ReadXmlSchema(new StringReader(
                            S_DATASERV_RESPONSE));
                        dsData.ReadXml(xmlreader);
                    }

                    // Online means status 1 and ObjectData starting with StatusMessageResponse.
                    // Any other answer counts as offline without an exception.
                    bool bIsOnline = ((int)dsData.Tables[0].Rows[0]["ResponseStatus"] == 1) && ((string)dsData.Tables[0].Rows[0]["ObjectData"]).StartsWith("StatusMessageResponse");
                    if (bIsOnline) {
                        string objectData = (string)dsData.Tables[0].Rows[0]["ObjectData"];
                        if (objectData != null) {
                            objectData = objectData.Replace("StatusMessageResponse?", "");
                            // Example: "StatusMessageResponse?AssemblyVersion:1.2.3&Up:1" becomes
                            // {AssemblyVersion: 1.2.3, Up: 1}. An item without a colon, or a
                            // repeated key, throws here, and the catch turns that into offline. A
                            // value containing its own colon keeps only the text before that
                            // colon.
                            Dictionary<string, string> items = objectData.Split('&').Select(item => item.Split(':'))
                               .ToDictionary(s => s[0], s => s[1]);

                            if (items.ContainsKey("AssemblyVersion")) {
                                this.AssemblyVersion = items["AssemblyVersion"];
                            }
                        }
                    }
                    // Customizations are reloaded only on an offline-to-online edge, and before
                    // SetField updates bOnline. A failed load reaches the catch below and marks
                    // the system offline.
                    if (!bOnline && bIsOnline) {
                        this.LoadCustomizations();
                    }
                    // Called on every successful tick, not only on changes, which is what lets the
                    // Online branch of SetField run its hourly auto-cache check.
                    SetField(ref bOnline, bIsOnline, "Online");
                }
                catch (Exception) {
                    // Timeouts, refused connections, unexpected XML and customization load
                    // failures all end here as offline.
                    SetField(ref bOnline, false, "Online");
                    //swallow? - whatever happened, it didn't work
                }
            }
            //update the times
            if (!workingOffline)
                ((System.Timers.Timer)sender).Start();
        }

        public event OnlineStateChangedEventHandler OnlineStateChanged;
        /// <summary>
        /// The arguments are the negation of the current state and the current state. Because this
        /// runs only after a change, they describe the edge.
        /// </summary>
        protected void OnOnlineStateChanged() {
            if (OnlineStateChanged != null) {
                OnlineStateChanged(this, new OnlineStateChangedEventArgs(!this.bOnline, this.bOnline));
            }
        }

        /// <summary>
        /// Major.Minor.Build of the entry assembly, for example 3.2.15; the revision part is
        /// dropped.
        /// </summary>
        private string GetVersionString() {
            Version version = System.Reflection.Assembly.GetEntryAssembly().GetName().Version;
            return String.Format("{0}.{1}.{2}", version.Major, version.Minor, version.Build);
        }

        /// <summary>
        /// Combines folder and name, and throws unless the full path stays inside the folder. The
        /// trailing separator stops sibling prefixes from matching: with folder C:\c\DataCache,
        /// "x.dat" passes, while "..\DataCache2\x.dat" resolves to C:\c\DataCache2\x.dat, which
        /// does not start with C:\c\DataCache\ and throws. The comparison ignores case.
        /// </summary>
        private static string PathInFolder(string folder, string fileName) {
            string file = Path.Combine(folder, fileName);
            string fullFolder = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            if (!Path.GetFullPath(file).StartsWith(fullFolder, StringComparison.OrdinalIgnoreCase))
                throw new ArgumentException("The name '" + fileName + "' does not resolve to a file inside '" + folder + "'.");
            return file;
        }

        /// <summary>
        /// Picks the decompressor from the extension: .dat is LZ4 with 1 MB blocks and .bin is
        /// GZip, both holding XML with an inline schema. Any other extension returns an empty
        /// DataSet. The static lock keeps reads from interleaving with FetchTableData's writes. A
        /// missing file returns null.
        /// </summary>
        public DataSet GetCachedData(string CachedFileName) {
            DataSet ds = new DataSet();

            if (System.IO.File.Exists(CachedFileName)) {
                try {
                    lock (lockObject) {
                        using (FileStream streamWriter = new FileStream(CachedFileName, FileMode.Open)) {
                            if (CachedFileName.ToUpper().EndsWith(".DAT")) {
                                using (LZ4.LZ4Stream stream1024dupe = new LZ4.LZ4Stream(streamWriter, LZ4.LZ4StreamMode.Decompress, LZ4.LZ4StreamFlags.None, 1024 * 1024)) {
                                    ds.ReadXml(stream1024dupe, XmlReadMode.ReadSchema);
                                }
                            }
                            else if (CachedFileName.ToUpper().EndsWith(".BIN")) {
                                using (GZipStream unzip = new System.IO.Compression.GZipStream(streamWriter, System.IO.Compression.CompressionMode.Decompress)) {
                                    ds.ReadXml(unzip, XmlReadMode.ReadSchema);
                                }

                            }
                        }

                        return ds;
                    }
                }
                catch (Exception ee) {
                    try {
                        // A file that fails to read is deleted so the next pass starts that table
                        // over, and null is returned.
                        File.Delete(CachedFileName);
                    } catch (Exception) {
                        Console.WriteLine("Failed to delete corrupt file '" + CachedFileName + "'");
                    }
                    Console.WriteLine(ee.Message + "\r\n" + ee.StackTrace);
                    return null;
                }
            }
            else {
                return null;
            }
        }

        /// <summary>
        /// Returns the cached rows newest first, sorted by the date field, else the identity
        /// column, else the first field. Null means the name is unknown, no database is attached,
        /// the connection fails, or the table has not been created yet.
        /// </summary>
        public DataSet GetCachedData_SQLite(string TableName, string NumberofRows = "1000", string PageIndex = "1") {
            DataSet cachedDS = new DataSet();

            if (CacheTables.ContainsKey(TableName)) {
                AlveZa.FenbeTro.Table table = CacheTables[TableName];
                string sError = "";
                if ((table.Database == null)
                        || (!table.Database.CanConnect(ref sError))
                        || !table.Database.TableExists(table.DatabaseName)) {
                    return null;
                }
                int pageIndex = 1;
                int nRows = 1000;

                // "All" in any case returns every row; any other value returns the first page of
                // 1000 rows.
                if (NumberofRows.Equals("All", StringComparison.CurrentCultureIgnoreCase)) {
                    string sTime = "";
                    if (table.DateField != null && table.DateField != "" && table.Fields[table.DateField] != null) {
                        sTime = table.Fields[table.DateField].Name;
                        DataTable newDataTable = table.Database.GetData(table, sTime, ListSortDirection.Descending);
                        cachedDS.Tables.Add(newDataTable);

                    }
                    else if (table.IdentityColumn != null && table.IdentityColumn != "" && table.Fields[table.IdentityColumn] != null) {
                        sTime = table.Fields[table.IdentityColumn].Name;
                        DataTable newDataTable = table.Database.GetData(table, sTime, ListSortDirection.Descending);

                        cachedDS.Tables.Add(newDataTable);
                    }
                    else {
                        sTime = table.Fields[0].Name;
                        DataTable newDataTable = table.Database.GetData(table, sTime, ListSortDirection.Descending);
                        cachedDS.Tables.Add(newDataTable);
                    }
                }
                else {
                    string sTime = "";
                    if (table.DateField != null && table.DateField != "" && table.Fields[table.DateField] != null) {
                        sTime = table.Fields[table.DateField].Name;
                        DataTable newDataTable = table.Database.GetData(table, nRows, pageIndex, sTime, ListSortDirection.Descending);
                        cachedDS.Tables.Add(newDataTable);
                    }
                    else if (table.IdentityColumn != null && table.IdentityColumn != "" && table.Fields[table.IdentityColumn] != null) {
                        sTime = table.Fields[table.IdentityColumn].Name;
                        DataTable newDataTable = table.Database.GetData(table, nRows, pageIndex, sTime, ListSortDirection.Descending);

                        cachedDS.Tables.Add(newDataTable);
                    }
                    else {
                        sTime = table.Fields[0].Name;
                        DataTable newDataTable = table.Database.GetData(table, nRows, pageIndex, sTime, ListSortDirection.Descending);
                        cachedDS.Tables.Add(newDataTable);
                    }
                }
                return cachedDS;
            }
            return null;
        }

        /// <summary>
        /// Legacy cache path for one table, writing a .dat file. XML tables are taken whole. SQL
        /// tables are loaded from the previous cache file and topped up with rows at or past its
        /// largest date or identity value, either straight from the station's database or through
        /// the paged remote call. Errors are written to the console and end this table's work.
        /// </summary>
        private void FetchTableData(AlveZa.FenbeTro.Table T, float fraction) {
            this.PercentCached += fraction / 5;
            string debugMsg = "";
            try {
                string sConnection = T.ConnectionString;
                string sError = "";
                bool dsSuccess = false;
                // PathInFolder throws inside the try for names that escape the folder, so such a
                // table is logged and skipped.
                string cacheLocation = PathInFolder(Path.Combine(CachePath, "DataCache"), T.Name + ".dat");
                string cacheLocation_bin = PathInFolder(Path.Combine(CachePath, "DataCache"), T.Name + ".bin");
                // Three generations of cache location, checked newest first below. A cache found
                // at an older location is written back as .dat, so later passes find it first.
                string oldStyleCache = PathInFolder(CachePath, T.Name + ".bin");

                DataSet cachedDS = null;
                DataTable ExtractedData = null;
                DataSet DSResult = null;
                AlveZa.FenbeTro.FenbeTrobase dsDB = null;

                //first, check the storage type, if XML (kept by the station), just
                //aquire it in dataset form
                if (T.StorageType == AlveZa.FenbeTro.Table.DataStoreType.XML) {
                    if (workingOffline) {
                        // Offline, an XML table is only re-read from its own .dat file. A
                        // missing or corrupt file makes GetCachedData return null, and the
                        // dereference throws into the outer catch.
                        ExtractedData = GetCachedData(cacheLocation).Tables[0];
                    }
                    else {
                        ExtractedData = AlveZa.Global.Functions.GetTableDataFromDataservEngine(
                            "http://" + HostToRead + ":" + sListenPort + "/GetData?Table=" + T.Name
                            , ref sError).Tables[T.DatabaseName].Copy();
                    }
                    this.PercentCached += fraction / 5;
                }
                //if SQL, check to see if it matches with the
                //existing collection of cached data, if not, pull the existing xml
                //and see if theres an end date and isn't bad - then use it to populate the query
                else if (T.StorageType == AlveZa.FenbeTro.Table.DataStoreType.SQL) {
                    debugMsg += "Checking Table " + T.Name + "\r\n";
                    if (!(LastCacheObject.ContainsKey(T))) {
                        //if no - any format of data available?
                        //check for cache
                        if (File.Exists(cacheLocation))
                            cachedDS = GetCachedData(cacheLocation);
                        //check for old cache
                        else if (File.Exists(cacheLocation_bin))
                            cachedDS = GetCachedData(cacheLocation_bin);
                        //check for old old cache
                        else if (File.Exists(oldStyleCache))
                            cachedDS = GetCachedData(oldStyleCache);
                    }

                    // Online only. Direct SQL is tried when the connection string mentions
                    // localhost or the station's host name, which means the database sits on the
                    // polled station.
                    if (!workingOffline) {
                        //check the connectivity to the local database...
                        if ((!sConnection.ToUpper().Contains("LOCALHOST"))
                            && (!sConnection.ToUpper().Contains(sHostName.ToUpper()))) {
                            debugMsg += "The table is not a local SQL Table\r\n";
                            // The table's database isn't on the system we're trolling
                        }
                        else {
                            // Table is on the system we're troll'n
                            if (sConnection.ToUpper().Contains("LOCALHOST"))
                            {
                                // localhost means the station itself, so it is replaced with the
                                // address used to reach the station.
                                sConnection = AlveZa.Global.Functions.CaseInsensitiveReplace(sConnection, "localhost", HostToRead);
                            }
                            dsDB = new AlveZa.FenbeTro.BeltadorSQLInterface(sConnection);
                            if (dsDB.CanConnect(ref sError)) {
                                dsSuccess = true;
                            }
                            else {
                                debugMsg += "The table is local, but cannot connect '" + sError + "'\r\n";
                                // can't connect to the database - fail
                            }
                        }

                        AlveZa.FenbeTro.CriterionCollection sNewCriteriaCollection = new AlveZa.FenbeTro.CriterionCollection();
                        // The largest date or identity value in the old cache becomes a >= bound,
                        // so only rows at or after it are queried.
                        if (cachedDS != null) {
                            //criteria should be greater than or equal to the greatest value of the date field in the dataset
                            if (T.DateField != "") {
                                //date field based - but may not be an actual time
                                AlveZa.FenbeTro.Field DateField = T.Fields[T.DateField];
                                object oMax = cachedDS.Tables[T.DatabaseName].Compute("max(" + T.DateField + ")", string.Empty);
                                sNewCriteriaCollection.Add(new AlveZa.FenbeTro.Criterion(DateField, AlveZa.FenbeTro.Criterion.CompareType.GreaterThanOrEqual, oMax));
                                LastCacheObject[T] = sNewCriteriaCollection;
                            } else if (T.IdentityColumn != "") {
                                AlveZa.FenbeTro.Field iField = T.Fields[T.IdentityColumn];
                                // guaranteed to be ok because otherwise it won't get here...
                                object oMax = cachedDS.Tables[T.DatabaseName].Compute("max(" + T.IdentityColumn + ")", string.Empty);
                                sNewCriteriaCollection.Add(new AlveZa.FenbeTro.Criterion(iField, AlveZa.FenbeTro.Criterion.CompareType.GreaterThanOrEqual, oMax));
                                LastCacheObject[T] = sNewCriteriaCollection;
                            } else {
                                // no time and no identity column - just use the restricted

                                // actually we're going to ignore it since we can't really know how large the table will be 
                                // if we don't know what to restrict it about...

                                sNewCriteriaCollection = null;
                                // Dropping cachedDS here means the file is rewritten from the new
                                // extract alone.
                                cachedDS = null;

                            }

                        }

                        //check the cached properties
                        if (dsSuccess) {
                            try {
                                // A null collection comes only from the case with no date and no
                                // identity column. An empty one, when no old cache was found,
                                // queries with no criteria.
                                if (sNewCriteriaCollection == null) {
                                    if (this.LastCacheObject.ContainsKey(T)) {
                                        ExtractedData = dsDB.GetData(T,
                                            this.LastCacheObject[T],
                                            "",
                                            ListSortDirection.Ascending);
                                    } else {
                                        ExtractedData = dsDB.GetData(T, "", ListSortDirection.Ascending);
                                    }
                                } else {
                                    ExtractedData = dsDB.GetData(T, sNewCriteriaCollection, "", ListSortDirection.Ascending);
                                }
                            }
                            catch {
                                //could not cache the data properly (bad table name, bad column name etc)
                                //just swallow it...
                            }
                        }

                        //if no luck, see if the target is local to the routine, but the source system is remote.
                        if (ExtractedData == null) {
                            // Fallback when the direct query was not possible or failed: the first
                            // 1000 rows through the station's paged interface. A null result ends
                            // this table without writing.
                            ExtractedData = AlveZa.Global.Functions.GetPagedRemoteData(HostToRead, sListenPort, T.Name, 1000, ref sError);
                            if (ExtractedData == null) {
                                //data problem
                                return;
                            }
                            ExtractedData.TableName = T.DatabaseName;
                        }
                    }
                    this.PercentCached += fraction / 5;
                }

                // Remembers the new maximum so the next pass can query from it. Skipped offline,
                // where nothing new was read.
                AlveZa.FenbeTro.CriterionCollection nextCriteria = new AlveZa.FenbeTro.CriterionCollection();
                //for local data, set the next criteria (for remote) or set the last cache object (for local) 
                if (cachedDS != null && !WorkingOffline) {
                    if (T.DateField != "") {
                        AlveZa.FenbeTro.Field DateField = T.Fields[T.DateField];
                        object oMax = ExtractedData.Compute("max(" + T.DateField + ")", string.Empty);
                        nextCriteria.Add(new AlveZa.FenbeTro.Criterion(DateField, AlveZa.FenbeTro.Criterion.CompareType.GreaterThanOrEqual, oMax));
                        LastCacheObject[T] = nextCriteria;
                    } else if (T.IdentityColumn != "") {
                        AlveZa.FenbeTro.Field iField = T.Fields[T.IdentityColumn];
                        // guaranteed to be ok because otherwise it won't get here...
                        object oMax = ExtractedData.Compute("max(" + T.IdentityColumn + ")", string.Empty);
                        nextCriteria.Add(new AlveZa.FenbeTro.Criterion(iField, AlveZa.FenbeTro.Criterion.CompareType.GreaterThanOrEqual, oMax));
                        LastCacheObject[T] = nextCriteria;
                    }
                }

                this.PercentCached += fraction / 5;
                //merge with the cached dataset if something else exists
                if (cachedDS == null) {
                    // With no earlier cache, the extract alone becomes the file's content.
                    if (DSResult == null) {
                        //brand new table...
                        DSResult = new DataSet();
                        DSResult.Tables.Add(ExtractedData);
                    }
                }
                else {
                    DSResult = cachedDS;
                    //big inefficiency here - need to think about this differently when transitioning to SQLite
                    if (DSResult != null && ExtractedData != null) {
                        // Rows are merged on the table's key fields, so rows matched again by the
                        // >= criteria replace their cached copies.
                        DataTable cachedTable = DSResult.Tables[0];
                        cachedTable.PrimaryKey = T.PrimaryKeyFields.Cast<AlveZa.FenbeTro.Field>().Select(f => cachedTable.Columns[f.Name]).ToArray();
                        cachedTable.Merge(ExtractedData);
                    }
                }
                this.PercentCached += fraction / 5;

                //save it
                //make sure it doesn't get cached by another thread during write
                lock (lockObject) {
                    // Writes through LZ4 with the same 1 MB block size GetCachedData reads with.
                    // FileMode.Create replaces the previous file, and the inline schema lets the
                    // reader restore column types.
                    System.IO.Directory.CreateDirectory(Path.GetDirectoryName(cacheLocation));
                    using (FileStream streamWriter = new FileStream(cacheLocation, FileMode.Create)) {
                        using (LZ4.LZ4Stream stream1024 = new LZ4.LZ4Stream(streamWriter, LZ4.LZ4StreamMode.Compress, LZ4.LZ4StreamFlags.None, 1024 * 1024)) {
                            DSResult.WriteXml(stream1024, XmlWriteMode.WriteSchema);
                        }
                    }
                }
                this.PercentCached += fraction / 5;

                DSResult.Dispose();
                cachedDS?.Dispose();
            }
            catch (Exception e) {
                Console.WriteLine("Error caching table " + T.Name + ", " + e.Message);
                Console.WriteLine(e.StackTrace);
            }
        }

        /// <summary>
        /// SQLite cache path for one table. It is skipped when working offline or when the table is
        /// on the failure list, and then only the first fifth of its progress is added. Otherwise
        /// it creates the cache table if needed, finds the newest local row, and pages rows from
        /// the station's GetData endpoint 1000 at a time into the .db3 store.
        /// </summary>
        private void FetchTableData_SQLite(AlveZa.FenbeTro.Table T, float fraction) {
            this.PercentCached += (fraction / 5);
            if (!WorkingOffline && !ConnectionFailureTables.Contains(T.Name)) {
                try {
                    string sConnection = T.ConnectionString;
                    string sError = "";
                    DataTable ExtractedData = null;
                    string fieldName = String.Empty;
                    DataRow lastRow = null;

                    // Get the local table definition
                    if (CacheTables.ContainsKey(T.Name)) {
                        AlveZa.FenbeTro.Table CacheTableDefs = CacheTables[T.Name];

                        // Check the local Table to see if it exists in the SQLite, and if not, create it.
                        if (!(CacheTableDefs.Database.TableExists(CacheTableDefs)) && CacheTableDefs.AppendMethod == AlveZa.FenbeTro.Table.AppendMethods.InsertCreateNew) {
                            CacheTableDefs.Database.CreateTable(CacheTableDefs);
                        }
                        this.PercentCached += (fraction / 5);

                        // Assign the name of the field we are using for time - to the top of the fieldname
                        if (CacheTableDefs.DateField != null && CacheTableDefs.DateField != "" && CacheTableDefs.Fields[CacheTableDefs.DateField] != null) {
                            fieldName = CacheTableDefs.Fields[CacheTableDefs.DateField].Name;
                            // The newest local row is read as a one-row page sorted descending on
                            // the chosen field.
                            DataTable tempTable = CacheTableDefs.Database.GetData(CacheTableDefs, 1, 1, fieldName, ListSortDirection.Descending);
                            if (tempTable?.Rows.Count > 0) {
                                lastRow = tempTable.Rows[0];
                            }

                        } else if (CacheTableDefs.IdentityColumn != null && CacheTableDefs.IdentityColumn != "" && CacheTableDefs.Fields[CacheTableDefs.IdentityColumn] != null) {
                            fieldName = CacheTableDefs.Fields[CacheTableDefs.IdentityColumn].Name;
                            DataTable tempTable = CacheTableDefs.Database.GetData(CacheTableDefs, 1, 1, fieldName, ListSortDirection.Descending);
                            if (tempTable?.Rows.Count > 0) {
                                lastRow = tempTable.Rows[0];
                            }

                        }
                        // With neither a date nor an identity field, or with an empty local table,
                        // lastRow stays null and the table is rebuilt in full below.
                        this.PercentCached += (fraction / 5);

                        if (lastRow != null) {
                            // We have some valid data in our local table
                            int pageIndex = 1;
                            int nRows = 1000;
                            string debugMsg = "";
                            // The criterion travels base64-serialized in the query string, so the
                            // station applies the >= bound itself.
                            AlveZa.FenbeTro.CriterionCollection cc = new AlveZa.FenbeTro.CriterionCollection();
                            // Using >= includes the newest local row again. The cache table's
                            // INSERT OR REPLACE on the station's key absorbs that overlap.
                            cc.Add(new AlveZa.FenbeTro.Criterion(T.Fields[fieldName], AlveZa.FenbeTro.Criterion.CompareType.GreaterThanOrEqual, lastRow[fieldName]));
                            // Last Known Item
                            string criteria = AlveZa.Global.Functions.SerializeToBase64(cc);

                            // The loop ends on the first empty page or failed request. Example:
                            // 2500 matching rows take pages 1 to 4, which return 1000, 1000, 500
                            // and 0 rows.
                            do {
                                DataSet Rows = AlveZa.Global.Functions.GetTableDataFromDataservEngine("http://" + HostToRead + ":" + sListenPort + "/GetData?Table=" + T.Name
                                    + "&RowsPerPage=" + 1000 + "&PageNumber=" + pageIndex + "&SortField=" + fieldName + "&SortDirection=DESC"
                                    + "&Criteria=" + criteria
                                    , ref debugMsg);
                                if (Rows == null) {
                                    // That message marks the table's database as broken on the
                                    // station, so later passes skip it until the system next comes
                                    // online.
                                    if (debugMsg.Contains("database unreachable/corrupt")) {
                                        ConnectionFailureTables.Add(T.Name);
                                    }
                                    Console.WriteLine("Could not fetch data. `" + debugMsg + "`.");
                                    break;
                                }
                                ExtractedData = Rows.Tables[0].Copy();
                                DataRow[] extractedArray = new DataRow[ExtractedData.Rows.Count];
                                ExtractedData.Rows.CopyTo(extractedArray, 0);
                                // SetData takes the page as a DataRow array, stored with the cache
                                // definition's append method.
                                CacheTableDefs.Database.SetData(CacheTableDefs, extractedArray);
                                pageIndex++;
                                if (ExtractedData == null) { break; }
                            }
                            while (ExtractedData.Rows.Count > 0);



                        }
                        else {
                            // No previous data, start with a fresh copy, and just copy it.
                            CacheTableDefs.Database.DropTable(CacheTableDefs);
                            // The local table was dropped just before, so the pages below refill
                            // it from scratch. fieldName is empty here when the table has neither
                            // a date nor an identity field, and the sort field is then sent empty.
                            int pageIndex = 1;
                            int nRows = 1000;
                            string debugMsg = "";
                            do {
                                DataSet Rows = AlveZa.Global.Functions.GetTableDataFromDataservEngine("http://" + HostToRead + ":" + sListenPort + "/GetData?Table=" + T.Name
                                    + "&RowsPerPage=" + 1000 + "&PageNumber=" + pageIndex + "&SortField=" + fieldName + "&SortDirection=DESC"
                                    , ref debugMsg);
                                if (Rows == null) {
                                    if (debugMsg.Contains("database unreachable/corrupt")) {
                                        ConnectionFailureTables.Add(T.Name);
                                    }
                                    Console.WriteLine("Could not fetch data. `" + debugMsg + "`.");
                                    break;
                                }
                                ExtractedData = Rows.Tables[0].Copy();
                                DataRow[] extractedArray = new DataRow[ExtractedData.Rows.Count];
                                ExtractedData.Rows.CopyTo(extractedArray, 0);
                                CacheTableDefs.Database.SetData(CacheTableDefs, extractedArray);
                                pageIndex++;
                            }
                            while (ExtractedData?.Rows.Count > 0);
                        }
                        this.PercentCached += (fraction / 5);
                    }
                }
                catch (Exception e) {
                    Console.WriteLine("Error caching table " + T.Name + ", " + e.Message);
                    Console.WriteLine(e.StackTrace);
                }
            }
        }

        /// <summary>
        /// Runs one caching pass over the tables. It waits on the shared CacheQueue, then caches
        /// each table in turn, and finally marks the tables ready.
        /// </summary>
        private void FetchTableData(Object stateInfo) {

            this.PercentCached = 0;
            this.isCaching = true;

            // Every table except PRINTEDITEM, in any case, is cached. The list is taken before the
            // task starts.
            List<AlveZa.FenbeTro.Table> noPrintTables = dtcTables.Tables.Cast<AlveZa.FenbeTro.Table>().ToList().FindAll(t => t.Name.ToUpper() != "PRINTEDITEM");
            Task.Run(() => {
                // Waits while two passes are queued and the older one is still running below 99
                // percent. A finished or nearly finished pass no longer blocks.
                while (CacheQueue.Count == 2) {
                    if (CacheQueue.Peek().isCaching && CacheQueue.Peek().PercentCached < 99) {
                        Thread.Sleep(500);
                    } else {
                        break;
                    }
                }
                if (CacheQueue.Count > 0) {
                    CacheQueue.Dequeue();
                }

                lock (CacheQueue) {
                    CacheQueue.Enqueue(this);
                }

                // Each table is worth 100 divided by the table count: 8 tables give 12.5 each,
                // added in steps of 2.5. With no tables nothing runs, and the flags below are
                // still set.
                noPrintTables.ForEach(t =>
                {
                    // The store is chosen per table from the global CacheUseSQLite item, so both
                    // styles can appear in one pass if the item changes midway.
                    if (DorsaTia.GetInstance().EnvironmentItems["CacheUseSQLite"] != null
                        && bool.Parse(DorsaTia.GetInstance().EnvironmentItems["CacheUseSQLite"].Value.ToString())) {
                        FetchTableData_SQLite(t, (float)100 / noPrintTables.Count);
                    } else {
                        FetchTableData(t, (float)100 / noPrintTables.Count);
                    }
                });
                // TablesReady raises SystemTablesLoaded on this pool thread. The new time closes
                // the 60-minute gate in SetField for the next hour.
                this.TablesReady = true;
                this.isCaching = false;
                this.bFirstTimeCache = false;
                this.dLastCacheTime = DateTime.Now;
            });
        }

        /// <summary>
        /// Loads recipes from Recipe.xml under the station folder when offline, or from the station
        /// when online. A read failure is ignored and leaves the schema's empty tables, so the
        /// collection can end up empty. Online, the result is saved locally.
        /// </summary>
        private void LoadRecipes() {
            #region RecipeDefinition
            DataSet dsRecipes = new DataSet();

            dsRecipes.ReadXmlSchema(new StringReader(
                S_RECIPE));

            string sForLocation = "";
            if (workingOffline) {
                sForLocation = DorsaTia.GetInstance().BasePath + HostName + "_" + ListenPort + "\\Recipe.xml";
            } else {
                sForLocation = "http://" + HostToRead + ":" + sListenPort + "/%%SPECIAL::CONFIGURATIONDATAPATH%%Recipe.xml";
            }

            try {
                dsRecipes.ReadXml(sForLocation);
            }
            catch (Exception) {
            }

            if (!workingOffline) {

                string sLocation = DorsaTia.GetInstance().BasePath + HostName + "_" + ListenPort + "\\Recipe.xml";
                System.IO.Directory.CreateDirectory(Path.GetDirectoryName(sLocation));
                dsRecipes.WriteXml(sLocation);
            }

            this.rcpRecipes = new LanvoVo.RecipeCollection();
            // RECIPE_Id is the relation column generated from the nested RecipeField element, so
            // each Recipe is built with its own field rows.
            for (int i = 0; i <= dsRecipes.Tables["RECIPE"].Rows.Count - 1; i++) {
                DataRow[] dr = dsRecipes.Tables["RecipeField"].Select("RECIPE_Id=" + dsRecipes.Tables["RECIPE"].Rows[i]["RECIPE_Id"]?.ToString());
                this.rcpRecipes.Add(new LanvoVo.Recipe(dsRecipes.Tables["RECIPE"].Rows[i], dr));
            }
            #endregion
        }
        /// <summary>
        /// Lookups come from the station online, with a copy saved for offline use, or from that
        /// copy offline. Nothing here is caught, so a failed read or write ends the load with
        /// llcIDLookups still null.
        /// </summary>
        private void LoadIDLookups() {
            //import the idlookups
            DataSet dsIDLookup = new DataSet();
            dsIDLookup.ReadXmlSchema(new StringReader(
                S_IDLOOKUPS));

            string sLocation = DorsaTia.GetInstance().BasePath + HostName + "_" + ListenPort + "\\IDLookups.xml";

            if (workingOffline) {
                dsIDLookup.ReadXml(DorsaTia.GetInstance().BasePath + HostName + "_" + ListenPort + "\\IDLookups.xml");
            } else {
                dsIDLookup.ReadXml("http://" + HostToRead + ":" + sListenPort + "/%%SPECIAL::CONFIGURATIONDATAPATH%%IDLookups.xml");
                System.IO.Directory.CreateDirectory(Path.GetDirectoryName(sLocation));
                dsIDLookup.WriteXml(sLocation);
            }

            this.llcIDLookups = AlveZa.Global.Functions.CompileLookupListCollectionFromDataset(dsIDLookup, new string[] { "" });
        }
        /// <summary>
        /// Clears the collection first, so a failed download leaves it empty rather than stale. A
        /// good online read is saved locally, with write errors ignored. Rows that fail to convert
        /// are skipped one by one.
        /// </summary>
        private void LoadEnvironmentItems() {
            DataSet dsEnvironment = new DataSet();
            bool bSucceed = true;

            if (eicEnvItems == null)
                eicEnvItems = new AlveZa.CalveVelItemCollection();
            else
                ((System.Collections.CollectionBase)eicEnvItems).Clear();

            dsEnvironment.ReadXmlSchema(new StringReader(
                S_ENVIRONMENT));
            string sURL = "";
            if (workingOffline) {
                sURL = DorsaTia.GetInstance().BasePath + HostName + "_" + ListenPort + "\\Environment.xml";
            } else {
                sURL = "http://" + HostToRead + ":" + sListenPort + "/%%SPECIAL::CONFIGURATIONDATAPATH%%Environment.xml";
            }
            try {
                WebClient wc = new WebClient();
                // The same WebClient call reads the local file path offline and the station URL
                // online.
                string sEnvNew = wc.DownloadString(sURL);
                wc.Dispose();
                dsEnvironment.ReadXml(new StringReader(sEnvNew));
            }
            catch {
                bSucceed = false;
            }
            if (bSucceed) {
                try {
                    if (!workingOffline)
                        dsEnvironment.WriteXml(DorsaTia.GetInstance().BasePath + HostName + "_" + ListenPort + "\\Environment.xml");
                } catch {; }

                // Each ENVIRONMENTITEM row becomes one item; a row that throws during conversion
                // is left out while the rest load.
                for (int i = 0; i < dsEnvironment.Tables["ENVIRONMENTITEM"].Rows.Count; i++) {
                    try {
                        this.eicEnvItems.Add(new AlveZa.CalveVelItem(dsEnvironment.Tables["ENVIRONMENTITEM"].Rows[i]));
                    }
                    catch (Exception) { }
                }
            }
        }

        /// <summary>
        /// Replaces the dictionary's contents with every enabled customization by name. Reads
        /// always go to the server, never to the offline cache.
        /// </summary>
        private void LoadCustomizations() {
            // Clearing first means a failure during the read leaves the dictionary empty or partly
            // filled, and CustomizationIsEnabled then answers from that state.
            if (_SystemCustomizations == null) {
                _SystemCustomizations = new Dictionary<string, TelraNix.CustomizationItem>();
            } else {
                _SystemCustomizations.Clear();
            }

            DataSet CustomizationDS = AlveZa.Files.ReadDataSet(AlveZa.Files.CUSTOMIZATIONS, AlveZa.Files.GetSchema(AlveZa.Files.CUSTOMIZATIONS), "http://" + this.HostToRead + ":" + this.sListenPort + "/%%SPECIAL::CONFIGURATIONDATAPATH%%");

            // Only a DataSet named Beltador_Customization is accepted. Anything else leaves the
            // dictionary empty, so every customization reports disabled.
            if (CustomizationDS.DataSetName.Equals("Beltador_Customization")) {
                foreach (DataRow customDR in CustomizationDS.Tables["Customization"].Rows) {
                    // Only enabled rows are kept, which is why CustomizationIsEnabled can test
                    // membership alone.
                    if (Convert.ToBoolean(customDR["Enabled"]))//if true..
                    {
                        TelraNix.CustomizationItem _newCustoms = new TelraNix.CustomizationItem(
                            (string)customDR["Name"],
                            (bool)customDR["Enabled"],
                            (TelraNix.CustomizationLocation)customDR["Location"],
                            (TelraNix.CustomizationType)customDR["Type"],
                            (string)customDR["CustomData"],
                            (string)customDR["Description"],
                            (string)customDR["License"]
                            );
                        // A second enabled row with the same name throws here; the rows added
                        // before it stay.
                        this._SystemCustomizations.Add(_newCustoms.Name, _newCustoms);
                    }
                }
            }
        }

        /// <summary>
        /// Schema for Table.xml: a TABLES root with repeating Table elements, each holding typed
        /// settings plus KeyField and Field children, with a uniqueness constraint on Name.
        /// </summary>
        private const string S_TABLE = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"TABLES\">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=\"unbounded\" name=\"Table\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"DatabaseName\" type=\"xs:string\" />              <xs:element name=\"Display\" type=\"xs:string\" />              <xs:element name=\"StorageType\" type=\"xs:int\" />              <xs:element name=\"CommandType\" type=\"xs:int\" />              <xs:element name=\"IdentityColumn\" type=\"xs:string\" />              <xs:element name=\"AppendMethod\" type=\"xs:int\" />              <xs:element name=\"ConnectionString\" type=\"xs:string\" />              <xs:element name=\"SchemaStyle\" type=\"xs:int\" />              <xs:element name=\"SchemaLocation\" type=\"xs:string\" />              <xs:element name=\"ShownInOutputView\" type=\"xs:boolean\" />              <xs:element name=\"DisableProcessing\" type=\"xs:boolean\" default=\"false\" />              <xs:element name=\"DisableProcessing_User\" type=\"xs:string\" default=\"\" />              <xs:element name=\"DisableProcessing_Date\" type=\"xs:dateTime\" default=\"1970-01-01T00:00:00\" />              <xs:element name=\"IsSnifferTable\" type=\"xs:boolean\" default=\"false\" />              <xs:element name=\"AutoLoad\" type=\"xs:boolean\" default=\"false\" />              <xs:element name=\"LoadRange\" type=\"xs:int\" default=\"30\" />              <xs:element name=\"UseUTC\" type=\"xs:boolean\" default=\"false\" />              <xs:element minOccurs=\"0\" name=\"TemplateFile\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"CodeField\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"SerialField\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"ModelField\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"DateField\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"LocalCacheTable\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"LocalCacheStyle\" type=\"xs:int\" />              <xs:element minOccurs=\"0\" name=\"LocalCacheFailoverStyle\" type=\"xs:int\" />              <xs:element maxOccurs=\"unbounded\" name=\"KeyField\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"Name\" type=\"xs:string\" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=\"unbounded\" name=\"Field\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"Name\" type=\"xs:string\" />                    <xs:element name=\"Display\" type=\"xs:string\" />                    <xs:element name=\"DataType\" type=\"xs:string\" />                    <xs:element name=\"DefaultValue\" type=\"xs:string\" default=\"\" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=\"Constraint2\">\r\n              <xs:selector xpath=\".//Table\" />\r\n              <xs:field xpath=\"Name\" />\r\n              </xs:unique> </xs:element></xs:schema>";

        /// <summary>
        /// Schema for the status reply. ResponseStatus is typed int and ObjectData string, matching
        /// the casts in UpdateSystemState.
        /// </summary>
        private const string S_DATASERV_RESPONSE = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"DataServ_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>";

        /// <summary>
        /// Schema for Recipe.xml, with RecipeField nested inside RECIPE and recipe names unique.
        /// </summary>
        private const string S_RECIPE = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"RECIPES\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"RECIPE\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element name=\"Display\" type=\"xs:string\" />              <xs:element name=\"ShowToUser\" type=\"xs:boolean\" />              <xs:element name=\"SourceTable\" type=\"xs:string\" />              <xs:element name=\"KeyComponentMaster\" minOccurs=\"0\" type=\"xs:string\" />              <xs:element name=\"LookupField\" type=\"xs:string\" />              <xs:element name=\"XAMLFile\" type=\"xs:string\" />              <xs:element name=\"TriggerField\" type=\"xs:string\" />              <xs:element name=\"RequiresRevisionLogs\" minOccurs=\"0\" type=\"xs:boolean\" />              <xs:element name=\"RecipeField\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"Source\" type=\"xs:string\" />                    <xs:element name=\"Destination\" type=\"xs:string\" />                    <xs:element name=\"Display\" type=\"xs:string\" minOccurs=\"0\" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=\"Constraint2\">\r\n            <xs:selector xpath=\".//RECIPE\" />\r\n            <xs:field xpath=\"Name\" />\r\n            </xs:unique>  </xs:element></xs:schema>";

        /// <summary>
        /// Schema for IDLookups.xml. Each LOOKUPLIST has an unknown-state entry, a source entry and
        /// repeating ITEM elements whose values are decimals.
        /// </summary>
        private const string S_IDLOOKUPS = "<?xml version=\"1.0\" encoding=\"utf-16\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"ROOT\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"LOOKUPLIST\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"UNKNOWNSTATE\">                <xs:complexType>                  <xs:attribute name=\"display\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"spanish\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"forecolor\" type=\"xs:int\" use=\"required\" />                  <xs:attribute name=\"backcolor\" type=\"xs:int\" use=\"required\" />                </xs:complexType>              </xs:element>              <xs:element name=\"SOURCE\">                <xs:complexType>                  <xs:attribute name=\"path\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"parameter1\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"parameter2\" type=\"xs:string\" use=\"required\" />                </xs:complexType>              </xs:element>              <xs:element maxOccurs=\"unbounded\" name=\"ITEM\">                <xs:complexType>                  <xs:attribute name=\"value\" type=\"xs:decimal\" use=\"required\" />                  <xs:attribute name=\"display\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"spanish\" type=\"xs:string\" use=\"required\" />                  <xs:attribute name=\"forecolor\" type=\"xs:int\" use=\"required\" />                  <xs:attribute name=\"backcolor\" type=\"xs:int\" use=\"required\" />                  <xs:attribute name=\"isDefault\" type=\"xs:boolean\" default=\"false\" />                  <xs:attribute name=\"isSubmitable\" type=\"xs:boolean\" default=\"true\" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=\"description\" type=\"xs:string\" use=\"required\" />          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>";

        /// <summary>
        /// Schema for Environment.xml. It declares its own target namespace, and each
        /// ENVIRONMENTITEM has a name, value, display text and data type.
        /// </summary>
        private const string S_ENVIRONMENT = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" targetNamespace=\"http://tempuri.org/DataEngineEnvironment.xsd\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"ENVIRONMENT\">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=\"unbounded\" name=\"ENVIRONMENTITEM\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element name=\"Value\" type=\"xs:string\" />              <xs:element name=\"Display\" type=\"xs:string\" />              <xs:element name=\"DataType\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"Location\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"RangeValidationMin\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"RangeValidationMax\" type=\"xs:string\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>";
    }
}
