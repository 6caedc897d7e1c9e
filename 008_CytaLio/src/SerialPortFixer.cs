namespace CytaLio
{
    /// <summary>
    /// Run before a serial port is opened and after it is closed. The Windows serial driver can keep
    /// a port failing after a line error until its abort-on-error state is cleared; the program runs
    /// under Mono, whose ports keep no such state, so there is nothing to clear.
    /// </summary>
    internal static class SerialPortFixer
    {
        internal static void Execute(string portName)
        {
        }
    }
}
