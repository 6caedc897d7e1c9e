// Stand-in for NModbus4, which is not served here: a Modbus master that frames requests as RTU
// (CRC-16) or ASCII (LRC) over a serial port, a TCP connection or any IStreamResource, with only the
// members the program calls.
using System;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Net.Sockets;
using Modbus.IO;

namespace Modbus.Device
{
    public interface IModbusMaster : IDisposable
    {
        bool[] ReadCoils(byte slaveAddress, ushort startAddress, ushort numberOfPoints);
        bool[] ReadInputs(byte slaveAddress, ushort startAddress, ushort numberOfPoints);
        ushort[] ReadHoldingRegisters(byte slaveAddress, ushort startAddress, ushort numberOfPoints);
        ushort[] ReadInputRegisters(byte slaveAddress, ushort startAddress, ushort numberOfPoints);
        void WriteSingleCoil(byte slaveAddress, ushort coilAddress, bool value);
        void WriteSingleRegister(byte slaveAddress, ushort registerAddress, ushort value);
        void WriteMultipleRegisters(byte slaveAddress, ushort startAddress, ushort[] data);
    }

    public class ModbusSerialMaster : IModbusMaster
    {
        private ModbusSerialMaster(ModbusTransport transport) => Transport = transport;

        public ModbusTransport Transport { get; }

        public static ModbusSerialMaster CreateRtu(SerialPort port) => CreateRtu(new SerialPortResource(port));
        public static ModbusSerialMaster CreateRtu(TcpClient client) => CreateRtu(new TcpClientResource(client));
        public static ModbusSerialMaster CreateRtu(IStreamResource resource) => new ModbusSerialMaster(new ModbusTransport(resource, false));
        public static ModbusSerialMaster CreateAscii(SerialPort port) => CreateAscii(new SerialPortResource(port));
        public static ModbusSerialMaster CreateAscii(TcpClient client) => CreateAscii(new TcpClientResource(client));
        public static ModbusSerialMaster CreateAscii(IStreamResource resource) => new ModbusSerialMaster(new ModbusTransport(resource, true));

        /// <summary>
        /// Point counts are not checked here: the library rejects counts outside its limits (1 to
        /// 2000 bits, 1 to 125 registers) with an ArgumentException before sending, while this stub
        /// sends any count.
        /// </summary>
        public bool[] ReadCoils(byte slaveAddress, ushort startAddress, ushort numberOfPoints) => ReadBits(slaveAddress, 1, startAddress, numberOfPoints);
        public bool[] ReadInputs(byte slaveAddress, ushort startAddress, ushort numberOfPoints) => ReadBits(slaveAddress, 2, startAddress, numberOfPoints);
        public ushort[] ReadHoldingRegisters(byte slaveAddress, ushort startAddress, ushort numberOfPoints) => ReadWords(slaveAddress, 3, startAddress, numberOfPoints);
        public ushort[] ReadInputRegisters(byte slaveAddress, ushort startAddress, ushort numberOfPoints) => ReadWords(slaveAddress, 4, startAddress, numberOfPoints);

        public void WriteSingleCoil(byte slaveAddress, ushort coilAddress, bool value) =>
            Transport.Exchange(slaveAddress, 5, Words(coilAddress, (ushort) (value ? 0xFF00 : 0)));

        public void WriteSingleRegister(byte slaveAddress, ushort registerAddress, ushort value) =>
            Transport.Exchange(slaveAddress, 6, Words(registerAddress, value));

        public void WriteMultipleRegisters(byte slaveAddress, ushort startAddress, ushort[] data) =>
            Transport.Exchange(slaveAddress, 16, Words(startAddress, (ushort) data.Length).Concat(new[] {(byte) (data.Length * 2)}).Concat(Words(data)).ToArray());

        private bool[] ReadBits(byte slave, byte function, ushort start, ushort count)
        {
            var data = Transport.Exchange(slave, function, Words(start, count));
            return Enumerable.Range(0, count).Select(i => (data[1 + i / 8] >> (i % 8) & 1) == 1).ToArray();
        }

        private ushort[] ReadWords(byte slave, byte function, ushort start, ushort count)
        {
            var data = Transport.Exchange(slave, function, Words(start, count));
            return Enumerable.Range(0, count).Select(i => (ushort) (data[1 + 2 * i] << 8 | data[2 + 2 * i])).ToArray();
        }

        /// <summary>Big-endian, as Modbus sends 16-bit values.</summary>
        private static byte[] Words(params ushort[] values) => values.SelectMany(v => new[] {(byte) (v >> 8), (byte) v}).ToArray();

        public void Dispose() => Transport.Dispose();
    }

    /// <summary>The slave answered with a Modbus exception code.</summary>
    public class SlaveException : Exception
    {
        /// <summary>
        /// Only the exception code is kept as a property; the library's SlaveException also exposes
        /// the slave address and function code.
        /// </summary>
        public SlaveException(byte slave, byte function, byte code) : base($"Slave {slave} answered function {function} with exception code {code}.") => SlaveExceptionCode = code;

        public byte SlaveExceptionCode { get; }
    }
}
