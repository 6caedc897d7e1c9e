/*
 * Represents one Modbus slave whose registers are read on a background loop over a serial
 * connection. The constructor creates the loop task but does not start it; the Connection setter
 * starts it on the first non-null assignment. On each pass, under the lock that ConnectionPool
 * hands out for the port, the loop reads every register that has a positive ReadInterval and whose
 * interval has elapsed. For each read it sets CachedValue and LastRead and raises
 * RegisterUpdatedHandler. SlaveId is pushed to all registers whenever the register list changes.
 * Dispose clears Connection and Registers so the loop ends, then waits for the task.
 */
using System;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.IO.Ports;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using AlveZa;

namespace CytaLio.Transport.Modbus
{
    /// <summary>
    /// Polls its registers on a background task that starts the first time a connection is
    /// assigned.
    /// </summary>
    public class ModbusDevice
    {
        /// <summary>
        /// Raised on the poll thread after each successful register read, with a
        /// RegisterUpdatedArgs that names the register and this device.
        /// </summary>
        public event EventHandler RegisterUpdatedHandler;
        public string Name { get; }
        public string Prefix { get; }
        public string Port { get; set; }
        /// <summary>
        /// In GetPort, 0 selects System.IO.Ports.SerialPort and any other value selects the
        /// OpenNETCF port.
        /// </summary>
        public int PortType { get; set; }
        public int BaudRate { get; set; }
        public int SlaveId { get; set; } = 1;
        /// <summary>
        /// Parity and StopBits are cast directly to the chosen library's enum, so they must be
        /// numeric values of that enum.
        /// </summary>
        public int Parity { get; set; }
        public int StopBits { get; set; }
        public int DataBits { get; set; }
        private ModbusConnection _connection;
        /// <summary>
        /// The base poll period in milliseconds. It is also the starting value of the
        /// shortest-elapsed-time calculation.
        /// </summary>
        private const int REFRESH = 90;

        public ObservableCollection<ModbusRegister> Registers = new ObservableCollection<ModbusRegister>();
        private Task ReadTask;

        /// <summary>
        /// Assigning a connection starts the poll task if it has not been started yet, so the first
        /// assignment launches polling.
        /// </summary>
        public ModbusConnection Connection 
        {
            get { return _connection; }
            set { 
                _connection = value;
                if (value != null && ReadTask != null && ReadTask.Status == TaskStatus.Created) 
                {
                    ReadTask.Start();
                }
            } 
        }

        public ModbusDevice(string name = "n/a", string prefix = "PREFIX_", string port = "COM1", int porttype = 1, int slave = 1)
        {
            Name = name;
            Prefix = prefix;
            Port = port;
            PortType = porttype;
            // The byte cast wraps values above 255 in the default unchecked context; for example,
            // 300 becomes 44.
            SetSlaveId((byte)slave);

            // Applying SlaveId again on any add, remove or replace gives newly added registers the
            // device's address.
            Registers.CollectionChanged += (object sender, NotifyCollectionChangedEventArgs args) =>
            {
                SetSlaveId((byte)SlaveId);
            };

            ReadTask = new Task(() =>
            {
                try
                {
                    // Dispose sets Registers to null, which ends the loop at the next check.
                    while (Registers != null)
                    {
                        if (Connection == null)
                        {
                            try
                            {
                                // The lookup uses the port passed to the constructor, not the
                                // current Port property. When the pool has no connection, a new
                                // serial port is opened from this device's settings.
                                if (ConnectionPool.GetConnection(port ?? "") != null)
                                {
                                    Connection = ConnectionPool.GetConnection(port ?? "");
                                }
                                else
                                {
                                    dynamic serialPort = GetPort(this);
                                    Connection = new ModbusConnection(SlaveId, serialPort);
                                }
                            }
                            catch (Exception e) 
                            {
                                Console.WriteLine(this.Port + " is not open on host machine.");
                                // The loop retries at once, without sleeping, until a connection
                                // is obtained.
                                continue;
                            }
                        }

                        double shortestInterval = REFRESH;

                        // The whole pass over the registers runs under the lock object the pool
                        // gives for this port key.
                        lock (ConnectionPool.GetLock(port ?? ""))
                        {
                            foreach (ModbusRegister register in Registers)
                            {
                                if (register.ReadInterval > 0) 
                                {
                                    double intervalSinceLastRead = DateTime.Now.Subtract(register.LastRead).TotalMilliseconds;
                                    // The minimum elapsed time is carried across registers to size
                                    // the sleep below.
                                    shortestInterval = intervalSinceLastRead < shortestInterval ? intervalSinceLastRead : shortestInterval;

                                    // Registers that are not yet due are skipped, but their
                                    // elapsed time still counts toward the sleep.
                                    if (intervalSinceLastRead < register.ReadInterval) continue;

                                    try
                                    {
                                        register.CachedValue = register.Read(Connection);
                                        // LastRead is set only after a successful read, so a
                                        // register that failed is tried again on the next pass.
                                        register.LastRead = DateTime.Now;
                                        RegisterUpdatedHandler?.Invoke(this, new RegisterUpdatedArgs(register, this));
                                    }
                                    catch (Exception e)
                                    {
                                        Log.GetInstance().AddLogItem(this.Name + " ReadTask has encountered an error for reason: " + e.Message, LogItem.BeltadorEvents.SYS_DEVICE_SERIAL_READ_ERROR, 10000, LogLevel.Error);
                                        Console.Out.WriteLine(e.Message);
                                    }
                                }
                            }
                        }

                        // shortestInterval never exceeds 90, so with non-negative elapsed times
                        // this sleeps 90 ms. For example, a shortest elapsed time of 30 gives |90
                        // - 30| = 60, and Max(90, 60) = 90.
                        Thread.Sleep(Math.Max(REFRESH, Math.Abs(REFRESH - Convert.ToInt32(Math.Floor(shortestInterval)))));
                    }
                }
                catch (Exception e)
                {
                    // Any exception outside the per-register handler ends the loop for good after
                    // it is logged; the task is not started again.
                    Log.GetInstance().AddLogItem(this.Name + " ReadTask has encountered an error for reason: " + e.Message, LogItem.BeltadorEvents.SYS_DEVICE_SERIAL_READ_ERROR, 10000, LogLevel.Error);
                }
            });
        }

        public ModbusRegister GetRegister(string name)
        {
            // Returns the first register with exactly that name, or null when none matches.
            return this.Registers.FirstOrDefault(reg => reg.Name == name);
        }

        public void SetSlaveId(byte id)
        {
            this.SlaveId = id;
            foreach (ModbusRegister register in Registers)
            {
                register.SlaveAddress = id;
            }
        }

        /// <summary>
        /// Clearing Registers makes the poll loop's condition false so it exits; the task is
        /// disposed once it has.
        /// </summary>
        public void Dispose()
        {
            // Setting null here does not start the task, because the setter starts it only for a
            // non-null value.
            this.Connection = null;
            this.Registers = null;
            // A task that was never started stays in Created and is not completed, so it is
            // neither waited on nor disposed.
            if (this.ReadTask.Status != TaskStatus.Created) this.ReadTask.Wait();
            if (this.ReadTask.IsCompleted) this.ReadTask.Dispose();
        }

        public static object GetPort(ModbusDevice device)
        {
            dynamic serialPort;

            // serialPort is dynamic, so the property assignments below bind at run time to
            // whichever class was created.
            if (device.PortType == 0)
            {
                serialPort = new SerialPort(device.Port);
            } else
            {
                serialPort = new OpenNETCF.IO.Ports.SerialPort(device.Port);
            }

            if (device.PortType == 0)
            {
                serialPort.Parity = (System.IO.Ports.Parity)device.Parity;
            } else
            {
                serialPort.Parity = (OpenNETCF.IO.Ports.Parity)device.Parity;
            }

            if (device.PortType == 0)
            {
                serialPort.StopBits = (System.IO.Ports.StopBits)device.StopBits;
            } else
            {
                serialPort.StopBits = (OpenNETCF.IO.Ports.StopBits)device.StopBits;
            }
            
            serialPort.DataBits = device.DataBits;
            serialPort.BaudRate = device.BaudRate;
            // Reads and writes on the port give up after 500 ms.
            serialPort.WriteTimeout = 500;
            serialPort.ReadTimeout = 500;

            try
            {
                // A failure to open is only written to the console. The port is still returned
                // unopened and is used to build the connection.
                serialPort.Open();
            }
            catch (Exception e)
            {
                Console.Write(e.Message);
            }
            return serialPort;
        }
    }
}
