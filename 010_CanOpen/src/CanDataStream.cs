namespace CanOpen
{
    /// <summary>
    /// The link to the boards: sends one text command to a target and reads back its reply. The
    /// device link (CAN adapter) implements it.
    /// </summary>
    public abstract class CanDataStream
    {
        public abstract bool SendCommand(string command, Message messageId);

        public abstract string ReadCommandResponse();
    }
}
