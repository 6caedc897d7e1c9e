/*
 * Represents a port segment. Bit 4 of the type/format byte marks an extended link address, and the
 * low four bits hold the port, where 15 means a 16-bit extended port follows. Read and Write use
 * one order: link length when extended, extended port, link address, then a pad byte after an
 * odd-length extended address.
 */
using System.Collections.Generic;
using System.Linq;
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet.Message.Segment
{
    internal class PortSegment : Segment
    {
        internal const byte TypePort = 0;
        
        private byte LinkAddressLength { get; set; }
        internal IEnumerable<byte> LinkAddress { get; set; } = new byte[0];
        internal ushort ExtendedPortIdentifier { get; set; }

        internal PortSegment() { }

        internal PortSegment(byte typeFormat) : base(typeFormat) { }

        internal bool ExtendedAddress
        {
            // True only when bits 5 to 7 are zero, as for port type 0: 0x12 gives true.
            get => TypeFormat >> 4 == 1;
            set => TypeFormat |= (byte) ((value ? 1 : 0) << 4);
        }

        internal byte PortIdentifier
        {
            get => (byte) (TypeFormat & 0b1111);
            // The setters OR bits in and cannot clear them.
            set => TypeFormat |= (byte) (value & 0b1111);
        }

        internal override void Read(BinaryStream stream)
        {
            // Read Link Length
            if (ExtendedAddress)
                LinkAddressLength = stream.Byte();
            // Read Extended Identifier
            if (PortIdentifier == 0b1111)
                ExtendedPortIdentifier = stream.UShort();

            // Without the extended flag the link address is exactly one byte.
            LinkAddress = ExtendedAddress ? stream.Bytes(LinkAddressLength) : new[] {stream.Byte()};
            // An odd-length extended address is followed by a pad byte for word alignment.
            if (ExtendedAddress && LinkAddressLength % 2 == 1) stream.Byte();
        }

        internal override void Write(BinaryStream stream)
        {
            stream.Byte(TypeFormat);
            var extended = ExtendedAddress;
            // LinkAddressLength is set from LinkAddress, so it agrees with the bytes
            // written.
            if (extended) stream.Byte(LinkAddressLength = (byte) (LinkAddress?.Count() ?? 0));
            if (PortIdentifier == 0b1111) stream.UShort(ExtendedPortIdentifier);

            stream.Bytes(LinkAddress?.ToArray());
            if (extended && LinkAddress?.Count() % 2 == 1) stream.Byte(0);
        }
    }
}
