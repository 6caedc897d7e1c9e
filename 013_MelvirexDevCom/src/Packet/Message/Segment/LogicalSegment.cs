/*
 * Represents a logical segment. The type/format byte holds the segment type in bits 5 to 7, the
 * logical type in bits 2 to 4 and a width code in bits 0 and 1; the value follows in 1, 2 or 4
 * bytes. The static helpers build class, element, instance and attribute segments whose width is
 * fixed by the argument type.
 */
using System;
using System.Linq;
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet.Message.Segment
{
    internal class LogicalSegment : Segment
    {
        internal const byte TypeLogical = 0b001;
        internal uint Value;

        internal LogicalSegment() { }
        internal LogicalSegment(byte typeFormat) : base(typeFormat) { }

        internal LType LogicalType
        {
            get => (LType) ((TypeFormat >> 2) & 0b111);
            set => TypeFormat |= (byte) ((byte) value << 2);
        }

        internal LFormat LogicalFormat
        {
            get => (LFormat) (TypeFormat & 0b11);
            set => TypeFormat |= (byte) value;
        }

        internal override void Read(BinaryStream stream)
        {
            // When padded, a width above one byte has a pad byte before the value, so Padded must
            // be set before Read.
            if (Padded && LogicalFormat > (byte) LFormat.Byte)
                stream.Byte();

            // Reads 2 to the power of the width code bytes; for example, code 1 reads 2 bytes.
            var bytes = stream.Bytes((int) Math.Pow(2, (byte) LogicalFormat)).ToArray();
            // Resizing to four bytes fills with zeros so BitConverter.ToUInt32 can read a 1- or
            // 2-byte value; on a little-endian machine this zero-extends it.
            Array.Resize(ref bytes, 4);
            Value = BitConverter.ToUInt32(bytes, 0);
        }

        internal override void Write(BinaryStream stream)
        {
            stream.Byte(TypeFormat);
            if (Padded && LogicalFormat > (byte) LFormat.Byte)
                stream.Byte(0);

            // A width code not listed here writes no value bytes.
            switch (LogicalFormat)
            {
                case LFormat.Byte:
                    stream.Byte((byte) Value);
                    break;
                case LFormat.Short:
                    stream.UShort((ushort) Value);
                    break;
                case LFormat.Int32:
                    stream.UInt(Value);
                    break;
            }
        }

        internal static LogicalSegment Class(byte id) => new LogicalSegment()
            { LogicalFormat = LFormat.Byte, LogicalType = LType.ClassId, Type = TypeLogical, Value = id };

        internal static LogicalSegment Element(byte id) => new LogicalSegment()
            { LogicalFormat = LFormat.Byte, LogicalType = LType.MemberId, Type = TypeLogical, Value = id };

        internal static LogicalSegment Element(ushort id) => new LogicalSegment()
            { LogicalFormat = LFormat.Short, LogicalType = LType.MemberId, Type = TypeLogical, Value = id };

        internal static LogicalSegment Instance(byte id) => new LogicalSegment()
            { LogicalFormat = LFormat.Byte, LogicalType = LType.InstanceId, Type = TypeLogical, Value = id };

        internal static LogicalSegment Instance(ushort id) => new LogicalSegment()
            { LogicalFormat = LFormat.Short, LogicalType = LType.InstanceId, Type = TypeLogical, Value = id };

        internal static LogicalSegment Instance(uint id) => new LogicalSegment()
            { LogicalFormat = LFormat.Int32, LogicalType = LType.InstanceId, Type = TypeLogical, Value = id };

        internal static LogicalSegment Attribute(byte id) => new LogicalSegment()
            { LogicalFormat = LFormat.Byte, LogicalType = LType.AttributeId, Type = TypeLogical, Value = id };
    }
}
