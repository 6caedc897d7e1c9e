/*
 * Reads and writes a count-prefixed list of items: a 16-bit item count, then each item as its
 * 16-bit type id followed by the base entity's data. CommonFormat drives the loop and hands one
 * shared stream to each CommonItem in turn, so items are read and written strictly in stream
 * order.
 */
using System.Collections.Generic;
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet.Common
{
    /// <summary>Common packet format: an item count, then the items.</summary>
    internal class CommonFormat : SimpleBinaryEntity
    {
        internal const ushort NullAddress = 0x0000;
        internal const ushort UnconnectedData = 0x00B2;

        internal List<CommonItem> Items { get; set; } = new List<CommonItem>();

        internal override void Read(BinaryStream stream)
        {
            // Clearing first makes a repeated Read replace the items instead of appending to them.
            Items.Clear();
            for (int i = 0, count = stream.UShort(); i < count; i++)
            {
                var item = new CommonItem();
                item.Read(stream);
                Items.Add(item);
            }
        }

        internal override void Write(BinaryStream stream)
        {
            // The count is cast to ushort, so the list must hold at most 65535 items for the
            // prefix to match.
            stream.UShort((ushort) Items.Count);
            Items.ForEach(item => item.Write(stream));
        }
    }

    /// <summary>Common packet item: type id, then the length-prefixed data.</summary>
    internal class CommonItem : BinaryEntity
    {
        internal ushort TypeId { get; set; }

        internal override void Read(BinaryStream stream)
        {
            // TypeId is read before the base data, the same order Write uses.
            TypeId = stream.UShort();
            base.Read(stream);
        }

        internal override void Write(BinaryStream stream)
        {
            stream.UShort(TypeId);
            base.Write(stream);
        }
    }
}
