/*
 * Frames a byte payload with a 16-bit length, read as the length then that many bytes and written
 * the same way.
 */
using Melvirex.DevCom.Network;
using System.Collections.Generic;
using System.Linq;

namespace Melvirex.DevCom.Packet
{
    public class BinaryEntity : SimpleBinaryEntity
    {
        internal ushort Length { get; set; }

        internal IEnumerable<byte> Data
        {
            get => _data;
            set
            {
                _data = value;
                // Length follows the byte count; the ushort cast keeps only its low 16 bits.
                Length = (ushort) _data.Count();
            }
        }

        private IEnumerable<byte> _data = new byte[0];

        internal override void Read(BinaryStream stream)
        {
            Data = stream.Bytes(Length = stream.UShort());
        }

        internal override void Write(BinaryStream stream)
        {
            stream.UShort(Length).Bytes(Data);
        }
    }
}
