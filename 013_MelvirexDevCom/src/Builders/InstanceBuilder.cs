using System.Collections.Generic;
using System.IO;
using System.Linq;
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet.Constant;
using Melvirex.DevCom.Packet.Instance;
using Melvirex.DevCom.Packet.Message;
using Melvirex.DevCom.Packet.Message.Segment;

namespace Melvirex.DevCom.Builders
{
    /// <summary>Browse requests on the symbol (0x6B) and template (0x6C) classes.</summary>
    internal static class InstanceBuilder
    {
        private const byte SymbolClass = 0x6B;
        private const byte TemplateClass = 0x6C;

        /// <summary>Symbol instances from start on, each with attribute 1 (name) and 2 (symbol type); program-scoped when program is given.</summary>
        internal static MessageRouter BuildGetInstance(ushort start, string program = null)
        {
            var segments = new List<Segment>();
            if (program != null) segments.Add(new DataSegment(program));
            segments.Add(LogicalSegment.Class(SymbolClass));
            segments.Add(LogicalSegment.Instance(start));
            return new MessageRouter
            {
                Service = MessageService.GetInstanceAttributeList,
                Path = new EPath(segments) {Padded = true},
                Data = new byte[] {2, 0, 1, 0, 2, 0}
            };
        }

        /// <summary>Template attributes 4 (definition size in words), 5 (structure size), 2 (member count), 1 (handle).</summary>
        internal static MessageRouter BuildGetAttributes(ushort instance) => new MessageRouter
        {
            Service = MessageService.GetAttributesList,
            Path = TemplatePath(instance),
            Data = new TagInstanceAttributes {Attributes = new ushort[] {4, 5, 2, 1}.Select(n => new InstanceAttribute {Number = n}).ToList()}.Write()
        };

        /// <summary>Read Template: size bytes of the template definition from offset on.</summary>
        internal static MessageRouter BuildGetTemplate(ushort instance, ushort size, uint offset) => new MessageRouter
        {
            Service = MessageService.CipReadData,
            Path = TemplatePath(instance),
            Data = new BinaryStream(new MemoryStream()).UInt(offset).UShort(size).Bytes()
        };

        private static EPath TemplatePath(ushort instance) =>
            new EPath(LogicalSegment.Class(TemplateClass), LogicalSegment.Instance(instance)) {Padded = true};
    }
}
