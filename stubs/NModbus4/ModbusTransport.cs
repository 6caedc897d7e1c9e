// Stand-in for NModbus4 (see ModbusSerialMaster.cs): the RTU/ASCII framing and the stream resources.
using System;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Modbus.Device;
using Modbus.Utility;

namespace Modbus.IO
{
    public interface IStreamResource : IDisposable
    {
        int InfiniteTimeout { get; }
        int ReadTimeout { get; set; }
        int WriteTimeout { get; set; }
        void DiscardInBuffer();
        int Read(byte[] buffer, int offset, int count);
        void Write(byte[] buffer, int offset, int count);
    }

    /// <summary>
    /// Sends one request and reads its reply; a timeout or a broken frame is retried Retries times.
    /// </summary>
    public class ModbusTransport : IDisposable
    {
        private readonly IStreamResource _resource;
        private readonly bool _ascii;

        internal ModbusTransport(IStreamResource resource, bool ascii)
        {
            _resource = resource;
            _ascii = ascii;
        }

        public int Retries { get; set; } = 3;
        public int ReadTimeout { get => _resource.ReadTimeout; set => _resource.ReadTimeout = value; }
        public int WriteTimeout { get => _resource.WriteTimeout; set => _resource.WriteTimeout = value; }

        /// <summary>Returns the reply's data: everything after the slave address and function code.</summary>
        internal byte[] Exchange(byte slave, byte function, byte[] data)
        {
            var pdu = new[] {slave, function}.Concat(data).ToArray();
            // Attempts follow one another at once here, whereas the library waits
            // WaitToRetryMilliseconds (250 by default) between them; a busy or acknowledge
            // exception reply is thrown at once here, where the library waits and retries it.
            for (var attempt = 0;; attempt++)
            {
                try
                {
                    _resource.DiscardInBuffer();
                    var frame = _ascii
                        ? Encoding.ASCII.GetBytes(":" + Hex(pdu.Concat(new[] {ModbusUtility.CalculateLrc(pdu)})) + "\r\n")
                        : pdu.Concat(ModbusUtility.CalculateCrc(pdu)).ToArray();
                    _resource.Write(frame, 0, frame.Length);
                    var reply = _ascii ? ReadAscii() : ReadRtu(function);
                    if (reply[0] != slave || (reply[1] & 0x7F) != function)
                        throw new IOException($"Reply from slave {reply[0]}, function {reply[1]} does not answer slave {slave}, function {function}.");
                    if ((reply[1] & 0x80) != 0)
                        throw new SlaveException(slave, function, reply[2]);
                    return reply.Skip(2).ToArray();
                }
                catch (Exception e) when ((e is IOException || e is TimeoutException) && attempt < Retries)
                {
                }
            }
        }

        private byte[] ReadRtu(byte function)
        {
            var head = Read(3);
            // Exception replies carry one code byte; reads carry a byte count; writes echo 4 bytes.
            var rest = (head[1] & 0x80) != 0 ? 0 : function <= 4 ? head[2] : 3;
            var frame = head.Concat(Read(rest)).ToArray();
            if (!Read(2).SequenceEqual(ModbusUtility.CalculateCrc(frame)))
                throw new IOException("Modbus RTU reply failed its CRC check.");
            return frame;
        }

        private byte[] ReadAscii()
        {
            var line = new StringBuilder();
            while (!line.ToString().EndsWith("\r\n"))
                line.Append((char) Read(1)[0]);
            var text = line.ToString().Trim();
            if (!text.StartsWith(":"))
                throw new IOException("Modbus ASCII reply does not start with ':'.");
            var bytes = Enumerable.Range(0, (text.Length - 1) / 2).Select(i => Convert.ToByte(text.Substring(1 + 2 * i, 2), 16)).ToArray();
            var frame = bytes.Take(bytes.Length - 1).ToArray();
            if (ModbusUtility.CalculateLrc(frame) != bytes.Last())
                throw new IOException("Modbus ASCII reply failed its LRC check.");
            return frame;
        }

        private byte[] Read(int count)
        {
            var buffer = new byte[count];
            for (int read = 0, n; read < count; read += n)
                if ((n = _resource.Read(buffer, read, count - read)) <= 0)
                    throw new IOException("The connection closed before the Modbus reply was complete.");
            return buffer;
        }

        private static string Hex(System.Collections.Generic.IEnumerable<byte> bytes) => string.Concat(bytes.Select(b => b.ToString("X2")));

        public void Dispose() => _resource.Dispose();
    }

    internal class SerialPortResource : IStreamResource
    {
        private readonly SerialPort _port;
        internal SerialPortResource(SerialPort port) => _port = port;
        public int InfiniteTimeout => SerialPort.InfiniteTimeout;
        public int ReadTimeout { get => _port.ReadTimeout; set => _port.ReadTimeout = value; }
        public int WriteTimeout { get => _port.WriteTimeout; set => _port.WriteTimeout = value; }
        public void DiscardInBuffer() => _port.DiscardInBuffer();
        public int Read(byte[] buffer, int offset, int count) => _port.Read(buffer, offset, count);
        public void Write(byte[] buffer, int offset, int count) => _port.Write(buffer, offset, count);
        public void Dispose() => _port.Dispose();
    }

    internal class TcpClientResource : IStreamResource
    {
        private readonly TcpClient _client;
        internal TcpClientResource(TcpClient client) => _client = client;
        public int InfiniteTimeout => Timeout.Infinite;
        public int ReadTimeout { get => _client.ReceiveTimeout; set => _client.ReceiveTimeout = value; }
        public int WriteTimeout { get => _client.SendTimeout; set => _client.SendTimeout = value; }

        /// <summary>
        /// Reads and drops whatever has already arrived; the library's TCP adapter only calls Flush
        /// on the stream here, which leaves unread bytes in place.
        /// </summary>
        public void DiscardInBuffer()
        {
            var stream = _client.GetStream();
            var buffer = new byte[256];
            while (stream.DataAvailable) stream.Read(buffer, 0, buffer.Length);
        }

        public int Read(byte[] buffer, int offset, int count) => _client.GetStream().Read(buffer, offset, count);
        public void Write(byte[] buffer, int offset, int count) => _client.GetStream().Write(buffer, offset, count);
        public void Dispose() => _client.Close();
    }
}
