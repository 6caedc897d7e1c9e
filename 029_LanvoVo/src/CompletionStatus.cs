namespace LanvoVo
{
    /// <summary>
    /// An enumeration that represents the completion status of a process.
    /// </summary>
    public enum CompletionStatus
    {
        Normal,
        Aborted,
        Skipped,
        Wiped
    }
}
