/*
 * Parses a structure template: MemberCount 8-byte entries (info, type, offset), then the template
 * name, then one name per member in the same order, so MemberNames[i] describes MemberInfo[i].
 * Writing a template throws NotSupportedException.
 */
using System;
using System.Collections.Generic;
using Melvirex.DevCom.Network;

namespace Melvirex.DevCom.Packet.Instance
{
    public class TemplateMemberInfo : SimpleBinaryEntity
    {
        public ushort Info { get; set; }
        public ushort Type { get; set; }
        public uint Offset { get; set; }

        internal override void Read(BinaryStream stream)
        {
            Info = stream.UShort();
            Type = stream.UShort();
            Offset = stream.UInt();
        }

        internal override void Write(BinaryStream stream)
        {
            stream.UShort(Info).UShort(Type).UInt(Offset);
        }
    }

    public class TagTemplateData : SimpleBinaryEntity
    {
        public ushort MemberCount { get; set; }

        public List<TemplateMemberInfo> MemberInfo { get; set; } = new List<TemplateMemberInfo>();

        public List<string> MemberNames { get; set; } = new List<string>();

        /// <summary>
        /// Read takes the member count from here, not from the stream; a wrong count misaligns
        /// every later read.
        /// </summary>
        public TagTemplateData(ushort memberCount)
        {
            MemberCount = memberCount;
        }

        public string TemplateName { get; set; }

        internal override void Read(BinaryStream stream)
        {
            for (var i = 0; i < MemberCount; i++)
            {
                var member = new TemplateMemberInfo();
                member.Read(stream);
                MemberInfo.Add(member);
            }

            // Read by the stream's Ascii helper, whose framing decides where each name ends.
            TemplateName = stream.Ascii();

            for (var i = 0; i < MemberCount; i++)
            {
                MemberNames.Add(stream.Ascii());
            }
        }

        internal override void Write(BinaryStream stream)
        {
            throw new NotSupportedException();
        }
    }
}
