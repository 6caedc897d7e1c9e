/*
 * Loads seven XML configuration files under a base folder into DataSets, wraps their rows in
 * notifiable collections of objects, and writes a file back whenever an object's property or a
 * collection's membership changes. Load order matters: Systems is built first because folder
 * checks walk it and system groups resolve their members from it by GUID. Change handlers are
 * attached only after loading, so reading from disk causes no writes, while items added later get
 * new rows and are persisted. Each change handler copies its DataSet before touching rows and
 * passes that copy with the live DataSet to Functions.WriteDatasetWithBackup inside writeLock. One
 * shared instance is exposed through GetInstance.
 */
using System;
using System.IO;
using System.Data;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading;

using AlveZa;
using AlveZa.Redirect;
using AlveZa.Global;
using System.Linq;

using static DorsaTia.CollectionChangedEventArgs;

namespace DorsaTia
{
    /// <summary>
    /// Holds the in-memory model of the configuration. Each public collection is built from one
    /// DataSet, and each item keeps a DataRow reference so handlers can copy a changed property
    /// back into its row before the file is rewritten.
    /// </summary>
    public class DorsaTia
    {

        #region dataset globals
        /// <summary>
        /// Each DataSet mirrors one file under BasePath: dsSystems is System.xml, dsSystemGroups is
        /// SystemGroup.xml, dsRecipeToOutputMappings is RecipeToOutputMappings.xml, dsRecipeGroups
        /// is RecipeReconciliation.xml, dsEnvironment is DashboardEnvironment.xml, dsProcesses is
        /// Process.xml (process and process-system rows) and dsLinesAndShifts is LineSchedule.xml
        /// (lines and shifts). Every load replaces the DataSet object rather than clearing it.
        /// </summary>
        private DataSet dsSystems = null;
        private DataSet dsSystemGroups = null;
        private DataSet dsRecipeToOutputMappings = null;
        private DataSet dsRecipeGroups = null;
        private DataSet dsEnvironment = null;
        private DataSet dsProcesses = null;
        private DataSet dsLinesAndShifts = null;
        #endregion dataset globals

        /// <summary>
        /// The constructor and ReloadNeighborhood assign these collections. The setters are public,
        /// but this class attaches change handlers only to collections it loads itself.
        /// </summary>
        public NotifiableCollection<CalveVelSetting> EnvironmentItems { get; set; }
        public NotifiableCollection<DataservSystem> Systems { get; set; }
        public NotifiableCollection<DataservSystemGroup> SystemGroups { get; set; }
        public NotifiableCollection<Process> Processes { get; set; }
        public NotifiableCollection<RecipeToOutputMappingSystem> RecipeToOutputSystems { get; set; }
        public NotifiableCollection<RecipeGroup> RecipeGroups { get; set; }
        public NotifiableCollection<Line> Lines { get; set; }

        /// <summary>
        /// Serializes the file writes from all handlers, so changes on different threads cannot
        /// write the same XML file at the same moment.
        /// </summary>
        private object writeLock = new object();

        #region constructors

        /// <summary>
        /// initializs the neighborhood.  loads all configurations into dataTables
        /// also checks registered systems for corresponding directory in case of new system
        /// </summary>
        public DorsaTia()
        {
            // Appends the Files folder to the application base directory and adds a separator only
            // when one is missing: C:\App\ gives C:\App\Files\ and C:\App gives C:\App\Files\.
            // Every file path below is BasePath plus a bare file name, so the trailing backslash
            // is required.
            BasePath = AppDomain.CurrentDomain.BaseDirectory.EndsWith("\\") ? AppDomain.CurrentDomain.BaseDirectory + "Files\\" : AppDomain.CurrentDomain.BaseDirectory + "\\Files\\";
            if (!Directory.Exists(BasePath))
            {
                Directory.CreateDirectory(BasePath);
            }

            // Systems must exist before VerifyStationFolders, which walks it, and before
            // GetStationGroupCollection, which looks up group members in it by GUID.
            Systems = GetStationCollection();
            VerifyStationFolders();
            SystemGroups = GetStationGroupCollection();
            Processes = GetProcessCollection();
            RecipeToOutputSystems = GetRecipeToOutputSystems();
            RecipeGroups = GetRecipeGroupCollection();
            Lines = GetLineCollection();
            EnvironmentItems = GetEnvironmentCollection();
            // Handlers are attached only after every collection is filled, so loading from disk
            // triggers no writes. If a registration throws, the collections after it stay
            // unsubscribed and only the exception message reaches the console.
            try
            {
                AddChangeEventHandlers();
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }

            // These defaults are added after the handlers are attached, so each Add goes through
            // CollectionChanged_EnvironmentItem, which creates a row and writes
            // DashboardEnvironment.xml. A null from the indexer counts as the setting being
            // absent, and existing values are never overwritten.
            if (EnvironmentItems["SecurityTimeout"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("SecurityTimeout", 300000, "Security Timeout (milliseconds)", "System.Int32"));
            }
            if (EnvironmentItems["AutoCacheData"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("AutoCacheData", true, "Auto-Cache Table Data?", "System.Boolean"));
            }

            if (EnvironmentItems["SystemIconSize"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("SystemIconSize", 38, "Menu Item Icon Size", "System.Int32"));
            }

            if (EnvironmentItems["SingleInstance"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("SingleInstance", false, "Single Dashboard Instance", "System.Boolean"));
            }

            if (EnvironmentItems["LiveFPS"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("LiveFPS", 4, "LiveFPS", "System.Int32"));
            }

            if (EnvironmentItems["IgnoreVersion"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("IgnoreVersion", false, "IgnoreVersion", "System.Boolean"));
            }

            // The six settings above already exist by now, so this call can add only
            // CacheUseSQLite and CacheMonthsToKeep.
            CheckAdditionalDefaultEnvironmentItems();
        }

        /// <summary>
        /// Basepath of neighborhood
        /// </summary>
        public string BasePath { get; set; }

        /// <summary>
        /// to watch for changes to neighborhood items
        /// </summary>
        #region notifiable collection events
        private void RegisterEvents<T>(NotifiableCollection<T> collection, Action<T> action) where T : PropertyNotifier
        {
            // Subscribes the collection for adds and removes. It then runs the optional action on
            // each item so the caller can subscribe that item's child collection and children, and
            // finally subscribes the item's own property changes. Items added later are subscribed
            // by the matching CollectionChanged_ handler instead.
            collection.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
            foreach (T item in collection)
            {
                if (action != null) { action.Invoke(item); }
                item.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
            }
        }

        private void AddChangeEventHandlers()
        {
            // Stations need no action because DataservSystem items here have no child collection
            // that is tracked.
            RegisterEvents(Systems, null);

            RegisterEvents(SystemGroups, (DataservSystemGroup sysGroup) =>
            {
                // Group member lists are only watched for add and remove. The members themselves
                // are the same DataservSystem objects held in Systems and are already subscribed
                // there.
                sysGroup.Systems.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
            });

            // Processes, mapping systems, recipe groups and lines all follow one pattern. The
            // child collection is subscribed for membership changes and each existing child for
            // property changes, so edits at either level reach the shared handlers.
            RegisterEvents(Processes, (Process process) =>
            {
                process.ProcessSystems.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
                foreach (ProcessSystem ps in process.ProcessSystems)
                {
                    ps.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                }
            });

            RegisterEvents(RecipeToOutputSystems, (RecipeToOutputMappingSystem rec) =>
            {
                rec.Fields.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
                foreach (RecipeToOutputField field in rec.Fields)
                {
                    field.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                }
            });

            RegisterEvents(RecipeGroups, (RecipeGroup rg) =>
            {
                rg.Members.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
                foreach (RecipeGroupMember member in rg.Members)
                {
                    member.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                }
            });

            RegisterEvents(Lines, (Line line) =>
            {
                line.Shifts.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
                foreach (Shift shift in line.Shifts)
                {
                    shift.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                }
            });

            // Environment settings have no children, so only the collection and each setting are
            // subscribed.
            RegisterEvents(EnvironmentItems, null);
        }
        #endregion notifiable collection events

        #region property changed

        /// <summary>
        /// Each check is a separate if, not else-if, so a sender that is an instance of more than
        /// one listed type runs every matching handler. DataservSystem_Legacy_2_5 items reach
        /// PropertyChanged_System through the DataservSystem check.
        /// </summary>
        private void PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only the property name is forwarded. Each handler rereads the current value from the
            // sender, so the row receives whatever the object holds when the handler runs.
            if (sender is DataservSystem) { PropertyChanged_System((DataservSystem)sender, e.PropertyName); }
            if (sender is DataservSystemGroup) { PropertyChanged_SystemGroup((DataservSystemGroup)sender, e.PropertyName); }
            if (sender is Process) { PropertyChanged_Process((Process)sender, e.PropertyName); }
            if (sender is ProcessSystem) { PropertyChanged_ProcessSystem((ProcessSystem)sender, e.PropertyName); }
            if (sender is RecipeGroup) { PropertyChanged_RecipeGroup((RecipeGroup)sender, e.PropertyName); }
            if (sender is RecipeGroupMember) { PropertyChanged_RecipeGroupMember((RecipeGroupMember)sender, e.PropertyName); }
            if (sender is RecipeToOutputMappingSystem) { PropertyChanged_RecipeToOutputSystem((RecipeToOutputMappingSystem)sender, e.PropertyName); }
            if (sender is RecipeToOutputField) { PropertyChanged_RecipeToOutputField((RecipeToOutputField)sender, e.PropertyName); }
            if (sender is Line) { PropertyChanged_Line((Line)sender, e.PropertyName); }
            if (sender is Shift) { PropertyChanged_Shift((Shift)sender, e.PropertyName); }
            if (sender is CalveVelSetting) { PropertyChanged_Environment((CalveVelSetting)sender, e.PropertyName); }
        }

        /// <summary>
        /// writes change to environment xml file
        /// </summary>
        /// <param name="des"></param>
        /// <param name="propname"></param>
        private void PropertyChanged_Environment(CalveVelSetting des, string propname)
        {
            // The copy is taken before the row changes, so it holds the prior content for
            // WriteDatasetWithBackup. Any property name, not only Value, copies Value into the
            // row, and the whole dataset is then written.
            DataSet previous = dsEnvironment.Copy();
            des.DataRow["Value"] = des.Value;
            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "DashboardEnvironment.xml", dsEnvironment, previous);
            }
        }


        /// <summary>
        /// Lets callers persist dsSystems after changing its rows by some other route. The copy is
        /// taken right before the write, so both datasets passed hold the same content.
        /// </summary>
        public void WriteSystemXml()
        {
            DataSet previous = dsSystems.Copy();

            Functions.WriteDatasetWithBackup(this.BasePath, "System.xml", dsSystems, previous);

        }

        public static String SystemXmlFile = "System.xml";

        /// <summary>
        /// writes change to station file (previously stations.xml)
        /// </summary>
        /// <param name="sys"></param>
        /// <param name="propname"></param>
        private void PropertyChanged_System(DataservSystem sys, string propname)
        {
            // Online changes return before the copy and the write, so connection status never
            // reaches System.xml.
            if (propname == "Online")
            {
                return;
            }

            // A property name not listed below leaves the row untouched but still rewrites the
            // file. The SIQSerial case writes the SerialNumber property into the SIQSerial column.
            DataSet previous = dsSystems.Copy();
            switch (propname)
            {
                case "Display": sys.DataRow["Display"] = sys.Display; break;
                case "HostName": sys.DataRow["HostName"] = sys.HostName; break;
                case "SIQSerial": sys.DataRow["SIQSerial"] = sys.SerialNumber; break;
                case "IP":
                    //skip as the auto ip update will be handled in the confirm connection method
                    if (sys.PerformingAutoIPUpdate) { break; }
                    sys.DataRow["IP"] = sys.IP;
                    break;
                case "ListenPort": sys.DataRow["ListenPort"] = sys.ListenPort; break;
                case "SystemType": sys.DataRow["SystemType"] = sys.SystemType; break;
                case "Line": sys.DataRow["Line"] = sys.Line; break;
                case "Generation": sys.DataRow["Generation"] = sys.Generation; break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "System.xml", dsSystems, previous);
            }
        }


        /// <summary>
        /// writes change to schedule/group xml file
        /// </summary>
        /// <param name="grp"></param>
        /// <param name="propname"></param>
        private void PropertyChanged_SystemGroup(DataservSystemGroup grp, string propname)
        {
            DataSet previous = dsSystemGroups.Copy();
            // Only GroupName is copied into the row. Any other property name just rewrites
            // SystemGroup.xml as it stands.
            if (propname == "GroupName") { grp.DataRow["GroupName"] = grp.GroupName; }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "SystemGroup.xml", dsSystemGroups, previous);
            }
        }

        /// <summary>
        /// writes changes to processSystem xml file
        /// </summary>
        /// <param name="p"></param>
        /// <param name="propname"></param>
        private void PropertyChanged_Process(Process p, string propname)
        {
            DataSet previous = dsProcesses.Copy();
            switch (propname)
            {
                // Only Name and Position are mapped. Position goes into a column that the
                // Process.xml schema types as xs:int.
                case "Name": p.DataRow["NAME"] = p.Name; break;
                case "Position": p.DataRow["POSITION"] = p.Position; break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "Process.xml", dsProcesses, previous);
            }
        }

        private void PropertyChanged_ProcessSystem(ProcessSystem ps, string propname)
        {
            // Process-system rows sit in the SYSTEM table nested under PROCESS in the same
            // dsProcesses, so these edits also rewrite Process.xml.
            DataSet previous = dsProcesses.Copy();
            switch (propname)
            {
                case "RecipeTable": ps.DataRow["RECIPETABLE"] = ps.RecipeTable; break;
                case "RecipeModelField": ps.DataRow["RECIPEMODELFIELD"] = ps.RecipeModelField; break;
                case "OutputTable": ps.DataRow["OUTPUTTABLE"] = ps.OutputTable; break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "Process.xml", dsProcesses, previous);
            }
        }

        private void PropertyChanged_RecipeGroup(RecipeGroup rg, string propname)
        {
            DataSet previous = dsRecipeGroups.Copy();
            // A failure while copying a value into the row is only logged as a stack trace. The
            // file is still written with whatever the row holds.
            try
            {
                switch (propname)
                {
                    case "Name": rg.DataRow["NAME"] = rg.Name; break;
                    case "MasterSystem": rg.DataRow["MASTERSYSTEM"] = rg.MasterSystem; break;
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.StackTrace);

            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "RecipeReconciliation.xml", dsRecipeGroups, previous);
            }
        }

        private void PropertyChanged_RecipeGroupMember(RecipeGroupMember rgm, string propname)
        {
            // Member rows live in the SYSTEM table nested under RECIPEGROUP in dsRecipeGroups, so
            // member edits rewrite RecipeReconciliation.xml like group edits do.
            DataSet previous = dsRecipeGroups.Copy();
            switch (propname)
            {
                case "SystemGUID": rgm.DataRow["SYSTEMGUID"] = rgm.SystemGUID; break;
                case "ProcessGUID": rgm.DataRow["PROCESSGUID"] = rgm.ProcessGUID; break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "RecipeReconciliation.xml", dsRecipeGroups, previous);
            }
        }

        private void PropertyChanged_RecipeToOutputSystem(RecipeToOutputMappingSystem roms, string propname)
        {
            // No property is copied into a row here. The dataset is written as it stands, so this
            // call only re-saves RecipeToOutputMappings.xml.
            DataSet previous = dsRecipeToOutputMappings.Copy();

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "RecipeToOutputMappings.xml", dsRecipeToOutputMappings, previous);
            }
        }

        private void PropertyChanged_RecipeToOutputField(RecipeToOutputField rof, string propname)
        {
            DataSet previous = dsRecipeToOutputMappings.Copy();
            switch (propname)
            {
                // Property names map to shorter column names: MaxRecipeField to MAXRECIPE,
                // MinRecipeField to MINRECIPE and OutputField to OUTPUT. MINRECIPE is the only
                // optional column in the FIELD schema.
                case "MaxRecipeField": rof.DataRow["MAXRECIPE"] = rof.MaxRecipeField; break;
                case "MinRecipeField": rof.DataRow["MINRECIPE"] = rof.MinRecipeField; break;
                case "OutputField": rof.DataRow["OUTPUT"] = rof.OutputField; break;
                case "OutputTable": rof.DataRow["OUTPUTTABLE"] = rof.OutputTable; break;
                case "RecipeTable": rof.DataRow["RECIPETABLE"] = rof.RecipeTable; break;
                case "Type": rof.DataRow["TYPE"] = rof.Type; break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "RecipeToOutputMappings.xml", dsRecipeToOutputMappings, previous);
            }
        }

        /// <summary>
        /// writes change to line schedule file
        /// </summary>
        /// <param name="l"></param>
        /// <param name="propname"></param>
        private void PropertyChanged_Line(Line l, string propname)
        {
            DataSet previous = dsLinesAndShifts.Copy();
            // Only the name is editable through this path. The GUID column keeps the value set
            // when the row was created.
            if (propname == "Name") { l.DataRow["NAME"] = l.Name; }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "LineSchedule.xml", dsLinesAndShifts, previous);
            }
        }

        /// <summary>
        /// writes change to line schedule file
        /// </summary>
        /// <param name="s"></param>
        /// <param name="propname"></param>
        private void PropertyChanged_Shift(Shift s, string propname)
        {
            // Lines and shifts share dsLinesAndShifts, so edits to either rewrite
            // LineSchedule.xml.
            DataSet previous = dsLinesAndShifts.Copy();
            switch (propname)
            {
                case "Name": s.DataRow["NAME"] = s.Name; break;
                case "StartTime": s.DataRow["STARTTIME"] = s.StartTime; break;
                case "EndTime": s.DataRow["ENDTIME"] = s.EndTime; break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "LineSchedule.xml", dsLinesAndShifts, previous);
            }
        }

        #endregion property changed

        #region collection changed

        /// <summary>
        /// Stations and group member lists share the type
        /// NotifiableCollection&lt;DataservSystem&gt;, so both go to CollectionChanged_System,
        /// which tells them apart by reference against Systems. The other handlers receive either
        /// the changed item and event, or the sender when they need to find the owning parent.
        /// </summary>
        private void CollectionChanged(object sender, CollectionChangedEventArgs e)
        {
            // The top-level Systems list and the group member lists have the same type. The sender
            // is passed whole so that CollectionChanged_System can tell them apart by reference.
            if (sender is NotifiableCollection<DataservSystem>) { CollectionChanged_System((NotifiableCollection<DataservSystem>)sender, e); }
            // Top-level lists pass only the item and the event, because their rows sit in root
            // tables and need no parent key.
            if (sender is NotifiableCollection<DataservSystemGroup>) { CollectionChanged_SystemGroup((DataservSystemGroup)e.Data, e.Event); }
            if (sender is NotifiableCollection<RecipeGroup>) { CollectionChanged_RecipeGroup((RecipeGroup)e.Data, e.Event); }
            if (sender is NotifiableCollection<RecipeToOutputMappingSystem>) { CollectionChanged_RecipeToOutputMappingSystem((RecipeToOutputMappingSystem)e.Data, e.Event); }

            // Child lists pass the sender so the handler can find the parent whose child
            // collection is this same instance and copy that parent's generated _Id key into the
            // new row.
            if (sender is NotifiableCollection<RecipeToOutputField>) { CollectionChanged_RecipeToOutputMappingField((NotifiableCollection<RecipeToOutputField>)sender, e); }

            if (sender is NotifiableCollection<Shift>) { CollectionChanged_Shift((NotifiableCollection<Shift>)sender, e); }

            if (sender is NotifiableCollection<Line>) { CollectionChanged_Line((Line)e.Data, e.Event); }

            if (sender is NotifiableCollection<ProcessSystem>) { CollectionChanged_ProcessSystem((NotifiableCollection<ProcessSystem>)sender, e); }

            if (sender is NotifiableCollection<Process>) { CollectionChanged_Process((Process)e.Data, e.Event); }

            if (sender is NotifiableCollection<RecipeGroupMember>) { CollectionChanged_RecipeGroupMember((NotifiableCollection<RecipeGroupMember>)sender, e); }

            if (sender is NotifiableCollection<CalveVelSetting>) { CollectionChanged_EnvironmentItem(sender, e); }

        }

        /// <summary>
        /// writes change to environment xml file
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CollectionChanged_EnvironmentItem(object sender, CollectionChangedEventArgs e)
        {
            CalveVelSetting setting = (CalveVelSetting)e.Data;
            // The copy is taken before any row is added or removed.
            DataSet previous = dsEnvironment.Copy();
            switch (e.Event)
            {
                case CollectionChangedEventArgs.ChangeEvent.Add:
                    try
                    {
                        // Values are stored as strings. A null DataType or Value throws here, and
                        // the catch only logs it, so no row is added while the file below is still
                        // written.
                        DataRow row = dsEnvironment.Tables["ENVIRONMENTITEM"].NewRow();
                        row["Name"] = setting.Name;
                        row["Display"] = setting.Display;
                        row["DataType"] = setting.DataType.ToString();
                        row["Value"] = setting.Value.ToString();
                        dsEnvironment.Tables["ENVIRONMENTITEM"].Rows.Add(row);
                        setting.DataRow = row; // this needs to happen before last line to not cause nullpointer inside event handler
                        // From here on, edits to this setting go through
                        // PropertyChanged_Environment.
                        setting.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                    }
                    catch (Exception ex) { Console.WriteLine(ex.Message + " " + ex.StackTrace); }
                    break;
                case CollectionChangedEventArgs.ChangeEvent.Remove:
                    // Removal relies on the DataRow assigned when the setting was loaded or added.
                    dsEnvironment.Tables["ENVIRONMENTITEM"].Rows.Remove(setting.DataRow);
                    break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "DashboardEnvironment.xml", dsEnvironment, previous);
            }
        }

        /// <summary>
        /// writes change to station file
        /// </summary>
        /// <param name="cSys"></param>
        /// <param name="e"></param>
        private void CollectionChanged_System(NotifiableCollection<DataservSystem> cSys, CollectionChangedEventArgs e)
        {
            // Data is cast once here. The Add branch below casts e.Data again, which gives the
            // same object.
            DataservSystem sys = (DataservSystem)e.Data;

            // systems collection
            if (cSys == Systems)
            {
                // Reference equality picks this branch. Only the Systems instance itself counts,
                // so group member lists that hold the same systems go to the else branch.
                DataSet previous = dsSystems.Copy();
                switch (e.Event)
                {
                    case CollectionChangedEventArgs.ChangeEvent.Add:
                        // Every column is copied from the new system, including its GUID. DataRow
                        // is assigned before the row is added and before the subscription, so any
                        // later property change finds a row.
                        DataRow newRow = dsSystems.Tables["SYSTEM"].NewRow();
                        newRow["Display"] = ((DataservSystem)e.Data).Display;
                        newRow["HostName"] = ((DataservSystem)e.Data).HostName;
                        newRow["SIQSerial"] = ((DataservSystem)e.Data).SerialNumber;
                        newRow["IP"] = ((DataservSystem)e.Data).IP;
                        newRow["ListenPort"] = ((DataservSystem)e.Data).ListenPort;
                        newRow["SystemType"] = ((DataservSystem)e.Data).SystemType;
                        newRow["Line"] = ((DataservSystem)e.Data).Line;
                        newRow["GUID"] = ((DataservSystem)e.Data).GUID;
                        newRow["Generation"] = ((DataservSystem)e.Data).Generation;

                        ((DataservSystem)e.Data).DataRow = newRow;
                        dsSystems.Tables["SYSTEM"].Rows.Add(newRow);
                        ((DataservSystem)e.Data).PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                        break;
                    case CollectionChangedEventArgs.ChangeEvent.Remove:
                        // cascade deletion of sys to (notifiable) system groups
                        var previousSystemGroup = dsSystemGroups.Copy();
                        // The four dependent datasets are copied before the cascade. The
                        // comparisons below can then tell which files the cascade changed and pass
                        // their prior content along.
                        var previousPS = dsProcesses.Copy();
                        var previousROMS = dsRecipeToOutputMappings.Copy();
                        var previousRG = dsRecipeGroups.Copy();
                        // Each removal from a subscribed child collection runs that collection's
                        // CollectionChanged_ handler, which drops the matching dataset row. Loops
                        // run from the end so a removal does not shift unvisited items: for
                        // members [A,B,A] with A removed, j=2 removes A, j=1 keeps B and j=0
                        // removes A.
                        foreach (DataservSystemGroup g in this.SystemGroups)
                        {
                            for (int j = g.Systems.Count - 1; j >= 0; j--)
                            {
                                if (g.Systems[j].GUID == sys.GUID) { g.Systems.RemoveAt(j); }
                            }
                        }
                        foreach (Process p in this.Processes)
                        {
                            for (int i = p.ProcessSystems.Count - 1; i >= 0; i--)
                            {
                                ProcessSystem ps = p.ProcessSystems[i];
                                if (ps.GUID == sys.GUID) { p.ProcessSystems.Remove(ps); }
                            }
                        }
                        foreach (RecipeGroup g in this.RecipeGroups)
                        {
                            for (int i = g.Members.Count - 1; i >= 0; i--) 
                            {
                                RecipeGroupMember member = g.Members[i];
                                if(member.SystemGUID == sys.GUID) { g.Members.Remove(member); }
                            }
                        }
                        // The top-level mapping list is also walked backwards. Each removal
                        // reaches CollectionChanged_RecipeToOutputMappingSystem, which removes
                        // that system's row.
                        for (int i = this.RecipeToOutputSystems.Count - 1; i >= 0; i--)
                        {
                            RecipeToOutputMappingSystem ros = this.RecipeToOutputSystems[i];
                            if (ros.SystemGUID == sys.GUID) { this.RecipeToOutputSystems.Remove(ros); }
                        }

                        // The system's own row is removed only after its references in groups,
                        // processes, recipe groups and mappings have been handled.
                        dsSystems.Tables["SYSTEM"].Rows.Remove(sys.DataRow);

                        lock (writeLock)
                        {
                            // GetXml compares the full serialized content, so a file is rewritten
                            // here only when the cascade actually changed its dataset. If nothing
                            // referenced the removed system, none of the four is written.
                            if (previousSystemGroup.GetXml() != dsSystemGroups.GetXml())
                            {
                                Functions.WriteDatasetWithBackup(BasePath, "SystemGroup.xml", dsSystemGroups, previousSystemGroup);
                            }
                            if (previousPS.GetXml() != dsProcesses.GetXml())
                            {
                                Functions.WriteDatasetWithBackup(BasePath, "Process.xml", dsProcesses, previousPS);
                            }
                            if (previousROMS.GetXml() != dsRecipeToOutputMappings.GetXml())
                            {
                                Functions.WriteDatasetWithBackup(BasePath, "RecipeToOutputMappings.xml", dsRecipeToOutputMappings, previousROMS);
                            }
                            if (previousRG.GetXml() != dsRecipeGroups.GetXml())
                            {
                                Functions.WriteDatasetWithBackup(BasePath, "RecipeReconciliation.xml", dsRecipeGroups, previousRG);
                            }
                        }
                        break;
                }

                // This runs for both Add and Remove, so System.xml is written once per change to
                // the Systems list.
                lock (writeLock)
                {
                    Functions.WriteDatasetWithBackup(BasePath, "System.xml", dsSystems, previous);
                }
            }

            // systems within a system group
            else
            {
                // Group member lists hold the same DataservSystem objects as Systems. Only the
                // link row in the group's System table is added or removed, and the system's own
                // row is left alone.
                var previousSystemGroup = dsSystemGroups.Copy();
                foreach (DataservSystemGroup g in this.SystemGroups)
                {
                    // The owning group is found by comparing its member list with the sender, and
                    // the inner break stops at the first match. If no group owns the list, no rows
                    // change but the file is still written.
                    if (g.Systems == cSys)
                    {
                        switch (e.Event)
                        {
                            case CollectionChangedEventArgs.ChangeEvent.Add:
                                DataRow newRow = dsSystemGroups.Tables["System"].NewRow();
                                newRow["GROUP_Id"] = g.DataRow["GROUP_Id"];
                                newRow["GUID"] = sys.GUID;
                                dsSystemGroups.Tables["System"].Rows.Add(newRow);
                                break;
                            case CollectionChangedEventArgs.ChangeEvent.Remove:
                                // The filter combines the group's generated key with the system
                                // GUID, for example GROUP_Id=3 AND GUID='...'. A row is removed
                                // only when exactly one matches. Zero or several matches leave the
                                // table as it is.
                                DataRow[] deletionTargets = dsSystemGroups.Tables["System"].Select("GROUP_Id=" + g.DataRow["GROUP_Id"] + " AND GUID='" + sys.GUID + "'");
                                if (deletionTargets.Length == 1) { dsSystemGroups.Tables["System"].Rows.Remove(deletionTargets[0]); }
                                break;
                        }
                        break;
                    }
                }
                lock (writeLock)
                {
                    Functions.WriteDatasetWithBackup(BasePath, "SystemGroup.xml", dsSystemGroups, previousSystemGroup);
                }
            }
        }

        /// <summary>
        /// writes change to schedule/group xml file
        /// </summary>
        /// <param name="sysG"></param>
        /// <param name="change"></param>
        private void CollectionChanged_SystemGroup(DataservSystemGroup sysG, CollectionChangedEventArgs.ChangeEvent change)
        {
            DataSet previous = dsSystemGroups.Copy();
            switch (change)
            {
                case CollectionChangedEventArgs.ChangeEvent.Add:
                    // A new group gets a GROUP row and a DataRow. It is also subscribed for
                    // property and member-list changes, so later member adds reach the else branch
                    // of CollectionChanged_System.
                    DataRow sysRow = dsSystemGroups.Tables["GROUP"].NewRow();
                    sysRow["GUID"] = sysG.GUID;
                    sysRow["GroupName"] = sysG.GroupName;
                    dsSystemGroups.Tables["GROUP"].Rows.Add(sysRow);
                    sysG.DataRow = sysRow;
                    sysG.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                    sysG.Systems.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
                    break;
                case CollectionChangedEventArgs.ChangeEvent.Remove:
                    dsSystemGroups.Tables["GROUP"].Rows.Remove(sysG.DataRow);
                    break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "SystemGroup.xml", dsSystemGroups, previous);
            }
        }

        private void CollectionChanged_RecipeGroup(RecipeGroup rg, CollectionChangedEventArgs.ChangeEvent change)
        {
            DataSet previous = dsRecipeGroups.Copy();
            switch (change)
            {
                case CollectionChangedEventArgs.ChangeEvent.Add:
                    // RECIPEGROUP rows are top-level, so no parent key is needed. The Members
                    // subscription lets later member adds reach
                    // CollectionChanged_RecipeGroupMember, which reads this row's RECIPEGROUP_Id.
                    DataRow row = dsRecipeGroups.Tables["RECIPEGROUP"].NewRow();
                    row["NAME"] = rg.Name;
                    row["MASTERSYSTEM"] = rg.MasterSystem;
                    rg.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                    rg.Members.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
                    rg.DataRow = row;
                    dsRecipeGroups.Tables["RECIPEGROUP"].Rows.Add(row);
                    break;
                case CollectionChangedEventArgs.ChangeEvent.Remove:
                    dsRecipeGroups.Tables["RECIPEGROUP"].Rows.Remove(rg.DataRow);
                    break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "RecipeReconciliation.xml", dsRecipeGroups, previous);
            }
        }

        private void CollectionChanged_RecipeGroupMember(NotifiableCollection<RecipeGroupMember> crgm, CollectionChangedEventArgs e)
        {
			RecipeGroupMember rgm = (RecipeGroupMember)e.Data;
			DataSet previous = dsRecipeGroups.Copy();
			switch (e.Event)
			{
				case CollectionChangedEventArgs.ChangeEvent.Add:
					DataRow row = dsRecipeGroups.Tables["SYSTEM"].NewRow();
					// The owning group is found by reference on its Members list, and its
					// generated RECIPEGROUP_Id links the new SYSTEM row. If no group matches, that
					// key stays unset.
					foreach (RecipeGroup rg in this.RecipeGroups) { if (rg.Members == crgm) { row["RECIPEGROUP_Id"] = rg.DataRow["RECIPEGROUP_Id"]; break; } }
					row["SYSTEMGUID"] = rgm.SystemGUID;
					row["PROCESSGUID"] = rgm.ProcessGUID;
					rgm.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
					rgm.DataRow = row;
					dsRecipeGroups.Tables["SYSTEM"].Rows.Add(row);
                    break;
				case CollectionChangedEventArgs.ChangeEvent.Remove:
					dsRecipeGroups.Tables["SYSTEM"].Rows.Remove(rgm.DataRow);
                    break;
			}
			lock (writeLock)
			{
				Functions.WriteDatasetWithBackup(BasePath, "RecipeReconciliation.xml", dsRecipeGroups, previous);
			}
        }

        private void CollectionChanged_RecipeToOutputMappingSystem(RecipeToOutputMappingSystem ros, CollectionChangedEventArgs.ChangeEvent change)
        {
            DataSet previous = dsRecipeToOutputMappings.Copy();
            switch (change)
            {
                case CollectionChangedEventArgs.ChangeEvent.Add:
                    // Only the system GUID is stored. FIELD children get rows through
                    // CollectionChanged_RecipeToOutputMappingField, which reads SYSTEM_Id from
                    // this row, so DataRow must be set before any field is added.
                    DataRow row = dsRecipeToOutputMappings.Tables["SYSTEM"].NewRow();
                    row["GUID"] = ros.SystemGUID;
                    ros.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                    ros.Fields.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
                    dsRecipeToOutputMappings.Tables["SYSTEM"].Rows.Add(row);
                    ros.DataRow = row;
                    break;
                case CollectionChangedEventArgs.ChangeEvent.Remove:
                    dsRecipeToOutputMappings.Tables["SYSTEM"].Rows.Remove(ros.DataRow);
                    break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "RecipeToOutputMappings.xml", dsRecipeToOutputMappings, previous);
            }
        }

        private void CollectionChanged_RecipeToOutputMappingField(NotifiableCollection<RecipeToOutputField> rofc, CollectionChangedEventArgs e)
        {
            DataSet previous = dsRecipeToOutputMappings.Copy();
            switch (e.Event)
            {
                case CollectionChangedEventArgs.ChangeEvent.Add:
                    RecipeToOutputField rof = (RecipeToOutputField)e.Data;
                    DataRow row = dsRecipeToOutputMappings.Tables["FIELD"].NewRow();
                    // The parent lookup works as it does for recipe group members, but it is keyed
                    // by the Fields list instance and copies SYSTEM_Id.
                    foreach (RecipeToOutputMappingSystem ros in this.RecipeToOutputSystems) { if (ros.Fields == rofc) { row["SYSTEM_Id"] = ros.DataRow["SYSTEM_Id"]; break; } }
                    row["TYPE"] = rof.Type;
                    row["MAXRECIPE"] = rof.MaxRecipeField;
                    row["MINRECIPE"] = rof.MinRecipeField;
                    row["RECIPETABLE"] = rof.RecipeTable;
                    row["OUTPUT"] = rof.OutputField;
                    row["OUTPUTTABLE"] = rof.OutputTable;
                    rof.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                    rof.DataRow = row;
                    dsRecipeToOutputMappings.Tables["FIELD"].Rows.Add(row);
                    break;
                case CollectionChangedEventArgs.ChangeEvent.Remove:
                    dsRecipeToOutputMappings.Tables["FIELD"].Rows.Remove(((RecipeToOutputField)e.Data).DataRow);
                    break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "RecipeToOutputMappings.xml", dsRecipeToOutputMappings, previous);
            }
        }

        private void CollectionChanged_Shift(NotifiableCollection<Shift> sc, CollectionChangedEventArgs e)
        {
            DataSet previous = dsLinesAndShifts.Copy();
            Shift shift = (Shift)e.Data;
            switch (e.Event)
            {
                case CollectionChangedEventArgs.ChangeEvent.Add:
                    // A shift that already has a row is left alone, so adding a shift built from a
                    // loaded row does not duplicate it. Only shifts without a row get one and a
                    // subscription.
                    if (shift.DataRow == null)
                    {
                        DataRow row = dsLinesAndShifts.Tables["SHIFT"].NewRow();
                        foreach (Line l in this.Lines) { if (l.Shifts == sc) { row["LINE_Id"] = l.DataRow["LINE_Id"]; break; } }
                        // The GUID column gets a freshly generated value rather than one taken
                        // from the shift.
                        row["GUID"] = Guid.NewGuid().ToString();
                        row["NAME"] = shift.Name;
                        row["STARTTIME"] = shift.StartTime;
                        row["ENDTIME"] = shift.EndTime;
                        dsLinesAndShifts.Tables["SHIFT"].Rows.Add(row);
                        shift.DataRow = row; // this has to happen in this order to not cause nullpointer inside event handler
                        shift.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                    }
                    break;
                case CollectionChangedEventArgs.ChangeEvent.Remove:
                    // Removal relies on the DataRow assigned when the shift was loaded or added.
                    dsLinesAndShifts.Tables["SHIFT"].Rows.Remove(shift.DataRow);
                    break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "LineSchedule.xml", dsLinesAndShifts, previous);
            }
        }

        private void CollectionChanged_Line(Line l, CollectionChangedEventArgs.ChangeEvent change)
        {
            DataSet previous = dsLinesAndShifts.Copy();
            switch (change)
            {
                case CollectionChangedEventArgs.ChangeEvent.Add:
                    // Only lines without a row get one and subscriptions here. Lines loaded from
                    // disk were subscribed by AddChangeEventHandlers.
                    if (l.DataRow == null)
                    {
                        DataRow row = dsLinesAndShifts.Tables["LINE"].NewRow();
                        row["GUID"] = l.GUID;
                        row["NAME"] = l.Name;
                        l.DataRow = row;
                        dsLinesAndShifts.Tables["LINE"].Rows.Add(row);
                        l.Shifts.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
                        l.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                    }
                    break;
                case CollectionChangedEventArgs.ChangeEvent.Remove:
                    dsLinesAndShifts.Tables["LINE"].Rows.Remove(l.DataRow);
                    break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "LineSchedule.xml", dsLinesAndShifts, previous);
            }
        }

        private void CollectionChanged_Process(Process p, CollectionChangedEventArgs.ChangeEvent change)
        {
            DataSet previous = dsProcesses.Copy();
            switch (change)
            {
                case CollectionChangedEventArgs.ChangeEvent.Add:
                    // Only processes without a row get a new PROCESS row. The ProcessSystems
                    // subscription lets later additions reach CollectionChanged_ProcessSystem,
                    // which reads this row's PROCESS_Id.
                    if (p.DataRow == null)
                    {
                        DataRow newRow = dsProcesses.Tables["PROCESS"].NewRow();
                        newRow["NAME"] = p.Name;
                        newRow["POSITION"] = p.Position;
                        newRow["GUID"] = p.GUID;

                        dsProcesses.Tables["PROCESS"].Rows.Add(newRow);
                        p.DataRow = newRow;
                        p.ProcessSystems.CollectionChanged += new CollectionChangedEventHandler(CollectionChanged);
                        p.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                    }
                    break;
                case CollectionChangedEventArgs.ChangeEvent.Remove:
                    try
                    {
                        // A failed removal is reported through ErrorConsumer instead of being
                        // thrown, and Process.xml is still written afterwards.
                        dsProcesses.Tables["PROCESS"].Rows.Remove(p.DataRow);
                    }
                    catch (Exception ex)
                    {
                        ErrorConsumer.Consume(new DirectedError("Could not remove process info currently. If the issue persists please remove the information manually", ex));
                    }
                    break;
            }

            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "Process.xml", dsProcesses, previous);
            }
        }

        private void CollectionChanged_ProcessSystem(NotifiableCollection<ProcessSystem> psc, CollectionChangedEventArgs e)
        {
            ProcessSystem ps = (ProcessSystem)e.Data;
            DataSet previous = dsProcesses.Copy();
            switch (e.Event)
            {
                case CollectionChangedEventArgs.ChangeEvent.Add:
                    if (ps.DataRow == null)
                    {
                        var row = dsProcesses.Tables["SYSTEM"].NewRow();
                        // Prints each process index and whether that entry is null. It changes no
                        // state.
                        for (int i = 0; i < this.Processes.Count; i++) { Console.WriteLine(i + " - " + (this.Processes[i] == null).ToString()); }
                        // There is no break, so every matching process is visited and the last
                        // match supplies PROCESS_Id. If none matches, the key stays unset.
                        for (int i = 0; i < this.Processes.Count; i++)
                        {
                            if (this.Processes[i].ProcessSystems == psc)
                            {
                                row["PROCESS_Id"] = this.Processes[i].DataRow["PROCESS_Id"];
                            }
                        }
                        row["GUID"] = ps.GUID;
                        row["RECIPETABLE"] = ps.RecipeTable;
                        row["RECIPEMODELFIELD"] = ps.RecipeModelField;
                        row["OUTPUTTABLE"] = ps.OutputTable;
                        ps.DataRow = row;
                        dsProcesses.Tables["SYSTEM"].Rows.Add(row);
                        ps.PropertyChanged += new PropertyChangedEventHandler(PropertyChanged);
                    }
                    break;
                case CollectionChangedEventArgs.ChangeEvent.Remove:
                    dsProcesses.Tables["SYSTEM"].Rows.Remove(ps.DataRow);
                    break;
            }
            lock (writeLock)
            {
                Functions.WriteDatasetWithBackup(BasePath, "Process.xml", dsProcesses, previous);
            }
        }
        #endregion


        #endregion

        private static DorsaTia neighborhood = null; // cannot be a local variable because it needs to be seen by each form/user control without passing it around constantly
        public static DorsaTia GetInstance()
        {
            // The instance is created on the first call, and later calls return that same object.
            return neighborhood ?? (neighborhood = new DorsaTia());
        }

        /// <summary>
        /// Unlike the constructor, this uses basePath exactly as given, so it must end with a
        /// separator: D:\Cfg\ gives D:\Cfg\System.xml, while D:\Cfg gives D:\CfgSystem.xml.
        /// </summary>
        public void ReloadNeighborhood(string basePath)
        {
            BasePath = basePath;
            if (!Directory.Exists(BasePath))
            {
                Directory.CreateDirectory(BasePath);
            }

            // Every dataset and collection is replaced with one loaded from the new path, and
            // handlers are attached to the new collections.
            Systems = GetStationCollection();
            VerifyStationFolders();
            SystemGroups = GetStationGroupCollection();
            Processes = GetProcessCollection();
            RecipeToOutputSystems = GetRecipeToOutputSystems();
            RecipeGroups = GetRecipeGroupCollection();
            Lines = GetLineCollection();
            EnvironmentItems = GetEnvironmentCollection();

            try
            {
                AddChangeEventHandlers();
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }

            // This path skips the constructor's separate checks, so all eight defaults are checked
            // here.
            CheckAdditionalDefaultEnvironmentItems();
        }

        private void CheckAdditionalDefaultEnvironmentItems()
        {
            // Adds each default whose name looks up as null and never overwrites a stored value.
            // When the collection is subscribed, each Add gets a row and writes
            // DashboardEnvironment.xml.
            if (EnvironmentItems["SecurityTimeout"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("SecurityTimeout", 300000, "Security Timeout (milliseconds)", "System.Int32"));
            }
            if (EnvironmentItems["AutoCacheData"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("AutoCacheData", true, "Auto-Cache Table Data?", "System.Boolean"));
            }

            if (EnvironmentItems["SystemIconSize"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("SystemIconSize", 38, "Menu Item Icon Size", "System.Int32"));
            }

            if (EnvironmentItems["SingleInstance"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("SingleInstance", false, "Single Dashboard Instance", "System.Boolean"));
            }

            if (EnvironmentItems["LiveFPS"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("LiveFPS", 4, "LiveFPS", "System.Int32"));
            }

            if (EnvironmentItems["IgnoreVersion"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("IgnoreVersion", false, "IgnoreVersion", "System.Boolean"));
            }
            if (EnvironmentItems["CacheUseSQLite"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("CacheUseSQLite", true, "Use SQLite", "System.Boolean"));
            }

            if (EnvironmentItems["CacheMonthsToKeep"] == null)
            {
                EnvironmentItems.Add(new CalveVelSetting("CacheMonthsToKeep", 3, "Months To Keep", "System.Int32"));
            }
        }

        #region load data into neighborhood 
        /// <summary>
        /// Gets collection of systems
        /// </summary>
        /// <returns></returns>
        private NotifiableCollection<DataservSystem> GetStationCollection()
        {
            LoadStations();
            // Writes the first table's name to the console. It does not affect loading.
            Console.WriteLine(dsSystems.Tables[0].TableName);
            NotifiableCollection<DataservSystem> sysList = new NotifiableCollection<DataservSystem>();
            foreach (DataRow sysRow in dsSystems.Tables["SYSTEM"].Rows)
            {
                DataservSystem sys = null;

                // Generation 2 rows become DataservSystem_Legacy_2_5. A missing column, a null
                // value, a non-integer value, 1 or any other number all give a plain
                // DataservSystem.
                if (sysRow.Table.Columns.Contains("Generation") && sysRow["Generation"] != DBNull.Value)
                {
                    // The schema declares Generation as xs:int, so values read from the file
                    // arrive as Int32 and reach the switch.
                    object genObj = sysRow["Generation"];
                    if (genObj is Int32)
                    {
                        switch ((Int32)genObj)
                        {
                            case 1:
                                sys = new DataservSystem(sysRow, true);
                                break;
                            case 2:
                                sys = new DataservSystem_Legacy_2_5(sysRow);
                                break;
                            default:
                                sys = new DataservSystem(sysRow, true);
                                break;
                        }
                    }
                    else
                    {
                        sys = new DataservSystem(sysRow, true);
                    }
                }
                else
                {
                    sys = new DataservSystem(sysRow, true);
                }

                sysList.Add(sys);
            }
            return sysList;
        }

        /// <summary>
        /// loads station file information to a dataset
        /// </summary>
        private void LoadStations()
        {
            dsSystems = new DataSet();
            // The fixed schema creates the SYSTEM table and its column types before the file is
            // read, so a missing or empty file still yields the columns used elsewhere.
            dsSystems.ReadXmlSchema(new System.IO.StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""SYSTEMS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""SYSTEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Display"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""GUID"" type=""xs:string"" />              <xs:element name=""SIQSerial"" type=""xs:string"" />              <xs:element name=""HostName"" type=""xs:string"" />              <xs:element name=""IP"" type=""xs:string"" />              <xs:element name=""ListenPort"" type=""xs:string"" />              <xs:element name=""SystemType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Line"" type=""xs:string"" />              <xs:element name=""Generation"" type=""xs:int"" default=""1"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));

            // A missing file is created from the schema-only dataset, so the next start reads that
            // file instead of creating it again.
            if (File.Exists(BasePath + "System.xml"))
            {
                dsSystems.ReadXml(BasePath + "System.xml");
            }
            else
            {
                dsSystems.WriteXml(BasePath + "System.xml");
            }
        }

        /// <summary>
        /// verifies basepath directory has folders for each registered system.  if not, it creates the folders.
        /// </summary>
        private void VerifyStationFolders()
        {
            foreach (DataservSystem sys in Systems)
            {
                // The folder name joins host and port with an underscore: host press01 on port
                // 5000 gives BasePath + press01_5000\. Existing folders are left alone.
                string path = BasePath + sys.HostName + "_" + sys.ListenPort + "\\";
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }
            }
        }


        /// <summary>
        /// Gets collection of groups and their members
        /// </summary>
        /// <returns></returns>
        private NotifiableCollection<DataservSystemGroup> GetStationGroupCollection()
        {
            LoadStationGroups();
            NotifiableCollection<DataservSystemGroup> groupList = new NotifiableCollection<DataservSystemGroup>();
            foreach (DataRow groupRow in dsSystemGroups.Tables["GROUP"].Rows)
            {
                NotifiableCollection<DataservSystem> systemList = new NotifiableCollection<DataservSystem>();
                // ReadXmlSchema turns the nested System element into its own table, linked by the
                // generated GROUP_Id column. The lookup by SYSTEM resolves because DataSet table
                // lookups ignore case when only one table matches.
                foreach (DataRow sysRow in dsSystemGroups.Tables["SYSTEM"].Select("GROUP_Id=" + groupRow["GROUP_Id"].ToString()))
                {
                    // Members are looked up in Systems by GUID, so a group holds the same objects
                    // as the top-level list and their property changes are handled once through
                    // Systems.
                    systemList.Add(Systems[(string)sysRow["GUID"]]);
                }
                groupList.Add(new DataservSystemGroup(groupRow, systemList));
            }
            return groupList;
        }

        /// <summary>
        /// loads station group data to a dataset
        /// </summary>
        private void LoadStationGroups()
        {
            dsSystemGroups = new DataSet();
            dsSystemGroups.ReadXmlSchema(new System.IO.StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""SYSTEMGROUPS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""GROUP"">          <xs:complexType>            <xs:sequence>              <xs:element name=""GroupName"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""GUID"" type=""xs:string"" />              <xs:element maxOccurs=""unbounded"" name=""System"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""GUID"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            if (File.Exists(BasePath + "SystemGroup.xml"))
            {
                dsSystemGroups.ReadXml(BasePath + "SystemGroup.xml");
            }
            else
            {
                dsSystemGroups.WriteXml(BasePath + "SystemGroup.xml");
            }
        }


        /// <summary>
        /// Gets collection of recipe to output mappings
        /// </summary>
        /// <returns></returns>
        private NotifiableCollection<RecipeToOutputMappingSystem> GetRecipeToOutputSystems()
        {
            LoadRecipeToOutputMappings();
            NotifiableCollection<RecipeToOutputMappingSystem> outputMappingSystemList = new NotifiableCollection<RecipeToOutputMappingSystem>();
            foreach (DataRow sysRow in dsRecipeToOutputMappings.Tables["SYSTEM"].Rows)
            {
                // Only SYSTEM rows become objects here. FIELD rows are linked to them through the
                // generated SYSTEM_Id column.
                outputMappingSystemList.Add(new RecipeToOutputMappingSystem(sysRow));
            }
            return outputMappingSystemList;
        }

        /// <summary>
        /// loads recipe to output mappings file to a dataset
        /// </summary>
        private void LoadRecipeToOutputMappings()
        {
            dsRecipeToOutputMappings = new DataSet();
            dsRecipeToOutputMappings.ReadXmlSchema(new System.IO.StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPETOPUTPUTMAPPINGS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""SYSTEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""GUID"" type=""xs:string"" />              <xs:element name=""FIELD"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""TYPE"" type=""xs:string"" />                    <xs:element name=""MAXRECIPE"" type=""xs:string"" />                    <xs:element minOccurs=""0"" name=""MINRECIPE"" type=""xs:string"" />                    <xs:element name=""RECIPETABLE"" type=""xs:string"" />                    <xs:element name=""OUTPUT"" type=""xs:string"" />                    <xs:element name=""OUTPUTTABLE"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            if (File.Exists(BasePath + "RecipeToOutputMappings.xml"))
            {
                dsRecipeToOutputMappings.ReadXml(BasePath + "RecipeToOutputMappings.xml");
            }
            else
            {
                dsRecipeToOutputMappings.WriteXml(BasePath + "RecipeToOutputMappings.xml");
            }
        }


        /// <summary>
        /// gets process systems
        /// </summary>
        /// <returns></returns>
        private NotifiableCollection<Process> GetProcessCollection()
        {
            NotifiableCollection<Process> processCollection = new NotifiableCollection<Process>();
            LoadProcesses();
            foreach (DataRow row in dsProcesses.Tables["PROCESS"].Rows)
            {
                processCollection.Add(new Process(row));
            }
            return processCollection;
        }

        /// <summary>
        /// loads process xml file to a dataset
        /// </summary>
        private void LoadProcesses()
        {
            dsProcesses = new DataSet();
            dsProcesses.ReadXmlSchema(new System.IO.StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""PROCESSSYSTEMS"">    <xs:complexType>      <xs:sequence>        <xs:element name=""PROCESS"">          <xs:complexType>            <xs:sequence>              <xs:element name=""NAME"" type=""xs:string"" />              <xs:element name=""POSITION"" type=""xs:int"" />              <xs:element minOccurs=""0"" name=""GUID"" type=""xs:string"" />              <xs:element name=""SYSTEM"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""GUID"" type=""xs:string"" />                    <xs:element name=""RECIPETABLE"" type=""xs:string"" />                    <xs:element name=""RECIPEMODELFIELD"" type=""xs:string"" />                    <xs:element name=""OUTPUTTABLE"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            if (File.Exists(BasePath + "Process.xml"))
            {
                dsProcesses.ReadXml(BasePath + "Process.xml");
                foreach(DataRow processElement in dsProcesses.Tables["PROCESS"].Rows)
                {
                    // Each process row without a GUID gets a new one, and the file is rewritten
                    // after each fill: three rows with two empty GUIDs give two writes. Rows that
                    // already have a GUID are left unchanged.
                    if(processElement["GUID"] == DBNull.Value || string.IsNullOrEmpty(processElement["GUID"].ToString()))
                    {
                        processElement["GUID"] = Guid.NewGuid().ToString();
                        dsProcesses.WriteXml(BasePath + "Process.xml");
                    }
                }
            }
            else
            {
                dsProcesses.WriteXml(BasePath + "Process.xml");
            }
        }

        /// <summary>
        /// gets recipe reconciliation
        /// </summary>
        /// <returns></returns>
        private NotifiableCollection<RecipeGroup> GetRecipeGroupCollection()
        {
            LoadRecipeGroups();
            NotifiableCollection<RecipeGroup> recGroupList = new NotifiableCollection<RecipeGroup>();
            foreach (DataRow sysRow in dsRecipeGroups.Tables["RECIPEGROUP"].Rows)
            {
                // Only RECIPEGROUP rows become objects. Their member rows sit in the nested SYSTEM
                // table, linked by RECIPEGROUP_Id.
                recGroupList.Add(new RecipeGroup(sysRow));
            }
            return recGroupList;
        }

        /// <summary>
        /// loads recipe reconciliation xml to a dataset
        /// </summary>
        private void LoadRecipeGroups()
        {
            dsRecipeGroups = new DataSet();
            dsRecipeGroups.ReadXmlSchema(new System.IO.StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""RECIPERECONCILIATION"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""RECIPEGROUP"">          <xs:complexType>            <xs:sequence>              <xs:element name=""NAME"" type=""xs:string"" />              <xs:element name=""MASTERSYSTEM"" type=""xs:string"" />              <xs:element maxOccurs=""unbounded"" name=""SYSTEM"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""SYSTEMGUID"" type=""xs:string"" />                    <xs:element name=""PROCESSGUID"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            if (File.Exists(BasePath + "RecipeReconciliation.xml"))
            {
                dsRecipeGroups.ReadXml(BasePath + "RecipeReconciliation.xml");
            }
            else
            {
                dsRecipeGroups.WriteXml(BasePath + "RecipeReconciliation.xml");
            }
        }


        /// <summary>
        /// gets dashboard environment configurations
        /// </summary>
        /// <returns></returns>
        private NotifiableCollection<CalveVelSetting> GetEnvironmentCollection()
        {
            LoadEnvironment();
            NotifiableCollection<CalveVelSetting> environmentCollection = new NotifiableCollection<CalveVelSetting>();
            foreach (DataRow row in dsEnvironment.Tables["ENVIRONMENTITEM"].Rows)
            {
                environmentCollection.Add(new CalveVelSetting(row));
            }
            return environmentCollection;
        }

        /// <summary>
        /// loads dashboard environment file to a dataset
        /// </summary>
        private void LoadEnvironment()
        {
            dsEnvironment = new DataSet();
            dsEnvironment.ReadXmlSchema(new System.IO.StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" targetNamespace=""http://tempuri.org/DataEngineEnvironment.xsd"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""ENVIRONMENT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" name=""ENVIRONMENTITEM"">          <xs:complexType>            <xs:sequence>              <xs:element name=""Name"" type=""xs:string"" />              <xs:element name=""Value"" type=""xs:string"" />              <xs:element name=""Display"" type=""xs:string"" />              <xs:element name=""DataType"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""Location"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMin"" type=""xs:string"" />              <xs:element minOccurs=""0"" name=""RangeValidationMax"" type=""xs:string"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            if (File.Exists(BasePath + "DashboardEnvironment.xml"))
            {
                dsEnvironment.ReadXml(BasePath + "DashboardEnvironment.xml");
            }
            else
            {
                // When the file is missing, the schema-built dataset is replaced by the default
                // environment and written as the new file. GetEnvironmentCollection then needs
                // that dataset to contain an ENVIRONMENTITEM table.
                dsEnvironment = CalveVelItem.GetDefaultDashboardEnvironment();
                dsEnvironment.WriteXml(BasePath + "DashboardEnvironment.xml");
            }
        }

        /// <summary>
        /// gets collection of lines and their shifts
        /// </summary>
        /// <returns></returns>
        private NotifiableCollection<Line> GetLineCollection()
        {
            LoadLines();
            NotifiableCollection<Line> lineCollection = new NotifiableCollection<Line>();
            foreach (DataRow lineRow in dsLinesAndShifts.Tables["LINE"].Rows)
            {
                lineCollection.Add(new Line(lineRow));
            }
            return lineCollection;
        }

        /// <summary>
        /// loads line schedule xml to a dataset
        /// </summary>
        private void LoadLines()
        {
            dsLinesAndShifts = new DataSet();
            // Both LINE and SHIFT rows require a GUID in this schema. SHIFT rows are nested under
            // LINE and linked by the generated LINE_Id, which CollectionChanged_Shift fills for
            // new shifts.
            dsLinesAndShifts.ReadXmlSchema(new System.IO.StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""LINESCHEDULE"">    <xs:complexType>      <xs:sequence>        <xs:element name=""LINE"">          <xs:complexType>            <xs:sequence>              <xs:element name=""NAME"" type=""xs:string"" />              <xs:element name=""GUID"" type=""xs:string"" />              <xs:element name=""SHIFT"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""NAME"" type=""xs:string"" />                    <xs:element name=""GUID"" type=""xs:string"" />                    <xs:element name=""STARTTIME"" type=""xs:string"" />                    <xs:element name=""ENDTIME"" type=""xs:string"" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            if (File.Exists(BasePath + "LineSchedule.xml"))
            {
                dsLinesAndShifts.ReadXml(BasePath + "LineSchedule.xml");
            }
            else
            {
                dsLinesAndShifts.WriteXml(BasePath + "LineSchedule.xml");
            }
        }

        #endregion load data into neighborhood
    }
}
