/*
 * Writes and reads a 12-byte header at the start of a capture stream: a magic number, a frame
 * count and an elapsed time, each a 32-bit unsigned integer. WriteHeader can be called first with
 * the default uint.MaxValue placeholders and again once the real counts are known, because it
 * seeks to offset 0 and then returns to the caller's position. ReadHeader checks the magic and
 * rejects a header that still holds a placeholder.
 */
using System;
using System.IO;

namespace MeldeNor.Capture
{
    public static class CaptureHeader
    {
        /// <summary>
        /// Written first and checked first on read; a mismatch makes ReadHeader throw before the
        /// counts are read.
        /// </summary>
        private const uint Magic = 195936478u;

        public static void WriteHeader(BinaryWriter writer, uint frameCount = uint.MaxValue, uint elapsedTime = uint.MaxValue)
        {
            var startPosition = writer.BaseStream.Position;
            writer.BaseStream.Seek(0, SeekOrigin.Begin);
            writer.Write(Magic);
            writer.Write(frameCount);
            writer.Write(elapsedTime);
            // The position is restored only when it was nonzero, so a call made at offset 0 leaves
            // the stream just after the 12 header bytes, where the following data starts.
            if (startPosition != 0)
            {
                writer.BaseStream.Seek(startPosition, SeekOrigin.Begin);
            }
        }

        public static HeaderData ReadHeader(BinaryReader reader)
        {
            var startPosition = reader.BaseStream.Position;
            reader.BaseStream.Seek(0, SeekOrigin.Begin);
            var readMagic = reader.ReadUInt32();
            if (readMagic != Magic)
            {
                throw new ArgumentException(string.Format("Read header failed, got {0}, expected {1}", readMagic, Magic));
            }

            uint frameCount = reader.ReadUInt32();
            uint elapsedTime = reader.ReadUInt32();
            // Same rule as in WriteHeader: starting at offset 0 leaves the reader positioned after
            // the header.
            if (startPosition != 0)
            {
                reader.BaseStream.Seek(startPosition, SeekOrigin.Begin);
            }

            // This check runs after the position is restored, so this rejection leaves the reader
            // where the caller had it; a magic mismatch throws earlier, with the reader 4 bytes
            // in.
            if (frameCount == uint.MaxValue || elapsedTime == uint.MaxValue)
            {
                throw new ArgumentException("Frame count and elapsed time must NOT be equal to uint.MaxValue, this indicates that the header was never updated.");
            }

            return new HeaderData(frameCount, elapsedTime);
        }
    }

    public class HeaderData
    {
        public uint FrameCount { get; set; }
        public uint ElapsedTime { get; set; }
        public HeaderData(uint frameCount, uint elapsedTime)
        {
            FrameCount = frameCount;
            ElapsedTime = elapsedTime;
        }
    }
}
