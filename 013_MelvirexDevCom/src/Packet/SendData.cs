/*
 * Represents a SendRRData encapsulation whose payload is a 4-byte interface handle, a 2-byte
 * timeout and a common-format packet. It can be filled from an encapsulation already parsed or
 * from a stream, and writing builds the payload first.
 */
using System.IO;
using System.Linq;
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet.Common;
using Melvirex.DevCom.Packet.Constant;

namespace Melvirex.DevCom.Packet
{
    internal class SendData : Encapsulation
    {
        private uint InterfaceHandle { get; set; }
        internal ushort Timeout { get; set; }

        internal CommonFormat DataPacket { get; set; } = new CommonFormat();

        internal SendData()
        {
            Command = PacketCommand.SendRRData;
        }

        internal void Read(Encapsulation packet)
        {
            Command = packet.Command;
            Length = packet.Length;
            Status = packet.Status;
            SessionHandle = packet.SessionHandle;
            Context = packet.Context;
            Options = packet.Options;
            // Assigning Data replaces the copied Length with the payload's byte count.
            Data = packet.Data;

            var stream = new BinaryStream(new MemoryStream(Data.ToArray()));

            InterfaceHandle = stream.UInt();
            Timeout = stream.UShort();
            DataPacket.Read(stream);
        }

        internal override void Read(BinaryStream stream)
        {
            base.Read(stream);

            var data = new BinaryStream(new MemoryStream(Data.ToArray()));

            InterfaceHandle = data.UInt();
            Timeout = data.UShort();
            DataPacket.Read(data);
        }

        internal override void Write(BinaryStream stream)
        {
            var data = new BinaryStream(new MemoryStream());

            data.UInt(InterfaceHandle).UShort(Timeout);
            DataPacket.Write(data);

            // Data must be set before base.Write, since its setter fills the Length field that the
            // header carries.
            Data = data.Bytes();

            base.Write(stream);
        }
    }
}
