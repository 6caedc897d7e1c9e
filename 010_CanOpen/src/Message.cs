namespace CanOpen
{
    /// <summary>
    /// Which board a text command is addressed to.
    /// </summary>
    public enum Message
    {
        PcToolToAirHandler,
        PcToolToMcb,
    }
}
