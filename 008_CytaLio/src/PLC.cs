/*
 * Wraps one industrial controller connection, chosen by PLC_Type, behind one API for opening,
 * closing, polled group reads and group writes. The constructor reads the address, processor type,
 * driver type and name from a DataRow and builds the matching library controller; Open connects
 * it, and Close stops polling and drops or disposes it. BeginReading turns each group in TagList
 * into a PLCTimer whose wrapper group holds a parallel library tag collection. On each tick
 * DoTimedRead calls ReadTagGroup, which reads that collection, copies the values back by position
 * into the source group and raises ReadComplete. SetTagGroup builds a fresh library group from the
 * given tags and writes it, while objSocketLock serializes use of the connection and objSyncLock
 * guards the value copies.
 */
namespace CytaLio
{
    using System.ComponentModel; using Logix; using ABLink; using S7Link;
    using System; using System.Collections; using System.Collections.Generic; using System.Linq; using System.Threading; using System.Timers; using Timer = System.Timers.Timer;
    using System.Data;
    using System.Threading.Tasks;
    using System.Text.RegularExpressions;
    using Melvirex.DevCom.Network;
    using Melvirex.DevCom.Data;
    using AlveZa.Components.Tags; using AlveZa.Redirect;
    using Tag = AlveZa.Components.Tags.Tag;
    using TagGroup = AlveZa.Components.Tags.TagGroup;

    /// <summary>
    /// CreateConnection sets only the controller field that matches PLCType, so at most one of the
    /// four controller fields is in use for a given processor type.
    /// </summary>
    [DesignerCategory("")]
    public class PLC
    {
        /// <summary>
        /// Passed as is to the ABLink controller in CreateConnection and unused by the other
        /// processor types; the constructor accepts it from the DataRow either as a member name or
        /// as a number, e.g. 1 gives ENETIP.
        /// </summary>
        public enum Driver_Type
        {
            /// <summary>Ethernet, uses 'PCCC on EtherNet' driver and protocol.</summary>
            ENET = 0,
            /// <summary>Ethernet, uses 'PCCC on CIP, EtherNet' driver and protocol.</summary>
            ENETIP = 1,
            /// <summary>Same as 'PCCC on CIP, ENET'.</summary>
            NETENI = 2
        }

        /// <summary>Indicates the type of processor we are to communicate to.</summary>
        /// <remarks> PLC = 5/40 Processor
        ///   PLCC = 5/10 Processor
        ///   SLC = SLC 500 processor
        ///   MLC = MicorLogix processor
        ///   ML1100 = MicorLogix 1100 Processor
        ///  </remarks>
        public enum PLC_Type
        {
            /// <summary>
            /// Order matters: every test of the form PLCType &lt; PLC_Type.LOGIX picks the five
            /// members declared before LOGIX (numbers 0 to 4), which all share the ABLink
            /// controller. A member inserted above LOGIX joins that group, and the numbers the
            /// constructor casts from a DataRow would shift for every later member.
            /// </summary>
            PLC,
            PLCCNET,
            SLC,
            MLC,
            ML1100,
            /// <summary>
            /// LOGIX, SIEMENS_S7 and DevComLogix (numbers 5, 6 and 7) each have their own
            /// controller field and are picked by explicit switch cases.
            /// </summary>
            LOGIX,
            SIEMENS_S7,
            DevComLogix
        }

        #region MEMBER VARS
        private ABLink.Controller CnPlc;        // Contains a reference to the Ablilnk.NET Controller class (SLC, ML500, 1100)
        /// <summary>
        /// Moves the Action subscription along with the controller: the old controller is unhooked
        /// before the field is replaced and the new one is hooked, so HandlePLCAction receives
        /// events only from the controller currently held.
        /// </summary>
        private ABLink.Controller cnPLC
        {
            get { return CnPlc; }
            set
            {
                if (CnPlc != null)
                {
                    CnPlc.Action -= HandlePLCAction;
                }
                CnPlc = value;
                if (CnPlc != null)
                {
                    CnPlc.Action += HandlePLCAction;
                }
            }
        }
        /// <summary>
        /// Close sets the ABLink, Logix and S7 fields back to null, so the next Open or read
        /// rebuilds them through CreateConnection.
        /// </summary>
        private Logix.Controller cnLogix; // Connect to Logix processor
        private S7Link.Controller cnSiemensS7;  // Connect to Siemens Processor
        private Melvirex.DevCom.Data.TagController devController; // connect to DevCom Logix processor
        /// <summary>
        /// Guards copying read values into the source groups and the timer lookup in GetTagGroup,
        /// so a caller holding it never sees a group half updated.
        /// </summary>
        private readonly Object objSyncLock = new Object();
        /// <summary>
        /// Serializes every use of the physical connection: the Logix connect in Open, each
        /// GroupRead and GroupWrite, and Close while it drops the controller. Monitor is
        /// re-entrant, so Close can run inside the Logix connect task that already holds it.
        /// </summary>
        private readonly Object objSocketLock = new Object();
        /// <summary>
        /// Milliseconds Open waits for a LOGIX connect before giving up with -2.
        /// </summary>
        private int _OpenTimeoutMS = 5000;
        /// <summary>
        /// Token shared by the LOGIX connect task and its timeout delay; Open replaces it once it
        /// has been cancelled, because a cancelled source cannot be reset.
        /// </summary>
        private System.Threading.CancellationTokenSource cts = new CancellationTokenSource();
        private Regex ArrayRegEx = new Regex(@"\[(\d+)\]", RegexOptions.Compiled);
        /// <summary>
        /// Source of the groups BeginReading turns into timers; it must be filled before
        /// BeginReading runs, and later changes take effect only on the next call.
        /// </summary>
        public AlveZa.Components.Tags.TagList TagList { get; set; } = new AlveZa.Components.Tags.TagList();

        /// <summary> A collection of timer objects created to read the tag groups</summary>
        private PLCTimer[] tmrRead;

        /// <summary>
        /// Cleared at the end of each ReadTagGroup call that gets past the lock and connection
        /// checks.
        /// </summary>
        public bool LastReadTimeExceeded;

        #endregion

        public string IPAddress { get; set; }
        public string Name { get; set; }
        public PLC_Type PLCType { get; set; }
        public Driver_Type DriverType { get; set; }

        /// <summary>
        /// Each processor type checks its own controller; a null controller, a value outside the
        /// declared members or any exception from the library reads as not connected.
        /// </summary>
        public bool IsConnected
        {
            get
            {
                try
                {
                    if (PLCType < PLC_Type.LOGIX)
                    {
                        if (cnPLC == null) return false;
                        return cnPLC.IsConnected;
                    }
                    else
                    {
                        switch (PLCType)
                        {
                            case PLC_Type.LOGIX:
                                if (cnLogix == null) return false;
                                return cnLogix.IsConnected;
                            case PLC_Type.SIEMENS_S7:
                                if (cnSiemensS7 == null) return false;
                                return cnSiemensS7.IsConnected;
                            case PLC_Type.DevComLogix:
                                if (devController == null) return false;
                                return devController.Connection.Connected;
                            default:

                                return false;
                        }
                    }
                }
                catch (Exception ex)
                {
                    return false;
                }

            }
        }

        /// <summary>
        /// Gives the last error text of the active controller, a fixed text for DevComLogix and an
        /// empty string for a value outside the declared members.
        /// </summary>
        public string ErrorMessage
        {
            get
            {
                if (PLCType < PLC_Type.LOGIX)
                { return cnPLC.ErrorString; }
                else
                {
                    switch (PLCType)
                    {
                        case PLC_Type.DevComLogix:
                            return "Not implemented";
                        case PLC_Type.LOGIX:
                            return cnLogix.ErrorString;
                        case PLC_Type.SIEMENS_S7:
                            return cnSiemensS7.ErrorString;
                        default:
                            return "";
                    }
                }
            }
        }

        /// <summary>
        /// Expects the columns IP, PLCType, DriverType and PLCName. PLCType and DriverType may hold
        /// a member name, which Enum.Parse matches exactly (e.g. "LOGIX"), or a value cast to the
        /// enum, where 5 gives LOGIX; an unknown name makes Enum.Parse throw ArgumentException. IP
        /// must be a string, since any other value becomes null and CreateConnection then throws
        /// for the ABLink types. The controller is built here but not connected.
        /// </summary>
        public PLC(DataRow dr)
        {
            IPAddress = dr["IP"] as string;
            if (dr["PLCType"].GetType() == typeof(string))
            {
                this.PLCType = (PLC_Type)Enum.Parse(typeof(PLC_Type), (string)dr["PLCType"]);

            }
            else
                PLCType = (PLC_Type)dr["PLCType"];

            if (dr["DriverType"].GetType() == typeof(string))
                this.DriverType = (Driver_Type)Enum.Parse(typeof(Driver_Type), (string)dr["DriverType"]);
            else
                DriverType = (Driver_Type)dr["DriverType"];
            Name = dr["PLCName"] as string;
            CreateConnection(PLCType);
        }

        /// <summary>
        /// Builds the controller without connecting it, except for the serial case. The parameter
        /// shadows the property, and every caller passes PLCType itself.
        /// </summary>
        private void CreateConnection(PLC_Type PLCType)
        {
            if (PLCType < PLC_Type.LOGIX)
            {
                ABLink.Controller cn = new ABLink.Controller();
                cn.DriverType = DriverType;
                cn.CPUType = PLCType;
                cnPLC = cn;
                // An address starting with COM in any case, e.g. "com3", selects a DF1 serial link
                // on that port at 9600 baud with CRC and a 3000 timeout; the port is connected
                // here and then set as the transport. Any other address is used as an IP address
                // with path "0".
                if (IPAddress.ToUpper().StartsWith("COM"))
                {
                    ABLink.CommDF1 df1 = new ABLink.CommDF1(IPAddress);
                    df1.BaudRate = ABLink.CommDF1.BAUD.B9600;
                    df1.CommsType = ABLink.CommDF1.COMMS.FULL;
                    df1.CheckSumValue = ABLink.CommDF1.CHECKSUM.CRC;
                    df1.Timeout = 3000;
                    df1.Connect();
                    cnPLC.Transport = df1;
                }
                else
                {
                    cnPLC.IPAddress = IPAddress;
                    cnPLC.Path = "0";
                    cnPLC.Timeout = 3000;
                }
            }
            else
            {
                if (PLCType == PLC_Type.LOGIX)
                {
                    cnLogix = new Logix.Controller();
                    cnLogix.IPAddress = IPAddress;
                }
            else
            {
                if (PLCType == PLC_Type.SIEMENS_S7) 
                { 
                    cnSiemensS7 =new S7Link.Controller();
                    cnSiemensS7.IPAddress = IPAddress; 
                    // The S7 controller is set up as an S7_300 CPU at path "0.1" with a 3000
                    // timeout, whatever the DataRow holds.
                    cnSiemensS7.CPUType = S7Link.Controller.CPU.S7_300;
                    cnSiemensS7.Path = "0.1";
                    cnSiemensS7.Timeout = 3 * 1000;
                }
                else
                {
                    // DevComLogix wraps a DeviceConnection on the address in a TagController,
                    // whose Connection is later used for connect, status and dispose. The final
                    // throw is reached only by a value outside the declared members, e.g. 9 cast
                    // from the DataRow.
                    if (PLCType == PLC_Type.DevComLogix)
                    {
                        DeviceConnection devConnect = new DeviceConnection();
                        devConnect.Address = IPAddress;
                        devController = new Melvirex.DevCom.Data.TagController(devConnect);
                    }
                    else
                        throw new NotImplementedException("This processor type is not supported at this time.");
                }
            }
            }
        }

        /// <summary>
        /// Returns 0 on success, and ReadTagGroup treats any other value as failure. ABLink and S7
        /// return their library's Connect code, and DevComLogix maps Connect(5) to 0 or 1. LOGIX
        /// returns its Connect code, -3 if Connect threw, -2 past _OpenTimeoutMS, and -1 if the
        /// task could not take objSocketLock. A controller left null by Close is rebuilt first, and
        /// only the LOGIX branch awaits; the others finish synchronously.
        /// </summary>
        public async Task<int> Open()
        {
            int ret = -1;

            if (PLCType < PLC_Type.LOGIX)
            {
                if (cnPLC == null) CreateConnection(PLCType);
                return cnPLC.Connect();
            }
            else
                switch (PLCType)
                {
                    case PLC_Type.LOGIX:
                        try
                        {
                            // A source cancelled by an earlier timeout would cancel this attempt
                            // at once, so a fresh one is made.
                            if (cts.IsCancellationRequested)
                            {
                                cts.Dispose();
                                cts = new CancellationTokenSource();
                            }
                            // 2. Starting a long running task to open a connection in the background thread
                            Task OpenConnectionTask = Task.Run(() =>
                            {
                                bool lockTaken = false; // thread LOCK - on Async processing of Connect - not sure we need it.
                                try
                                {
                                    // TryEnter does not wait: if a read, write or another connect
                                    // holds the socket lock, this task ends without connecting and
                                    // ret stays -1.
                                    Monitor.TryEnter(objSocketLock, ref lockTaken);
                                    if (lockTaken)
                                    {
                                        try
                                        {
                                            if (cnLogix == null) CreateConnection(PLCType);
                                            ret = cnLogix.Connect();
                                            // On a Connect result of 10056 the controller is
                                            // dropped with Close and a fresh one connects once
                                            // more. Close also stops and discards every read
                                            // timer, so polling resumes only after BeginReading
                                            // runs again.
                                            if (ret == 10056)
                                            {
                                                Close();
                                                if (cnLogix == null) CreateConnection(PLCType);
                                                ret = cnLogix.Connect();
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ret = -3;
                                        }
                                    }
                                }
                                finally // Removed from Async code. Action needed for UnSuccessful Lock of Thread.
                                {
                                    if (lockTaken) Monitor.Exit(objSocketLock);
                                }
                                
                            }, cts.Token);
                            // The delay and the connect task share the token, and whichever
                            // finishes first decides the result.
                            Task DelayTask = Task.Delay(_OpenTimeoutMS, cts.Token);
                            // 3. Wait for either the connection to be established or the delay to expire.
                            await Task.WhenAny(OpenConnectionTask, DelayTask);
                            // 4. Checking if the connection is successfully established
                            if (OpenConnectionTask.IsCompleted)
                                return ret;
                            else
                            {
                                // Past the timeout the token is cancelled and -2 is returned; a
                                // connect that finishes later cannot change the value already
                                // returned.
                                cts.Cancel();
                                ret = -2;
                                return ret;
                            }
                        }
                        catch (Exception ex)
                        {
                            return ret;
                        }
                    case PLC_Type.SIEMENS_S7:
                        if (cnSiemensS7 == null) CreateConnection(PLCType);
                        return cnSiemensS7.Connect();
                    case PLC_Type.DevComLogix:
                        if (devController == null) CreateConnection(PLCType);
                        // Waits through the library's Connect(5) and maps its bool to 0 for
                        // success and 1 for failure.
                        return (devController.Connection.Connect(5)) ? 0 : 1;

                }
            // Reached only for a value outside the declared members, giving -1.
            return ret;
        }

        /// <summary>
        /// Stops polling first, then drops the connection under objSocketLock, so it waits for any
        /// read or write in progress. The ABLink, Logix and S7 controllers are set to null for Open
        /// to rebuild; the DevCom connection is disposed but its TagController is kept.
        /// </summary>
        public void Close()
        {
            // Need to kill all the timers as we are closing this connection
            if (tmrRead != null)
            {
                foreach (PLCTimer T in tmrRead)
                {
                    // RequestDispose comes before Stop and Dispose, so a DoTimedRead already
                    // running on another thread sees pendingDispose and returns without restarting
                    // the timer or touching the disposed group.
                    if (T != null && PLCType != PLC_Type.DevComLogix)
                    {
                        try
                        {
                            // Detaching the handler keeps later ticks from reaching DoTimedRead.
                            T.Elapsed -= DoTimedRead;
                        }
                        catch (Exception ex)
                        {
                        }
                        T.Stop();
                        T.RequestDispose();
                        T.Dispose();
                    }
                }
            }
            tmrRead = null;

            // Taken after the timers stop, so a read that got past its checks finishes its socket
            // work before the controller goes away.
            lock (objSocketLock)
            {
                if (PLCType < PLC_Type.LOGIX)
                {
                    CnPlc = null;
                }
                else
                    switch (PLCType)
                    {
                        case PLC_Type.LOGIX:
                            cnLogix = null;
                            break;
                        case PLC_Type.SIEMENS_S7:
                            cnSiemensS7 = null;
                            break;
                        case PLC_Type.DevComLogix:
                            devController.Connection.Dispose();
                            break;
                    }
            }
        }

        /// <summary>
        /// Rebuilds polling from TagList: any existing timers are torn down as in Close, then one
        /// PLCTimer is made per group. Can be called again after TagList changes or after Close.
        /// </summary>
        public void BeginReading()
        {
            // Called by the Polling engine to start populating the DataservTagGroup members with the appropriate timer
            // loops.
            try
            {
                // On the first call tmrRead is still null, so this foreach throws a
                // NullReferenceException that the outer catch swallows, and setup goes on.
                foreach (PLCTimer T in tmrRead)
                {
                    if (T != null && PLCType != PLC_Type.DevComLogix)
                    {
                        try
                        {
                            T.Elapsed -= DoTimedRead;
                        }
                        catch (Exception ex)
                        {
                        }

                        T.Stop();
                        T.RequestDispose();
                        T.Dispose();
                    }
                }
                tmrRead = null;
            }
            catch (Exception ex)
            {
            }

            // Create one timer per tag group - Each timer will read a CimquestTagGroup that has been built
            // around a DataservTagGroup that is provided by the processor engine.
            tmrRead = new PLCTimer[TagList.TagGroups.Count];
            for (int iGroups = 0; iGroups <= TagList.TagGroups.Count - 1; iGroups++)
            {
                // The wrapper gets its processor type before its group, because setting
                // DataservTagGroup runs ProcessTagGroups, which builds the library tags for that
                // type.
                CimquestTagGroup ctg = new CimquestTagGroup(PLCType);
                ctg.TagGroupName = TagList.TagGroups[iGroups].GroupName;
                // The wrapper takes the first group whose name equals this one, so with duplicate
                // names, e.g. groups A, B, A, the third timer polls the first A group.
                IEnumerable<TagGroup> matchingTagGroup = TagList.TagGroups.Cast<TagGroup>().Where(tg => tg.GroupName == TagList.TagGroups[iGroups].GroupName);
                ctg.DataservTagGroup = matchingTagGroup.ToArray()[0];

                // Timers with an interval of zero or less are still stored but never hooked up or
                // started, so their group is read only on demand through ReadTagGroup(string).
                tmrRead[iGroups] = new PLCTimer(TagList.TagGroups[iGroups].GroupName, (int)TagList.TagGroups[iGroups].PollFrequency);
                tmrRead[iGroups].CimquestTagGroup = ctg;

                // Only enable timer if interval is greater than zero
                if (tmrRead[iGroups].Interval > 0)
                {
                    tmrRead[iGroups].Elapsed += DoTimedRead;

                    tmrRead[iGroups].Start();
                }

            }
        }

        /// <summary>
        /// Returns the source group of the first timer with this name. BeginReading must have run
        /// first, and an unknown name makes indexing the empty array throw
        /// IndexOutOfRangeException.
        /// </summary>
        public AlveZa.Components.Tags.TagGroup GetTagGroup(string sGroupName)
        {
            // Return a validated DataservTagGroup to the calling routine
            lock (objSyncLock)
            {
                IEnumerable<PLCTimer> results = tmrRead.Cast<PLCTimer>().Where(t => t.GroupName == sGroupName);
                return (results.ToArray()[0].CimquestTagGroup.DataservTagGroup);
            }
        }

        /// <summary>
        /// LOGIX is tested before the range below LOGIX, and the final throw is reached only by a
        /// value outside the declared members. Each writer builds a new library group, so the
        /// polling collections are not disturbed.
        /// </summary>
        public int SetTagGroup(AlveZa.Components.Tags.TagGroup tg)
        {
            if (PLCType == PLC_Type.LOGIX)
                return WriteLOGIXTagGroup(tg);
            if (PLCType < PLC_Type.LOGIX)
                return WriteSLCTagGroup(tg);
            if (PLCType == PLC_Type.SIEMENS_S7)
                return WriteSiemensS7TagGroup(tg);
            if (PLCType == PLC_Type.DevComLogix)
                return WriteDevComTagGroup(tg);

            throw new NotImplementedException("SetTagGroup for designated processor type not implemented yet.");
        }

        /// <summary>
        /// Addresses tags by Name, like the Logix writer; the ABLink and S7 writers use Source
        /// instead. Types map as in ProcessTagGroups: DInt to Int, Int to Short, SInt to SByte,
        /// LInt to Long, and STR and all others to Unknown. The array is filled by integer index
        /// into Tags, and the library's result is returned as an int.
        /// </summary>
        private int WriteDevComTagGroup(AlveZa.Components.Tags.TagGroup tg)
        {
            Melvirex.DevCom.Data.Tag[] devComTags = new Melvirex.DevCom.Data.Tag[tg.Tags.Values.Count];
            for (int i = 0; i < tg.Tags.Count; i++)
            {
                devComTags[i] = new Melvirex.DevCom.Data.Tag(tg.Tags[i].Name);
                switch (tg.Tags[i].Type)
                {
                    case Tag.Tag_Type.Bool:
                        devComTags[i].DataType = Melvirex.DevCom.Data.DataType.Bool;
                        break;
                    case Tag.Tag_Type.DInt:
                        devComTags[i].DataType = Melvirex.DevCom.Data.DataType.Int;
                        break;
                    case Tag.Tag_Type.Int:
                        devComTags[i].DataType = Melvirex.DevCom.Data.DataType.Short;
                        break;
                    case Tag.Tag_Type.Real:
                        devComTags[i].DataType = Melvirex.DevCom.Data.DataType.Real;
                        break;
                    case Tag.Tag_Type.SInt:
                        devComTags[i].DataType = Melvirex.DevCom.Data.DataType.SByte;
                        break;
                    case Tag.Tag_Type.STR:
                        devComTags[i].DataType = Melvirex.DevCom.Data.DataType.Unknown;
                        break;
                    case Tag.Tag_Type.LInt:
                        devComTags[i].DataType = Melvirex.DevCom.Data.DataType.Long;
                        break;
                    default:
                        devComTags[i].DataType = Melvirex.DevCom.Data.DataType.Unknown;
                        break;
                }
                devComTags[i].Value = tg.Tags[i].Value;
            }

            return (int)devController.WriteTags(devComTags);

        }

        /// <summary>
        /// Dispatches on the exact runtime type of the sender, so a subclass of either controller
        /// falls through to the exception.
        /// </summary>
        private void HandlePLCAction(object sender, System.EventArgs e)
        {
            if (sender.GetType() == typeof(ABLink.Controller))
                HandlePLCAction_SLC(sender as ABLink.Controller, e as ABLink.Controller.ControllerEventArgs);
            else if (sender.GetType() == typeof(Logix.Controller))
                HandlePLCAction_Logix(sender as Logix.Controller, e as Logix.ControllerEventArgs);
            else
                throw new Exception("Unknown processor object detected.");
        }

        /// <summary>
        /// Lists configured tags the connected LOGIX controller lacks: it uploads the tags,
        /// collects every name across all programs in upper case, then scans groups whose
        /// GroupSource is "PLC::" plus Name, skipping names that contain LOCAL in any case. With
        /// Name Line1, tag motor_speed in a PLC::Line1 group is returned if no program has
        /// MOTOR_SPEED. Null means not connected, a failed upload or an exception, including a null
        /// cnLogix.
        /// </summary>
        public List<AlveZa.Components.Tags.Tag> GetNonExistentTags(AlveZa.Components.Tags.TagList tagList)
        {
            try
            {
                var plc = cnLogix;
                if (!plc.IsConnected || plc.UploadTags() != 0)
                    return null;

                var plcTagNames = plc.ProgramList.SelectMany(program => program.TagItems(true), (program, item) => item.Name.ToUpper()).ToList();
                return tagList.TagGroups.Cast<TagGroup>()
                    .Where(group => group.GroupSource == "PLC::" + this.Name)
                    .SelectMany(group => group.Tags.Values.Cast<AlveZa.Components.Tags.Tag>(), (group, tag) => new { group, tag })
                    .Where(e => !plcTagNames.Contains(e.tag.Name.ToUpper()) && e.tag.Name.IndexOf("LOCAL", StringComparison.CurrentCultureIgnoreCase) < 0)
                    .Select(e => e.tag)
                    .ToList();
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        /// Opens its own temporary Logix connection to IP, independent of any PLC instance, uploads
        /// the tags and returns the program list. A failed connect or upload is passed to
        /// ErrorConsumer with the controller's error text and gives null.
        /// </summary>
        public static System.Collections.ObjectModel.ReadOnlyCollection<Logix.Program> GetTagList(string IP)
        {
            Logix.Controller cnPLC = new Logix.Controller();
            cnPLC.IPAddress = IP;
            
            if(cnPLC.Connect() != 0)
            { ErrorConsumer.Consume(new DirectedError(cnPLC.ErrorString, null, null)); return null; }
            if (cnPLC.UploadTags() != 0)
            { ErrorConsumer.Consume(new DirectedError(cnPLC.ErrorString, null, null)); return null; }
            return cnPLC.ProgramList;
        }

        public static object DeleteTag(string IP, Logix.Program P)
        {
            Logix.Controller cnPLC = new Logix.Controller();
            cnPLC.IPAddress = IP;

            if (cnPLC.Connect() != 0)
            { ErrorConsumer.Consume(new DirectedError(cnPLC.ErrorString, null, null)); return null; }
            if (cnPLC.UploadTags() != 0)
            { ErrorConsumer.Consume(new DirectedError(cnPLC.ErrorString, null, null)); return null; }
            return null;
        }

        private void HandlePLCAction_Logix(Logix.Controller sender, Logix.ControllerEventArgs e)
        {

        }

        private void HandlePLCAction_SLC(ABLink.Controller sender, ABLink.Controller.ControllerEventArgs e)
        {
        }

        /// <summary>
        /// Builds a new Logix group from the source tags, using Name and the type from ToLogixType.
        /// A value the library rejects with InvalidCastException is left unset, and the tag is
        /// still added. The write holds objSocketLock so it cannot interleave with a polling
        /// GroupRead, and it returns the library's result code.
        /// </summary>
        private int WriteLOGIXTagGroup(AlveZa.Components.Tags.TagGroup tg)
        {
            // Create a new tag group that contains the Comet Tags
            Logix.TagGroup tgComet = new Logix.TagGroup();
            foreach (AlveZa.Components.Tags.Tag tag in tg.Tags.Values)
            {
                Logix.Tag cometTag = cnLogix.CreateNewTag() as Logix.Tag;
                cometTag.Name = tag.Name;
                cometTag.DataType = (Logix.Tag.ATOMIC)tag.ToLogixType();
                // In some cases the value may come in as a string.  We need to try to do the conversion
                try
                {
                    cometTag.Value = tag.Value;
                }
                catch (InvalidCastException ex)
                { }

                tgComet.AddTag(cometTag);
            }
            // Now that we have the new group we can submit it to the function
            lock (objSocketLock)
            {
                return cnLogix.GroupWrite(tgComet);
            }
        }

        /// <summary>
        /// ABLink tags carry only the Source address and the value, with no data type; the group
        /// write runs under objSocketLock and its code is returned.
        /// </summary>
        private int WriteSLCTagGroup(AlveZa.Components.Tags.TagGroup tg)
        {
            ABLink.TagGroup tgComet = new ABLink.TagGroup();
            foreach (AlveZa.Components.Tags.Tag tag in tg.Tags.Values)
            {
                ABLink.Tag cometTag = new ABLink.Tag();
                cometTag.Name = tag.Source;
                cometTag.Value = tag.Value;
                tgComet.Tags.Add(cometTag);
            }
            int ret = 0;
            lock (objSocketLock)
            {
                ret = cnPLC.GroupWrite(tgComet);
            }
            return ret;
        }

        /// <summary>
        /// Works like the ABLink writer but first sets each tag's type from ToSiemensS7Type.
        /// </summary>
        private int WriteSiemensS7TagGroup(AlveZa.Components.Tags.TagGroup tg)
        {
            S7Link.TagGroup tgComet = new S7Link.TagGroup();
            foreach (Tag tag in tg.Tags.Values)
            {
                S7Link.Tag cometTag = new S7Link.Tag();
                cometTag.DataType = (S7Link.Tag.ATOMIC)tag.ToSiemensS7Type();
                cometTag.Name = tag.Source;
                cometTag.Value = tag.Value;
                tgComet.Tags.Add(cometTag);
            }
            int ret = 0;
            lock (objSocketLock)
            {
                ret = cnSiemensS7.GroupWrite(tgComet);
            }
            return ret;
        }

        /// <summary>
        /// Elapsed handler for every polling timer, run on a thread-pool thread. The timer is
        /// stopped for the read and restarted afterwards, so the next interval starts when a read
        /// ends and reads of one group don't pile up. pendingDispose is checked before reading and
        /// before restarting, so a timer being torn down stays stopped. Errors go to ErrorConsumer
        /// and polling continues.
        /// </summary>
        private void DoTimedRead(object sender, ElapsedEventArgs e)
        {
            PLCTimer pTimer = sender as PLCTimer;

            // Sanity check - should never occur
            if (pTimer == null || pTimer.pendingDispose) return;

            // Kill the timer fire - so it doesnt fire while we are reading
            pTimer.Stop();

            // Read the tag list
            try { if (pTimer == null || pTimer.pendingDispose) return; ReadTagGroup(pTimer); }
            catch (Exception ex)
            {
                ErrorConsumer.Consume(new DirectedError(String.Format("PLC Timed Read Error - Read Tag Group: {0} on '{1}'."
                   , ex.Message
                   , pTimer.GroupName), ex.Message, ex.StackTrace));
            }
            try { if (pTimer == null || pTimer.pendingDispose) return; pTimer.Start(); }
            catch (Exception ex)
            {
                ErrorConsumer.Consume(new DirectedError(String.Format("PLC Timed Read Error - Start: {0} on '{1}'. Obj: {2} - {3}"
                   , ex.Message
                   , pTimer.GroupName
                   , "tmr"
                   , pTimer.GetHashCode()), ex.Message, ex.StackTrace));
            }
        }

        /// <summary>
        /// Reads one group and copies its values into the source group. The per-timer readLock is
        /// taken without waiting, so a second read of a group while one runs returns at once,
        /// unless forceRead is set, which reads without the lock. A lost connection is reopened by
        /// blocking on Open, and a non-zero result ends the call. Each branch reads under
        /// objSocketLock, copies by position under objSyncLock, then raises ReadComplete.
        /// </summary>
        private void ReadTagGroup(PLCTimer tmr, bool forceRead = false)
        {
            // Added thread lock to prevent read while already attempting to read - some thread stacking issue associated with polling events
            bool lockTaken = false;
            try
            {
                Monitor.TryEnter(tmr.readLock, ref lockTaken);
                if (lockTaken || forceRead)
                {
                    int j = 0;
                    if (!IsConnected)
                    {
                        try
                        {
                            // Blocks this thread on the task; for LOGIX this can take up to
                            // _OpenTimeoutMS.
                            var connectTask = Open();
                            if (connectTask.Result != 0)
                                return;
                        }
                        catch (Exception ex)
                        {
                            return;
                        }
                    }

                    // Checked again after a possibly long reconnect, in case teardown began in the
                    // meantime.
                    if (tmr.pendingDispose) return;

                    if (PLCType < PLC_Type.LOGIX)
                    {
                        if (cnPLC.IsConnected)
                        {
                            lock (objSocketLock)
                            {
                                // GroupRead fills the values of the ABLink tags in place, and the
                                // loop below copies them out.
                                var results = cnPLC.GroupRead(tmr.CimquestTagGroup.CimquestTags);
                            }
                            // Copying by position relies on ProcessTagGroups having added one
                            // library tag per source tag in Tags.Values order, and on Tags[j]
                            // following that same order.
                            for (j = 0; j <= tmr.CimquestTagGroup.CimquestTags.Count - 1; j++)
                            {
                                lock (objSyncLock)
                                {
                                    dynamic tgTemp = tmr.CimquestTagGroup.CimquestTags.Tags[j];
                                    tmr.CimquestTagGroup.DataservTagGroup.Tags[j].Value = tgTemp.Value;
                                }
                            }
                            ReadComplete?.Invoke(this, tmr.CimquestTagGroup.DataservTagGroup);
                        }
                    }
                    else if (PLCType == PLC_Type.LOGIX)
                    {
                        bool connectionStatus = false;
                        // An exception from the status check counts as not connected.
                        try { connectionStatus = cnLogix != null && cnLogix.IsConnected; } catch (Exception cl_ex) { }
                        if (connectionStatus)
                        {
                            lock (objSocketLock)
                            {
                                try
                                {
                                    // pendingDispose is checked again inside the lock, since
                                    // teardown may have started while this thread waited. A read
                                    // error is reported, and the copy below still runs with
                                    // whatever values the tags hold.
                                    if (!tmr.pendingDispose) cnLogix.GroupRead(tmr.CimquestTagGroup.LogixTags);
                                }
                                catch (Exception ex)
                                {
                                    ErrorConsumer.Consume(new DirectedError(String.Format("PLC Timed Read Error - Logix Group Read: {0} on '{1}'."
                                   , ex.Message
                                   , tmr.GroupName), ex.Message, ex.StackTrace));
                                }
                            }
                            lock (objSyncLock)
                            {
                                if (tmr != null && tmr.CimquestTagGroup != null && tmr.CimquestTagGroup.LogixTags != null)
                                    for (j = 0; j <= tmr.CimquestTagGroup.LogixTags.Count - 1; j++)
                                {
                                        // Each tag is copied in its own try, so one bad value is
                                        // reported and the rest still update; pendingDispose stops
                                        // the copy midway.
                                        try
                                        {
                                            if (tmr.pendingDispose)
                                                break;

                                            dynamic tgTemp = tmr.CimquestTagGroup.LogixTags.Tags[j];
                                            tmr.CimquestTagGroup.DataservTagGroup.Tags[j].Value = tgTemp.Value;
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorConsumer.Consume(new DirectedError(String.Format("PLC Timed Read Error - Logix Tag Update: {0} on '{1}'."
                                               , ex.Message
                                               , tmr.GroupName), ex.Message, ex.StackTrace));
                                        }
                                }
                            }
                            ReadComplete?.Invoke(this, tmr.CimquestTagGroup.DataservTagGroup);
                        }
                    }
                    else if (PLCType == PLC_Type.SIEMENS_S7)
                    {
                        if (cnSiemensS7.IsConnected)
                        {
                            lock (objSocketLock)
                            {
                                try
                                {
                                    // A failed S7 read is reported, and the copy below still runs.
                                    cnSiemensS7.GroupRead(tmr.CimquestTagGroup.SiemensTags);
                                }
                                catch (Exception ex)
                                {
                                    ErrorConsumer.Consume(new DirectedError(ex));
                                }
                            }
                            // Extract the write value to the regular tags
                            for (j = 0; j <= tmr.CimquestTagGroup.SiemensTags.Count - 1; j++)
                            {
                                lock (objSyncLock)
                                {
                                    dynamic tgTemp = tmr.CimquestTagGroup.SiemensTags.Tags[j];
                                    try
                                    {
                                        tmr.CimquestTagGroup.DataservTagGroup.Tags[j].Value = tgTemp.Value;
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorConsumer.Consume(new DirectedError(ex));
                                    }
                                }
                            }
                            ReadComplete?.Invoke(this, tmr.CimquestTagGroup.DataservTagGroup);
                        }
                    }
                    else if ((PLCType == PLC_Type.DevComLogix) && (devController != null) && (devController.Connection.Connected))
                    {
                        lock (objSocketLock)
                        {
                            // ReadTags fills DevComTags in place, and the loop below copies them
                            // out by position.
                            devController.ReadTags(tmr.CimquestTagGroup.DevComTags);
                        }
                        // Extract the write value to the regular tags
                        lock (objSyncLock)
                        {
                            // there is an issue with reading the data from a PLC and placing the values
                            // into the tag group.  This appears to happen when a tmr is called to read asynchronously and the
                            // PLC is not currently connected, no connection exists, or connectivity to a prior PLC. 
                            // It was found that the field Melvirex.DevCom.Data.Variable.Name was null when compared to the tag index in the dataservTagGroup
                            // with a few easy checks in-place this should resolve the problem.
                            for (j = 0; j <= tmr.CimquestTagGroup.DevComTags.Count - 1; j++)
                            {
                                tmr.CimquestTagGroup.DataservTagGroup.Tags[j].Value = tmr.CimquestTagGroup.DevComTags[j].Value;
                            }
                        }
                        ReadComplete?.Invoke(this, tmr.CimquestTagGroup.DataservTagGroup);
                    }
                    try
                    {
                        // Runs after any branch, even one that skipped its read because its own
                        // connection check failed, so LastPollTime marks the attempt rather than a
                        // successful read. Errors here, e.g. from a group disposed meanwhile, are
                        // ignored.
                        this.LastReadTimeExceeded = false;
                        tmr.CimquestTagGroup.DataservTagGroup.LastPollTime = System.DateTime.Now;
                    }
                    catch (Exception) { }
                }
            }
            finally
            {
                // Only a lock actually taken is released; a forced read that did not get the lock
                // leaves it alone.
                if (lockTaken) Monitor.Exit(tmr.readLock);
            }
        }

        /// <summary>
        /// Reads the first timer with this name on the calling thread and returns its source group,
        /// or null if no timer has that name. It also works for timers with an interval of zero,
        /// but needs BeginReading to have built tmrRead.
        /// </summary>
        public AlveZa.Components.Tags.TagGroup ReadTagGroup(string sGroupName, bool forceRead = false)
        {
            AlveZa.Components.Tags.TagGroup group = null;
            foreach (PLCTimer tmr in tmrRead)
                if (tmr.GroupName == sGroupName)
                {
                    ReadTagGroup(tmr, forceRead);
                    group = tmr.CimquestTagGroup.DataservTagGroup;
                    break;
                }
            return group;
        }

        /// <summary>
        /// ReadComplete runs on the reading thread, a thread-pool thread for timed reads, after the
        /// values are copied and outside objSyncLock and objSocketLock. The next tick of that group
        /// waits until the handlers return.
        /// </summary>
        public delegate void ReadCompleteEventHandler(object sender, AlveZa.Components.Tags.TagGroup tg);
        public event ReadCompleteEventHandler ReadComplete;

        /// <summary>
        /// A System.Timers.Timer bound to one group: it carries the group name, the wrapper with
        /// its library tags, a per-group readLock and a pendingDispose flag that tells a read in
        /// progress to stop.
        /// </summary>
        private class PLCTimer : Timer, IDisposable
        {
            private bool _pendingDispose = false;
            public bool pendingDispose { get { return _pendingDispose; } }
            public void RequestDispose()
            {
                _pendingDispose = true;
            }
            private double dInterval;
            /// <summary>
            /// Hides the base Interval: any value is kept and returned, but only a positive one
            /// reaches the base timer, whose setter rejects zero or less. BeginReading reads this
            /// hidden value, so a group with PollFrequency 0 stores 0 here while the base keeps its
            /// default, and the timer is never started.
            /// </summary>
            public new double Interval
            {
                get { return dInterval; }
                set
                {
                    dInterval = value;
                    if (dInterval > 0)
                        base.Interval = dInterval;
                }
            }

            /// <summary> used to prevent read overlap</summary>
            public object readLock = new object();
            /// <summary>
            /// Follows the same rule as Interval: 1000 sets both values to 1000, while -5 is kept
            /// here and the base interval stays at its default.
            /// </summary>
            public PLCTimer(string sNewGroupName, int dNewInterval)
            {
                dInterval = Convert.ToDouble(dNewInterval);
                if (dNewInterval > 0) base.Interval = dNewInterval;
                this.GroupName = sNewGroupName;
            }
            public string GroupName { get; set; }
            public CimquestTagGroup CimquestTagGroup { get; set; }

            #region IDisposable Support
            private bool disposedValue = false;

            /// <summary>
            /// Hides Component.Dispose; either entry point runs the Dispose(true) override below.
            /// </summary>
            public new void Dispose()
            {
                Dispose(true);
                GC.SuppressFinalize(this);
            }

            /// <summary>
            /// Disposes the base timer, then the wrapper group with its library tags, and drops it;
            /// disposedValue makes repeat calls do nothing.
            /// </summary>
            protected override void Dispose(bool disposing)
            {
                if (!disposedValue)
                {
                    if (disposing)
                    {
                        base.Dispose(disposing);
                        this.CimquestTagGroup.Dispose();
                        this.CimquestTagGroup = null;
                    }

                    disposedValue = true;
                }
            }

            #endregion
        }

        /// <summary>
        /// Pairs a source group with the library tag collection for one processor type. Setting
        /// DataservTagGroup rebuilds that collection, and only the one for ProcessorType is filled;
        /// the other three properties stay null.
        /// </summary>
        private class CimquestTagGroup : IDisposable
        {
            private AlveZa.Components.Tags.TagGroup tgDataservTagGroup;
            /// <summary>
            /// The constructor, which every instance goes through, replaces this initial value.
            /// </summary>
            private readonly PLC_Type ProcessorType = PLC_Type.ML1100;

            private Regex ArrayRegEx = new Regex(@"\[(\d+)\]", RegexOptions.Compiled);
            public string TagGroupName { get; set; }
            public ABLink.TagGroup CimquestTags { get; set; }
            public Logix.TagGroup LogixTags { get; set; }
            public S7Link.TagGroup SiemensTags { get; set; }

            public Melvirex.DevCom.Data.TagPool DevComTags { get; set; }

            /// <summary>
            /// Each assignment rebuilds the library tags from the new group, so ProcessorType must
            /// already be set, which the constructor ensures.
            /// </summary>
            public AlveZa.Components.Tags.TagGroup DataservTagGroup
            {
                get { return tgDataservTagGroup; }
                set
                {
                    tgDataservTagGroup = value;
                    ProcessTagGroups();
                }
            }

            public CimquestTagGroup(PLC_Type pType)
            {
                ProcessorType = pType;
            }

            /// <summary>
            /// Creates one library tag per source tag in Tags.Values order, the order ReadTagGroup
            /// copies back by position. DevComLogix and LOGIX tags are named by Name and given a
            /// mapped type, while S7 and ABLink tags are addressed by Source.
            /// </summary>
            private void ProcessTagGroups()
            {
                if (ProcessorType == PLC_Type.DevComLogix)
                {
                    DevComTags = new Melvirex.DevCom.Data.TagPool();
                    foreach (AlveZa.Components.Tags.Tag tag in tgDataservTagGroup.Tags.Values)
                    {
                        Melvirex.DevCom.Data.Tag devComTag = new Melvirex.DevCom.Data.Tag(tag.Name);
                        switch (tag.Type)
                        {
                            case Tag.Tag_Type.Bool:
                                devComTag.DataType = Melvirex.DevCom.Data.DataType.Bool;
                                break;
                            case Tag.Tag_Type.DInt:
                                devComTag.DataType = Melvirex.DevCom.Data.DataType.Int;
                                break;
                            case Tag.Tag_Type.Int:
                                devComTag.DataType = Melvirex.DevCom.Data.DataType.Short;
                                break;
                            case Tag.Tag_Type.Real:
                                devComTag.DataType = Melvirex.DevCom.Data.DataType.Real;
                                break;
                            case Tag.Tag_Type.SInt:
                                devComTag.DataType = Melvirex.DevCom.Data.DataType.SByte;
                                break;
                            case Tag.Tag_Type.STR:
                                devComTag.DataType = Melvirex.DevCom.Data.DataType.Unknown;
                                break;
                            case Tag.Tag_Type.LInt:
                                devComTag.DataType = Melvirex.DevCom.Data.DataType.Long;
                                break;
                            case Tag.Tag_Type.Raw:
                            default:
                                devComTag.DataType = Melvirex.DevCom.Data.DataType.Unknown;
                                break;
                        }
                        DevComTags.Add(devComTag);
                    }
                }
                else if (ProcessorType == PLC_Type.LOGIX)
                {
                    LogixTags = new Logix.TagGroup();
                    foreach (AlveZa.Components.Tags.Tag tag in tgDataservTagGroup.Tags.Values)
                    {
                        // A null Name becomes an empty tag name, and Raw or any unmapped type is
                        // read as STRING.
                        Logix.Tag logixTag = new Logix.Tag(tag.Name ?? "");
                        switch (tag.Type)
                        {
                            case Tag.Tag_Type.Bool:
                                logixTag.DataType = Logix.Tag.ATOMIC.BIT;
                                break;
                            case Tag.Tag_Type.SInt:
                                logixTag.DataType = Logix.Tag.ATOMIC.SINT;
                                break;
                            case Tag.Tag_Type.STR:
                                logixTag.DataType = Logix.Tag.ATOMIC.STRING;
                                break;
                            case Tag.Tag_Type.Int:
                                logixTag.DataType = Logix.Tag.ATOMIC.INT;
                                break;
                            case Tag.Tag_Type.DInt:
                                logixTag.DataType = Logix.Tag.ATOMIC.DINT;
                                break;
                            case Tag.Tag_Type.Real:
                                logixTag.DataType = Logix.Tag.ATOMIC.REAL;
                                break;
                            case Tag.Tag_Type.LInt:
                                logixTag.DataType = Logix.Tag.ATOMIC.LINT;
                                break;
                            case Tag.Tag_Type.Raw:
                            default:
                                logixTag.DataType = Logix.Tag.ATOMIC.STRING;
                                break;
                        }
                        LogixTags.AddTag(logixTag);
                    }
                }
                else if (ProcessorType == PLC_Type.SIEMENS_S7)
                {
                    SiemensTags = new S7Link.TagGroup();
                    foreach (AlveZa.Components.Tags.Tag tag in tgDataservTagGroup.Tags.Values)
                    {
                        // Only STR, DInt and Real get a type, with STR becoming an S5STRING of
                        // length 64; every other type keeps the S7Link.Tag default.
                        S7Link.Tag s7Tag = new S7Link.Tag(tag.Source);
                        switch (tag.Type)
                        {
                            case Tag.Tag_Type.STR:
                                s7Tag.DataType = S7Link.Tag.ATOMIC.S5STRING; s7Tag.Length = 64;
                                break;
                            case Tag.Tag_Type.DInt:
                                s7Tag.DataType = S7Link.Tag.ATOMIC.INTEGER;
                                break;
                            case Tag.Tag_Type.Real:
                                s7Tag.DataType = S7Link.Tag.ATOMIC.REAL;
                                break;
                        }
                        SiemensTags.AddTag(s7Tag);
                    }
                }
                else if (ProcessorType < PLC_Type.LOGIX)
                {
                    CimquestTags = new ABLink.TagGroup();
                    foreach (var item in tgDataservTagGroup.Tags.Values)
                    {
                        // ABLink tags get only their Source address, empty if null, and no type.
                        ABLink.Tag PLCTmpTag = new ABLink.Tag(((AlveZa.Components.Tags.Tag)item).Source ?? "");
                        CimquestTags.AddTag(PLCTmpTag);
                    }
                }
            }

            #region IDisposable Support
            private bool disposedValue = false;

            /// <summary>
            /// Clears each collection in its own try: three of the four are null for any processor
            /// type, and the NullReferenceException from clearing one must not stop the others.
            /// </summary>
            protected virtual void Dispose(bool disposing)
            {
                if (!disposedValue)
                {
                    if (disposing)
                    {
                        try
                        {
                            CimquestTags.Clear();
                            CimquestTags = null;
                        }
                        catch (Exception ex)
                        { }
                        try
                        {
                            LogixTags.Clear();
                            LogixTags = null;
                        }
                        catch (Exception ex)
                        { }
                        try
                        {
                            SiemensTags.Clear();
                            SiemensTags = null;
                        }
                        catch (Exception ex)
                        { }

                        try
                        {
                            DevComTags.Clear();
                            DevComTags = null;
                        }
                        catch (Exception ex)
                        { }
                    }

                    disposedValue = true;
                }
            }

            public void Dispose()
            {
                // Do not change this code.  Put cleanup code in Dispose(bool disposing) above.
                Dispose(true);
                GC.SuppressFinalize(this);
            }
            #endregion
        }
    }
}
