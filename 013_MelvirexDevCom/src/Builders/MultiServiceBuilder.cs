/*
 * Packs many tag reads or writes into as few Multiple Service Packet requests as the size limit
 * allows. Each tag's request is serialized and paired with the size its reply is expected to have.
 * Build collects them greedily and starts a new packet when either the request side or the reply
 * side would pass MaxSize. BuildPacket then lays out the count, the offset table and the requests.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Melvirex.DevCom.Data;
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet.Constant;
using Melvirex.DevCom.Packet.Message;
using Melvirex.DevCom.Packet.Message.Segment;

namespace Melvirex.DevCom.Builders
{
    /// <summary>
    /// Multiple Service Packet requests (message router, class 2 instance 1): a count, the offset of
    /// each embedded request from the count, then the requests. Tags are split over as many packets
    /// as keep each request and its reply within one unconnected message.
    /// </summary>
    internal static class MultiServiceBuilder
    {
        /// <summary>
        /// Byte limit that applies both to a packet's request data and to its expected reply data.
        /// </summary>
        private const int MaxSize = 480;

        /// <summary>
        /// Each read reply is estimated at 6 bytes plus one value of the tag's type, e.g. 10 for a
        /// Real.
        /// </summary>
        internal static IEnumerable<MessageRouter> BuildMultiReadTagServices(IList<Tag> tags) =>
            Build(tags.Select(tag => MessageBuilder.BuildReadTag(tag, 1)), tags.Select(tag => 6 + tag.DataType.Size()));

        /// <summary>
        /// A write reply carries no value, so each one is estimated at 4 bytes.
        /// </summary>
        internal static IEnumerable<MessageRouter> BuildMultiWriteTagServices(IEnumerable<Tag> tags) =>
            Build(tags.Select(MessageBuilder.BuildWriteTag), tags.Select(tag => 4));

        private static IEnumerable<MessageRouter> Build(IEnumerable<MessageRouter> requests, IEnumerable<int> replySizes)
        {
            var batch = new List<byte[]>();
            // Both totals start at 2 for the count field, and each request adds its own bytes plus
            // 2 for its offset entry.
            int requestSize = 2, replySize = 2;
            foreach (var pair in requests.Zip(replySizes, (request, reply) => new {Request = request.Write().ToArray(), Reply = reply}))
            {
                // Because of the batch.Count check, a single request larger than MaxSize still
                // gets a packet of its own instead of being dropped.
                if (batch.Count > 0 && (requestSize + pair.Request.Length + 2 > MaxSize || replySize + pair.Reply + 2 > MaxSize))
                {
                    yield return BuildPacket(batch);
                    batch = new List<byte[]>();
                    requestSize = replySize = 2;
                }

                batch.Add(pair.Request);
                requestSize += pair.Request.Length + 2;
                replySize += pair.Reply + 2;
            }

            if (batch.Count > 0) yield return BuildPacket(batch);
        }

        private static MessageRouter BuildPacket(List<byte[]> requests)
        {
            var data = new BinaryStream(new MemoryStream()).UShort((ushort) requests.Count);
            // Offsets are counted from the start of the count field. With 3 requests, the first
            // starts at 2 + 2*3 = 8, after the count and three offset entries.
            var offset = 2 + 2 * requests.Count;
            foreach (var request in requests)
            {
                data.UShort((ushort) offset);
                offset += request.Length;
            }

            requests.ForEach(request => data.Bytes(request));
            return new MessageRouter
            {
                Service = MessageService.CipMultiRequest,
                Path = new EPath(LogicalSegment.Class(0x02), LogicalSegment.Instance((byte) 0x01)) {Padded = true},
                Data = data.Bytes()
            };
        }
    }
}
