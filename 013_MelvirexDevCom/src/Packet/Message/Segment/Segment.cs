/*
 * Base for path segments: TypeFormat is the first byte on the wire, with the segment type in its
 * top three bits and subclass fields packed below. Equality needs the same runtime class,
 * type/format byte and padding, so subclass fields such as values are not compared.
 */
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet.Message.Segment
{
    internal abstract class Segment : SimpleBinaryEntity
    {
        protected Segment() { }
        /// <summary>
        /// Here the constructor argument is stored as the full type/format byte.
        /// </summary>
        protected Segment(byte typeFormat) => TypeFormat = typeFormat;

        internal bool Padded { get; set; }

        internal byte TypeFormat { get; set; }

        internal byte Type
        {
            get => (byte) (TypeFormat >> 5);
            // ORs value << 5 into the byte, so Type = 3 adds 0x60; bits already set stay set.
            set => TypeFormat |= (byte) (value << 5);
        }

        private bool Equals(Segment other)
        {
            return Padded == other.Padded && TypeFormat == other.TypeFormat;
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            return obj.GetType() == this.GetType() && Equals((Segment) obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                return (Padded.GetHashCode() * 397) ^ TypeFormat.GetHashCode();
            }
        }
    }
}
