/*
 * Reads a serial port on a background loop, splits the incoming bytes into frames at a
 * configurable terminator byte sequence, and hands each frame to consumers through a concurrent
 * queue followed by DataReceivedEvent. Both constructors store the port settings and call Setup.
 * Setup creates the SerialPort and starts two background loops that share one cancellation source.
 * Listen opens, reads and recovers the port, while CheckHeartbeat reports the time of the last
 * read every 50 ms. A port name starting with SEARCH makes the port be found by polling the
 * system's port list instead of being fixed. Bytes after the last terminator are carried in
 * _allBuffer into the next read, and Dispose cancels both loops and releases the port.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO.Ports;
using System.Threading;
using System.Threading.Tasks;
using System.Linq;
using System.Text;
using System.Data;
using System.Text.RegularExpressions;

namespace CytaLio.Device.GenericSerial
{
    /// <summary>
    /// Owns one SerialPort and the two background loops started in the constructor; callers must
    /// Dispose it to cancel those loops and release the port.
    /// </summary>
    public class GenericSerialDevice: IDisposable
    {
#region Events

        /// <summary>
        /// Raised with the message and stack trace of exceptions caught while creating, opening or
        /// reading the port and while raising heartbeats; the exception object itself is not passed
        /// on.
        /// </summary>
        public event EventHandler<ErrorEventArgs> ErrorEvent;
        public class ErrorEventArgs : EventArgs 
        {
            public ErrorEventArgs(string _message, string _stackTrace)
            {
                this.Message    = _message;
                this.StackTrace = _stackTrace;
            }

            public string Message{ get; }
            public string StackTrace{ get; }
        }

        public event EventHandler<LogEventArgs> LogEvent;
        public class LogEventArgs : EventArgs 
        {
            public LogEventArgs(string _message)
            {
                this.Message = _message;
            }

            public string Message{ get; }
        }

        /// <summary>
        /// Raised at most once per read, only when that read completed at least one frame, with
        /// null event args; the frames themselves are waiting in DataQueue.
        /// </summary>
        public event EventHandler DataReceivedEvent;

        /// <summary>
        /// Raised when a fixed-name port disappears from the system list, when a read times out or
        /// faults, and after any exception in the listen loop; the class raises it but does not act
        /// on it itself.
        /// </summary>
        public event EventHandler CleanupRequested;

        /// <summary>
        /// Raised from the heartbeat loop roughly every 50 ms whether or not data arrived, so
        /// subscribers can measure the gap since LastReadTime.
        /// </summary>
        public event EventHandler<HeartbeatEventArgs> HeartbeatEvent;
        public class HeartbeatEventArgs : EventArgs 
        {
            public HeartbeatEventArgs(System.DateTime lastReadTime)
            {
                _lastReadTime = lastReadTime;
            }

            private readonly System.DateTime _lastReadTime;
            public System.DateTime LastReadTime 
            { 
                get
                {
                    return this._lastReadTime;
                }
            }
        }

#endregion Events

#region Private Variables
        private SerialPort _serialPort;
        /// <summary>
        /// Serializes creating the port object and opening it.
        /// </summary>
        private object _serialPortLock = new object();
        private string  _portName        = "COM6";
        private int     _baudRate        = 9600;
        private Parity  _parity  ;
        private int     _dataBits        = 8;
        private StopBits _stopBits       = StopBits.One;
        private Handshake _handshake;
        private string _wipeTag;
        private string _wipeValue;
        private object _previousWipeTagValue;
        /// <summary>
        /// Set while FindApplicablePortName is polling, so a second CreateSerialPort call does not
        /// start another search alongside it.
        /// </summary>
        private bool _isSearchingForCOMPort;

        /// <summary>
        /// Frame terminator; defaults to the platform newline bytes, but both constructors
        /// overwrite it.
        /// </summary>
        private byte[] _lineEnd          = System.Text.Encoding.ASCII.GetBytes(Environment.NewLine);
        /// <summary>
        /// Maximum number of bytes requested from the port's stream in one read.
        /// </summary>
        private uint   _blockLimit       = 500;
        /// <summary>
        /// Bytes received after the last terminator, joined in front of the next block; null before
        /// the first read and an empty array when a block ended exactly on a terminator.
        /// </summary>
        private byte[] _allBuffer;

        private string _name             = new Guid().ToString();

        private Task _listenTask;
        /// <summary>
        /// Shared by Listen, CheckHeartbeat and the COM port search; Dispose cancels it to stop all
        /// three.
        /// </summary>
        private CancellationTokenSource _cts  = new CancellationTokenSource();

        /// <summary>
        /// Time of the last completed read; it stays DateTime.MinValue until the first read and is
        /// what each heartbeat reports.
        /// </summary>
        private DateTime _lastDataRead        = DateTime.MinValue;
        private string   _errorMessage        = "";
#endregion Private Variables


        /// <summary>
        /// Stores the settings and then starts the port and its background loops through Setup, so
        /// the object is already live when this returns. Setup's log messages are raised before any
        /// caller could have subscribed to LogEvent.
        /// </summary>
        public GenericSerialDevice(string deviceName, string portName, int baudRate, Parity parity, int dataBits, StopBits stopBits, Handshake handshake, byte[] lineEnd, string wipeTag = "", string wipeValue = "")
        {
            _name         = deviceName;
            _portName     = portName;
            _baudRate     = baudRate;
            _parity       = parity; 
            _dataBits     = dataBits;       
            _stopBits     = stopBits;
            _handshake    = handshake;
            _lineEnd      = lineEnd;
            this.WipeTag  = wipeTag;
            this.WipeValue  = wipeValue;
            Setup();
        }

        /// <summary>
        /// Reads settings by column name. Parity, StopBits and Handshake hold the enums' integer
        /// values, and Delimiter is a comma-separated list of byte values such as "13,10". A
        /// missing required column or an unparsable number throws here, before any port work
        /// starts. WipeTag and WipeValue are optional and stay null when their column is absent or
        /// holds DBNull.
        /// </summary>
        public GenericSerialDevice(DataRow settings)
        {
            _name       = settings["DeviceName"].ToString();
            _portName   = settings["PortName"  ].ToString();
            _baudRate   = int.Parse(settings[ "BaudRate"].ToString());
            _parity     = (Parity)int.Parse(settings[ "Parity"  ].ToString()); 
            _dataBits   = int.Parse(settings[ "DataBits"].ToString());       
            _stopBits   = (StopBits)int.Parse(settings[ "StopBits"].ToString());
            _handshake  = (Handshake)int.Parse(settings[ "Handshake"].ToString());
            _lineEnd    = GetLineEnd(settings["Delimiter"].ToString());
            if (settings.Table.Columns.Contains("WipeTag") && settings["WipeTag"] != DBNull.Value)
            {
                this.WipeTag = settings["WipeTag"].ToString();
            }
            if (settings.Table.Columns.Contains("WipeValue") && settings["WipeValue"] != DBNull.Value)
            {
                this.WipeValue = settings["WipeValue"].ToString();
            }
            Setup();
        }


#region Accessors

        /// <summary>
        /// Holds frames without their terminator bytes, in arrival order. The setter replaces the
        /// queue that later frames are added to.
        /// </summary>
        public ConcurrentQueue<byte[]> DataQueue { get => _dataQueue; set => _dataQueue = value; }
        /// <summary>
        /// Either a concrete name such as COM3, or SEARCH, optionally in the form SEARCH[n], which
        /// makes CreateSerialPort poll for a port numbered n or higher.
        /// </summary>
        public string PortName { 
            get
            {
                return this._portName;
            }
        }

        public string Name { get => _name; set => _name = value; }

        public string WipeTag
        {
            get
            {
                return this._wipeTag;
            }
            set
            {
                this._wipeTag = value;
            }
        }

        public string WipeValue
        {
            get
            {
                return this._wipeValue;
            }
            set
            {
                this._wipeValue = value;
            }
        }

        public object PreviousWipeTagValue
        {
            get
            {
                return _previousWipeTagValue;
            }
            set
            {
                _previousWipeTagValue = value;
            }
        }
#endregion Accessors

        /// <summary>
        /// Turns a comma-separated list of decimal byte values into terminator bytes, so "13,10"
        /// gives { 13, 10 }. Empty entries are dropped, and NumberStyles.Number allows surrounding
        /// spaces. A value outside 0 to 255 makes Convert.ToByte throw an OverflowException. An
        /// empty string yields an empty terminator, which FindTerminator never matches.
        /// </summary>
        protected static byte[] GetLineEnd(string _savedLineEnd)
        {
            List<byte> bytes = new List<byte>();
            foreach (string character in _savedLineEnd.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
            {
                bytes.Add(Convert.ToByte(int.Parse(character,System.Globalization.NumberStyles.Number)));
            }
            return bytes.ToArray();
        }

        /// <summary>
        /// Creates the port before starting the loops; if no port exists yet, Listen keeps calling
        /// CreateSerialPort on its passes until one does.
        /// </summary>
        private void Setup()
        {
            ReportLog($"Setup called for GenericSerialDevice '{Name}'");
            this.CreateSerialPort();
            BeginListen(_cts.Token);
            ReportLog($"Setup finished for GenericSerialDevice '{Name}'");
        }

        /// <summary>
        /// Resolves the port name, then creates the SerialPort under the lock only if none exists,
        /// so repeated calls from Listen do not replace a working port. For SEARCH[n], n becomes
        /// the lowest acceptable COM number: SEARCH[4] accepts COM4 but not COM3, and a bare SEARCH
        /// accepts any number. Because this is async void, callers are not held while the search
        /// polls. A construction exception is reported through ErrorEvent and leaves _serialPort
        /// null for the next attempt.
        /// </summary>
        private async void CreateSerialPort()
        {
            string portName = this.PortName;
            if(portName.StartsWith("SEARCH"))
            {
                int minimumSearch = 1;
                Match match = Regex.Match(portName,@"SEARCH\[(\d+)\]" );
                if (match.Success) 
                {
                    minimumSearch = Convert.ToInt32(match.Groups[1].Value);
                }

                if (!this._isSearchingForCOMPort)
                {
                    portName = await FindApplicablePortName(this._cts.Token, minimumSearch);
                }
            }
            lock (_serialPortLock)
            {
                if (_serialPort == null)
                {
                    try
                    {
                        _serialPort             = new SerialPort(portName, _baudRate, _parity, _dataBits, _stopBits);
                        _serialPort.Handshake   = _handshake;

                        // Infinite timeouts; reads are bounded instead by the 15-minute delay
                        // raced against them in Listen.
                        _serialPort.ReadTimeout  = -1;
                        _serialPort.WriteTimeout = -1;
                    }
                    catch (Exception ex)
                    {
                        this.ReportError(ex);
                    }
                }
            }
        }

        /// <summary>
        /// Polls every 5 seconds until a port numbered at or above minPort appears. It returns the
        /// empty string if cancelled first. A port name that is not "COM" plus a number is
        /// skipped.
        /// </summary>
        private async Task<string> FindApplicablePortName(CancellationToken cancel, int minPort = 1)
        {
            // Cleared again only when the loop exits, either on finding a port or on cancellation.
            this._isSearchingForCOMPort = true;
            string returnPort = string.Empty;

            ReportLog($"GenericSerialDevice '{Name}' looking for COM Port from: '{minPort}'.");
            while (!cancel.IsCancellationRequested)
            {
                string[] ports = SerialPort.GetPortNames();
                if (ports.Length > 0)
                {
                    foreach (string port in ports)
                    {
                        // "COM12" becomes 12 and is accepted when 12 >= minPort. The first
                        // acceptable name, in the order GetPortNames returns them, is taken, which
                        // is not necessarily the lowest number.
                        if (int.TryParse(port.Replace("COM", "").Trim(), out int portNumber) && portNumber >= minPort)
                        {
                            returnPort = port;
                            ReportLog($"GenericSerialDevice '{Name}' found COM Port : '{returnPort}'.");
                            break;
                        }
                    }
                    if (!string.IsNullOrEmpty(returnPort))
                    {
                        break;
                    }
                }
                // Reached only when nothing matched, since a found port breaks out first; this
                // delay ignores the token, so cancellation can be noticed up to 5 s later.
                await Task.Delay(TimeSpan.FromSeconds(5));
            }
            this._isSearchingForCOMPort = false;
            return returnPort;
        }

#region Event handling

        /// <summary>
        /// Queues every frame before raising DataReceivedEvent, so a handler already sees the whole
        /// batch.
        /// </summary>
        protected virtual void PacketReceived(List<byte[]> toProcess)
        {
            foreach (byte[] bufferSection in toProcess)
            {
                this.DataQueue.Enqueue(bufferSection);
            }

            if(toProcess?.Count > 0 )
            {
                this.DataReceivedEvent?.Invoke(this, null);
            }
        }

        protected virtual void ReportError(Exception ex)
        {
            this.ErrorEvent?.Invoke(this, new ErrorEventArgs(ex.Message, ex.StackTrace));
        }

        protected virtual void ReportLog(string message)
        {
            this.LogEvent?.Invoke(this, new LogEventArgs(message));
        }

#endregion Event handling

        private ConcurrentQueue<byte[]> _dataQueue           = new ConcurrentQueue<byte[]>();

#region SerialPort Handling


        /// <summary>
        /// Both loops run on the thread pool and share the token; cancelling it is what stops them.
        /// </summary>
        private void BeginListen(CancellationToken cancel)
        {
            Task.Run(() => Listen(cancel));
            Task.Run(() => CheckHeartbeat(cancel));
        }

        /// <summary>
        /// Each pass waits 50 ms, makes sure a port object exists and is still listed by the
        /// system, opens it, and reads one block of up to _blockLimit bytes, raced against a
        /// 15-minute timeout. Each pass gets its own linked token, so a timeout or error can cancel
        /// that pass's pending read without cancelling the device. The loop ends only on
        /// cancellation, or when a fixed-name port disappears.
        /// </summary>
        private async void Listen(CancellationToken cancel)
        {
            while (true)
            {
                CancellationTokenSource dataReadCancel = new CancellationTokenSource();
                using (CancellationTokenSource linkedCTS = CancellationTokenSource.CreateLinkedTokenSource(cancel, dataReadCancel.Token))
                {
                    try
                    {
                        await Task.Delay(TimeSpan.FromMilliseconds(50));
                        if (this._serialPort == null)
                        {
                            CreateSerialPort();
                        }
                        if (cancel.IsCancellationRequested)
                        {
                            break;
                        }

                        if (_serialPort == null)
                        {
                            continue;
                        }

                        // A fixed-name port that vanished ends the listener after asking the owner
                        // to clean up. A searched port is dropped instead, so the next pass runs
                        // the search again.
                        if (!SerialPort.GetPortNames().Contains(_serialPort.PortName))
                        {
                            if (this.PortName.StartsWith("SEARCH"))
                            {
                                if (_serialPort != null)
                                {
                                    _serialPort.Dispose();
                                }
                                _serialPort = null;
                                await Task.Delay(TimeSpan.FromSeconds(5));
                                continue;
                            }
                            else
                            {
                                this.CleanupRequested_Raise();
                                break;
                            }
                        }


                        // Opens only when the port is closed, so once it is open each pass goes
                        // straight to reading.
                        lock (_serialPortLock)
                        {
                            if (!_serialPort.IsOpen)
                            {
                                _serialPort.Open();
                            }
                        }

                        byte[] buffer = new byte[_blockLimit];
                        var readTask = _serialPort.BaseStream.ReadAsync(
                                buffer, 0, buffer.Length, linkedCTS.Token);


                        var timeoutTask = Task.Delay(TimeSpan.FromMinutes(15), linkedCTS.Token);

                        await Task.WhenAny(readTask, timeoutTask);

                        // A timeout and a faulted read both take the else branch. A completed read
                        // of zero bytes takes this one and adds nothing to the pending bytes.
                        if (readTask.IsCompleted && !readTask.IsFaulted)
                        {
                            // Stamped before framing, so the heartbeat shows activity even when
                            // the block holds no complete frame.
                            _lastDataRead = DateTime.Now;
                            int bytesRead         = readTask.Result;
                            byte[] actualData     = new byte[bytesRead];
                            Array.Copy(buffer, 0, actualData, 0, bytesRead);
                            var subPackets        = OnIncomingBinaryBlock(actualData);
                            PacketReceived(subPackets);
                        }
                        else
                        {
                            try
                            {
                                // Cancels this pass's token, which the pending read and the
                                // timeout delay were both given.
                                linkedCTS.Cancel();
                            }
                            catch (Exception ex)
                            {
                            }

                            Console.WriteLine($"Read Task Timed Out.");
                            try
                            {
                                this.CleanupRequested_Raise();
                            }
                            catch (Exception ex)
                            {
                            }
                            // Because this waits on the device token, a Dispose during the pause
                            // throws into the outer catch, and the loop later breaks at its
                            // cancellation check.
                            await Task.Delay(TimeSpan.FromSeconds(1), cancel);
                        }
                    }
                    catch (Exception ex)
                    {
                        try
                        {
                            linkedCTS.Cancel();
                        }
                        catch (Exception)
                        {
                        }
                        this.ReportError(ex);
                        Console.WriteLine("Exception Thrown.");
                        try
                        {
                            this.CleanupRequested_Raise();
                        }
                        catch (Exception _ex)
                        {
                        }
                        try
                        {
                            await Task.Delay(TimeSpan.FromSeconds(1), cancel);
                        }
                        catch (Exception _ex)
                        {
                        }
                    }
                }
            }
            Console.WriteLine($"Serial Listener Finished.");
        }
#endregion SerialPort Handling

#region Buffer Handling

        /// <summary>
        /// Joins the carried-over bytes with the new block and passes them through CleanBuffer. It
        /// then repeatedly cuts off everything before the first terminator as a frame and continues
        /// on the rest. Example with terminator { 13, 10 }: carried-over "AB" plus new block
        /// "C\r\nD" joins to "ABC\r\nD", which gives one frame "ABC" and sets pointer to 3 + 2 = 5.
        /// The next pass slices off the single byte "D", finds no terminator, and keeps it in
        /// _allBuffer.
        /// </summary>
        protected virtual List<byte[]> OnIncomingBinaryBlock(byte[] buffer)
        {
            List<byte[]> subPackets = new List<byte[]>();
            int pointer             = 0;

            byte[] newBuffer        = ConcatArray(_allBuffer, buffer, pointer, buffer.Length - pointer);
            newBuffer               = CleanBuffer(newBuffer);
            while (true)
            {
                // pointer counts from the start of the previous newBuffer, so each pass re-slices
                // the remainder and the search always starts at index 0; on the first pass pointer
                // is 0 and this is a plain copy.
                newBuffer = ConcatArray(null, newBuffer, pointer, newBuffer.Length - pointer);
                int terminatorPosition= FindTerminator(newBuffer, _lineEnd);

                if (terminatorPosition == -1)
                {
                    _allBuffer = newBuffer;
                    break;
                }
                else
                {
                    byte[] processBuffer = ConcatArray(null, newBuffer, 0, terminatorPosition);
                    _allBuffer = null;

                    pointer = terminatorPosition + _lineEnd.Length;
                    subPackets.Add(processBuffer);
                }

            }

            return subPackets;
        }

        /// <summary>
        /// Hook for subclasses to alter or drop bytes after joining and before framing; the base
        /// version returns its input unchanged.
        /// </summary>
        protected virtual byte[] CleanBuffer(byte[] buffer)
        {
            return buffer;
        }

        /// <summary>
        /// Returns the index of the first complete occurrence of terminator in buffer, or -1 when
        /// either is null, the terminator is empty, or no full match exists. Example with buffer {
        /// 65, 13, 66, 13, 10 } and terminator { 13, 10 }: the 13 at index 1 is followed by 66, so
        /// the scan moves on, and the 13 at index 3 is followed by 10, giving 3. A candidate too
        /// close to the end for the whole terminator stops the search, so a terminator split across
        /// two reads is found once the bytes are joined.
        /// </summary>
        protected static int FindTerminator(byte[] buffer, byte[] terminator)
        {
            int foundPosition                       = -1;
            int index                               = 0;
            if (terminator != null && buffer != null)
            {
                if (terminator.Length > 0)
                {
                    for (; index != -1; index++)
                    {
                        byte firstTerminatorByte = terminator[0];
                        index                    = Array.IndexOf(buffer, firstTerminatorByte, index);
                        if (index != -1 && terminator.Length == 1)
                        {
                            foundPosition = index;
                            break;
                        }
                        else if (index != -1 && terminator.Length > 1)
                        {
                            if (index + terminator.Length > buffer.Length)
                            {
                                break;
                            }
                            else
                            {
                                // Ends on the index of the last matching byte, because a mismatch
                                // steps it back one; it therefore equals index + terminator.Length
                                // - 1 only when every byte matched.
                                int terminatorCounter  = -1;
                                for (int tcounter = 1; tcounter < terminator.Length; tcounter++)
                                {
                                    terminatorCounter = index + tcounter;
                                    if (terminatorCounter >= buffer.Length || buffer[terminatorCounter] != terminator[tcounter])
                                    {
                                        terminatorCounter--;
                                        break;
                                    }
                                }
                                if ((index + terminator.Length - 1) == terminatorCounter)
                                {
                                    foundPosition = index;
                                    break;
                                }
                            }
                        }
                        else
                        {
                            break;
                        }
                    }
                }
            }
            return foundPosition;
        }
#endregion Buffer Handling

        /// <summary>
        /// Raises HeartbeatEvent about every 50 ms with the last read time until the token is
        /// cancelled. A throwing handler is reported, and the loop pauses 1 s, then continues.
        /// </summary>
        private async void CheckHeartbeat(CancellationToken cancel)
        {

                while (true)
                {
                    try
                    {
                        await Task.Delay(TimeSpan.FromMilliseconds(50));
                        if (cancel.IsCancellationRequested)
                        {
                            break;
                        }
                        this.HeartbeatEvent?.Invoke(this, new HeartbeatEventArgs(_lastDataRead));
                    }
                    catch (Exception ex)
                    {
                        this.ReportError(ex);
                        await Task.Delay(TimeSpan.FromSeconds(1));
                    }
                }
            Console.WriteLine($"CheckHeartbeat Exited.");
        }

        private void CleanupRequested_Raise()
        {
            this.CleanupRequested?.Invoke(this, null);
        }

        #region Utilities

        /// <summary>
        /// Returns a new array holding head followed by tailCount bytes of tail, starting at
        /// tailOffset; a null head gives just the copied slice. For example, head { 1, 2 } with
        /// tail { 7, 8, 9 }, offset 1 and count 2 gives { 1, 2, 8, 9 }. Neither input is modified.
        /// </summary>
        protected static byte[] ConcatArray(byte[] head, byte[] tail, int tailOffset, int tailCount)
        {
            byte[] bArray;
            if (head == null)
            {
                if (tailCount < 0)
                {
                    bArray = new byte[0];
                }
                else
                {
                    bArray = new byte[tailCount];
                }
                Array.Copy(tail, tailOffset, bArray, 0, tailCount);
            }
            else
            {
                bArray = new byte[head.Length + tailCount];
                head.CopyTo(bArray, 0);
                Array.Copy(tail, tailOffset, bArray, head.Length, tailCount);
            }
            return bArray;
        }
#endregion Utilities

        public object AccessLock = new object();


#region IDisposable Support
        private bool disposedValue = false;
        /// <summary>
        /// Runs once. It cancels the shared token to stop both loops and closes the port, ignoring
        /// close errors. It then disposes and clears the port and detaches the error, heartbeat and
        /// data-received subscribers.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    _cts.Cancel();
                    if (_serialPort != null)
                    {
                        try
                        {
                            if (_serialPort.IsOpen)
                            {
                                _serialPort.Close();
                            }

                        }
                        catch (Exception ex)
                        {
                        }
                        _serialPort.Dispose();
                        _serialPort = null;
                    }
                    ErrorEvent     = null;
                    HeartbeatEvent = null;
                    DataReceivedEvent = null;
                }

                disposedValue = true;
            }
        }

        /// <summary>
        /// No finalizer is declared, so the port and loops are released only when this is called.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
        }
#endregion

    }
}
