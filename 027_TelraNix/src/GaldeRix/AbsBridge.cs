/*
 * Drives a diagnostic session with a module over an RP1210 CAN adapter and mirrors its state into
 * tags. OpenConnection loads the adapter library through Tools, connects a client, opens all
 * filters, sends the enter-diagnostic message and then starts StartRead on a background task.
 * StartRead holds openLock while it polls for frames, raises OnMessageReceived for each one,
 * publishes the time between polling passes, sends queued messages through CheckWrite, and sends a
 * tester-present heartbeat after 18 passes in a row without a write. ExitDiagnosticMode ends the
 * session and releases the library, and ErrorReceived keeps a three-deep error history in tags.
 * Tags, WriteSpecificTag and BeltadorLog must be set before any of these run.
 */
using AlveZa;
using AlveZa.Components.Communications;
using AlveZa.Components.Tags;
using BeltadorMessaging;
using System;
using System.Linq;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;

namespace TelraNix.GaldeRix
{
	public static class AbsBridge
	{
		/// <summary>
		/// Full tag name whose numeric value selects the stored message that CheckWrite sends; zero
		/// means nothing is pending.
		/// </summary>
		public static string CommandTag { get; set; }

        /// <summary>
        /// Tag name that receives the value 2 when connecting, a heartbeat or a write fails.
        /// </summary>
        public static string ResultTag { get; set; }

		/// <summary>
		/// True while the read loop should keep polling; StartRead sets it from its first read and
		/// clears it on exit, and ExitDiagnosticMode clears it to stop the loop.
		/// </summary>
		public static bool Open { get; set; } = false;

        /// <summary>
        /// Marks the start of the current polling pass; StartRead reports the milliseconds since
        /// then to the TimeSinceResponse tag and then resets it.
        /// </summary>
        public static DateTime LastReadTime { get; set; } = DateTime.Now;

        /// <summary>
        /// Client ID returned by RP1210_ClientConnect and used for every send and read;
        /// Tools.FreeLibraryAndFunctions also reads it, and ExitDiagnosticMode resets it to 0.
        /// </summary>
        public static short CachedUID { get; set; } 

        /// <summary>
        /// Raised on the read task with a null sender, once per frame read; handlers run on that
        /// task and delay the next read.
        /// </summary>
        public static event EventHandler<AbsResponseArgs> OnMessageReceived;

        public static TagList Tags { get; set; } 

        /// <summary>
        /// Pushes one changed tag out; every tag write in this class goes through it, so it must be
        /// set before connecting.
        /// </summary>
        public static Func<Tag, int> WriteSpecificTag { get; set; }

        /// <summary>
        /// Held by the read loop for its whole life and by ExitDiagnosticMode while it frees the
        /// library, so releasing the library from another thread waits until the read loop leaves
        /// its locked section.
        /// </summary>
        private static object openLock = new object();

        public static Log BeltadorLog { get; set; }

        /// <summary>
        /// Stops a second read task from starting; it is checked before taking the lock and is
        /// reset in StartRead's finally block.
        /// </summary>
        private static bool Reading = false;

        private static void Log(string message)
        {
            BeltadorLog.AddLogItem("[AbsBridge]: " + message, LogItem.BeltadorEvents.ModuleMessagesInfo, LogLevel.Information);
        }

        /// <summary>
        /// Returns true once the enter-diagnostic message is sent and the read task is launched;
        /// Open only becomes true later, inside StartRead. Returns false with ResultTag set to 2,
        /// when that tag exists, if filter setup or the message fails, and returns false without
        /// touching any tags if something throws.
        /// </summary>
        public static bool OpenConnection()
        {
            try
            {
                Open = false;
                // A load failure shows an error message instead of throwing; if no delegates were
                // ever bound, the connect call below throws and the method returns false.
                Tools.OpenConnection();

                // Find UID
                CachedUID = Tools.pRP1210_ClientConnect.Invoke(IntPtr.Zero, 1, new System.Text.StringBuilder("CAN"), 0, 0, 0);
                Log($"Obtained UID: {CachedUID}");

                // Sends command number RP1210_Set_All_Filters_States_to_Pass with an empty
                // 250-character buffer; a return value of 0 is treated as success.
                short setupSuccess = Tools.pRP1210_SendCommand.Invoke(Tools.RP1210_Set_All_Filters_States_to_Pass, CachedUID, new System.Text.StringBuilder(250), 0);

                Log($"Filter states returned: {setupSuccess}");

                if (setupSuccess == 0)
                {
                    // SendAwaitedMessage also records the command byte in Tools.LastCommand, which
                    // ErrorReceived later stores.
                    if (Tools.SendAwaitedMessage(CachedUID, Tools.GetBytesFromString(Tools.ENTER_DIAGNOSTIC)))
                    {

                        // The task is not awaited, so true means only that reading was started,
                        // not that the first read succeeded.
                        _ = Task.Run(() => StartRead());
                        Log($"Reading Started!");
                        return true;
                    }
                }

                Log($"Failed to start reading: {setupSuccess}");
                Open = false;

                var resultTag = Tags.Tag(ResultTag);

                if (resultTag != null)
                {
                    resultTag.Value = 2;
                    WriteSpecificTag(resultTag);
                }



            }
            catch (Exception e)
            {

            }

            return false;
        }

        /// <summary>
        /// Records an error code with the last sent command byte and the local time in the
        /// BELTADORTAGS group, keeping the three newest entries with slot 0 as the newest. Any
        /// exception, such as a missing group, is swallowed.
        /// </summary>
        public static void ErrorReceived(int reason)
        {
            try
            {
                int cmd = Tools.LastCommand;
                DateTime now = DateTime.Now;
                TagGroup tags = Tags.TagGroups["BELTADORTAGS"];
                for (int i = 0; i < 3; i++)
                {
                    // Creates all three tags of each missing slot, testing only the code tag, so
                    // the shifting below finds every slot.
                    if (tags.Tags.Get($"NORDEVEX_ERR_CODE_{i}") == null)
                    {
                        tags.Tags.Add(new Tag($"NORDEVEX_ERR_CODE_{i}", "BELTADORTAGS", "", Tag.Tag_Type.Raw, 0, null, null));
                        tags.Tags.Add(new Tag($"NORDEVEX_ERR_COMMAND_{i}", "BELTADORTAGS", "", Tag.Tag_Type.Raw, 0, null, null));
                        tags.Tags.Add(new Tag($"NORDEVEX_ERR_TIME_{i}", "BELTADORTAGS", "", Tag.Tag_Type.Raw, 0, null, null));
                    }
                }

                // Shifts from the oldest end so that nothing is overwritten before it is copied:
                // slot 1 moves to 2, then slot 0 moves to 1, and the old slot 2 is dropped. With
                // codes 5, 7 and 9 in slots 0 to 2 and reason 3, the result is 3, 5, 7.
                for (int k = 1; k >= 0; k--)
                {
                    tags.Tags.Get($"NORDEVEX_ERR_CODE_{k + 1}").Value = tags.Tags.Get($"NORDEVEX_ERR_CODE_{k}").Value;
                    tags.Tags.Get($"NORDEVEX_ERR_COMMAND_{k + 1}").Value = tags.Tags.Get($"NORDEVEX_ERR_COMMAND_{k}").Value;
                    tags.Tags.Get($"NORDEVEX_ERR_TIME_{k + 1}").Value = tags.Tags.Get($"NORDEVEX_ERR_TIME_{k}").Value;
                }
                tags.Tags.Get("NORDEVEX_ERR_CODE_0").Value = reason;
                tags.Tags.Get("NORDEVEX_ERR_COMMAND_0").Value = cmd;
                tags.Tags.Get("NORDEVEX_ERR_TIME_0").Value = now.ToLongTimeString();
            }
            catch
            {

            }
        }

        /// <summary>
        /// On .NET Framework this lets the catch below also handle corrupted-state exceptions, such
        /// as access violations raised by the native read calls.
        /// </summary>
        [HandleProcessCorruptedStateExceptions]
        private static void StartRead()
        {

            Log("Entered the Read Task");
            bool restart = false;
            try
            {
                // A call made while another read task is running returns at once.
                if (Reading) return;

                lock (openLock)
                {
                    Reading = true;
                    // Reused for every read; each event gets its own copy through ToArray, so
                    // handlers may keep the array.
                    var bytes = new byte[20];


                    // A first read that returns a positive length marks the session open; zero or
                    // a negative result leaves Open false, so the loop never runs.
                    short success = Tools.pRP1210_ReadMessage.Invoke(CachedUID, bytes, (short)bytes.Length, 0);

                     Open = success > 0;

                    while (Open)
                    {

                        // Each pass drains waiting frames, reports timing, sleeps 100 ms and tries
                        // one write. A successful write resets retry, so the heartbeat below goes
                        // out only after 18 passes in a row without a write, at least 1.8 s apart.
                        for (int retry = 0; retry < 18; retry++)
                        {
                            // Caps a pass at 1000 frames, so a steady stream of frames cannot stop
                            // the pass from reaching the write check.
                            for (int readZoom = 0; readZoom < 1000; readZoom++)
                            {
                                if (Open)
                                {

                                    short readResult = Tools.pRP1210_ReadMessage.Invoke(CachedUID, bytes, (short)bytes.Length, 0);
                                    // Zero means no frame is waiting and a negative value is an
                                    // error; either stops polling for this pass.
                                    if (readResult <= 0)
                                    {
                                        break;
                                    }
                                    else
                                        OnMessageReceived?.Invoke(null, new AbsResponseArgs(bytes.ToArray()));
                                }
                            }

                            var resultTag = Tags.Tag("TAGGROUP::BELTADORTAGS::TAG::TimeSinceResponse");

                            if (resultTag != null)
                            {
                                // Time since LastReadTime was last reset; this spans the previous
                                // pass's 100 ms sleep and write check plus this pass's reads, so
                                // when nothing is read it is a little over 100.
                                resultTag.Value = (int)(DateTime.Now - LastReadTime).TotalMilliseconds;
                                WriteSpecificTag(resultTag);
                            }

                            LastReadTime = DateTime.Now;

                            Thread.Sleep(100);
                            // Skips the write once ExitDiagnosticMode has cleared Open.
                            if (Open && CheckWrite())
                                retry = 0;
                        }

                        // Heartbeat
                        if (Open)
                        {
                            // SendMessage returns false when the native send is nonzero or throws.
                            if (Tools.SendMessage(CachedUID, Tools.GetBytesFromString(Tools.TESTER_PRESENT)) == false)
                            {
                                Log($"Tried to send heartbeat, but failed"); 
                                var resultTag = Tags.Tag(ResultTag);

                                if (resultTag != null)
                                {
                                    resultTag.Value = 2;
                                    WriteSpecificTag(resultTag);
                                }
                                try
                                {
                                    Log($"Attempting to restart from failed heartbeat");
                                    // Clears Open, which ends the while loop, and frees the
                                    // library while this task still holds openLock, which it can
                                    // re-enter.
                                    ExitDiagnosticMode();
                                    // Reconnecting happens in the finally block, after this task
                                    // has left the lock and cleared both flags.
                                    restart = true;
                                }
                                catch { }
                            }
                        }
                    }
                    
                }
            }
            catch
            {

            }
            finally
            {
                // Clearing both flags before reconnecting lets the new read task pass the Reading
                // check; OpenConnection runs on this same task.
                Reading = false;
                Open = false;
                if (restart)
                    OpenConnection();
            }
        }

        /// <summary>
        /// Sends the message chosen by the command tag and returns true when one was sent. The
        /// command value must be a boxed float; any other type throws and gives false. A value of N
        /// looks up element N of the CANABSMessages array tag; a null text or text containing
        /// "NULL" leaves the command pending and returns false.
        /// </summary>
        private static bool CheckWrite()
        {

            try
            {
                // Check Write Tag
                Tag WriteTag = Tags?.Tag(CommandTag);

                if (WriteTag?.Value != null)
                {
                    float message = (float)WriteTag.Value;

                    if (message != 0)
                    {
                        // Get Write
                        Tag myMessage = Tags?.Tag($"TAGGROUP::CANABSMessages::TAG::Program:MainProgram.CANABSMessages[{message}]");

                        // Check for stop
                        string resultstr = myMessage?.Value as string;

                        if (resultstr != null && !resultstr.Contains("NULL"))
                        {
                            // The message text is space-separated hex of at least 8 bytes, which
                            // SendMessage needs.
                            if (!Tools.SendAwaitedMessage(CachedUID, Tools.GetBytesFromString(resultstr.Trim())))
                            {
                                Log($"Writing message {message} to the module.");
                                var resultTag = Tags.Tag(ResultTag);

                                if (resultTag != null)
                                {
                                    resultTag.Value = 2;
                                    WriteSpecificTag(resultTag);
                                    return false;
                                }
                            }

                            // Reached after a successful send, or after a failed send when no
                            // result tag exists; setting the command to 0 stops the same message
                            // from going out again on the next pass.
                            WriteTag.Value = 0; // Done writing
                            WriteSpecificTag(WriteTag);
                            return true;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                return false;
            }
            return false;
        }

        /// <summary>
        /// Sends the exit-diagnostic message and unloads the adapter library, but only while Open
        /// is true; otherwise it does nothing.
        /// </summary>
        public static void ExitDiagnosticMode()
        {
            try
            {
                if (!Open) return;
                // Cleared before the send so the read loop stops polling and falls out when its
                // retry loop ends.
                Open = false;
                Tools.SendMessage(CachedUID, Tools.GetBytesFromString(Tools.EXIT_DIAGNOSTIC));


                var resultTag = Tags.Tag("TAGGROUP::BELTADORTAGS::TAG::TimeSinceResponse");

                if (resultTag != null)
                {
                    resultTag.Value = -1;
                    WriteSpecificTag(resultTag);
                }

                // When called from another thread this waits for the read task to leave its locked
                // section; taking it from the read task itself does not block.
                lock (openLock)
                {
                    CachedUID = 0;
                    Tools.FreeLibraryAndFunctions();
                }
            }
            catch (Exception e)
            {

            }
        }
    }

    /// <summary>
    /// Carries a copy of one read by StartRead; ResponseBuffer is the whole 20-byte read buffer,
    /// not trimmed to the length the read returned.
    /// </summary>
    public class AbsResponseArgs : EventArgs
    {
        public AbsResponseArgs(byte[] resp)
        {
            ResponseBuffer = resp;
        }

        public byte[] ResponseBuffer { get; set; }
    }
}
