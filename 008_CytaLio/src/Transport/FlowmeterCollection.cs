/*
 * Polls a set of Modbus RTU flowmeters over serial ports on a timer. Flowmeters are added first.
 * EnumeratePorts then opens one SerialPort per distinct set of port settings, wraps it in a
 * ModbusSerialMaster and gives that master to every flowmeter using those settings; after that,
 * Add refuses new entries. StartReadTimer begins polling. On each tick, every flowmeter's
 * registers, then coils, then inputs are read, any queued writes are sent, and error or update
 * events are raised. ShutdownAll stops the timer, waits on objPollLock for a running poll,
 * disposes the masters and allows ports to be enumerated again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using OpenNETCF.IO.Ports;
using Modbus.Device;
using System.Timers;
using System.Threading;
using AlveZa;

namespace CytaLio.Transport
{
    public class FlowmeterCollection : System.Collections.CollectionBase
    {
        /// <summary>
        /// Guards Add and the integer indexer; polling and the name indexer do not take it.
        /// </summary>
        private object objSyncLock = new object();

        public delegate void PortOpenFailedEventHandler(object sender, Exception ex);
        public event PortOpenFailedEventHandler PortOpenFailed;

        public delegate void ModbusReadErrorEventHandler(object sender, Exception ex);
        public event ModbusReadErrorEventHandler ModbusReadError;

        public delegate void ModbusWriteErrorEventHandler(object sender, Exception ex);
        public event ModbusWriteErrorEventHandler ModbusWriteError;

        public delegate void FlowmetersUpdatedEventHandler(object sender, EventArgs e);
        public event FlowmetersUpdatedEventHandler FlowmetersUpdated;

        /// <summary>
        /// Set at the end of EnumeratePorts and cleared by ShutdownAll; while it is set, Add
        /// throws, because masters are only handed to flowmeters during enumeration.
        /// </summary>
        private bool bPortsEnumerated;

        /// <summary>
        /// One entry per distinct combination of port name, stop bits, parity, baud rate and data
        /// bits, built by InitNewPort; null after ShutdownAll.
        /// </summary>
        private List<SerialPort> comSerialPorts;
        public List<SerialPort> SerialPorts
        {
            get { return comSerialPorts; }
            set { comSerialPorts = value; }
        }
        
        /// <summary>
        /// Gains a master only for ports that opened, so it can be shorter than comSerialPorts when
        /// an open fails.
        /// </summary>
        private List<ModbusSerialMaster> mModbusMasters;
        private System.Timers.Timer tmrPollFlowmeters;
        /// <summary>
        /// Held for the whole of each poll so ShutdownAll can wait for a running poll to end.
        /// </summary>
        private object objPollLock = new object();
        /// <summary>
        /// Raised by ShutdownAll while it waits; a running poll then skips coil and input reads for
        /// the remaining flowmeters and does not restart the timer.
        /// </summary>
        private bool bAbortingRead;

        public void ShutdownAll()
        {
            // Set before the timer is removed so a poll already inside ReadAllFlowmeters winds
            // down instead of calling Start again.
            bAbortingRead = true;
            //kill the timer
            if (tmrPollFlowmeters != null)
            {
                tmrPollFlowmeters.Elapsed -= ReadAllFlowmeters;
                tmrPollFlowmeters.Stop();
                tmrPollFlowmeters.Dispose();
                tmrPollFlowmeters = null;
            }

            //wait for the read function to exit
            lock (objPollLock) { }
            // Reached only after the empty lock above has waited for any running poll to release
            // objPollLock, so the flag is cleared and masters are disposed only once no read is in
            // progress.
            bAbortingRead = false;

            // Each flowmeter's master is disposed and set to null, so the next EnumeratePorts
            // starts with no assignments.
            foreach (Flowmeter f in List)
            {
                //This is a quick time to clear the MTU complete from any ports that have been removed
                if (f.MTU != null)
                {
                    f.MTU.Dispose();
                    f.MTU = null;
                }
            }

            comSerialPorts = null;
            mModbusMasters = null;
            // Lets Add accept flowmeters again before the next EnumeratePorts.
            bPortsEnumerated = false;
        }

        /// <summary>
        /// Must run after all flowmeters are added and before StartReadTimer, since polling reads
        /// through each flowmeter's MTU.
        /// </summary>
        public void EnumeratePorts()
        {
            Flowmeter theFlowmeter;
            //Create the SerialPort Collection
            comSerialPorts = new List<SerialPort>();
            mModbusMasters = new List<ModbusSerialMaster>();

            for (int iLoop = 0; iLoop <= List.Count - 1; iLoop++)
            {
                theFlowmeter = (Flowmeter)List[iLoop];
                bool bPortExists;
                // Example: two flowmeters on the same port name with identical settings share one
                // SerialPort, but if their baud rates differ a second entry is created.
                bPortExists = comSerialPorts.Any(sp => PortsMatch(theFlowmeter, sp));
                
                if (!bPortExists) InitNewPort(theFlowmeter);
            }

            //Now we have a list of unique serial ports, lets create them and attach them to a modbus instance
            foreach (SerialPort port in comSerialPorts)
            {
                try
                {
                    // Runs SerialPortFixer on the port name before opening; an exception from it,
                    // from Open or from CreateRtu lands in the catch below.
                    SerialPortFixer.Execute(port.PortName);

                    // Discarding both buffers right after opening drops any bytes queued before
                    // this session.
                    port.Open();
                    port.DiscardInBuffer();
                    port.DiscardOutBuffer();

                    ModbusSerialMaster mtuMod;
                    mtuMod = ModbusSerialMaster.CreateRtu(new Beltador_OpenNETCF_StreamResource(port));
                    // With a 5000 ms timeout and no retries, a request to a silent device fails
                    // once after about five seconds, and the poll moves on.
                    mtuMod.Transport.ReadTimeout = 5000;
                    mtuMod.Transport.Retries = 0;

                    mModbusMasters.Add(mtuMod);

                    //assign the modbus instance to the flowmeters that use each port
                    for (int iLoop2 = 0; iLoop2 <= List.Count - 1; iLoop2++)
                    {
                        // The master just added is the last in the list; it goes to every
                        // flowmeter whose five settings match this port.
                        if (PortsMatch((Flowmeter)List[iLoop2], port))
                            ((Flowmeter)List[iLoop2]).MTU = mModbusMasters[mModbusMasters.Count - 1];
                    }

                }
                catch (Exception ex)
                {
                    // Only a missing port is logged, but every open failure is reported through
                    // PortOpenFailed. The loop then continues with the next port, and that port's
                    // flowmeters get no new master.
                    if (ex is SerialPort.NonExistentPortException)
                        Log.GetInstance().AddLogItem("Port " + port.PortName + " is not valid on this system!", LogItem.BeltadorEvents.PORTS_NOT_ENUMERATED, LogLevel.ERROR);

                    if (this.PortOpenFailed != null) PortOpenFailed.Invoke(this, ex);
                }

            }

            // Set even when some ports failed to open.
            bPortsEnumerated = true;
        }

        /// <summary>
        /// True only when all five settings are equal; the flowmeter's values are cast to the
        /// port's enum and int types for the comparison.
        /// </summary>
        private bool PortsMatch(Flowmeter f, SerialPort port)
        {
            return (f.PortName == port.PortName &&
                    (StopBits)f.StopBits == port.StopBits &&
                    (Parity)f.Parity == port.Parity &&
                    (int)f.BaudRate == port.BaudRate &&
                    f.DataBits == port.DataBits)
                                    ? true
                                    : false;
        }

        /// <summary>
        /// Creates the port unopened; EnumeratePorts opens it later.
        /// </summary>
        private void InitNewPort(Flowmeter f)
        {
            SerialPort p = new SerialPort();
            p.DataBits = f.DataBits;
            p.StopBits = (StopBits)f.StopBits;
            p.PortName = f.PortName;
            p.BaudRate = (int)f.BaudRate;
            p.Parity = (Parity)f.Parity;

            comSerialPorts.Add(p);
        }

        /// <summary>
        /// Throws InvalidOperationException once ports are enumerated; otherwise returns the new
        /// item's index in the underlying list.
        /// </summary>
        public virtual int Add(Flowmeter value)
        {
            lock (objSyncLock)
            {
                if (bPortsEnumerated)
                    throw new System.InvalidOperationException("Cannot add flowmeter to collection with ports already enumerated.");

                return List.Add(value);
            }
        }
               
        public virtual Flowmeter this[int index]
        {
            get 
            {
                lock (objSyncLock)
                {
                    return (Flowmeter)List[index];
                }
            }
            set 
            {
                lock (objSyncLock)
                {
                    List[index] = value;
                }
            }
        }

        /// <summary>
        /// Returns the first flowmeter whose Display equals sName, or null if there is none; unlike
        /// the integer indexer it does not take objSyncLock.
        /// </summary>
        public Flowmeter this[String sName]
        {
            get
            {
                return this.Cast<Flowmeter>().FirstOrDefault(f => f.Display.Equals(sName));
            }
        }

        /// <summary>
        /// The interval is in milliseconds, and Elapsed runs on a thread-pool thread, not on the
        /// caller's thread.
        /// </summary>
        public void StartReadTimer(int iReadInterval)
        {
            tmrPollFlowmeters = new System.Timers.Timer();
            tmrPollFlowmeters.Interval = iReadInterval;
            tmrPollFlowmeters.Elapsed += ReadAllFlowmeters;
            tmrPollFlowmeters.Start();
        }
       
        /// <summary>
        /// Each tick stops the timer and restarts it at the end, so polls do not overlap and the
        /// next one starts one interval after this one finishes.
        /// </summary>
        private void ReadAllFlowmeters(object sender, ElapsedEventArgs e)
        {
            lock (objPollLock)
            {
            // One flag covers the whole poll. Once any read or write fails, coil and input reads
            // are skipped for that flowmeter and every later one, and FlowmetersUpdated is not
            // raised.
            bool bAllFlowmetersReadSuccessfully = true;

            tmrPollFlowmeters.Stop();
            foreach (Flowmeter f in List)
            {
                foreach (FlowmeterRegister reg in f.Registers)
                {
                    try
                    {
                        // Reads Length holding registers starting at the zero-based ReadAddress
                        // into RawData.
                        reg.RawData = f.MTU.ReadHoldingRegisters(f.NodeAddress, reg.ReadAddress, reg.Length);
                    }
                    catch (Exception ex)
                    {
                        bAllFlowmetersReadSuccessfully = false;
                        if (this.ModbusReadError != null) ModbusReadError.Invoke(this, ex);
                        break; //break out of the current flowmeter, as there is no need to read further registers
                    }

                    //if this register has been written, then write it!
                    if (reg.AwatingWrite)
                    {
                        try
                        {
                            // The queued value is written to the same address that was read,
                            // converted through its string form. A value that does not parse as 0
                            // to 65535 throws here and is reported as a write error.
                            f.MTU.WriteSingleRegister(f.NodeAddress, reg.ReadAddress, ushort.Parse(reg.WriteValue.ToString()));
                        }
                        catch (Exception ex)
                        {
                            bAllFlowmetersReadSuccessfully = false;
                            // Register write errors pass the flowmeter as sender, not the
                            // collection.
                            if (this.ModbusWriteError != null) ModbusWriteError.Invoke(f, ex);
                        }
                        finally
                        {
                            // Cleared even on failure, so a failed write is dropped rather than
                            // retried on the next poll.
                            reg.AwatingWrite = false;
                        }
                        
                        if (!bAllFlowmetersReadSuccessfully) break; //break out of the current flowmeter, as there is no need to read further registers
                    }
                }

                if (bAllFlowmetersReadSuccessfully && !bAbortingRead)
                {
                    foreach (FlowmeterCoil coil in f.Coils)
                    {
                        try
                        {
                            // Reads one coil per entry and stores its single bool.
                            coil.Value = f.MTU.ReadCoils(f.NodeAddress, coil.ReadAddress, 1)[0];
                        }
                        catch (Exception ex)
                        {
                            bAllFlowmetersReadSuccessfully = false;
                            if (this.ModbusReadError != null) ModbusReadError.Invoke(this, ex);
                            break; //break out of the current flowmeter, as there is no need to read further registers
                        }

                        //if this coil has been written, then write it!
                        if (coil.AwatingWrite)
                        {
                            try
                            {
                                f.MTU.WriteSingleCoil(f.NodeAddress, coil.ReadAddress, coil.WriteValue);
                            }
                            catch (Exception ex)
                            {
                                bAllFlowmetersReadSuccessfully = false;
                                // The sender here is the coil.
                                if (this.ModbusWriteError != null) ModbusWriteError.Invoke(coil, ex);
                            }
                            finally
                            {
                                coil.AwatingWrite = false;
                            }

                            if (!bAllFlowmetersReadSuccessfully) break; //break out of the current flowmeter, as there is no need to read further registers
                        }
                    }
                }
                
                if (bAllFlowmetersReadSuccessfully && !bAbortingRead)
                {
                    foreach (FlowmeterInput flInput in f.Inputs)
                    {
                        try
                        {
                            // Boolean inputs use the discrete-input read; other types read one
                            // input register.
                            if (flInput.InputRegisterType == FlowmeterInput.InputType.Boolean)
                            {
                                flInput.Value = f.MTU.ReadInputs(f.NodeAddress, flInput.ReadAddress, 1)[0];
                            }
                            else
                            {
                                flInput.Value = f.MTU.ReadInputRegisters(f.NodeAddress, flInput.ReadAddress, 1)[0];
                            }

                        }
                        catch(Exception ex)
                        {
                            bAllFlowmetersReadSuccessfully = false;
                            if (this.ModbusReadError != null) ModbusReadError.Invoke(this, ex);
                            break; //break out of the current flowmeter, as there is no need to read further registers        
                        }
                    }
                }
            }

            // Raised with null EventArgs, and only when every read and write in this poll
            // succeeded.
            if (bAllFlowmetersReadSuccessfully && this.FlowmetersUpdated != null)
                this.FlowmetersUpdated(this, null);

            // The timer is not restarted during shutdown; the null check covers a timer that
            // ShutdownAll has already removed.
            if (!bAbortingRead && tmrPollFlowmeters != null) tmrPollFlowmeters.Start();
            }
        }
        
    }
}
