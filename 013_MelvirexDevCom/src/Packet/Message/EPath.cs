/*
 * Holds an ordered list of path segments and writes them back to back, first copying its Padded
 * flag onto each one. FromTagPath turns a parsed tag path into segments: names become ANSI data
 * segments, array indices become element segments sized to the index, and bit indices add nothing.
 * Equality needs the same segment sequence and padding.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Melvirex.DevCom.Data.Path;
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet.Message.Segment;

namespace Melvirex.DevCom.Packet.Message
{
    internal class EPath : SimpleBinaryEntity
    {
        private IEnumerable<Segment.Segment> Segments { get; set; }
        internal bool Padded { get; set; }

        internal EPath(IEnumerable<Segment.Segment> args) => Segments = args;
        internal EPath(params Segment.Segment[] args) => Segments = args;

        internal override void Read(BinaryStream stream) => throw new NotSupportedException();

        internal override void Write(BinaryStream stream)
        {
            foreach (var segment in Segments)
            {
                // This changes the segment objects themselves, so a segment shared with another
                // path keeps the last flag written.
                segment.Padded = Padded;
                segment.Write(stream);
            }
        }

        internal static EPath FromTagPath(TagPath path)
        {
            var result = new List<Segment.Segment>();
            foreach (var s in path.Segments)
            {
                switch (s.SegmentType)
                {
                    case PathSegmentType.Program:
                    case PathSegmentType.Element:
                        result.Add(new DataSegment(s.Value as string));
                        break;

                    
                    case PathSegmentType.ArrayIndex:
                        var index = (int) s.Value;
                        // Indices 0 to 255 use the 1-byte form and 256 to 65535 the 2-byte form
                        // (300 becomes a ushort element); a negative index or one above 65535
                        // makes Convert throw OverflowException.
                        result.Add(index < 256
                            ? LogicalSegment.Element(Convert.ToByte(s.Value))
                            : LogicalSegment.Element(Convert.ToUInt16(s.Value)));
                        break;
                    
                    case PathSegmentType.BitIndex:
                        break;
                }
            }

            return new EPath()
            {
                Segments = result
            };
        }

        private bool Equals(EPath other)
        {
            // Segments compare only by runtime type, type/format byte and padding.
            return Segments.SequenceEqual(other.Segments) && Padded == other.Padded;
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            return obj.GetType() == this.GetType() && Equals((EPath) obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                return (Segments.GetHashCode() * 397) ^ Padded.GetHashCode();
            }
        }
    }
}
