namespace Melvirex.DevCom.Packet.Message.Segment
{
    /// <summary>Logical segment type (bits 2-4 of the segment byte).</summary>
    internal enum LType : byte
    {
        ClassId = 0,
        InstanceId = 1,
        MemberId = 2,
        AttributeId = 4
    }

    /// <summary>Logical segment value format (bits 0-1): 1, 2 or 4 bytes.</summary>
    internal enum LFormat : byte
    {
        Byte = 0,
        Short = 1,
        Int32 = 2
    }

    /// <summary>Data segment subtype (low five bits of the segment byte).</summary>
    internal enum SubType : byte
    {
        Simple = 0x00,
        AnsiExtended = 0x11
    }
}
