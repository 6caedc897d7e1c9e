// Stand-in for lz4net's LZ4Stream (not served by the registry): the members 024_AlveZa calls
// (Functions.Compress/Decompress), over K4os.Compression.LZ4. Each block is written as a 4-byte
// little-endian length followed by that many bytes pickled by K4os' LZ4Pickler.
using System;
using System.IO;
using K4os.Compression.LZ4;

namespace LZ4
{
    public enum LZ4StreamMode { Compress, Decompress }

    /// <summary>
    /// Only None exists in this stub. lz4net also defines flags such as InteractiveRead,
    /// HighCompression and IsolateInnerStream.
    /// </summary>
    [Flags]
    public enum LZ4StreamFlags { None = 0 }

    public class LZ4Stream : Stream
    {
        private readonly Stream inner;
        private readonly LZ4StreamMode mode;
        private readonly int blockSize;
        private byte[] buffer;
        private int bufferLength;
        private int bufferOffset;

        public LZ4Stream(Stream innerStream, LZ4StreamMode compressionMode, LZ4StreamFlags compressionFlags = LZ4StreamFlags.None, int blockSize = 1024 * 1024)
        {
            inner = innerStream;
            mode = compressionMode;
            this.blockSize = blockSize;
            buffer = mode == LZ4StreamMode.Compress ? new byte[blockSize] : new byte[0];
        }

        public override bool CanRead => mode == LZ4StreamMode.Decompress;
        public override bool CanWrite => mode == LZ4StreamMode.Compress;
        public override bool CanSeek => false;
        public override long Length => throw new NotSupportedException();
        public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
        public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
        public override void SetLength(long value) => throw new NotSupportedException();

        public override void Write(byte[] data, int offset, int count)
        {
            if (!CanWrite) throw new NotSupportedException();
            while (count > 0)
            {
                int n = Math.Min(count, blockSize - bufferLength);
                Buffer.BlockCopy(data, offset, buffer, bufferLength, n);
                bufferLength += n; offset += n; count -= n;
                if (bufferLength == blockSize) WriteBlock();
            }
        }

        private void WriteBlock()
        {
            if (bufferLength == 0) return;
            byte[] packed = LZ4Pickler.Pickle(buffer, 0, bufferLength);
            inner.Write(BitConverter.GetBytes(packed.Length), 0, 4);
            inner.Write(packed, 0, packed.Length);
            bufferLength = 0;
        }

        public override void Flush()
        {
            if (CanWrite) WriteBlock();
            inner.Flush();
        }

        public override int Read(byte[] data, int offset, int count)
        {
            if (!CanRead) throw new NotSupportedException();
            if (bufferOffset == bufferLength && !ReadBlock()) return 0;
            int n = Math.Min(count, bufferLength - bufferOffset);
            Buffer.BlockCopy(buffer, bufferOffset, data, offset, n);
            bufferOffset += n;
            return n;
        }

        private bool ReadBlock()
        {
            byte[] header = ReadExactly(4);
            if (header == null) return false;
            byte[] packed = ReadExactly(BitConverter.ToInt32(header, 0));
            if (packed == null) throw new EndOfStreamException("Truncated LZ4 block.");
            buffer = LZ4Pickler.Unpickle(packed);
            bufferLength = buffer.Length;
            bufferOffset = 0;
            return true;
        }

        private byte[] ReadExactly(int count)
        {
            byte[] result = new byte[count];
            int read = 0;
            while (read < count)
            {
                int n = inner.Read(result, read, count - read);
                if (n == 0) return null;
                read += n;
            }
            return result;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (CanWrite) WriteBlock();
                // The inner stream is always disposed here, whereas lz4net keeps it open when
                // IsolateInnerStream is set.
                inner.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
