/*
 * Extended symbol formats, each a 3-bit code shifted into a byte's top three bits.
 */
namespace Melvirex.DevCom.Packet.Message.Segment
{
    internal enum ExtendedFormat
    {
        SymbolType = 0x05 << 5,
        DoubleByte = 0x06 << 5,
        TripleByte = 0x07 << 5
    }
}
