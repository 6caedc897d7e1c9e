/*
 * Drives the instrument over a serial port. It writes a list of ParameterGroup tests into the
 * instrument's steps, reads each step back to compare it, then starts a run. RunTests is the entry
 * point: it picks the v1 or v2 write and run sequences and retries the whole sequence when a run
 * throws. Every command goes through IssueCommand, which holds deviceSyncLock, appends the command
 * text to the shared lines list and reads one terminated reply. Write also treats a refusal reply
 * as an exception. ValidateTests records its first mismatch in ParameterFailure, and the run
 * methods dump lines to a per-port text file and then clear it.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;

using AlveZa;

using File = System.IO.File;

namespace CytaLio.Device.Hypot
{
    public class HypotDevice : AbstractGbipDevice
    {
        /// <summary>
        /// Holds the steps to program, in order. Position i becomes instrument step i+1 in both
        /// write methods and in ValidateTests.
        /// </summary>
        public List<ParameterGroup> Tests = new List<ParameterGroup>();
        /// <summary>
        /// Is set to null when either write method starts and overwritten by each failed
        /// validation. A passing validation leaves it unchanged.
        /// </summary>
        public string ParameterFailure;
        /// <summary>
        /// Holds every command text sent through IssueCommand since the last completed run,
        /// including validation queries. When a run throws before clearing it, it keeps growing
        /// across retries.
        /// </summary>
        private List<string> lines = new List<string>();
        /// <summary>
        /// Counts consecutive RunTests failures. It is reset to 0 on success and just before the
        /// final rethrow.
        /// </summary>
        private int _testAttempt;

        public HypotDevice(System.Data.DataRow dataRow) : base(dataRow) { }

        #region Overrides of AbstractGbipDevice
        /// <summary>
        /// Registers commands as named fields: the second argument is the query and the third the
        /// write form. Fields with an empty query are marked Never, and the result, list and status
        /// fields have an empty write form.
        /// </summary>
        protected override void InitializeFields()
        {
            // The write and run methods send SS, FL, FS and FD directly through Write rather than
            // through these fields.
            Fields.Add(new GbipDeviceField("HypotSelectedStep", "SS?", "SS %%", 1000));
            Fields.Add(new GbipDeviceField("HypotSetAC", "", "SAA", 1000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("HypotSetDC", "", "SAD", 1000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("HypotSetIR", "", "SAI", 1000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("HypotRunTest", "", "TEST", 1000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("HypotReset", "", "RESET", 1000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("HypotReboot", "", "*RST", 1000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("HypotClear", "", "*CLS", 1000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("HypotFileLoad", "FL?", "FL %%", 1000));
            Fields.Add(new GbipDeviceField("HypotFileSave", "FS?", "FS %%", 1000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("HypotFileDelete", "FD?", "FD %%", 1000, GbipDeviceField.DeviceReadConditions.Never));
            Fields.Add(new GbipDeviceField("HypotCurrent", "EC?", "EC %%", 1000));
            Fields.Add(new GbipDeviceField("HypotVoltage", "EV?", "EV %%", 1000));
            Fields.Add(new GbipDeviceField("HypotChargeLo", "ECG?", "ECG %%", 1000));
            Fields.Add(new GbipDeviceField("HypotContinuity", "ECT?", "ECT %%", 1000));
            Fields.Add(new GbipDeviceField("HypotContinuityHi", "ECH?", "ECH %%", 1000));
            Fields.Add(new GbipDeviceField("HypotContinuityLo", "ECL?", "ECL %%", 1000));
            Fields.Add(new GbipDeviceField("HypotContinuityOffset", "ECO?", "ECO %%", 1000));
            Fields.Add(new GbipDeviceField("HypotRampUp", "ERU?", "ERU %%", 1000));
            Fields.Add(new GbipDeviceField("HypotRampDown", "ERD?", "ERD %%", 1000));
            Fields.Add(new GbipDeviceField("HypotRampHi", "ERH?", "ERH %%", 1000));
            Fields.Add(new GbipDeviceField("HypotDwell", "EDW?", "EDW %%", 1000));
            Fields.Add(new GbipDeviceField("HypotDelay", "EDE?", "EDE %%", 1000));
            Fields.Add(new GbipDeviceField("HypotArc", "EA?", "EA %%", 1000));
            Fields.Add(new GbipDeviceField("HypotArcDetect", "EAD?", "EAD %%", 1000));
            Fields.Add(new GbipDeviceField("HypotHiLimitVoltage", "EHV?", "EHV %%", 1000));
            Fields.Add(new GbipDeviceField("HypotLoLimitVoltage", "ELV?", "ELV %%", 1000));
            Fields.Add(new GbipDeviceField("HypotHiLimit", "EH?", "EH %%", 1000));
            Fields.Add(new GbipDeviceField("HypotLoLimit", "EL?", "EL %%", 1000));
            Fields.Add(new GbipDeviceField("HypotFrequency", "EF?", "EF %%", 1000));
            Fields.Add(new GbipDeviceField("HypotRampUp", "ERU?", "ERU %%", 1000));

            //Fills data from the last test you ran.
            Fields.Add(new GbipDeviceField("HypotReadTestData", "TD?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadMaxCurrent", "RDM?", "", 1000));
            // GetTestResult builds these five names from an index, so they must keep the
            // HypotReadStep0{n}Result pattern.
            Fields.Add(new GbipDeviceField("HypotReadStep01Result", "RD 1?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadStep02Result", "RD 2?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadStep03Result", "RD 3?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadStep04Result", "RD 4?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadStep05Result", "RD 5?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadRemoteReset", "RR?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadRemoteInterlock", "RI?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadUSBStick", "RU?", "", 1000));
            // This is the only read field in this group that also has a write form.
            Fields.Add(new GbipDeviceField("HypotReadFileName", "LF?", "FR %%", 1000));
            Fields.Add(new GbipDeviceField("HypotReadFileName01", "LF 01?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadPrompt", "LP?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadPromptStep01", "LP 1?", "", 1000));
            
            Fields.Add(new GbipDeviceField("HypotReadStepParameters", "LS?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotReadStep01Parameters", "LS 1?", "", 1000));

            // These are IEEE 488.2 common queries, registered read-only.
            Fields.Add(new GbipDeviceField("HypotStatusByte", "*STB?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotServiceRequestEnableRegister", "*SRE?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotStandardEventRegister", "*ESR?", "", 1000));
            Fields.Add(new GbipDeviceField("HypotStandardEventEnable", "*ESE?", "", 1000));
        }
        #endregion

        /// <summary>
        /// Runs an optional write and then a run for the chosen version. Exceptions inside the
        /// write methods are caught there and turned into false, so only exceptions from RunV1 or
        /// RunV2 reach this catch.
        /// </summary>
        public void RunTests(bool isVersion1 = false, bool writeTests = true)
        {
            try
            {
                if (isVersion1)
                {
                    if (writeTests)
                    {
                        WriteTestsV1();
                    }
                    RunV1();
                }
                else
                {
                    if (writeTests)
                    {
                        WriteTestsV2();
                    }
                    RunV2();
                }

                _testAttempt = 0;

            }
            catch
            {
                _testAttempt++;
                // The first failure makes the count 1. Retries continue until the 11th consecutive
                // failure makes it 11, which resets it and rethrows. At most 11 attempts are made,
                // and the rethrow passes out through every nested call's catch block.
                if (_testAttempt > 10) { _testAttempt = 0; throw; }
                // The retry passes only isVersion1, so writeTests takes its default of true and
                // the tests are written again on every retry.
                RunTests(isVersion1);
            }

            // Also runs after a nested retry succeeds and returns, so the count is 0 whenever
            // RunTests returns normally.
            _testAttempt = 0;

        }
        /// <summary>
        /// Names file 1, saves, deletes file 1 and names it again, then for each test selects step
        /// idx and adds it, then saves. A GND group is sent as "ADD {test}" and any other as, for
        /// example, "ADD ACW,{test}". Any exception returns false.
        /// </summary>
        public bool WriteTestsV1()
        {
            try
            {
                var command = "ADD";
                ParameterFailure = null;
                Write("FN 1,RENSANOR");
                Write("FS");
                Write("FD 1");
                Write("FN 1,RENSANOR");
                
                var idx = 1;
                // idx++ inside the lambda numbers the steps from 1 in list order.
                Tests.ForEach(test =>
                {
                    var testType = test.TestType;
                    testType = testType != "GND" ? testType + "," : "";
                    var line = $"{command} {testType}{test}";
                    Write($"SS {idx++}");
                    Write(line);
                });

                Write("FS");

                // Validates with the default LS2 query form, the same check WriteTestsV2 uses.
                return ValidateTests(false);
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Deletes file 1, names it and loads it, then for each test selects step idx and sends
        /// "ADD2 {TestType},{test}", with the type included even for GND. It then saves and
        /// validates, and any exception returns false.
        /// </summary>
        public bool WriteTestsV2()
        {
            try
            {
                ParameterFailure = null;
                Write("FD 1");
                Write("FN 1,RENSANOR");
                Write("FL 1");
                var idx = 1;
                Tests.ForEach(test =>
                {
                    Write($"SS {idx++}");
                    Write($"ADD2 {test.TestType},{test}");
                });

                Write("FS");
                return ValidateTests(false);
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Loads file 1, selects step 1 and validates again before TEST. A mismatch throws
        /// IOException, which RunTests retries. The log file is written only after TEST was
        /// accepted, and it overwrites the previous file for this port.
        /// </summary>
        public void RunV1()
        {
            Write("FL 1");
            Write("SS 1");
            if (!ValidateTests())
            {
                throw new IOException("Tests in Hipot DID NOT match scheduled tests.");
            }
            Write("TEST");
            File.WriteAllLines("C://rensanor//DSE 3.0//" + PortName + "-Hypot.txt", lines);
            lines.Clear();
        }
        public void RunV2()
        {
            Write("FL 1");
            Write("SS 1");
            // Only RunV2 waits one second after selecting step 1 before reading the steps back.
            Thread.Sleep(1000);
            if (!ValidateTests())
            {
                throw new IOException("Tests in Hipot DID NOT match scheduled tests.");
            }
            Write("TEST");
            File.WriteAllLines("C://rensanor//DSE 3.0//" + PortName + "-Hypot.txt", lines);
            lines.Clear();
        }
        /// <summary>
        /// Reads back step i+1 with "LS2 {n}?", or with "LS {n}?" when isVersion1 is true and the
        /// step is not GND, and compares it field by field with the expected line. The first
        /// problem, or any exception, sets ParameterFailure, logs an error and returns false.
        /// </summary>
        private bool ValidateTests(bool isVersion1 = false)
        {
            try
            {
                for (var i = 0; i < Tests.Count; i++)
                {
                    var test = Tests[i];
                    var v1Check = isVersion1 && test.SafeTestType != "GND";
                    var hipotString = IssueCommand($"LS{(v1Check ? "" : "2" )} {i + 1}?");
                    
                    // A reply without a comma is taken as an empty step.
                    if (!hipotString.Contains(","))
                    {
                        ParameterFailure = "Nothing in hipot register";
                        Log.GetInstance().AddLogItem($"Hipot reported {hipotString} which is not valid.",
                            LogItem.BeltadorEvents.HIPOT, LogLevel.Error);
                        return false;
                    }
                    var check = $"{test.TestType},{test}";
                    // For example, a first test of type ACW is expected as "0001,ACW," followed by
                    // the group's string form. Step 10 gets "00010", which still matches a "0010"
                    // reply because numeric fields are compared as decimals.
                    check = $"000{i + 1},{check}";

                    var hipotSplit = hipotString.Split(',');
                    var checkSplit = check.Split(',');
                    // The field counts must agree before the pairwise comparison, so an extra or
                    // missing parameter fails here.
                    if (hipotSplit.Length == 0 || hipotSplit.Length != checkSplit.Length)
                    {
                        ParameterFailure = "Length of hipot string was different than expected";
                        Log.GetInstance().AddLogItem($"Hipot reported {hipotString} which did not match {check}",
                            LogItem.BeltadorEvents.HIPOT, LogLevel.Error);
                        return false;
                    }

                    for (var f = 0; f < checkSplit.Length; f++)
                    {
                        var hipotVal = hipotSplit[f];
                        var checkVal = checkSplit[f];

                        // When both fields parse as decimals, their values are compared, so "1.50"
                        // matches "1.5". A new NumberFormatInfo gives culture-independent parsing
                        // with '.' as the decimal separator.
                        if (decimal.TryParse(hipotVal, NumberStyles.Any, new NumberFormatInfo(), out var hipotDecimal) &&
                            decimal.TryParse(checkVal, NumberStyles.Any, new NumberFormatInfo(), out var checkDecimal))
                        {
                            if (hipotDecimal != checkDecimal)
                            {
                                // ResultsKeys is indexed by field position f, and that count
                                // includes the leading index and type positions.
                                ParameterFailure =
                                    $"Field: {test.ResultsKeys[f]} - Hipot reported {hipotDecimal} which did not match {checkDecimal}";
                                Log.GetInstance().AddLogItem(ParameterFailure, 
                                    LogItem.BeltadorEvents.HIPOT, LogLevel.Error);
                                return false;
                            }

                            continue;
                        }

                        // Fields that are not both numeric must match exactly, case included.
                        if (hipotSplit[f] != checkSplit[f])
                        {
                            ParameterFailure = $"Field: {test.ResultsKeys[f]} - {hipotSplit[f]} which did not match {checkSplit[f]}";
                            Log.GetInstance().AddLogItem(ParameterFailure, 
                                LogItem.BeltadorEvents.HIPOT, LogLevel.Error);
                            return false;
                        }
                    }
                    
                }

                // Queries the step after the last expected one, and a reply with a comma means the
                // instrument holds extra steps. This query uses isVersion1 alone, not the per-step
                // GND rule. With an empty Tests list it queries step 1.
                var checkHipotDone = IssueCommand($"LS{(isVersion1 ? "" : "2")} {Tests.Count+1}?");
                if (checkHipotDone.Contains(","))
                {
                    ParameterFailure = "More tests exist than expected";
                    Log.GetInstance().AddLogItem("Hipot reported more tests than expected, re-issuing sequence.",
                        LogItem.BeltadorEvents.HIPOT, LogLevel.Error);
                    return false;
                }

                return true;
            }
            catch (Exception ex)
            {
                ParameterFailure = "General failure - see log";
                Log.GetInstance().AddLogItem($"Failed to correctly validate tests - {ex.Message}.",
                    LogItem.BeltadorEvents.HIPOT, LogLevel.Error);
                return false;
            }
        }


        /// <summary>
        /// Sends a command and checks its reply only for refusal: a reply starting with U+0015
        /// (ASCII NAK) throws. IssueCommand takes the same lock again, which C# lock allows on the
        /// same thread.
        /// </summary>
        public void Write(string command)
        {
            lock (deviceSyncLock)
            {
                var response = IssueCommand(command);
                if (response.StartsWith("\u0015"))
                {
                    throw new Exception("Failed to write command");
                }
            }
        }
        /// <summary>
        /// Appends the command to lines, sends it with lineTerminator and waits 50 ms. ReadTo then
        /// blocks until the terminator arrives, returns the text without it, and throws
        /// TimeoutException if the port's read timeout expires first.
        /// </summary>
        protected string IssueCommand(string command)
        {
            lock (deviceSyncLock)
            {
                lines.Add(command);
                GetSerialPort().Write(command + lineTerminator);
                Thread.Sleep(50);
                var response = GetSerialPort().ReadTo(lineTerminator);
                return response;
            }
        }
        /// <summary>
        /// Only indices 1 to 5 match registered RD fields; for example, 3 reads
        /// HypotReadStep03Result. The ?. gives null when the Fields lookup yields null.
        /// </summary>
        public string GetTestResult(int index)
        {
            return Fields[$"HypotReadStep0{index}Result"]?.Value;
        }
    }
}
