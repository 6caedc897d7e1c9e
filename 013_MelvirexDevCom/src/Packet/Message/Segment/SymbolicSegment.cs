/*
 * Represents a symbolic segment. The low five bits of the type/format byte give a symbol length,
 * and when it is nonzero that many ASCII characters follow. When it is zero an info byte follows,
 * whose top three bits pick an extended format and whose low five bits give a size. The extended
 * getters return 0 whenever the symbol length is nonzero.
 */
using System.Linq;
using System.Text;
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet.Message.Segment
{
    internal class SymbolicSegment : Segment
    {
        internal const byte TypeSymbolic = 0x3;

        private byte SymbolSize
        {
            get => (byte) (TypeFormat & 0b11111);
            set => TypeFormat |= (byte) (value & 0b11111);
        }

        private byte ExtendedInfo { get; set; }

        private byte ExtendedSize
        {
            get => SymbolSize == 0 ? (byte) (ExtendedInfo & 0b11111) : (byte) 0;
            set => ExtendedInfo |= (byte) (value & 0b11111);
        }

        private ExtendedFormat ExtendedFormat
        {
            // The shift binds before &, so the mask is 0xE0: info byte 0xC3 gives DoubleByte with
            // size 3.
            get => SymbolSize == 0 ? (ExtendedFormat) (ExtendedInfo & 0b111 << 5) : 0;
            set => ExtendedInfo |= (byte) ((byte) value & 0b111 << 5);
        }

        internal string Characters { get; set; }

        internal SymbolicSegment() { }

        internal SymbolicSegment(byte typeFormat) : base(typeFormat) { }

        internal override void Read(BinaryStream stream)
        {
            if (SymbolSize > 0)
            {
                Characters = Encoding.ASCII.GetString(stream.Bytes(SymbolSize).ToArray());
                return;
            }

            // Extended Segment
            ExtendedInfo = stream.Byte();

            switch (ExtendedFormat)
            {
                case ExtendedFormat.DoubleByte:
                    Characters = Encoding.ASCII.GetString(stream.Bytes(ExtendedSize).ToArray());
                    break;

                case ExtendedFormat.TripleByte:
                    Characters = Encoding.ASCII.GetString(stream.Bytes(ExtendedSize).ToArray());
                    break;

                case ExtendedFormat.SymbolType:
                    // Size codes 6, 7 and 8 read 2, 4 and 8 bytes; any other code leaves
                    // Characters unchanged.
                    switch (ExtendedSize)
                    {
                        case 6:
                            Characters = Encoding.ASCII.GetString(stream.Bytes(2).ToArray());
                            break;
                        case 7:
                            Characters = Encoding.ASCII.GetString(stream.Bytes(4).ToArray());
                            break;
                        case 8:
                            Characters = Encoding.ASCII.GetString(stream.Bytes(8).ToArray());
                            break;
                    }

                    break;
            }
        }

        internal override void Write(BinaryStream stream)
        {
            stream.Byte(TypeFormat);
            // A size byte goes before the characters only when an extended size is known, which
            // needs a zero symbol length.
            if (ExtendedSize > 0)
            {
                stream.Byte(ExtendedSize);
                stream.Bytes(Encoding.ASCII.GetBytes(Characters));
                return;
            }

            stream.Bytes(Encoding.ASCII.GetBytes(Characters));
        }
    }
}
