using System;
using System.Linq;
using System.Net.Sockets;
using Melvirex.DevCom.Packet;
using Melvirex.DevCom.Packet.Constant;

namespace Melvirex.DevCom.Network
{
    /// <summary>
    /// EtherNet/IP session with a controller: a TCP connection to port 44818 and a registered
    /// session handle that every exchanged packet carries.
    /// </summary>
    public class DeviceConnection : IDisposable
    {
        internal const int Port = 44818;

        private TcpClient _client;
        private BinaryStream _stream;
        private uint _session;

        public string Address { get; set; }

        public bool Connected => _client != null && _client.Connected && _session != 0;

        /// <summary>Connects and registers a session, waiting up to timeout seconds.</summary>
        public bool Connect(int timeout)
        {
            Dispose();
            try
            {
                _client = new TcpClient {ReceiveTimeout = timeout * 1000, SendTimeout = timeout * 1000};
                if (!_client.ConnectAsync(Address, Port).Wait(timeout * 1000))
                    throw new TimeoutException();
                _stream = new BinaryStream(_client.GetStream());
                // Register Session data: protocol version 1, option flags 0.
                var reply = Exchange(new Encapsulation {Command = PacketCommand.RegisterSession, Data = new byte[] {1, 0, 0, 0}});
                _session = reply?.SessionHandle ?? 0;
            }
            catch (Exception)
            {
                Dispose();
            }

            return Connected;
        }

        /// <summary>Sends a packet in this session; null when the exchange fails or the reply reports an error.</summary>
        internal Encapsulation ExchangePacket(SendData packet)
        {
            packet.SessionHandle = _session;
            return Exchange(packet);
        }

        private Encapsulation Exchange(Encapsulation packet)
        {
            lock (this)
            {
                try
                {
                    _stream.Bytes(packet.Write());
                    var reply = new Encapsulation();
                    reply.Read(_stream);
                    return reply.Status == StatusCode.Success && reply.Data.Count() == reply.Length ? reply : null;
                }
                catch (Exception)
                {
                    return null;
                }
            }
        }

        public void Dispose()
        {
            // Unregister Session has no reply: the controller closes the connection.
            try
            {
                if (Connected)
                    _stream.Bytes(new Encapsulation {Command = PacketCommand.UnregisterSession, SessionHandle = _session}.Write());
            }
            catch (Exception)
            {
            }

            _client?.Close();
            _client = null;
            _session = 0;
        }
    }
}
