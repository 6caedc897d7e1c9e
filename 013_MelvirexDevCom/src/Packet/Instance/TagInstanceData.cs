/*
 * Parses tag listing entries. An attribute list is a count followed by that many attribute
 * entries. A tag entry is a 4-byte instance ID, a 2-byte name length, the ASCII name and a 2-byte
 * symbol type, whose bits the computed properties decode.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet.Instance
{
    public class TagInstanceAttributes : SimpleBinaryEntity
    {
        public List<InstanceAttribute> Attributes { get; set; } = new List<InstanceAttribute>();

        public ushort AttributeCount { get; set; }

        internal override void Read(BinaryStream stream)
        {
            AttributeCount = stream.UShort();
            for (var i = 0; i < AttributeCount; i++)
            {
                var attribute = new InstanceAttribute();
                attribute.Read(stream);
                // Entries are appended, so reading into the same object twice keeps the earlier
                // ones.
                Attributes.Add(attribute);
            }
        }

        internal override void Write(BinaryStream stream)
        {
            stream.UShort((ushort) Attributes.Count);
            Attributes.ForEach(c =>
            {
                c.Write(stream);
            });
            
        }
    }

    public class TagInstanceData : SimpleBinaryEntity
    {
        public uint InstanceId { get; set; }
        public ushort NameLength { get; set; }
        public string Name { get; set; }
        public ushort SymbolType { get; set; }
        public TagInstanceAttributes Data { get; set; }

        internal override void Read(BinaryStream stream)
        {
            InstanceId = stream.UInt();
            NameLength = stream.UShort();
            Name = Encoding.ASCII.GetString(stream.Bytes(NameLength).ToArray());
            SymbolType = stream.UShort();
        }

        internal override void Write(BinaryStream stream)
        {
            // The written length comes from the encoded name, not from NameLength.
            var name = Encoding.ASCII.GetBytes(Name);
            stream.UInt(InstanceId)
                .UShort((ushort)name.Length)
                .Bytes(name)
                .UShort(SymbolType);
        }

        public bool IsStructure => SymbolType >> 15 == 1;

        /// <summary>
        /// Bits 13 and 14 give a dimension count from 0 to 3; for example 0x4000 gives 2.
        /// </summary>
        public ushort ArrayDimensions => (ushort)((SymbolType >> 13) & 0b11);

        /// <summary>
        /// Uses the low 12 bits, only for structures: 0x8FCE gives 0xFCE, while any value with bit
        /// 15 clear gives 0.
        /// </summary>
        public ushort TemplateId => (ushort)(IsStructure ? SymbolType & 0xFFF : 0);
    }
}
