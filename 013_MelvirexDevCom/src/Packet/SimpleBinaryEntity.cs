/*
 * Base for wire types that read and write themselves on a BinaryStream; the helpers read from a
 * byte sequence through a memory stream, or write into a new one and return its bytes.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet
{
    public abstract class SimpleBinaryEntity
    {
        internal abstract void Read(BinaryStream stream);
        internal abstract void Write(BinaryStream stream);

        internal void Read(IEnumerable<byte> val) => Read(new BinaryStream(new MemoryStream(val.ToArray())));

        internal IEnumerable<byte> Write()
        {
            var stream = new BinaryStream(new MemoryStream());
            Write(stream);
            return stream.Bytes();
        }
    }
}
