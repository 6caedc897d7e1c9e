/*
 * Polls a serial instrument on a 50 ms timer and sends it queued writes. The constructor reads
 * port settings from a DataRow, lets the subclass fill Fields, then opens the port and starts the
 * timer. On each tick ExchangeData rebuilds the read queue through EnqueueMessages, sends the
 * pending writes that WriteTag added, then sends the queued reads and raises InficonDataRead for
 * each field. A failed exchange or a run of slow ticks hands control to RestartDevice, which
 * closes the port, reopens it and starts a new timer. deviceSyncLock is held around port exchanges
 * and queue additions that ExchangeData, EnqueueMessages and WriteTag share.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Text;
using System.Timers;
using AlveZa;
using AlveZa.Components.Tags;
using AlveZa.Global;
using INGEAR.NET.Interfaces;
using Microsoft.VisualBasic;

namespace CytaLio.Device
{
    #region GBIP Device / abstract
    /// <summary>
    /// Subclasses supply only InitializeFields; every other step of the port and polling life cycle
    /// lives here.
    /// </summary>
    public abstract class AbstractGbipDevice {
        
    /// <summary>
    /// Set by RestartDevice and cleared by the first successful read after it, which also logs how
    /// long the device was down.
    /// </summary>
    public bool Reconnecting { get; set; }
        
    public bool IsOptional { get; set; }

    protected SerialPort serialPort;

    protected byte[] terminatorBytes;

    protected string lineTerminator;

    /// <summary>
    /// Replaced by a new instance on every BeginReading call; ExchangeData stops it while a tick
    /// runs and restarts it in its finally block, so no new tick is scheduled mid-exchange.
    /// </summary>
    protected Timer timer;

    public DeviceType DeviceType;
        
    public delegate void GBipTimeoutElapsedEventHandler(object sender);

    public delegate void GeneralInficonErrorEventHandler(object sender, Exception ex);

    public event GBipTimeoutElapsedEventHandler GbipDeviceTimeoutElapsed;
        
    public event GeneralInficonErrorEventHandler GeneralInficonError;

    public delegate void OpenPortFailedEventHandler(object sender, Exception ex);

    public event OpenPortFailedEventHandler OpenPortFailed;
        
     public delegate void WriteToGbipFailedEventHandler(object sender, Exception ex);

    public event WriteToGbipFailedEventHandler WriteToInficonFailed;

    public delegate void ReadFromGbipFailedEventHandler(object sender, Exception ex);

    public event ReadFromGbipFailedEventHandler ReadFromInficonFailed;

    public event EventHandler InficonDataRead;

    protected abstract void InitializeFields();

    //-----------------------------------------
    public int TimeoutCount { get; set; }

    /// <summary>
    /// Stamped when RestartDevice begins; LogReconnectedStatus subtracts it from the time of the
    /// first successful read after that.
    /// </summary>
    public DateTime LastDisconnectedTime { get; set; } = DateTime.MinValue;

    public string Name { get; set; }

    public GbipDeviceFieldCollection Fields { get; set; } = new GbipDeviceFieldCollection();

    /// <summary>
    /// While true, EnqueueMessages also queues fields whose ReadCondition is In_Cycle.
    /// </summary>
    public bool InCycle { get; set; }
        
    /// <summary>
    /// Stays MaxValue until the first successful read; each read in ExchangeData then sets it to
    /// the current time.
    /// </summary>
    public DateTime LastRead { get; set; } = DateTime.MaxValue;
       
    public SharedSerialEnumerations.SerialPortType PortType { get; set; } = SharedSerialEnumerations.SerialPortType.OpenNETCF;

    public int DataBits { get; set; } = 8;

    public StopBits StopBits { get; set; } = StopBits.One;

    public Handshake Handshake { get; set; }

    public Parity Parity { get; set; }

    /// <summary>
    /// For example, CommPort 3 gives "COM3".
    /// </summary>
    public string PortName => "COM" + CommPort.ToString();

    /// <summary>
    /// OpenPort passes (int)BaudRate as the bit rate, so each enum member's numeric value must
    /// equal its rate.
    /// </summary>
    public SharedSerialEnumerations.BaudRate BaudRate { get; set; } = SharedSerialEnumerations.BaudRate.SerialBaudRate_19200;

    public int CommPort { get; set; } = 1;

    public object Retry { get; set; }
        
    public bool IsOpen => serialPort != null && serialPort.IsOpen;

    /// <summary>
    /// Holds read requests; EnqueueMessages clears and refills it at the start of every tick, and a
    /// failed tick also clears it.
    /// </summary>
    protected Queue<GbipDeviceField> commandQueue = new Queue<GbipDeviceField>();

    /// <summary>
    /// Holds write requests from WriteTag; unlike the read queue it keeps entries across ticks
    /// until each is sent, or until OnWriteToInficonFailed clears it.
    /// </summary>
    protected Queue<GbipDeviceField> writeQueue = new Queue<GbipDeviceField>();

    public SerialPort GetSerialPort()
        {
            return serialPort;
        }
    
    /// <summary>
    /// Taken around each port exchange in ExchangeData and around the enqueues in EnqueueMessages
    /// and WriteTag.
    /// </summary>
    internal object deviceSyncLock = new object();

    /// <summary>
    /// Each column is cast directly, so it must already hold the matching type. The order below
    /// matters: InitializeFields runs as a virtual call before any subclass constructor body,
    /// fields get the line terminator only once they exist, and Startup then opens the port, so
    /// constructing a device starts polling.
    /// </summary>
    protected AbstractGbipDevice(DataRow dataRow)
        {
            PortType = (SharedSerialEnumerations.SerialPortType)dataRow["PortType"];
            CommPort = (int)dataRow["PortNumber"];
            BaudRate = (SharedSerialEnumerations.BaudRate)dataRow["BaudRate"];
            StopBits = (StopBits)dataRow["StopBits"];
            DataBits = (int)dataRow["DataBits"];
            Parity = (Parity)dataRow["Parity"];
            Handshake = (Handshake)dataRow["Handshake"];
            DeviceType = (DeviceType)dataRow["DeviceName"];
            string terminatorType = (string)dataRow["Terminator"];
            Name = (string)dataRow["Name"];

            // A null Optional value is written back into the row as false before it is read, so
            // the DataRow itself is changed.
            if(Information.IsDBNull(dataRow["Optional"]))
            {
                dataRow["Optional"] = false;
            }
            
            IsOptional = (bool)dataRow["Optional"];

            // Only CR, LF and CRLF are recognized, in any letter case.
            switch (terminatorType.ToUpper())
            {
                case "CR":
                    terminatorBytes = new byte[] { 0x0D };

                    break;

                case "LF":
                    terminatorBytes = new byte[] { 0x0A };

                    break;

                case "CRLF":
                    terminatorBytes = new byte[] { 0x0D, 0x0A };

                    break;
            }

            // Subscribed before Startup, so the failure counter is active from the first tick.
            WriteToInficonFailed += OnWriteToInficonFailed;
            
            // Decoding these bytes as UTF-8 gives "\r", "\n" or "\r\n".
            lineTerminator = Encoding.UTF8.GetString(terminatorBytes);
            InitializeFields();

            // Every field added by InitializeFields gets the same terminator string.
            foreach (GbipDeviceField field in Fields)
            {
                field.LineTerminator = lineTerminator;
            }

            Startup();
        }

    /// <summary>
    /// Counts write failures since the last clear; a successful write does not reset it.
    /// </summary>
    private int _writeFailureCounter;
    private void OnWriteToInficonFailed(object sender, Exception ex)
        {
            // Example: the eleventh failure brings the count to 11, which exceeds 10, so both
            // queues are emptied and counting starts again from 0.
            _writeFailureCounter++;

            if (_writeFailureCounter> 10)
            {
                writeQueue.Clear();
                commandQueue.Clear();
                _writeFailureCounter = 0;
            }
        }

        protected void InitializeFrameworkPort(SerialPort myIoPort)
        {
            try
            {
                SerialPortFixer.Execute(PortName);
                myIoPort.Open();
                // serialPort is replaced only after Open succeeds; if Open fails it keeps its
                // previous object. DiscardInBuffer drops any bytes received before this open.
                serialPort = myIoPort;
                serialPort.DiscardInBuffer();
            }
            catch (Exception e)
            {
                // Open errors are consumed here and reported through OpenPortFailed, so OpenPort
                // and Startup return normally after a failed open.
                Log.GetInstance().AddLogItem("Error opening inficon port", LogItem.BeltadorEvents.GbipCommunicationEvent, (long)30000, LogLevel.ERROR);
                OpenPortFailed?.Invoke(this, e);
            }
        }

        protected void InitializeNETCFPort(OpenNETCF.IO.Ports.SerialPort myNetCF)
        {
            // Builds a System.IO.Ports port from the same settings as the DefaultFramework branch,
            // but without that branch's 3000 ms read and write timeouts.
            SerialPort myIoPort = new SerialPort(PortName, (int)BaudRate, Parity, DataBits, StopBits)
            {
                Handshake = Handshake
            };
            InitializeFrameworkPort(myIoPort);
        }
        
        protected void BeginReading()
        {
            // Each call makes a new 50 ms timer; Shutdown disposes the previous one before
            // RestartDevice calls this again.
            timer = new Timer
            {
                Interval = 50
            };
            timer.Elapsed += ExchangeData;
            timer.Enabled = true;
            timer.Start();
        }

        public void OpenPort()
        {
            // Resetting the count here means the slow-tick count in ExchangeData starts over after
            // each reopen.
            TimeoutCount = 0;
            switch (PortType)
            {
                case SharedSerialEnumerations.SerialPortType.DefaultFramework:
                    // The 3000 ms timeouts limit how long each blocking read or write on the port
                    // can wait.
                    SerialPort portFramework = new SerialPort(PortName, (int)BaudRate, Parity, DataBits, StopBits)
                    {
                        Handshake = Handshake,
                        ReadTimeout = 3000,
                        WriteTimeout = 3000
                    };
                    InitializeFrameworkPort(portFramework);
                    break;

                case SharedSerialEnumerations.SerialPortType.OpenNETCF:
                    
                    Log.GetInstance().AddLogItem("IT IS PREFERRED TO NOT USE NETCF AT THE CURRENT TIME!", LogItem.BeltadorEvents.GbipDeviceEvent, LogLevel.ERROR);

                    // The settings below are mapped one by one to the OpenNETCF enums, and then
                    // InitializeNETCFPort opens the port.
                    OpenNETCF.IO.Ports.SerialPort portNetCF = new OpenNETCF.IO.Ports.SerialPort(PortName);

                    switch (Handshake)
                    {
                        case Handshake.None:
                            portNetCF.Handshake = OpenNETCF.IO.Ports.Handshake.None;
                            break;

                        case Handshake.RequestToSend:
                            portNetCF.Handshake = OpenNETCF.IO.Ports.Handshake.RequestToSend;
                            break;

                        case Handshake.RequestToSendXOnXOff:
                            portNetCF.Handshake = OpenNETCF.IO.Ports.Handshake.RequestToSendXOnXOff;
                            break;

                        case Handshake.XOnXOff:
                            portNetCF.Handshake = OpenNETCF.IO.Ports.Handshake.XOnXOff;
                            break;
                    }
                    portNetCF.BaudRate = Convert.ToInt32(BaudRate);

                    switch (StopBits)
                    {
                        case StopBits.One:
                            portNetCF.StopBits = OpenNETCF.IO.Ports.StopBits.One;
                            break;

                        case StopBits.OnePointFive:
                            portNetCF.StopBits = OpenNETCF.IO.Ports.StopBits.OnePointFive;
                            break;

                        case StopBits.Two:
                            portNetCF.StopBits = OpenNETCF.IO.Ports.StopBits.Two;
                            break;
                    }

                    portNetCF.DataBits = DataBits;

                    switch (Parity)
                    {
                        case Parity.Even:
                            portNetCF.Parity = OpenNETCF.IO.Ports.Parity.Even;
                            break;

                        case Parity.Mark:
                            portNetCF.Parity = OpenNETCF.IO.Ports.Parity.Mark;
                            break;

                        case Parity.None:
                            portNetCF.Parity = OpenNETCF.IO.Ports.Parity.None;
                            break;

                        case Parity.Odd:
                            portNetCF.Parity = OpenNETCF.IO.Ports.Parity.Odd;
                            break;

                        case Parity.Space:
                            portNetCF.Parity = OpenNETCF.IO.Ports.Parity.Space;
                            break;
                    }
                    InitializeNETCFPort(portNetCF);
                    break;
            }
        }
        
        public void Startup()
        {

            Log.GetInstance().AddLogItem("Inficon starting up", LogItem.BeltadorEvents.GbipCommunicationEvent, LogLevel.ERROR);

            // BeginReading still runs after a failed open, because InitializeFrameworkPort does
            // not rethrow; this catch only sees exceptions raised while building the port or the
            // timer.
            try
            {
                OpenPort();
                BeginReading();
            }
            catch (Exception e)
            {
                Log.GetInstance().AddLogItem("Error opening inficon", LogItem.BeltadorEvents.GbipCommunicationEvent, (long)30000, LogLevel.ERROR);
                OpenPortFailed?.Invoke(this, e);
            }
        }

        public void Shutdown()
        {
            try
            {
                Log.GetInstance().AddLogItem("Inficon shutting down", LogItem.BeltadorEvents.GbipCommunicationEvent, LogLevel.ERROR);
                // The handler is detached before the timer is closed, so no further ticks call
                // ExchangeData on this timer.
                if (timer != null)
                {
                    timer.Elapsed -= ExchangeData;
                    timer.Close();
                    timer.Dispose();
                }

                // The null-conditional calls allow shutdown when no port was ever opened. Every
                // exception here is swallowed, so RestartDevice can go on to reopen.
                serialPort?.Close();
                serialPort?.Dispose();

                SerialPortFixer.Execute(PortName);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Runs on each timer tick. Writes are sent before reads. Any exception, whether from a
        /// failed exchange or from too many slow ticks, is caught here and leads to RestartDevice.
        /// The finally block starts whichever timer is current, which after a restart is the new
        /// one.
        /// </summary>
        protected void ExchangeData(object sender, ElapsedEventArgs e)
        {
            try
            {
                timer?.Stop();

                long startTicks = DateTime.Now.Ticks;
                EnqueueMessages();

                for (var i = 0;i<writeQueue.Count; i++)
                {
                    // Each write is peeked and dequeued only after GetData succeeds, so a failed
                    // write stays at the head and is retried after the restart.
                    GbipDeviceField writeData = writeQueue.Peek();

                    lock (deviceSyncLock)
                    {
                        // A false return raises the matching failure event, and the throw then
                        // sends control to the catch below.
                        if (!writeData.GetData(serialPort))
                        {
                            IOException ioE = new IOException();
                            WriteToInficonFailed?.Invoke(this, ioE);
                            throw ioE;
                        }

                        writeData.LastRead = DateTime.Now;
                        
                        writeQueue.Dequeue();
                    }
                }

                int processedMessages = 0;
                while (commandQueue.Any())
                {
                    // Limits one tick to 501 reads: the check runs before each read, and after the
                    // 501st read the count is 501, which exceeds 500.
                    if (processedMessages > 500)
                    {
                        break;
                    }

                    //Read Commands
                    GbipDeviceField readData = commandQueue.Dequeue();

                   
                    lock (deviceSyncLock)
                    {
                        if (!readData.GetData(serialPort))
                        {
                            IOException ioE = new IOException();
                            ReadFromInficonFailed?.Invoke(this, ioE);
                            throw ioE;
                        }

                        readData.LastRead = DateTime.Now;
                        // The first successful read after a restart logs the outage length and
                        // clears Reconnecting.
                        if (Reconnecting)
                        {
                            LogReconnectedStatus();
                        }
                    }

                    LastRead = DateTime.Now;

                    processedMessages += 1;
                    // Subscribers receive the field itself as sender.
                    InficonDataRead?.Invoke(readData, EventArgs.Empty);

                }

                
                // Elapsed time is truncated to whole seconds, so 10.9 s counts as 10 and triggers,
                // while 9.99 s counts as 9 and does not.
                if ((DateAndTime.Now.Ticks - startTicks) / TimeSpan.TicksPerSecond >= 10)
                {
                    TimeoutCount += 1;
                    GbipDeviceTimeoutElapsed?.Invoke(this);

                    // Only OpenPort resets TimeoutCount, so the sixth slow tick since the last
                    // open throws and forces a restart.
                    if (TimeoutCount > 5)
                    {
                        IOException ioE = new IOException();
                        GbipDeviceTimeoutElapsed?.Invoke(this);

                        throw ioE;
                    }
                }
                
            }
            catch (Exception ex)
            {
                // Pending reads are dropped; pending writes stay queued unless the failure counter
                // has already cleared them.
                commandQueue.Clear();

                Log.GetInstance().AddLogItem(ex.Message, LogItem.BeltadorEvents.GbipCommunicationEvent, "Inficon restarting from failure", ex.StackTrace, LogLevel.ERROR);

                RestartDevice();
            }
            finally
            {
                timer?.Start();
            }
        }

        /// <summary>
        /// Marks the device as disconnected, closes the port and timer through Shutdown, reopens
        /// through OpenPort, then sleeps in 500 ms steps while the port is not open, for at most 5
        /// s. The finally block always starts a new timer, so polling resumes even when the reopen
        /// fails, and the next failing tick repeats this cycle.
        /// </summary>
        private void RestartDevice()
        {
            try
            {
                Log.GetInstance().AddLogItem("Resetting port for inficon...", LogItem.BeltadorEvents.GbipCommunicationEvent, (long)30000, LogLevel.ERROR);
                LastDisconnectedTime = DateTime.Now;
                Reconnecting = true;
                Shutdown();

                OpenPort();

                for (var i = 0; i < 10; i++)
                {
                    if (!serialPort.IsOpen)
                    {
                        System.Threading.Thread.Sleep(500);
                    }
                }
                if (serialPort == null || !serialPort.IsOpen)
                {
                    Log.GetInstance().AddLogItem("Failed to reset port for inficon...", LogItem.BeltadorEvents.GbipCommunicationEvent, (long)30000, LogLevel.ERROR);
                    Reconnecting = true;
                }
            }
            catch (Exception)
            {
                Log.GetInstance().AddLogItem("Inficon encountered an exception reconnecting", LogItem.BeltadorEvents.GbipDeviceEvent, (long)30000, LogLevel.ERROR);
            }
            finally
            {
                BeginReading();
            }
        }
        private void LogReconnectedStatus()
        {
            // Example: a first read 12.5 seconds after LastDisconnectedTime logs 12.5 seconds.
            Log.GetInstance().AddLogItem(String.Format("Inficon reported as re-connected after {0} Seconds", DateTime.Now.Subtract(LastDisconnectedTime).TotalSeconds), LogItem.BeltadorEvents.GbipDeviceEvent, (long)30000, LogLevel.ERROR);
            Reconnecting = false;
        }

        #region QUEUE METHODS

        /// <summary>
        /// Runs at the start of every tick, so the read queue holds only the fields due in this
        /// tick, in the order they appear in Fields.
        /// </summary>
        protected void EnqueueMessages()
        {
            try
            {
                commandQueue.Clear();

                foreach (GbipDeviceField field in Fields)
                {
                    //Skip message if trying to read a program step which isn't actively processing in the gbip device
                    try
                    {
                        // A point query is skipped when its number exceeds the current-point value
                        // plus one. Example: "*MEAS:POINT 7?" parses to 7, and a current-point
                        // value of "4" gives 5; since 7 > 5 the field is skipped and its LastRead
                        // is stamped, which also delays it by its ReadInterval.
                        if (field.ReadCommand.StartsWith("*MEAS:POINT"))
                        {
                            int currentMessageNumber = Int32.Parse(field.ReadCommand.Replace("*MEAS:POINT ", "").Replace("?", ""));

                            GbipDeviceField currentPointField = Fields["InficonIGuideCurrentPoint"];
                            // When the lookup yields null, every point field is read without this
                            // gate.
                            if (currentPointField != null)
                            {
                                int currentPoint = Int32.Parse(currentPointField.Value) + 1;
                                if (currentMessageNumber > currentPoint)
                                {
                                    field.LastRead = DateTime.Now;
                                    continue;
                                }
                            }
                        }
                    }
                    catch (Exception)
                    {
                        // A parse failure is only logged; the field then goes through the normal
                        // interval and condition checks.
                        Log.GetInstance().AddLogItem("Error skipping MEAS:POINT inficon messages.", LogItem.BeltadorEvents.GbipCommunicationEvent, LogLevel.ERROR);
                    }

                    // MinValue is treated as never read, so the field is due at once. Otherwise a
                    // field with interval 1000 that was last read 400 ms ago is skipped.
                    if (field.LastRead != DateTime.MinValue)
                    {
                        if (DateTime.Now.Subtract(field.LastRead).TotalMilliseconds < field.ReadInterval)
                        {
                            continue;
                        }
                    }

                    // Always fields are queued whenever they are due, In_Cycle fields only while
                    // InCycle is true, and any other condition, such as Never, is never queued
                    // here.
                    bool shouldRead = field.ReadCondition == GbipDeviceField.DeviceReadConditions.Always;

                    if (InCycle)
                    {
                        switch (field.ReadCondition)
                        {
                            case GbipDeviceField.DeviceReadConditions.In_Cycle:

                                shouldRead = true;

                                break;
                        }
                    }

                    if (shouldRead)
                    {
                        lock (deviceSyncLock)
                        {
                            field.CommandMode = GbipDeviceField.DeviceCommandMode.CommandModeRead;
                            commandQueue.Enqueue(field);
                        }
                    }
                }
            }
            catch (Exception)
            {
                Log.GetInstance().AddLogItem("Error queuing inficon messages.", LogItem.BeltadorEvents.GbipCommunicationEvent, LogLevel.ERROR);
            }
        }

               
        #endregion

        #region Execute Cycle Triggered Commands from PLC

        /// <summary>
        /// Finds the first field whose TagName equals the tag's name, passes it through
        /// Functions.Clone, sets write mode and the tag value as a string, and queues the result
        /// for the next tick; the port is not touched here. Returns SUCCESS once the field is
        /// queued, or ERROR when no field matches or an exception occurs.
        /// </summary>
        public int WriteTag(Tag tag)
        {

            try
            {
                GbipDeviceField gbipDeviceField = Fields.Cast<GbipDeviceField>().Where(field => field.TagName == tag.Name).Select(field => (GbipDeviceField)Functions.Clone(field)).FirstOrDefault();

                if (gbipDeviceField != null)
                {
                    gbipDeviceField.CommandMode = GbipDeviceField.DeviceCommandMode.CommandModeWrite;
                    gbipDeviceField.Value = tag.Value.ToString();

                    lock (deviceSyncLock)
                    {
                        writeQueue.Enqueue(gbipDeviceField);
                        return ((int)DeviceErrorReturn.SUCCESS);
                    }
                }
            }
            catch (Exception)
            {
                Log.GetInstance().AddLogItem("Error communicating with inficon", LogItem.BeltadorEvents.GbipCommunicationEvent, LogLevel.ERROR);

            }

            return ((int)DeviceErrorReturn.ERROR);
        }

        #endregion
        }
        #endregion

}
