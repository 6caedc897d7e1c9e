/*
 * Acts as a Modbus RTU device over loopback TCP. It reads each request frame, checks its CRC,
 * answers from the in-memory arrays and appends a CRC to the reply. One client is served, in a
 * loop, until the stream ends or a frame is bad. The exception then ends the background task
 * silently. Tests set array values before polling and inspect them afterwards.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;

namespace CytaLio.Tests
{
    /// <summary>
    /// Modbus RTU device on loopback TCP for the tests: holding and input registers, coils and
    /// discrete inputs in memory, answering functions 1-6 and 16.
    /// </summary>
    public sealed class ModbusSlave : IDisposable
    {
        /// <summary>
        /// Port 0 lets the system pick a free port, which Port reports after Start.
        /// </summary>
        private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);
        public readonly ushort[] Holding = new ushort[400], Input = new ushort[400];
        public readonly bool[] Coils = new bool[400], Inputs = new bool[400];

        public ModbusSlave()
        {
            _listener.Start();
            Task.Run(() => Serve());
        }

        public int Port => ((IPEndPoint) _listener.LocalEndpoint).Port;

        private void Serve()
        {
            try
            {
                using (var stream = _listener.AcceptTcpClient().GetStream())
                    while (true)
                    {
                        // The six header bytes are unit, function, start and count (or value),
                        // each 16-bit field high byte first. Function 16 adds a byte count at
                        // index 6 and that many data bytes: writing 2 registers means 6 + 1 + 4
                        // bytes, then the 2 CRC bytes.
                        var head = Read(stream, 6);
                        var request = head[1] == 16 ? head.Concat(Read(stream, 1)).ToArray() : head;
                        if (head[1] == 16) request = request.Concat(Read(stream, request[6])).ToArray();
                        // A CRC mismatch throws, which ends serving, so the client gets no reply.
                        if (!Read(stream, 2).SequenceEqual(Crc(request))) throw new IOException("bad CRC");
                        var reply = Answer(request);
                        stream.Write(reply.Concat(Crc(reply)).ToArray(), 0, reply.Length + 2);
                    }
            }
            catch (Exception)
            {
            }
        }

        private byte[] Answer(byte[] request)
        {
            // For functions 5 and 6, count holds the value to write, not a quantity.
            int start = request[2] << 8 | request[3], count = request[4] << 8 | request[5];
            var head = new[] {request[0], request[1]};
            switch (request[1])
            {
                case 1:
                case 2:
                    var bits = request[1] == 1 ? Coils : Inputs;
                    // Bits are packed low bit first, eight to a byte. For count 3 with bits true,
                    // false, true, (3+7)/8 gives 1 byte of value 5.
                    var packed = Enumerable.Range(0, (count + 7) / 8).Select(b => (byte) Enumerable.Range(0, 8)
                        .Where(i => b * 8 + i < count && bits[start + b * 8 + i]).Sum(i => 1 << i)).ToArray();
                    return head.Concat(new[] {(byte) packed.Length}).Concat(packed).ToArray();
                case 3:
                case 4:
                    var words = (request[1] == 3 ? Holding : Input).Skip(start).Take(count);
                    // The byte count is count × 2, and each word goes out high byte first.
                    return head.Concat(new[] {(byte) (count * 2)}).Concat(words.SelectMany(w => new[] {(byte) (w >> 8), (byte) w})).ToArray();
                case 5:
                    // Only 0xFF00 switches the coil on. Any other value switches it off.
                    Coils[start] = count == 0xFF00;
                    return request;
                case 6:
                    Holding[start] = (ushort) count;
                    return request;
                default:
                    // Function 16, and any code not handled above, lands here. Data words start at
                    // index 7, and the reply echoes the first six bytes.
                    for (var i = 0; i < count; i++) Holding[start + i] = (ushort) (request[7 + 2 * i] << 8 | request[8 + 2 * i]);
                    return request.Take(6).ToArray();
            }
        }

        private static byte[] Read(Stream stream, int count)
        {
            var buffer = new byte[count];
            // A single Read may return fewer bytes than asked, so this loops. A return of 0 means
            // the peer closed, which throws and ends Serve.
            for (int read = 0, n; read < count; read += n)
                if ((n = stream.Read(buffer, read, count - read)) <= 0) throw new EndOfStreamException();
            return buffer;
        }

        private static byte[] Crc(IEnumerable<byte> data)
        {
            // This is the standard Modbus CRC-16: starting value 0xFFFF, reflected polynomial
            // 0xA001, and the result sent low byte first.
            ushort crc = 0xFFFF;
            foreach (var b in data)
            {
                crc ^= b;
                for (var i = 0; i < 8; i++) crc = (ushort) ((crc & 1) != 0 ? (crc >> 1) ^ 0xA001 : crc >> 1);
            }

            return new[] {(byte) crc, (byte) (crc >> 8)};
        }

        /// <summary>Puts a float in two registers, low word first, as the readers expect on this machine.</summary>
        public void SetFloat(ushort[] table, int address, float value)
        {
            // The two halves come from BitConverter's machine byte order. Answer then sends each
            // word high byte first.
            var bytes = BitConverter.GetBytes(value);
            table[address] = BitConverter.ToUInt16(bytes, 0);
            table[address + 1] = BitConverter.ToUInt16(bytes, 2);
        }

        /// <summary>
        /// If no client has connected yet, stopping makes the blocked accept throw, and Serve's
        /// catch ends the task.
        /// </summary>
        public void Dispose() => _listener.Stop();
    }
}
