using System.IO;
using System.Linq;
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet;
using Melvirex.DevCom.Packet.Common;
using Melvirex.DevCom.Packet.Constant;
using Melvirex.DevCom.Packet.Message;
using Melvirex.DevCom.Packet.Message.Segment;

namespace Melvirex.DevCom.Builders
{
    internal static class EncapsulationBuilder
    {
        /// <summary>
        /// SendRRData carrying the request inside an Unconnected Send to the connection manager
        /// (class 6, instance 1), routed to the controller in backplane port 1, slot 0. timeout is in
        /// milliseconds.
        /// </summary>
        internal static SendData BuildUnconnectedSendRequest(MessageRouter router, int timeout)
        {
            var request = router.Write().ToArray();
            var route = new PortSegment {PortIdentifier = 1, LinkAddress = new byte[] {0}}.Write().ToArray();
            // Timeout = 2^tick ms times the tick count, which has to fit in a byte.
            byte tick = 0;
            while (timeout >> tick > 255) tick++;

            var data = new BinaryStream(new MemoryStream());
            data.Byte(tick).Byte((byte) (timeout >> tick)).UShort((ushort) request.Length).Bytes(request);
            if (request.Length % 2 == 1) data.Byte(0);
            data.Byte((byte) (route.Length / 2)).Byte(0).Bytes(route);

            var send = new MessageRouter
            {
                Service = MessageService.UnconnectedSend,
                Path = new EPath(LogicalSegment.Class(0x06), LogicalSegment.Instance((byte) 0x01)) {Padded = true},
                Data = data.Bytes()
            };
            var packet = new SendData();
            packet.DataPacket.Items.Add(new CommonItem {TypeId = CommonFormat.NullAddress});
            packet.DataPacket.Items.Add(new CommonItem {TypeId = CommonFormat.UnconnectedData, Data = send.Write()});
            return packet;
        }
    }
}
