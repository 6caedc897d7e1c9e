/*
 * Encapsulation command codes held as 16-bit values: two for the session and SendRRData.
 */
namespace Melvirex.DevCom.Packet.Constant
{
    /// <summary>Encapsulation commands.</summary>
    public enum PacketCommand : ushort
    {
        RegisterSession = 0x65,
        UnregisterSession = 0x66,
        SendRRData = 0x6F
    }
}
