/*
 * Parses an attribute as number, status and value (4 bytes for numbers 4 and up, else 2 bytes);
 * writing emits only the 2-byte number.
 */
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet.Instance
{
    public class InstanceAttribute : SimpleBinaryEntity
    {
        public ushort Number { get; set; }
        public ushort Status { get; set; }
        public object Value { get; set; }

        internal override void Read(BinaryStream stream)
        {
            Number = stream.UShort();
            Status = stream.UShort();
            Value = Number >= 4 ? stream.UInt() : stream.UShort();
        }

        internal override void Write(BinaryStream stream) => stream.UShort(Number);
    }
}
