// A stand-in for the EtherNet/IP controller 013_MelvirexDevCom's console talks to (a device on TCP port 44818, not
// here). It does what DeviceConnection.Connect and Dispose call on it: each connection sends encapsulation packets
// (24-byte little-endian header: command, length, session handle, status, 8-byte sender context, options; then the
// data). RegisterSession (0x65) with protocol version 1 gets a new non-zero session handle and the request's data back;
// UnregisterSession (0x66) ends the session and the connection. Any other command gets status 0x01 (invalid or
// unsupported command), a wrong protocol version 0x69, a RegisterSession with a length other than 4 0x65.
// Start: EtherNetIPDevice.exe [--port 44818]
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace EtherNetIPDevice
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int port = 44818;
            for (int i = 0; i < args.Length; i++)
                if (args[i] == "--port") port = int.Parse(args[++i]);
            var device = new Device { Log = Console.Out };
            device.Listen(port);
            Console.WriteLine($"EtherNet/IP device stand-in registering sessions on 127.0.0.1:{port}");
            Thread.Sleep(Timeout.Infinite);
        }
    }

    public class Device
    {
        const ushort RegisterSession = 0x65, UnregisterSession = 0x66;
        const uint InvalidCommand = 0x01, InvalidLength = 0x65, UnsupportedProtocol = 0x69;
        int lastSession;
        public TextWriter Log = TextWriter.Null;

        /// <summary>Accepts connections on the loopback port (0 picks a free one) and returns the port.</summary>
        public int Listen(int port)
        {
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            new Thread(() =>
            {
                while (true)
                {
                    var client = listener.AcceptTcpClient();
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }) { IsBackground = true }.Start();
            return ((IPEndPoint)listener.LocalEndpoint).Port;
        }

        void Serve(TcpClient client)
        {
            using (client)
            using (var stream = client.GetStream())
            {
                var reader = new BinaryReader(stream);
                var writer = new BinaryWriter(stream);
                try
                {
                    while (true)
                    {
                        ushort command = reader.ReadUInt16();
                        ushort length = reader.ReadUInt16();
                        uint session = reader.ReadUInt32();
                        reader.ReadUInt32(); // status, 0 in a request
                        byte[] context = reader.ReadBytes(8);
                        uint options = reader.ReadUInt32();
                        byte[] data = reader.ReadBytes(length);

                        uint status = 0;
                        if (command == UnregisterSession)
                        {
                            Log.WriteLine($"UnregisterSession {session}");
                            return; // no reply: the connection closes
                        }
                        if (command != RegisterSession)
                            status = InvalidCommand;
                        else if (length != 4)
                            status = InvalidLength;
                        else if (BitConverter.ToUInt16(data, 0) != 1)
                            status = UnsupportedProtocol;
                        else
                            session = (uint)Interlocked.Increment(ref lastSession);
                        Log.WriteLine($"command 0x{command:X2} -> status 0x{status:X2}, session {session}");

                        writer.Write(command);
                        writer.Write((ushort)(status == 0 ? data.Length : 0));
                        writer.Write(session);
                        writer.Write(status);
                        writer.Write(context);
                        writer.Write(options);
                        if (status == 0) writer.Write(data);
                        writer.Flush();
                    }
                }
                catch (EndOfStreamException)
                {
                }
                catch (IOException)
                {
                }
            }
        }
    }
}
