/*
 * Describes one Modbus data point and converts between its .NET type and the raw coils or 16-bit
 * registers on a slave. The stored address carries a table prefix. Above 10000, a boolean point
 * selects discrete inputs over coils; above 40000, any other point selects holding over input
 * registers. The wire address is the remainder modulo 10000. Read fetches raw bytes through the
 * connection's master and decodes them by DataType with BitConverter or ASCII, and Write encodes
 * the other way. CachedValue holds a last value and raises ValueUpdated on every assignment.
 */
using System;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;
using Modbus.Utility;

namespace CytaLio.Transport.Modbus
{
  public class ModbusRegister
  {
    public string Name { get; set; } = "N/A";
    public System.Type DataType { get; set; }
    public ushort Length { get; set; }

    /// <summary>
    /// Register counts rather than byte counts: one 16-bit register holds two bytes, two registers
    /// hold four.
    /// </summary>
    public static ushort TwoBytes = 1;
    public static ushort FourBytes = 2;

    public byte SlaveAddress = 1;

    internal ushort _address;
    public ushort Address
    {
      get
      {
        // Drops the table prefix, e.g. a stored 40005 yields wire address 5.
        return (ushort)(this._address % 10000);
      }
      set
      {
        this._address = value;
      }
    }

    //USED TO IDENTIFY R/C/DI?DO
    public ushort FullAddress
    {
      get
      {
        return _address;
      }
    }

    private object _value = null;

    public object CachedValue
    {
      get
      {
        return this._value;
      }
      // Raises ValueUpdated on each assignment, including when the new value equals the old one.
      set
      {
        this._value = value;
        if (ValueUpdated != null)
          ValueUpdated(this, new EventArgs());
      }
    }

    public event EventHandler ValueUpdated;

    // The minimum time delay between reads
    public int ReadInterval { get; set; } = -1;

    // Track the last time this register was read to avoid paying the communications overhead repeatedly
    public DateTime LastRead { get; set; } = DateTime.Now;

    public ModbusRegister(ushort address, ushort length, Type dataType)
    {
      // The parameter is unsigned, so only zero is rejected here and in the other constructors.
      if (address <= 0)
        throw new ArgumentOutOfRangeException(nameof(address));
      if (length <= 0)
        throw new ArgumentOutOfRangeException(nameof(length));
      this.Address = address;
      this.Length = length;
      this.DataType = dataType;
    }

    public ModbusRegister(string name, ushort address, ushort length, Type dataType)
    {
      if (address <= 0)
        throw new ArgumentOutOfRangeException(nameof(address));
      if (length <= 0)
        throw new ArgumentOutOfRangeException(nameof(length));
      this.Name = name;
      this.Address = address;
      this.Length = length;
      this.DataType = dataType;
    }

    public ModbusRegister(ushort address, Type dataType)
    {
      if (address <= 0)
        throw new ArgumentOutOfRangeException(nameof(address));
      this.Address = address;
      this.Length = this.GetLength(dataType);
      this.DataType = dataType;
    }

    public ModbusRegister(string name, ushort address, Type dataType)
    {
      if (address <= 0)
        throw new ArgumentOutOfRangeException(nameof(address));
      this.Name = name;
      this.Address = address;
      this.Length = this.GetLength(dataType);
      this.DataType = dataType;
    }

    /// <summary>
    /// float, uint and int span two registers; every other type, string included, gets one.
    /// </summary>
    private ushort GetLength(Type type)
    {
      return type == typeof (float) || type == typeof (uint) || type == typeof (int) ? ModbusRegister.FourBytes : ModbusRegister.TwoBytes;
    }

    protected byte[] ReadRawBytes(ModbusConnection connection)
    {
      // For bool, e.g. 10003 reads discrete input 3 and 3 reads coil 3. The single bit becomes a
      // one-byte array that Read decodes with ToBoolean.
      if (this.DataType == typeof(bool))
        return this._address > 10000 ? BitConverter.GetBytes(connection.Master.ReadInputs(this.SlaveAddress, this.Address, 1)[0]) : BitConverter.GetBytes(connection.Master.ReadCoils(this.SlaveAddress, this.Address, 1)[0]);
      // E.g. 40010 with Length 2 reads holding registers 10 and 11, while 30010 reads input
      // registers 10 and 11.
      ushort[] source = this._address > 40000 ? connection.Master.ReadHoldingRegisters(this.SlaveAddress, this.Address, this.Length) : connection.Master.ReadInputRegisters(this.SlaveAddress, this.Address, this.Length);
      // Each register yields two bytes, so a four-byte type (Length 2) gives a four-byte array:
      // 2 registers * 2 = 4 bytes.
      byte[] destination = new byte[checked (source.Length * 2)];
      Buffer.BlockCopy(source, 0, destination, 0, checked (source.Length * 2));
      return destination;
    }

    protected int WriteRawBytes(ModbusConnection connection, byte[] source)
    {
      // One register per two bytes of source; the count of registers written is returned.
      ushort[] destination = new ushort[checked (source.Length / 2)];
      Buffer.BlockCopy(source, 0, destination, 0, source.Length);
      connection.Master.WriteMultipleRegisters(this.SlaveAddress, this.Address, destination);
      return destination.Length;
    }

    public object Read(ModbusConnection connection)
    {
      byte[] bytes = this.ReadRawBytes(connection);
      // Decoding uses machine byte order over the copied register words. byte takes only the first
      // byte of the first register, and string returns the ASCII of all read bytes, two characters
      // per register.
      if (this.DataType == typeof(bool))
        return BitConverter.ToBoolean(bytes, 0);
      if (this.DataType == typeof(byte))
        return bytes[0];
      if (this.DataType == typeof(ushort))
        return BitConverter.ToUInt16(bytes, 0);
      if (this.DataType == typeof(float))
        return BitConverter.ToSingle(bytes, 0);
      if (this.DataType == typeof(uint))
        return BitConverter.ToUInt32(bytes, 0);
      if (this.DataType == typeof(int))
        return BitConverter.ToInt32(bytes, 0);
      // Types without a branch here read back as null.
      return this.DataType == typeof(string) ? Encoding.ASCII.GetString(bytes) : null;
    }

    /// <summary>
    /// The dynamic cast picks the BitConverter.GetBytes overload from the value's runtime type, so
    /// a float 1.5f yields four bytes written as two registers.
    /// </summary>
    public void Write(ModbusConnection connection, object value)
    {
      if (this.DataType == typeof(bool))
      {
        // Only the coil write catches failures: the exception is passed to ErrorConsumer and not
        // rethrown, whereas the register writes below let exceptions propagate to the caller.
        try
        {
          connection.Master.WriteSingleCoil(this.SlaveAddress, this.Address, Convert.ToBoolean(value));
          return;
        }
        catch (Exception ex)
        {
          AlveZa.Redirect.ErrorConsumer.Consume(new AlveZa.Redirect.DirectedError(ex));
          return;
        }
      }
      if (this.DataType == typeof (byte))
      {
        // Byte values are sent as a single register write of the converted number.
        connection.Master.WriteSingleRegister(this.SlaveAddress, this.Address, Convert.ToUInt16(value));
      }
      else
      {
        // Text for a string register is encoded as ASCII; other values are split with BitConverter
        // in machine byte order. The bytes are sent as registers starting at the wire address.
        this.WriteRawBytes(connection, value is string && this.DataType == typeof(string) ? Encoding.ASCII.GetBytes((string) value) : (byte[]) BitConverter.GetBytes((dynamic) value));
      }
    }

    /// <summary>
    /// Requires the exact ModbusRegister type and compares the full prefixed address, DataType and
    /// Length. Name and SlaveAddress are ignored, so two registers differing only in slave compare
    /// equal.
    /// </summary>
    public override bool Equals(object other)
    {
      if (other == null || other.GetType() != typeof (ModbusRegister))
        return false;
      ModbusRegister modbusRegister = (ModbusRegister) other;
      return this._address == modbusRegister._address && this.DataType == modbusRegister.DataType && this.Length == modbusRegister.Length;
    }

    public override int GetHashCode()
    {
      // Hashes the same three fields Equals compares, so equal registers hash equal; a null
      // DataType contributes 0.
      return (this._address.GetHashCode() * 397 ^ (this.DataType != null ? this.DataType.GetHashCode() : 0)) * 397 ^ this.Length.GetHashCode();
    }
  }
}
