// A stand-in for the flowmeter 033_LanneRex services (a Modbus RTU slave, address 111): the real meter hangs on a
// serial line, which Mono here cannot open on a pseudo-terminal, so this one answers the same RTU frames (CRC-16,
// no MBAP header) on a loopback TCP port. It holds holding registers and coils in memory and answers functions
// 1 (read coils), 3 (read holding registers), 5 (write coil), 6 and 16 (write registers); any other function gets
// exception 1. Frames for another slave address or with a bad CRC get no answer, as on a serial line.
// Start: FlowmeterDevice.exe [--port 5020] [--slave 111] [1100=1600f] [38=80] [c5=true] ...
//   NNN=V sets holding register NNN, NNN=Vf a float over NNN and NNN+1 (low word first), cNNN=true|false a coil.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace FlowmeterDevice
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int port = 5020;
            var meter = new Meter();
            for (int i = 0; i < args.Length; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[++i]);
                else if (args[i] == "--slave") meter.Slave = byte.Parse(args[++i]);
                else meter.Set(args[i]);
            }
            meter.Log = Console.Out;
            meter.Listen(port);
            Console.WriteLine($"Flowmeter stand-in (slave {meter.Slave}) answering Modbus RTU on 127.0.0.1:{port}");
            Thread.Sleep(Timeout.Infinite);
        }
    }

    public class Meter
    {
        public byte Slave = 111;
        public readonly ushort[] Holding = new ushort[65536];
        public readonly bool[] Coils = new bool[65536];
        public TextWriter Log = TextWriter.Null;

        /// <summary>Sets one value from "NNN=V", "NNN=Vf" (a float, low word first) or "cNNN=true".</summary>
        public void Set(string assignment)
        {
            var parts = assignment.Split('=');
            if (parts[0].StartsWith("c"))
                Coils[int.Parse(parts[0].Substring(1))] = bool.Parse(parts[1]);
            else if (parts[1].EndsWith("f"))
            {
                var bytes = BitConverter.GetBytes(float.Parse(parts[1].TrimEnd('f'), CultureInfo.InvariantCulture));
                Holding[int.Parse(parts[0])] = BitConverter.ToUInt16(bytes, 0);
                Holding[int.Parse(parts[0]) + 1] = BitConverter.ToUInt16(bytes, 2);
            }
            else
                Holding[int.Parse(parts[0])] = ushort.Parse(parts[1]);
        }

        /// <summary>Accepts connections on the loopback port (0 picks a free one) and returns the port.</summary>
        public int Listen(int port)
        {
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            new Thread(() => { while (true) { var client = listener.AcceptTcpClient(); new Thread(() => Serve(client)) { IsBackground = true }.Start(); } }) { IsBackground = true }.Start();
            return ((IPEndPoint) listener.LocalEndpoint).Port;
        }

        private void Serve(TcpClient client)
        {
            try
            {
                using (client)
                using (var stream = client.GetStream())
                    while (true)
                    {
                        var request = Read(stream, 6);
                        if (request[1] == 16) request = request.Concat(Read(stream, 1)).ToArray();
                        if (request[1] == 16) request = request.Concat(Read(stream, request[6])).ToArray();
                        if (!Read(stream, 2).SequenceEqual(Crc(request)) || request[0] != Slave) continue;
                        byte[] reply;
                        lock (this) reply = Answer(request);
                        Log.WriteLine($"function {request[1]} at {request[2] << 8 | request[3]}: {BitConverter.ToString(reply)}");
                        stream.Write(reply.Concat(Crc(reply)).ToArray(), 0, reply.Length + 2);
                    }
            }
            catch (IOException)
            {
            }
        }

        private byte[] Answer(byte[] request)
        {
            int start = request[2] << 8 | request[3], count = request[4] << 8 | request[5];
            switch (request[1])
            {
                case 1:
                    var packed = Enumerable.Range(0, (count + 7) / 8).Select(b => (byte) Enumerable.Range(0, 8)
                        .Where(i => b * 8 + i < count && Coils[start + b * 8 + i]).Sum(i => 1 << i)).ToArray();
                    return new[] {request[0], request[1], (byte) packed.Length}.Concat(packed).ToArray();
                case 3:
                    var words = Holding.Skip(start).Take(count).SelectMany(w => new[] {(byte) (w >> 8), (byte) w});
                    return new[] {request[0], request[1], (byte) (count * 2)}.Concat(words).ToArray();
                case 5:
                    Coils[start] = count == 0xFF00;
                    return request;
                case 6:
                    Holding[start] = (ushort) count;
                    return request;
                case 16:
                    for (var i = 0; i < count; i++) Holding[start + i] = (ushort) (request[7 + 2 * i] << 8 | request[8 + 2 * i]);
                    return request.Take(6).ToArray();
                default:
                    return new[] {request[0], (byte) (request[1] | 0x80), (byte) 1};
            }
        }

        private static byte[] Read(Stream stream, int count)
        {
            var buffer = new byte[count];
            for (int read = 0, n; read < count; read += n)
                if ((n = stream.Read(buffer, read, count - read)) <= 0) throw new EndOfStreamException();
            return buffer;
        }

        /// <summary>Modbus CRC-16 (polynomial 0xA001, start 0xFFFF), low byte first.</summary>
        private static byte[] Crc(byte[] data)
        {
            ushort crc = 0xFFFF;
            foreach (var b in data)
            {
                crc ^= b;
                for (var i = 0; i < 8; i++) crc = (ushort) ((crc & 1) != 0 ? crc >> 1 ^ 0xA001 : crc >> 1);
            }
            return new[] {(byte) crc, (byte) (crc >> 8)};
        }
    }
}
