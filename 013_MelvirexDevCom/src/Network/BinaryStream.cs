using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace Melvirex.DevCom.Network
{
    /// <summary>
    /// Little-endian reader/writer over a stream. Reads wait for the count asked for and return
    /// fewer bytes only when the stream ends; writes return the stream so calls chain.
    /// </summary>
    public class BinaryStream
    {
        private readonly Stream _stream;

        public BinaryStream(Stream stream) => _stream = stream;

        public IEnumerable<byte> Bytes(int count)
        {
            var bytes = new byte[count];
            int read = 0, n;
            while (read < count && (n = _stream.Read(bytes, read, count - read)) > 0)
                read += n;
            if (read < count) Array.Resize(ref bytes, read);
            return bytes;
        }

        public BinaryStream Bytes(IEnumerable<byte> bytes)
        {
            var array = bytes?.ToArray() ?? new byte[0];
            _stream.Write(array, 0, array.Length);
            return this;
        }

        /// <summary>Everything written to the underlying memory stream.</summary>
        public IEnumerable<byte> Bytes() => ((MemoryStream) _stream).ToArray();

        public byte Byte() => Bytes(1).First();
        public BinaryStream Byte(byte value) => Bytes(new[] {value});

        public ushort UShort() => BitConverter.ToUInt16(Bytes(2).ToArray(), 0);
        public BinaryStream UShort(ushort value) => Bytes(BitConverter.GetBytes(value));

        public uint UInt() => BitConverter.ToUInt32(Bytes(4).ToArray(), 0);
        public BinaryStream UInt(uint value) => Bytes(BitConverter.GetBytes(value));

        public long Available() => _stream.Length - _stream.Position;

        /// <summary>A zero-terminated ASCII string (the terminator is consumed, not returned).</summary>
        public string Ascii()
        {
            var bytes = new List<byte>();
            int b;
            while ((b = _stream.ReadByte()) > 0) bytes.Add((byte) b);
            return Encoding.ASCII.GetString(bytes.ToArray());
        }
    }
}
