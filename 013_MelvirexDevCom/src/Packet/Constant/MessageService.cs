namespace Melvirex.DevCom.Packet.Constant
{
    /// <summary>CIP service codes; a reply has the request code with bit 7 set.</summary>
    public enum MessageService : byte
    {
        GetAttributesList = 0x03,
        CipMultiRequest = 0x0A,
        CipReadData = 0x4C,
        CipWriteData = 0x4D,
        CipReadDataFragmented = 0x52,
        UnconnectedSend = 0x52,
        GetInstanceAttributeList = 0x55,
        GetAttributesListReply = 0x83,
        CipMultiRequestReply = 0x8A,
        CipReadDataReply = 0xCC,
        CipWriteDataReply = 0xCD,
        CipReadDataFragmentedReply = 0xD2,
        GetInstanceAttributeListReply = 0xD5
    }
}
