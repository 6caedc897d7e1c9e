namespace Melvirex.DevCom.Packet.Constant
{
    /// <summary>
    /// CIP general status (Success, FragmentedResponse = partial transfer, EmbeddedServiceError)
    /// and encapsulation status (IncorrectData, InvalidSession) codes.
    /// </summary>
    public enum StatusCode
    {
        Success = 0x00,
        IncorrectData = 0x03,
        FragmentedResponse = 0x06,
        EmbeddedServiceError = 0x1E,
        InvalidSession = 0x64
    }
}
