/*
 * Represents a data segment whose low five bits give a sub-type. A Simple segment is a size in
 * 16-bit words followed by that many words. An ANSI extended one is a byte size, the bytes, and a
 * zero pad byte when the size is odd, keeping the segment length even.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet.Message.Segment
{
    internal class DataSegment : Segment
    {
        internal const byte TypeSymbolic = 0x4;
        

        private IEnumerable<byte> _value;
        internal IEnumerable<byte> Value
        {
            get => _value;
            // Size is derived from the current SubType, so SubType must be set before Value; with
            // no matching sub-type, Size stays as it was.
            set
            {
                _value = value;
                switch (SubType)
                {
                    case SubType.Simple:
                        // An odd byte count rounds down: 5 bytes give size 2.
                        Size = (byte)(value.Count() / 2);
                        break;
                    case SubType.AnsiExtended:
                        Size = (byte)value.Count();
                        break;
                }
            }
        }

        private byte Size { get; set; }

        internal SubType SubType
        {
            get => (SubType)(TypeFormat & 0b11111);
            // The setter ORs bits in, so it can add bits but never clear them.
            set => TypeFormat |= (byte) ((byte) value & 0b11111);
        }

        internal DataSegment() { }

        internal DataSegment(string str)
        {
            Type = TypeSymbolic;
            SubType = SubType.AnsiExtended;
            // For "Tag" this writes the type byte, size 3, the three characters and one pad byte.
            Value = Encoding.ASCII.GetBytes(str);
        }
        internal DataSegment(byte typeFormat) : base(typeFormat) { }

        internal override void Read(BinaryStream stream)
        {
            switch (SubType)
            {
                case SubType.Simple:
                    Size = stream.Byte();
                    Value = stream.Bytes(Size * 2);
                    break;
                case SubType.AnsiExtended:
                    Size = stream.Byte();
                    Value = stream.Bytes(Size);
                    if (Size % 2 == 1) stream.Byte();
                    break;
            }
        }

        internal override void Write(BinaryStream stream)
        {
            stream.Byte(TypeFormat);
            switch (SubType)
            {
                case SubType.Simple:
                    stream.Byte(Size);
                    stream.Bytes(Value.ToArray());
                    break;
                case SubType.AnsiExtended:
                    stream.Byte(Size);
                    stream.Bytes(Value.ToArray());
                    if (Size % 2 == 1) stream.Byte(0);
                    break;
            }
        }
    }
}
