/*
 * Keeps an in-memory list of log items for the process and saves it as XML segment files in a Log
 * folder under the configuration data path. Callers add items through the AddLogItem overloads.
 * Each item gets the next sequence number, and every 500 items the finished segment is written out
 * before the next segment begins; between those points a five-second timer keeps rewriting the
 * current segment. A thirty-minute timer deletes files whose last write is more than 30 days old,
 * and a background task started by the constructor merges the segment files of earlier runs into
 * each run's first segment. ObjSyncLock guards the list and the sequence counters, and errors
 * inside the logger go out through LogHandler, throttled, rather than back into the log.
 */
using BeltadorMessaging;
using AlveZa.Global;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Timers;
using Microsoft.VisualBasic;

namespace AlveZa
{
    /// <summary>
    /// All state belongs to the instance, so each constructed Log has its own timers, file base
    /// name and counters; GetInstance hands out one shared instance.
    /// </summary>
    public class Log
    {
        /// <summary>
        /// Shared instance, created on the first GetInstance call; instances made with new Log()
        /// elsewhere are not stored here.
        /// </summary>
        private static Log LogInstance;

        /// <summary>
        /// Folder for segment files; the constructor leaves it ending in a backslash, and writes,
        /// deletion and consolidation all read it.
        /// </summary>
        internal string LogFilePath;

        /// <summary>
        /// Fires every five seconds to rewrite the segment file currently being filled.
        /// </summary>
        private Timer WriteTimer;

        private Timer DeletionTimer;

        private object ObjSyncLock = new object(); // For global updates and sync put/gets

        private object WriteLock = new object(); // For file writes only

        private const int WriteInterval = 5000; // ms

        /// <summary>
        /// Local time taken once at construction; every segment file of this instance takes its
        /// base name from it, so one run's files differ only by segment number.
        /// </summary>
        private DateTime TimeStamp;

        /// <summary>
        /// Items per segment file, and the step between segment boundaries: segment n holds
        /// sequence numbers (n-1)*500 through n*500-1.
        /// </summary>
        private const int SegmentMax = 500;

        /// <summary>
        /// Cap on items kept in memory, and also the row count above which consolidation discards a
        /// run instead of merging it.
        /// </summary>
        private const int MaxItemCount = 10000;

        /// <summary>
        /// Highest segment number UpdateSequence accepts; the throw starts once SegmentIndex
        /// reaches 10000, after 9999 × 500 = 4,999,500 items.
        /// </summary>
        private const int SegmentIndexMax = 9999;

        /// <summary>
        /// Deletion timer interval in milliseconds: 30 × 1000 × 60 = 1,800,000.
        /// </summary>
        private const double ThirtyMinutes = 30 * 1000 * 60;

        // Contains all log information
        private LogItemList _logItemList = new LogItemList();

        /// <summary>
        /// Sequence number the next item receives; numbering starts at 0 and goes up by one for
        /// each added item.
        /// </summary>
        private int SequenceIndex = 0;

        /// <summary>
        /// One-based number of the segment being filled; it sets both the file WriteLogFile writes
        /// and the items it picks.
        /// </summary>
        private int SegmentIndex = 1;

        /// <summary>
        /// Together with _lastErrorMessage, remembers the last error passed to RaiseLogError so
        /// that repeats within a minute are dropped.
        /// </summary>
        private DateTime _lastErrorEventTime = DateTime.MinValue;

        private string _lastErrorMessage = string.Empty;

        /// <summary>
        /// Creates the shared instance on first use; that first call also starts its timers and
        /// consolidation task through the constructor.
        /// </summary>
        public static Log GetInstance()
        {
            return LogInstance ?? (LogInstance = new Log());
        }

        /// <summary>
        /// Reports whether GetInstance has created the shared instance, without creating it.
        /// </summary>
        public static bool Exists()
        {
            return (LogInstance != null) ? true : false;
        }

        /// <summary>
        /// Builds the Log folder path, creates the folder if needed, then starts both timers and
        /// the consolidation task, so background file work begins as soon as construction ends.
        /// </summary>
        public Log()
        {
            TimeStamp = DateAndTime.Now;

            LogFilePath = Configuration.ConfigurationDataPath;
            // Adds a separator before Log, so a configuration path with or without a trailing
            // backslash gives the same folder.
            if (!LogFilePath.EndsWith("\\")) { LogFilePath += "\\"; }

            LogFilePath += @"Log\";

            if (!Directory.Exists(LogFilePath))
            {
                try
                {
                    Directory.CreateDirectory(LogFilePath);
                }
                catch (Exception ex)
                {
                    // No caller can subscribe to LogHandler while the constructor is still
                    // running, so this only records the failure in the throttle state; later
                    // writes then skip, because the folder doesn't exist.
                    RaiseLogError(ex);
                }
            }

            // System.Timers timers fire on pool threads; the handlers stop and restart them so a
            // slow write or scan never overlaps the next tick.
            WriteTimer = new Timer
            {
                Interval = WriteInterval
            };
            WriteTimer.Elapsed += WriteLog;
            WriteTimer.Start();

            DeletionTimer = new Timer
            {
                Interval = ThirtyMinutes
            };
            DeletionTimer.Elapsed += DeleteOldFiles;
            DeletionTimer.Start();

            // Runs consolidation on a pool thread so the constructor returns without waiting for
            // file merges.
            new Task(ConsolidateLogs).Start();
        }

        /// <summary>
        /// Sorts the Log folder by file name. For each file whose name contains Segment_0001, it
        /// scans forward to the next such file; the files in between count as later segments of the
        /// same run and are merged into the first one when there is at least one. Any exception
        /// ends the pass silently, so a failure here never stops logging.
        /// </summary>
        private void ConsolidateLogs()
        {
            try
            {
                var squashCandidates = new List<FileInfo>();
                var directory = new DirectoryInfo(LogFilePath);
                var files = directory.GetFiles();

                // Ordinal name order is what lets the forward scan treat the files between two
                // first segments as the later segments of one run.
                Array.Sort(files, delegate(FileInfo f1, FileInfo f2) { return String.Compare(f1.Name, f2.Name, StringComparison.Ordinal); });

                for(var i = 0; i < files.Length;i++)
                {
                    if (!files[i].Name.Contains("Segment_0001")) continue;
                    squashCandidates.Add(files[i]);

                    var j = i + 1;
                    while (!files[j].Name.Contains("Segment_0001")) j++;

                    //We don't wanna squash the current segment just OS Startup Segments...
                    if(j - i > 1) ConsolidateFiles(files, i, j-1);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Merges files[start..end] into one DataSet, deleting each later file along the way, then
        /// rewrites the first file with the merged rows. Once the LOGITEM table passes 10000 rows,
        /// the remaining files are deleted unread and the first file is deleted too, so an
        /// oversized run is dropped entirely. Example: with 500-row segments, the 21st file brings
        /// the count to 10500, which sets the flag.
        /// </summary>
        private void ConsolidateFiles(FileInfo[] files, int start, int end)
        {
            var tooManyItems = false;

            var log = new DataSet();
            // ReadSchema takes the table layout from the file itself, so the later ReadXml calls
            // append rows to the same LOGITEM table.
            log.ReadXml(files[start].FullName, XmlReadMode.ReadSchema);
            for (var i = start + 1; i <= end; i++)
            {
                if(!tooManyItems) log.ReadXml(files[i].FullName, XmlReadMode.ReadSchema);
                // Each later file is deleted whether or not it was read, since its rows now exist
                // only in the merged DataSet or are being discarded.
                files[i].Delete();
                if (log.Tables["LOGITEM"].Rows.Count > MaxItemCount) tooManyItems = true;
            }

            if (!tooManyItems) log.WriteXml(files[start].FullName, XmlWriteMode.WriteSchema);
            else files[start].Delete();
        }

        /// <summary>
        /// The lock covers only the handing out of the reference; callers get the live list, which
        /// AddLogItem and UpdateSequence keep changing under ObjSyncLock.
        /// </summary>
        public LogItemList LogItems
        {
            get
            {
                lock (ObjSyncLock)
                {
                    return _logItemList;
                }
            }
        }

        /// <summary>
        /// Changing the path redirects later segment writes and deletion scans; it doesn't create
        /// the folder or move existing files.
        /// </summary>
        public string LogPath
        {
            get
            {
                return LogFilePath;
            }
            set
            {
                LogFilePath = value;
            }
        }

        /// <summary>
        /// Machine name and process name joined by a dot, such as HOST.Service; it forms part of
        /// every base file name.
        /// </summary>
        public string Component
        {
            get { return Environment.MachineName + "." + System.Diagnostics.Process.GetCurrentProcess().ProcessName; }
        }

        /// <summary>
        /// Advances the sequence after an item is added and closes the segment when its 500th item
        /// arrives. Example: in segment 1 the limit is 1*500-1 = 499, so adding the item numbered
        /// 499 raises SequenceIndex to 500; segment 1 is then written with all its items and
        /// segment 2 begins, with a limit of 999. Callers reach this method under ObjSyncLock
        /// through the public AddLogItem overloads.
        /// </summary>
        private void UpdateSequence()
        {
            SequenceIndex++;

            if (SequenceIndex > (SegmentIndex * SegmentMax) - 1)
            {
                // Writing before incrementing matters: WriteLogFile picks its items from
                // SegmentIndex, so the final write of the closing segment has to happen while that
                // segment is still current.
                WriteLogFile();

                SegmentIndex++;
            }

            // Drops the oldest items to keep at most 10000 in memory; lookups go by sequence
            // number, so removals don't shift which items a segment covers, though items of old
            // segments may be gone.
            while (_logItemList.Count > MaxItemCount)
            {
                _logItemList.RemoveAt(0);
            }

            // The throw reaches AddLogItem's catch and goes out through RaiseLogError; every later
            // segment change throws the same message again, and the throttle limits the event to
            // once a minute.
            if (SegmentIndex > SegmentIndexMax)
            {
                throw new Exception(String.Format("Loging SegmentIndexMax '{0}' exceeded.", SegmentIndexMax));
            }
        }

        /// <summary>
        /// Timer tick that rewrites the current segment file; the sender check makes it do nothing
        /// when the sender isn't a timer.
        /// </summary>
        private void WriteLog(object sender, ElapsedEventArgs e)
        {
            var timer = sender as Timer;

            if (timer == null) return;

            // Stopping first and restarting after the write, in every case, keeps ticks from
            // overlapping; a failed write is reported and the timer still restarts.
            timer.Stop();
            try
            {
                WriteLogFile();
            }
            catch (Exception ex)
            {
                RaiseLogError(ex);
            }

            timer.Start();
        }

        /// <summary>
        /// Timer tick for the cleanup pass, following the same stop, run, report and restart
        /// pattern as WriteLog.
        /// </summary>
        private void DeleteOldFiles(object sender, ElapsedEventArgs e)
        {
            var timer = sender as Timer;

            if (timer == null) return;

            timer.Stop();
            try
            {
                DeleteOldFiles();
            }
            catch (Exception ex)
            {
                RaiseLogError(ex);
            }
            timer.Start();
        }

        /// <summary>
        /// Deletes every file in the Log folder whose last write is more than 30 days old by
        /// DateDiff's day count: a count of 31 deletes the file and 30 keeps it. A file that can't
        /// be deleted is skipped and tried again on the next pass.
        /// </summary>
        private void DeleteOldFiles()
        {
            string[] fileArray = Directory.GetFiles(LogFilePath);

            foreach (string file in fileArray)
            {
                var testFile = new FileInfo(file);

                var dateDiff = DateAndTime.DateDiff(DateInterval.Day, testFile.LastWriteTime, DateTime.Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1);

                if (dateDiff <= 30) continue;
                try
                {
                    File.Delete(file);
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Writes the items of the current segment to its file. It works from the result of
        /// Functions.Clone, taken under ObjSyncLock, so building rows and writing the file don't
        /// hold up AddLogItem. The file name comes from the run's base name and SegmentIndex, so
        /// repeated calls for one segment overwrite the same file with a growing set of items.
        /// </summary>
        private void WriteLogFile()
        {
            var xmlLog = new DataSet();
            LogItemList items;

            // Monitor locks are reentrant, so this doesn't block when UpdateSequence calls in on a
            // thread that already holds ObjSyncLock.
            lock (ObjSyncLock)
            {
                items = (LogItemList)Functions.Clone(_logItemList);
            }

            var sSchema = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"LOG\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"LOGITEM\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"BeltadorEvent\" type=\"xs:int\" />              <xs:element name=\"Sequence\" type=\"xs:int\" />              <xs:element name=\"Message\" type=\"xs:string\" />              <xs:element name=\"ErrorMessage\" type=\"xs:string\" />              <xs:element name=\"StackTrace\" type=\"xs:string\" />              <xs:element name=\"LogDate\" type=\"xs:dateTime\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>";

            // The schema defines a LOG root with LOGITEM rows of six columns, matching the fields
            // copied below; WriteSchema later embeds it so ConsolidateFiles can read the files
            // back with ReadSchema.
            xmlLog.ReadXmlSchema(new StringReader(sSchema));

            // First sequence number of the current segment. Example: SegmentIndex 3 gives
            // 3*500-500 = 1000, so the rows run from item 1000 through at most 499 items after it,
            // stopping at the end of the list.
            var minIndex = SegmentIndex * SegmentMax - SegmentMax;
            var first = items.IndexOfSequence(minIndex);
            var last = first + (SegmentMax - 1);

            if (last > items.Count - 1)
            {
                last = items.Count - 1;
            }

            // first is -1 when the segment's first item isn't in the list, either because nothing
            // has been added to the segment yet or because trimming removed it; then nothing is
            // written.
            if (last == -1 || first == -1) return;

            for (var i = first; i <= last; i++)
            {
                var dr = xmlLog.Tables["LOGITEM"].NewRow();
                var item = items[i];
                dr["BeltadorEvent"] = item.BeltadorEvent;
                dr["Sequence"] = item.SequenceNumber;
                dr["Message"] = item.Message;
                dr["ErrorMessage"] = item.ErrorMessage ?? "";
                dr["StackTrace"] = item.StackTrace ?? "";
                dr["LogDate"] = item.LogDate;

                xmlLog.Tables["LOGITEM"].Rows.Add(dr);
            }
            try
            {
                // A missing folder skips the write silently; only an IOException from the write is
                // ignored, and other exceptions reach the caller, which hands them to
                // RaiseLogError for the timer and for UpdateSequence.
                if (Directory.Exists(LogFilePath))
                {
                    // Makes file writes from the timer thread, the adding thread and
                    // ForceWriteLogFile happen one at a time.
                    lock (WriteLock)
                    {
                        xmlLog.WriteXml(LogFilePath + BaseFileName() + "_Segment_" + Functions.MakeLength(SegmentIndex, 4) + ".xml", XmlWriteMode.WriteSchema);
                    }
                }
            }
            catch (IOException)
            {
                // base couldn't write file, may be locked by another engine... ignore
            }
        }

        // Returns log path portion of the filename
        public string BaseFileName()
        {
            // Uses TimeStamp rather than the current time, so every segment of this instance
            // shares one base name.
            return BaseFileNameFromDateAndComponent(TimeStamp, Component);
        }

        /// <summary>
        /// Builds Log_ followed by the component and the date parts from year to milliseconds, all
        /// joined by underscores, after one fixed substring in the component is replaced;
        /// LoggingUtility's regex reads these seven date parts back.
        /// </summary>
        public static string BaseFileNameFromDateAndComponent(DateTime dateTime, string component)
        {
            return string.Format
            (
                "Log_{0}_{1}_{2}_{3}_{4}_{5}_{6}_{7}",
                component.Replace("BeltadorDashboard", "AlveZa"), dateTime.Year,
                Functions.MakeLength(dateTime.Month, 2),
                Functions.MakeLength(dateTime.Day, 2),
                Functions.MakeLength(dateTime.Hour, 2),
                Functions.MakeLength(dateTime.Minute, 2),
                Functions.MakeLength(dateTime.Second, 2),
                Functions.MakeLength(dateTime.Millisecond, 3)
            );
        }

        // Returns log path portion of the filename
        public static string BaseFileNameFromDate(DateTime dateTime)
        {
            // Same sequence of date parts, without the Log_ prefix or the component, for callers
            // that need only the time portion.
            return string.Format
            (
                "{0}_{1}_{2}_{3}_{4}_{5}_{6}",
                dateTime.Year,
                Functions.MakeLength(dateTime.Month, 2),
                Functions.MakeLength(dateTime.Day, 2),
                Functions.MakeLength(dateTime.Hour, 2),
                Functions.MakeLength(dateTime.Minute, 2),
                Functions.MakeLength(dateTime.Second, 2),
                Functions.MakeLength(dateTime.Millisecond, 3)
            );
        }

        // Delegate for external process requests on errors
        public delegate void LogErrorEventHandler(object sender, Exception ex);

        // Public event for logging exceptions
        public event LogErrorEventHandler LogHandler;

        /// <summary>
        /// Reports errors from inside the logger to LogHandler subscribers, dropping a message
        /// identical to the last one if it arrives within a minute of it. Example: the same message
        /// at 0:00 and 0:30 raises once, and at 1:05 it raises again; a different message always
        /// raises. The throttle state is updated even when no handler is attached.
        /// </summary>
        private void RaiseLogError(Exception ex)
        {
            //this exists for exceptions that occur within Log itself, otherwise these would be written back to the Log and recursion ensues
            if (ex.Message != _lastErrorMessage || (DateTime.Now - _lastErrorEventTime).TotalMinutes > 1)
            {
                _lastErrorMessage = ex.Message;
                _lastErrorEventTime = DateTime.Now;

                if (LogHandler == null) return;

                LogHandler(this, ex);
            }
        }

        /// <summary>
        /// Every public overload builds its item inside ObjSyncLock, so reading SequenceIndex and
        /// the increment in UpdateSequence can't interleave with another thread's add.
        /// </summary>
        public void AddLogItem(string sMessage, LogItem.BeltadorEvents deEvent, string sErrorMessage, string sStackTrace, object[] oParms, LogLevel severity = LogLevel.Info)
        {
            lock (ObjSyncLock)
            {
                var item = new LogItem(SequenceIndex, deEvent, sMessage, sErrorMessage, sStackTrace, oParms, severity);
                AddLogItem(item);
            }
        }

        public void AddLogItem(string sMessage, LogItem.BeltadorEvents deEvent, string sErrorMessage, string sStackTrace, LogLevel severity = LogLevel.Info)
        {
            lock (ObjSyncLock)
            {
                var item = new LogItem(SequenceIndex, deEvent, sMessage, sErrorMessage, sStackTrace, null, severity);
                AddLogItem(item);
            }
        }

        /// <summary>
        /// Skips the item when the list already holds maxOccur or more items with exactly this
        /// message. Only retained items count, so a message trimmed from memory can be logged
        /// again, and a maxOccur of 0 always suppresses it.
        /// </summary>
        public void AddLogItem(string sMessage, LogItem.BeltadorEvents deEvent, string sErrorMessage, string sStackTrace, int maxOccur, LogLevel severity = LogLevel.Info)
        {
            lock (ObjSyncLock)
            {
                if (_logItemList.Count(logItem => logItem.Message.Equals(sMessage)) >= maxOccur) return;

                var item = new LogItem(SequenceIndex, deEvent, sMessage, sErrorMessage, sStackTrace, null, severity);
                AddLogItem(item);
            }
        }

        /// <summary>
        /// Plain-message overload; the error text and stack trace are stored as empty strings.
        /// </summary>
        public void AddLogItem(string sMessage, LogItem.BeltadorEvents deEvent, LogLevel severity = LogLevel.Info)
        {
            lock (ObjSyncLock)
            {
                var item = new LogItem(SequenceIndex, deEvent, sMessage, "", "", null, severity);
                AddLogItem(item);
            }
        }

        /// <summary>
        /// Same per-message cap as the overload with error details. An int argument binds here
        /// rather than to the long time-limit overload, since int is the exact match; pass a long
        /// to get the time-based behaviour.
        /// </summary>
        public void AddLogItem(string sMessage, LogItem.BeltadorEvents deEvent, int maxOccur, LogLevel severity = LogLevel.Info)
        {
            lock (ObjSyncLock)
            {
                if (_logItemList.Count(logItem => logItem.Message.Equals(sMessage)) >= maxOccur) return;

                var item = new LogItem(SequenceIndex, deEvent, sMessage, "", "", null, severity);
                AddLogItem(item);
            }
        }

        /// <summary>
        /// Drops the item if any retained item with the same event was logged less than limit
        /// milliseconds ago, whatever its message. Example: with a limit of 60000 and an item of
        /// this event 20 seconds old, the new one is skipped.
        /// </summary>
        public void AddLogItem(string sMessage, LogItem.BeltadorEvents deEvent, long limit, LogLevel severity = LogLevel.Info)
        {
            lock (ObjSyncLock)
            {
                if (_logItemList.Count(logItem => logItem.BeltadorEvent.Equals(deEvent) && (DateTime.Now - logItem.LogDate).TotalMilliseconds < limit) > 0)
                    return;

                var item = new LogItem(SequenceIndex, deEvent, sMessage, "", "", null, severity);
                AddLogItem(item);
            }
        }

        /// <summary>
        /// Shared tail of every overload: adds the item, then advances the sequence. UpdateSequence
        /// failures, including the segment limit, go out through RaiseLogError instead of reaching
        /// the caller.
        /// </summary>
        private void AddLogItem(LogItem item)
        {
            lock (ObjSyncLock)
            {
                _logItemList.Add(item);
            }

            try
            {
                UpdateSequence();
            }
            catch (Exception ex)
            {
                RaiseLogError(ex);
            }
        }

        /// <summary>
        /// Writes the current segment at once on the caller's thread; exceptions other than
        /// IOException propagate to that caller.
        /// </summary>
        public void ForceWriteLogFile()
        {
            WriteLogFile();
        }
    }

    #region  Log Objects

    /// <summary>
    /// List of log items with lookup by sequence number; marked serializable, like LogItem, so it
    /// can pass through serialization as a whole.
    /// </summary>
    [Serializable]
    public class LogItemList : List<LogItem>
    {
        /// <summary>
        /// Linear scan that returns the position of the first item with the given sequence number,
        /// or -1 when none matches or the list is empty.
        /// </summary>
        public virtual int IndexOfSequence(int iSequence)
        {
            for (int i = 0; i <= Count - 1; i++)
            {
                if (this[i].SequenceNumber == iSequence)
                {
                    return i;
                }
            }

            return -1;
        }
    }

    /// <summary>
    /// One log entry: event code, sequence number, texts, local creation time and severity.
    /// </summary>
    [Serializable]
    public class LogItem
    {
        private int sequenceNumber;

        private BeltadorEvents beltadorEvents;

        private string message;

        private string errorMessage;

        private string stackTrace;

        private DateTime logDate;

        private LogLevel severity;

        public int SequenceNumber
        {
            get
            {
                return sequenceNumber;
            }
            set
            {
                sequenceNumber = value;
            }
        }

        public string ErrorMessage
        {
            get
            {
                return errorMessage;
            }
            set
            {
                errorMessage = value;
            }
        }

        public string StackTrace
        {
            get
            {
                return stackTrace;
            }
            set
            {
                stackTrace = value;
            }
        }

        public BeltadorEvents BeltadorEvent
        {
            get
            {
                return beltadorEvents;
            }
            set
            {
                beltadorEvents = value;
            }
        }

        public string Message
        {
            get
            {
                return message;
            }
            set
            {
                message = value;
            }
        }

        public DateTime LogDate
        {
            get
            {
                return logDate;
            }
            set
            {
                logDate = value;
            }
        }

        public LogLevel Severity
        {
            get
            {
                return severity;
            }
            set
            {
                severity = value;
            }
        }

        /// <summary>
        /// Event codes. WriteLogFile stores them in the int-typed BeltadorEvent column, so saved
        /// files hold the numbers, and renumbering a member would change what existing files mean.
        /// </summary>
        public enum BeltadorEvents
        {
            // PLEASE don't change these values...it breaks our ability to watch the console in backwards compat.
            Startup = 0,
            LoadConfigAttempted = 1,
            LoadConfigCompleted = 2,
            LoadConfigFailed = 3,
            ListenerStartAttempted = 4,
            ListenerStartCompleted = 5,
            TimerStartsAttempted = 6,
            TimerStartsCompleted = 7,
            FTPServerStartAttempted = 8,
            FTPServerStartCompleted = 9,
            StartupOperationsCompleted = 10,
            ConnectionRequestRecieved = 11,
            ConnectionRequestAccepted = 12,
            ConnectionRequestFailed = 13,
            RequestRecieved = 14,
            RequestValidationAttempted = 15,
            RequestValidationCompleted = 16,
            RequestValidationFailed = 17,
            RequestAddedToQueue = 18,
            RequestHandleAttempted = 19,
            RequestHandleCompleted = 20,
            RequestHandleFailed = 21,
            RequestParseFailed = 22,
            RequestSatisfiedAndRemoved = 23,
            RequestUnrecognized = 24,
            CycleStartAttempted = 25,
            CycleStartCompleted = 26,
            CycleStartFailed = 27,
            CycleFinished = 28,
            CircuitStarted = 29,
            OutputMappingMalformed = 30,
            CircuitFinished = 31,
            CircuitRemovedFromActiveCycle = 32,
            CycleRemovedFromActiveCycles = 33,
            CyclesAndCircuitsProcessed = 34,
            CycleProcessError = 35,
            CircuitProcessError = 36,
            FileOperationAttempted = 37,
            FileOperationFailed = 38,
            FileOperationCompleted = 39,
            DatabaseConnectionFailed = 40,
            DatabaseWriteCompleted = 41,
            DatabaseWriteFailed = 42,
            DatabaseReadFailed = 43,
            DatabaseReadCompleted = 44,
            DatabaseRequiredTableMissing = 45,
            DatabaseTableCreateAttempted = 46,
            DatabaseTableCreateCompleted = 47,
            DatabaseTableCreateFailed = 48,
            OutputFieldParseAttempted = 49,
            OutputFieldParseCompleted = 50,
            OutputFieldParseFailed = 51,
            ResponseAttempted = 52,
            ResponseCompleted = 53,
            ResponseFailed = 54,
            TagValueAssignmentAttempted = 55,
            TagValueAssignmentCompleted = 56,
            TagValueAssignmentFailed = 57,
            PLCWriteAttempted = 58,
            PLCWriteSuccessful = 59,
            PLCWriteFailed = 60,
            PLCOpenAttempted = 61,
            PLCOpenCompleted = 62,
            PLCOpenFailed = 63,
            Checkpoint = 64,
            ManualOperationInitiated = 65,
            ManualOperationCompleted = 66,
            ManualOperationSpawnAttempted = 67,
            ManualOperationSpawnCompleted = 68,
            ManualOperationSpawnFailed = 69,
            DifferentialTagRemoved = 70,
            RecipeFieldValueAssigned = 71,
            RecipeWriteAttempted = 72,
            RecipeWriteCompleted = 73,
            RecipeWriteFailed = 74,
            RecipeConfigurationInvalid = 75,
            ScanItemValidationAttempted = 76,
            ScanItemValidationCompleted = 77,
            ScanItemValidationFailed = 78,
            ScanSubItemValueParsed = 79,
            ParseValueException = 80,
            OutputCacheProcessingFailed = 81,
            HousekeepingException = 82,
            ClientRemoved = 83,
            OutputDataWriteAttempted = 84,
            OutputDataWriteCompleted = 85,
            OutputDataWriteFailed = 86,
            EnvironmentVariableLoadFailed = 87,
            LoadPrintLayoutsAttempted = 88,
            LoadPrintLayoutsSucceeded = 89,
            LoadPrintLayoutsFailed = 90,
            LoadPrintMappingsAttempted = 91,
            LoadPrintMappingsSucceeded = 92,
            LoadPrintMappingsFailed = 93,
            PrintItemSaved = 94,
            PrintItemSaveFailed = 95,
            ModbusSerialPortOpenFailed = 96,
            ModbusReadFailed = 97,
            ModbusWriteFailed = 98,
            NotificationProcessingFailed = 99,
            OnTheFlyConfigAdjustmentAttempted = 100,
            WatchdogRuleLoadAttempted = 101,
            WatchdogRuleLoadSucceeded = 102,
            WatchdogRuleLoadFailed = 103,
            WatchdogRuleEvaluationFailed = 104,
            KeyComponentLoadFailed = 105,
            KeyComponentFileLiveUpdated = 106,
            SecuirtySesstionStartFailed = 107,
            PrintConfigurationError = 108,
            LoadScheduledTasksFailed = 109,
            LoadFileTemplatesFailed = 110,
            InficonPortOpenFailed = 111,
            InficonReadFromPortFailed = 112,
            InficonWriteToPortFailed = 113,
            InficonGeneralError = 114,
            InficonTimeoutReached = 115,
            ManualOperationTriggerInvalid = 116,
            ManualOperationTypeNotImplemented = 117,
            ManualOperationFailed = 118,
            CircuitSkipped = 119,
            DummyClientRequestProcessed = 120,
            AutoStartProcessingFailed = 121,
            AutoStartCycleStarted = 122,
            OutputFileNameTooLarge = 123,
            CommandLineLaunchFailed = 124,
            GenericLoggedError = 125,
            SecurityResponse = 126,
            SecurityFailure = 127,
            MailFailure = 128,
            MailNotice = 129,
            NotificationNotice = 130,
            NotificationFailure = 131,
            LicensingFailure = 132,
            AllClientsNotified = 133,
            CustomizationError = 134,
            CustomizationCheckpoint = 135,
            CustomizationNotice = 136,
            PluginMessage = 137,
            DSUpdateIgnoreCurrentUpdate = 138,
            DSUpdateIgnoreCurrentUpdateError = 139,
            DSUpdateIgnoreAllUpdates = 140,
            DSUpdateIgnoreAllUpdatesError = 141,
            DSUpdateRemoteConnectionError = 142,
            DSUpdateDownloadUpdatedBinaresError = 143,
            DSUpdateInfoMessage = 144,
            DSUpdateCulled = 145,
            // Events the other parts log under.
            OptionCodeEffect = 146,
            OptionCodeEffectFailed = 147,
            OptionCodeImportFailed = 148,
            OptionCodeImportTypeCAT = 149,
            OptionCodeImportTypeGeneric = 150,
            GbipCommunicationEvent = 151,
            GbipDeviceEvent = 152,
            HIPOT = 153,
            PLC_Client = 154,
            PORTS_NOT_ENUMERATED = 155,
            SYS_DEVICE_SERIAL_READ_ERROR = 156,
            CYCL = 157,
            PLUG = 158,
            SECU = 159,
            TAGS = 160,
            PLUGINMASK = 161,
            critical_error = 162,
            db_initialization = 163,
            Security = 164,
            HTTPRequest = 165,
            InternalError = 166,
            DGSNotConnected = 167,
            LOG_APP_ERROR = 168,
            LOG_APP_INFO = 169,
            ModuleMessagesInfo = 170,
            XXX_UNSPECIFIED_XXX = 171,
            Circuit = 172,
            BeltadorError = 173,
            XMLSaveFailure = 174,
            Caching = 175,
            DataAccess = 176,
            Database_Error = 177,
            Database_Validate = 178,
            DataservEngine = 179,
            OutputWriteFailed = 180,
            TableCreated = 181,
            TableCreation = 182,
            TableCreationFailed = 183
        }

        /// <summary>
        /// Stamps the item with the current local time; the sequence number is whatever the caller
        /// passes, which AddLogItem takes from SequenceIndex.
        /// </summary>
        public LogItem(int EventSequence, BeltadorEvents EventID, string EventMessage, string EventErrorMessage, string EventStackTrace, object[] EventArgs, LogLevel _severity = LogLevel.Info)
        {
            sequenceNumber = EventSequence;
            beltadorEvents = EventID;
            message = EventMessage;
            logDate = DateAndTime.Now;

            errorMessage = EventErrorMessage;

            stackTrace = EventStackTrace;

            severity = _severity;
        }
    }

    /// <summary>
    /// Helpers that recover run start times from log file names, read either from a local folder or
    /// from a remote service over HTTP.
    /// </summary>
    public static class LoggingUtility
    {
        /// <summary>
        /// Matches the shortest prefix ending in an underscore that is followed by seven numeric
        /// groups, year through milliseconds, in the layout BaseFileNameFromDate produces.
        /// </summary>
        private static Regex LogRegEx = new Regex(@".*?_(?<Year>\d{4})_(?<Month>\d{2})_(?<Day>\d{2})_(?<Hour>\d{2})_(?<Min>\d{2})_(?<Sec>\d{2})_(?<MSec>\d{3})", RegexOptions.Compiled);
        /// <summary>
        /// Returns the start time encoded in a file name, or default(DateTime) when neither way of
        /// parsing succeeds.
        /// </summary>
        public static DateTime GetOriginDateFromLogFileName(string sFileName)
        {
            var retValue =default(DateTime);
            if (LogRegEx.IsMatch(sFileName))
            {

                var match=LogRegEx.Match(sFileName);
                // Digits matched by the regex always parse, but out-of-range values such as month
                // 13 make the DateTime constructor throw here, unlike the fallback below, which
                // swallows such failures.
                retValue=new DateTime(int.Parse(match.Groups["Year"].Value),
                                          int.Parse(match.Groups["Month"].Value),
                                          int.Parse(match.Groups["Day"].Value),
                                          int.Parse(match.Groups["Hour"].Value),
                                          int.Parse(match.Groups["Min"].Value),
                                          int.Parse(match.Groups["Sec"].Value),
                                          int.Parse(match.Groups["MSec"].Value)
                );
                return retValue;
            }
            // We lop off the segment and Log_ and pass the rest as ints into the a DateTime construct which has an overload for 7 ints
            var date = Strings.Split(Regex.Replace(sFileName, "Log_.*?AlveZa.*?_", ""), "_", -1, CompareMethod.Binary);
            try
            {
                // Fallback: once the prefix is removed, the first seven underscore-separated parts
                // go through IntParse; too few parts or invalid values throw and are swallowed,
                // leaving default(DateTime).
                retValue = new DateTime(IntParse(date[0]), IntParse(date[1]), IntParse(date[2]),
                    IntParse(date[3]), IntParse(date[4]), IntParse(date[5]), IntParse(date[6]));
            }
            catch (Exception)
            {
            }
            return retValue;
        }
        #region Statics

        /// <summary>
        /// Asks the service at address for the configuration data path and returns the ObjectData
        /// text of the first response row, or null if it isn't a string. The column is requested as
        /// OBJECTDATA; DataColumnCollection falls back to a case-insensitive name match and finds
        /// ObjectData.
        /// </summary>
        public static string GetConfigurationDataPath(string address)
        {
            var path = address + @"/GETSPECIALTAG?SPECIALTAG=CONFIGURATIONDATAPATH";
            var xmlData = new DataSet();
            xmlData.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
            xmlData.ReadXml(path);
            return xmlData.Tables[0].Rows[0]["OBJECTDATA"] as string;
        }

        /// <summary>
        /// Returns the distinct run start times for the log files at path. A path starting with
        /// http is treated as a service address: the listing of its Log folder comes back as a
        /// base64 object, names are cut to the part before _Segment so each run counts once, and
        /// one file per run supplies the date. Any other path is read as a local folder, where each
        /// date is added once; names that don't parse add default(DateTime) once.
        /// </summary>
        public static List<DateTime> GetUniqueDates(string path)
        {
            var retValue = new List<DateTime>();
            if (path.StartsWith("http"))
            {
                var sPath = path + "/GETDIRECTORYINFO?PATH=" + GetConfigurationDataPath(path) + @"\Log\&TYPE=System";

                var response = new DataSet();
                response.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDor_Response\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"Response\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"OriginalRequest\" type=\"xs:string\" />              <xs:element name=\"RequestGUID\" type=\"xs:string\" />              <xs:element name=\"ResponseStatus\" type=\"xs:int\" />              <xs:element name=\"ObjectClass\" type=\"xs:string\" nillable=\"true\" />              <xs:element name=\"ObjectVersion\" type=\"xs:decimal\" nillable=\"true\" />              <xs:element name=\"ObjectData\" type=\"xs:string\" />              <xs:element name=\"ObjectCompressed\" type=\"xs:boolean\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
                response.ReadXml(sPath);
                var files = (List<FileInfo>)Functions.DeserializeFromBase64(response.Tables[0].Rows[0]["OBJECTDATA"] as string);
                var uniqueNames = new Dictionary<string, FileInfo>();
                foreach (var file in files)
                {
                    var sName = file.Name.Split(new[] { "_Segment" }, StringSplitOptions.None)[0];
                    if (!uniqueNames.ContainsKey(sName)) 
                        uniqueNames.Add(sName, file);
                }
                retValue.AddRange(uniqueNames.Values.Select(info => GetOriginDateFromLogFileName(info.Name)));
                
            }
            else
            {
                var files = Directory.GetFiles(path);
                foreach (var sFile in files)
                {
                    var date = GetOriginDateFromLogFileName(new FileInfo(sFile).Name);
                    if (!retValue.Contains(date))
                        retValue.Add(date);
                }

            }
            return retValue;
        }

        /// <summary>
        /// Turns a string of decimal digits into an int by subtracting 48, the character code of
        /// '0', from each char: "0042" gives 0, 0, 4 and then 42. It doesn't check characters or
        /// signs, and an empty string gives 0.
        /// </summary>
        private static int IntParse(string value)
        {
            var retValue = 0;
            var length = value.Length;
            var index = 0;
            while (index < length)
            {
                retValue = 10 * retValue + (value[index] - 48);
                index++;
            }
            return retValue;
        }
        #endregion
    }
    #endregion  Log Objects
}
