namespace AlveZa
{
    /// <summary>
    /// Severity of a LogItem. LogForm's severity list shows None (all), Trace, Debug, Info, Error and Fatal.
    /// </summary>
    public enum LogLevel
    {
        None = 0,
        Trace = 1,
        Debug = 2,
        Info = 3,
        Warn = 4,
        Error = 5,
        Fatal = 6,
        Maintenance = 7,
        Screen = 8,
        System = 9,
        Announcement = 10,

        // Other spellings the callers use for the same levels.
        INFO = Info,
        Information = Info,
        NORMAL = Info,
        LOG_APP_INFO = Info,
        Warning = Warn,
        ERROR = Error,
        ERR = Error,
        BeltadorDebug_SevereError = Error,
        Critical = Fatal,
        CriticalError = Fatal,
        Emergency = Fatal
    }
}
