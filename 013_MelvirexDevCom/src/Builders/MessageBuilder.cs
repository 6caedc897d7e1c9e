/*
 * Builds message-router requests that address a tag by its symbolic path, and unwraps a SendData
 * reply into a message router. Every builder goes through Build, which turns the tag's parsed
 * TagPath into a padded EPath. Only the data differs: an element count for reads, a count plus a
 * byte offset for fragmented reads, and type, count and value for writes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Melvirex.DevCom.Data;
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet;
using Melvirex.DevCom.Packet.Common;
using Melvirex.DevCom.Packet.Constant;
using Melvirex.DevCom.Packet.Message;

namespace Melvirex.DevCom.Builders
{
    /// <summary>Tag read/write requests addressed by the tag's symbolic path, and reply decoding.</summary>
    internal static class MessageBuilder
    {
        internal static MessageRouter BuildReadTag(Tag tag, ushort elements) =>
            Build(MessageService.CipReadData, tag, BitConverter.GetBytes(elements));

        /// <summary>
        /// Data is the 2-byte element count followed by the 4-byte offset.
        /// </summary>
        internal static MessageRouter BuildReadFragmentedTag(Tag tag, ushort elements, uint offset) =>
            Build(MessageService.CipReadDataFragmented, tag, BitConverter.GetBytes(elements).Concat(BitConverter.GetBytes(offset)));

        /// <summary>Data: type code, element count 1, then the value's bytes.</summary>
        internal static MessageRouter BuildWriteTag(Tag tag) =>
            Build(MessageService.CipWriteData, tag, new BinaryStream(new MemoryStream()).UShort((ushort) tag.DataType).UShort(1)
                .Bytes((IEnumerable<byte>) TagUtilities.Convert(tag.DataType, tag.Value)).Bytes());

        /// <summary>The reply carried in the unconnected data item; IncorrectData when there is none.</summary>
        internal static MessageRouter BuildFromResponse(SendData response)
        {
            var item = response.DataPacket.Items.FirstOrDefault(i => i.TypeId == CommonFormat.UnconnectedData);
            // Only the first unconnected data item is decoded. A reply without one gives a router
            // whose Status is IncorrectData, not null.
            return item == null ? new MessageRouter {Status = StatusCode.IncorrectData} : new MessageRouter(item.Length, item.Data);
        }

        private static MessageRouter Build(MessageService service, Tag tag, IEnumerable<byte> data)
        {
            var path = EPath.FromTagPath(tag.TagPath);
            path.Padded = true;
            return new MessageRouter {Service = service, Path = path, Data = data};
        }
    }
}
