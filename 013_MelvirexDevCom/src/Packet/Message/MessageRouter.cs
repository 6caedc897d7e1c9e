/*
 * Reads a reply as service, a skipped byte, status, a count of 16-bit extended status words and
 * those words, then the rest as Data. Writes service, path size in words, path and Data.
 */
using System.Collections.Generic;
using System.Linq;
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet.Common;
using Melvirex.DevCom.Packet.Constant;

namespace Melvirex.DevCom.Packet.Message
{
    internal class MessageRouter : BinaryEntity
    {
        internal MessageService Service { get; set; }
        internal StatusCode Status { get; set; }
        internal EPath Path { get; set; } = new EPath();

        internal MessageRouter() => Length = 0;
        internal MessageRouter(ushort length) => Length = length;
        internal MessageRouter(ushort length, IEnumerable<byte> data)
        {
            Length = length;
            Read(data);
        }

        internal override void Read(BinaryStream stream)
        {
            Service = (MessageService) stream.Byte();
            stream.Byte();
            Status = (StatusCode) stream.Byte();
            var extended = stream.Bytes(stream.Byte() * 2);
            // Length must hold the whole message before Read: Length 10 with one extended word
            // leaves 10 - 4 - 2 = 4 data bytes. Setting Data then resets Length to that data
            // count.
            Data = stream.Bytes(Length - 4 - extended.Count());
        }

        internal override void Write(BinaryStream stream)
        {
            var pathBytes = Path.Write().ToArray();
            stream.Byte((byte) Service)
                .Byte((byte) (pathBytes.Length / 2))
                .Bytes(pathBytes)
                .Bytes(Data);
        }
    }
}
