/*
 * Keeps a process-wide registry of Modbus master connections, keyed by port name or by host and
 * TCP port. It also hands out one lock object per key, which callers can take to serialize traffic
 * on one link. Each ModbusConnection constructor builds an RTU or ASCII serial master over the
 * given transport and then adds itself to the pool under its key. The connection can then be found
 * later through GetConnection with that same key.
 */
using System;
using System.Collections.Generic;
using Modbus.Device;
using Modbus.IO;
using System.Data.SqlTypes;
using System.IO.Ports;
using System.Net.Sockets;

namespace CytaLio.Transport.Modbus
{

  public static class ConnectionPool
  {
    /// <summary>
    /// Entries are added only by ModbusConnection constructors, and access is guarded by locking
    /// the dictionary itself. Dictionary.Add throws if a second connection is registered under a
    /// key already present.
    /// </summary>
    internal static Dictionary<string, ModbusConnection> Pool = new Dictionary<string, ModbusConnection>();
    /// <summary>
    /// Lock objects handed out by GetLock, one per key, guarded by LocksLock rather than by the
    /// dictionary itself.
    /// </summary>
    internal static Dictionary<string, object> Locks = new Dictionary<string, object>();
    internal static object LocksLock = new object();
    /// <summary>
    /// Returns the registered connection for the key, or null when nothing is registered under it.
    /// </summary>
    public static ModbusConnection GetConnection(string key)
    {
      lock (Pool)
      {
        return Pool.ContainsKey(key) ? Pool[key] : null;
      }
    }

    /// <summary>
    /// Creates the lock object for a key on its first request and returns that same instance on
    /// every later call, so all callers using one key contend on one monitor.
    /// </summary>
    public static object GetLock(string key)
    {
      object keyLock = null;
      lock (LocksLock)
      {
        if (Locks.ContainsKey(key))
        {
          keyLock = Locks[key];
        } 
        else
        {
          Locks.Add(key, new object());
          keyLock = Locks[key];
        }
      }
      return keyLock;
    }

  }
  public class ModbusConnection
  {
    private IModbusMaster _master;
    /// <summary>
    /// Reads take masterLock; the private setter is used only by the constructors.
    /// </summary>
    public IModbusMaster Master { get { lock (masterLock) { return this._master; } } private set { _master = value; } }
    private Object masterLock = new object();

    /// <summary>
    /// Dispatches on the exact runtime type of port to either the desktop or the OpenNETCF serial
    /// port. For any other type the constructor returns without creating a master or registering,
    /// leaving Master null.
    /// </summary>
    public ModbusConnection(int slaveId, object port, bool rtu = true)
    {
      if (port.GetType() == typeof(SerialPort))
      {
        this.Master = rtu ? ModbusSerialMaster.CreateRtu(port as SerialPort) : ModbusSerialMaster.CreateAscii(port as SerialPort);
        lock (ConnectionPool.Pool) ConnectionPool.Pool.Add((port as SerialPort).PortName, this);
      }
      else
      {
        if (port.GetType() != typeof(OpenNETCF.IO.Ports.SerialPort))
          return;
        this.Master = rtu ? ModbusSerialMaster.CreateRtu(new Beltador_OpenNETCF_StreamResource(port as OpenNETCF.IO.Ports.SerialPort)) : ModbusSerialMaster.CreateAscii(new Beltador_OpenNETCF_StreamResource(port as OpenNETCF.IO.Ports.SerialPort));
        lock (ConnectionPool.Pool) ConnectionPool.Pool.Add((port as OpenNETCF.IO.Ports.SerialPort).PortName, this);
      }
    }

    public ModbusConnection(int slaveId, SerialPort port, bool rtu = true)
    {
      this.Master = rtu ? ModbusSerialMaster.CreateRtu(port) : ModbusSerialMaster.CreateAscii(port);
      lock (ConnectionPool.Pool) ConnectionPool.Pool.Add(port.PortName, this);
    }

    public ModbusConnection(int slaveId, OpenNETCF.IO.Ports.SerialPort port, bool rtu = true)
    {
      this.Master = rtu ? ModbusSerialMaster.CreateRtu(new Beltador_OpenNETCF_StreamResource(port)) : ModbusSerialMaster.CreateAscii(new Beltador_OpenNETCF_StreamResource(port));
      lock (ConnectionPool.Pool) ConnectionPool.Pool.Add(port.PortName, this);
    }

    /// <summary>
    /// The pool key is the host and port concatenated with no separator, so host "plc" and port 502
    /// give "plc502".
    /// </summary>
    public ModbusConnection(int slaveId, string host, int port, bool rtu = true)
    {
      this.Master = rtu ? ModbusSerialMaster.CreateRtu(new TcpClient(host, port)) : ModbusSerialMaster.CreateAscii(new TcpClient(host, port));
      lock (ConnectionPool.Pool) ConnectionPool.Pool.Add(host + port.ToString(), this);
    }
  }
}
