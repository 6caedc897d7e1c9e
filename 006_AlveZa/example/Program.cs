using System;
using System.Windows.Forms;
using AlveZa.Global;

namespace AlveZa.Example
{
    /// <summary>
    /// Opens LogForm on the log of this process (folder from 024's -xmlpath switch), after logging one entry of each
    /// severity. With -engine:&lt;folder&gt; the form browses that station's logs through the engine stand-in.
    /// </summary>
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            var log = Log.GetInstance();
            log.AddLogItem("Log viewer example started", LogItem.BeltadorEvents.Startup, LogLevel.Info);
            log.AddLogItem("Tracing the example", LogItem.BeltadorEvents.Checkpoint, LogLevel.Trace);
            log.AddLogItem("Debugging the example", LogItem.BeltadorEvents.Checkpoint, LogLevel.Debug);
            log.AddLogItem("Output mapping has no table", LogItem.BeltadorEvents.OutputMappingMalformed, LogLevel.Warn);
            log.AddLogItem("Database write failed", LogItem.BeltadorEvents.DatabaseWriteFailed, "Timeout expired", "at Example.Main()", LogLevel.Error);
            log.AddLogItem("Licensing failed", LogItem.BeltadorEvents.LicensingFailure, "No licence", "at Example.Main()", LogLevel.Fatal);
            log.ForceWriteLogFile();

            var form = new LogForm();
            if (Args.Mappings.ContainsKey("ENGINE"))
                form.SetAddress("http://127.0.0.1:" + new EngineStandIn.Engine(Args.Mappings["ENGINE"]).Listen(0));
            form.DisplayForm(log);
            Application.Run(form);
        }
    }
}
