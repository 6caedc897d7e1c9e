using System;
using System.Configuration;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Text;
using System.Threading;
using CanOpen;
using Melvirex.DevCom.Network;
using TelraNix.BrineNex.Madison;
using AlveZa;

namespace TelraNix.BrineNex
{
    /// <summary>
    /// Sends stepper packets over a serial port. Each attempt opens and closes its own port.
    /// </summary>
    public class PacketTransport
    {
        public const int MinimumPacketSize = 7;

        /// <summary>
        /// Sends a packet and retries for up to 3000ms until it is acknowledged.
        /// Returns null when no acknowledged response was received.
        /// </summary>
        public StepperPacket SendPacket(StepperPacket packet, int portNumber = 2)
        {
            StepperPacket receivedPacket = null;
            // Attempts repeat until one returns true or 3000 ms have passed. An attempt already
            // running is not cut short, and each read may itself wait 3000 ms, so the total can
            // run past 3000 ms.
            SpinWait.SpinUntil(()=> TrySendPacket(portNumber, packet, out receivedPacket), 3000);
            return receivedPacket;
        }

        /// <summary>
        /// Sends the packet over the serial port and reads the response; returns whether it was acknowledged
        /// </summary>
        private bool TrySendPacket(int portNumber, StepperPacket packet, out StepperPacket receivedPacket)
        {
            SerialPort port = null;
            try
            {
                // Every packet except ManualPacket is preceded by an acknowledged ManualPacket.
                // The nested send has its own retry window. The recursion ends because
                // ManualPacket skips this step.
                if (!packet.Equals(ManualPacket))
                {
                    StepperPacket result = SendPacket(ManualPacket, portNumber);
                    if (result == null || !result.IsAcknowledge())
                    {
                        Log.GetInstance().AddLogItem("Stepper", LogItem.BeltadorEvents.DGSNotConnected, $"Buffer: \r\n {result}", $"Buffer: \r\n {result}", LogLevel.Screen);
                        receivedPacket = null;
                        return false;
                    }
                    Log.GetInstance().AddLogItem("Stepper", LogItem.BeltadorEvents.DGSNotConnected, $"Buffer: \r\n {result}", $"Buffer: \r\n {result}", LogLevel.Screen);
                }
                var bytesToSend = packet.GetBytes();
                // The port name is built from the number: 2 gives "COM2", or the setting
                // StepperPortName ("/dev/ttyUSB{0}" ...) names it. The line runs at 38400
                // baud, 8 data bits, no parity, one stop bit, no handshake.
                port = new SerialPort(string.Format(ConfigurationManager.AppSettings["StepperPortName"] ?? "COM{0}", portNumber)) {
                        BaudRate = 38400,
                        DataBits = 8,
                        StopBits = StopBits.One,
                        Parity = Parity.None,
                        Handshake = Handshake.None
                };
                port.Open();
                port.ReadTimeout = 3000; //So when access for example becomes lost, it's rapidly recognized
                port.WriteTimeout = 3000; //So when access for example becomes lost, it's rapidly recognized
                // Stale bytes are dropped first, so the reply read next belongs to this request.
                port.DiscardInBuffer();
                port.DiscardOutBuffer();
                var reply = Exchange(port.BaseStream, bytesToSend);
                port.Close();
                Log.GetInstance().AddLogItem("Stepper packer read", LogItem.BeltadorEvents.DGSNotConnected, $"Buffer: \r\n {reply}", $"Buffer: \r\n {reply}", LogLevel.Screen);
                receivedPacket = reply;
                return reply.IsAcknowledge();
            }
            catch (Exception excep)
            {
                // The port is also closed on failure, so the next attempt can open it again.
                port?.Close();
                Log.GetInstance().AddLogItem("Error in PacketTransport", LogItem.BeltadorEvents.DGSNotConnected, excep.Message, excep.StackTrace, LogLevel.Screen);
                receivedPacket = null;
                return false;
            }
        }

        /// <summary>
        /// Writes the request on the port's stream and reads the reply packet from it.
        /// </summary>
        public static StepperPacket Exchange(Stream portStream, byte[] bytesToSend)
        {
            BinaryStream stream = new BinaryStream(portStream);
            //In our case, requesting is enough, since we shouldn't receive new buffers when we don't request.
            stream.Bytes(bytesToSend);
            // The reply is read as 5 header bytes (preamble, destination, source, length,
            // flags), then as many bytes as the length byte says, then one trailing checksum
            // byte. The checksum byte is consumed but not passed to the parsed packet.
            var header = stream.Bytes(5).ToList();
            var dataLen = header[3];
            var payload = stream.Bytes(dataLen);
            var checksum = stream.Byte();
            return new StepperPacket(header.Concat(payload).ToArray());
        }

        /// <summary>
        /// Layout: destination, source, payload length, flags 0x40 (acknowledge request), object,
        /// command, data. The length counts object, command and data: CheckBoot has 2 + 2 = 0x04,
        /// and the valve packets have 2 + 7 = 0x09.
        /// </summary>
        private static StepperPacket CheckBoot = new StepperPacket(0x01, 0x06, 0x04, 0x40, 0x07/*object*/, 0x41/*command*/, new byte[] { 1, 1 });
        private static StepperPacket ManualPacket = new StepperPacket(0x01, 0x06, 0x03, 0x40, 0x07, 0x09, new byte[]{ 0x01});
        private static StepperPacket Valve1 = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x04, 1, 0x00, 0x1E, 0x00, 0x40 });
        private static StepperPacket Valve2 = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x04, 1, 0x00, 0x1E, 0x00, 0x7c });
        private static StepperPacket Valve3 = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x04, 1, 0x00, 0x1E, 0x00, 0xb8 });
        private static StepperPacket ValveToAll = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x04, 1, 0x00, 0x1E, 0x00, 0xb8 });
        public static readonly StepperPacket[] ValidPackets = new []
        {
            CheckBoot,
            ManualPacket,
            Valve1,
            Valve2,
            Valve3,
            ValveToAll
        };

        public static StepperPacket Compressor1 = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x08, 1, 0x00, 0x00, 0x5e, 0x0b});
        public static StepperPacket Compressor2 = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x08, 2, 0x00, 0x00, 0x5e, 0x0b });

        private static StepperPacket ManualPacketNew = new StepperPacket(0x01, 0x06, 0x03, 0x40, 0x07, 0x2b, new byte[] { 0x10, 0xa8 });
        private static StepperPacket CancelHoming1 = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x04, 1, 0x00, 0x96, 0xff, 0xff });
        private static StepperPacket CancelHoming2 = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x04, 2, 0x00, 0x96, 0xff, 0xff });
        private static StepperPacket CancelHoming3 = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x04, 3, 0x00, 0x96, 0xff, 0xff });
        private static StepperPacket QuickHome1 = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x04, 1, 0x00, 0x96, 0xff, 0x38 });
        private static StepperPacket StepperOnePosition = new StepperPacket(0x01, 0x06, 0x09, 0x40, 0x0B, 0x0D, new byte[] { 0x00, 0x04, 0x01 });
    }
}
