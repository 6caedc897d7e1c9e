/*
 * Describes the parameter sets of several hipot test types and parses comma-separated result lines
 * into them. Each ParameterGroup pairs a Mapping of parameter names to value strings, preloaded
 * with defaults, with a UnitMapping of the same names to unit labels. ResultsKeys names the
 * Mapping entries a result line fills, and ResultsUnits gives their units. The static instances
 * are shared: ConsumeResults overwrites their Mapping in place, so every holder of, say, Acw sees
 * the latest parsed values. All and All_v1 return fresh lists over those same instances.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AlveZa;

namespace CytaLio.Device.Hypot
{
    public class ParameterGroup
    {
        /// <summary>
        /// Maps each parameter name to its current value. It starts with defaults, and after
        /// ConsumeResults it holds parsed fields or "N/A". readonly fixes only the reference; the
        /// entries still change.
        /// </summary>
        public readonly Dictionary<string, string> Mapping;
        /// <summary>
        /// Unit label per parameter name, looked up by key; GroundBond lists its entries in a
        /// different order from its Mapping.
        /// </summary>
        public readonly Dictionary<string, string> UnitMapping;
        /// <summary>
        /// Mapping keys to fill, in the order their fields appear in a result line once the leading
        /// fields are dropped.
        /// </summary>
        public string[] ResultsKeys { get; set; }
        /// <summary>
        /// Units index-aligned with ResultsKeys (each shown group has equal lengths) and separate
        /// from UnitMapping; for Acw, Voltage is V in UnitMapping but kV here.
        /// </summary>
        public string[] ResultsUnits { get; set; }
        public string TestType { get; set; }

        /// <summary>
        /// Drops every dot, so "CONT." becomes "CONT".
        /// </summary>
        public string SafeTestType => TestType.Replace(".", "");

        public ParameterGroup(string test, Dictionary<string, string> mapping, Dictionary<string, string> units, string[] finalUnits, params string[] resultsKeys)
        {
            Mapping = mapping;
            UnitMapping = units;
            TestType = test;
            ResultsUnits = finalUnits;
            ResultsKeys = resultsKeys;
        }

        /// <summary>
        /// Joins every value except the first enumerated entry, which in each shown group is
        /// Status; an untouched Continuity gives "1000,0.000,1.0,0.00".
        /// </summary>
        public override string ToString()
        {
            return string.Join(",", Mapping.Values.Skip(1)) ?? "";
        }

        /// <summary>
        /// Parses one result line into Mapping, changing this shared instance. Example for
        /// Continuity with "a,b,c,d,e": a and b are dropped, then Status=c, HI_Limit=d and
        /// Dwell_Time=e, while Offset stays "N/A".
        /// </summary>
        public void ConsumeResults(string results)
        {
            // Wipes old results and defaults alike, so any entry the line does not supply reads
            // "N/A" afterwards.
            Mapping.Keys.ToList().ForEach(x => { Mapping[x] = "N/A"; });
            var resultStack = new Queue<string>(results.Split(','));
            // Too few fields make Dequeue throw InvalidOperationException. Splitting an empty
            // string yields one empty field, which is enough for this call but not for the next
            // one in groups other than GroundBond_v1.
            resultStack.Dequeue();   // Status
            // Reference comparison with the static GroundBond_v1 instance: only that group keeps
            // the second field, which its ResultsKeys assign to Test ahead of Status.
            if (this != GroundBond_v1)
                resultStack.Dequeue();   // Test type (Backwards compatible)
            if (ResultsKeys != null)
            {
                for (int i = 0; i < ResultsKeys.Length; i++)
                {
                    // A key absent from Mapping, or a queue that has run out, logs an error and
                    // leaves that entry at "N/A". A missing key consumes no field, so the field
                    // meant for it goes to the next key. Fields beyond the last key are ignored.
                    if (Mapping.ContainsKey(ResultsKeys[i]) && resultStack.Count > 0)
                    {
                        Mapping[ResultsKeys[i]] = resultStack.Dequeue();
                    }
                    else
                    {
                        Log.GetInstance().AddLogItem("Hipot key does not exist in expected mapping! " + ResultsKeys[i] + ", (Or results too short).", LogItem.BeltadorEvents.PLC_Client, LogLevel.ERROR);
                    }
                }

            }
            else
            {
                // Without ResultsKeys, fields fill Mapping in its enumeration order, starting with
                // Status. Extra fields are ignored, and missing ones leave "N/A" without logging.
                Mapping.Keys.ToList().ForEach(x =>
                {
                    if (resultStack.Count > 0)
                    {
                        Mapping[x] = resultStack.Dequeue().ToString();
                    }
                });
            }
        }

        /// <summary>
        /// A new list on each call, but its elements are the shared static groups.
        /// </summary>
        public static List<ParameterGroup> All
        {
            get
            {
                return new List<ParameterGroup> { Continuity, InsulationResistance, Acw, Dcw, GroundBond };
            }
        }

        /// <summary>
        /// The v1 set; GroundBond_v1 is the one group ConsumeResults treats differently.
        /// </summary>
        public static List<ParameterGroup> All_v1
        {
            get
            {
                return new List<ParameterGroup> { Acw_v1, Dcw_v1, InsulationResistance_v1, GroundBond_v1 };
            }
        }

        /// <summary>
        /// Results fill Status, HI_Limit and Dwell_Time. HI_Limit is Ω in UnitMapping but mΩ in
        /// ResultsUnits, and the other defaults last only until the first ConsumeResults.
        /// </summary>
        public static ParameterGroup Continuity = new ParameterGroup("CONT.", new Dictionary<string, string>()
        {
            { "Status", "N/A" },
            { "HI_Limit", "1000" },
            { "LO_Limit", "0.000"},
            { "Dwell_Time", "1.0" },
            { "Offset", "0.00" }
        }, new Dictionary<string, string>()
        {
            { "Status", "" },
            { "HI_Limit", "Ω" },
            { "LO_Limit", "Ω"},
            { "Dwell_Time", "sec" },
            { "Offset", "Ω" }
        }, new string[] { "", "mΩ", "sec" }, "Status", "HI_Limit", "Dwell_Time");

        /// <summary>
        /// Results fill Status, Voltage, HI_Limit and Dwell_Time; ResultsUnits reports Voltage in
        /// kV while UnitMapping says V.
        /// </summary>
        public static ParameterGroup InsulationResistance = new ParameterGroup("IR", new Dictionary<string, string>()
        {
            { "Status", "N/A" },
            { "Voltage", "500" },
            { "HI_Limit", "0.00" },
            { "LO_Limit", "0.10"},
            { "Ramp_Up", "0.1" },
            { "Delay_Time", "0.5" },
            { "Dwell_Time", "0.5" },
            { "Ramp_Down", "0.0" },
            { "Charge_Lo", "0.000" }
        }, new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "V" },
            { "HI_Limit", "mΩ" },
            { "LO_Limit", "mΩ"},
            { "Ramp_Up", "sec" },
            { "Delay_Time", "sec" },
            { "Dwell_Time", "sec" },
            { "Ramp_Down", "sec" },
            { "Charge_Lo", "µA" }
        }, new string[] { "", "kV", "mΩ", "sec" }, "Status", "Voltage", "HI_Limit", "Dwell_Time");

        /// <summary>
        /// Five result fields, including both HI_Limit_T and HI_Limit_R, each reported in mA.
        /// </summary>
        public static ParameterGroup Acw = new ParameterGroup("ACW", new Dictionary<string, string>()
        {
            { "Status", "N/A" },
            { "Voltage", "1240" },
            { "HI_Limit_T", "10.00"},
            { "LO_Limit_T", "0.000"},
            { "Ramp_Up", "0.1" },
            { "Dwell_Time", "1.0" },
            { "Ramp_Down", "0.0" },
            { "Arc_Sense", "5"},
            { "HI_Limit_R", "10.00"},
            { "LO_Limit_R", "0.000"},
            { "Offset", "0.000" },
            { "Frequency", "60" },
            { "Arc_Detect", "OFF" },
            { "Continuity", "OFF" },
            { "Range", "Auto" }
        }, new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "V" },
            { "HI_Limit_T", "mA"},
            { "LO_Limit_T", "mA"},
            { "Ramp_Up", "sec" },
            { "Dwell_Time", "sec" },
            { "Ramp_Down", "sec" },
            { "Arc_Sense", "1-9"},
            { "HI_Limit_R", "mA"},
            { "LO_Limit_R", "mA"},
            { "Offset", "mA" },
            { "Frequency", "Hz" },
            { "Arc_Detect", "ON/OFF" },
            { "Continuity", "ON/OFF" },
            { "Range", "Auto/Fixed" }
        }, new string[] { "", "kV", "mA", "mA", "sec" }, "Status", "Voltage", "HI_Limit_T", "HI_Limit_R", "Dwell_Time");

        /// <summary>
        /// Status starts as "" rather than "N/A", but ConsumeResults resets it to "N/A" anyway;
        /// HI_Limit_T results are in µA.
        /// </summary>
        public static ParameterGroup Dcw = new ParameterGroup("DCW", new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "1240" },
            { "HI_Limit_T", "10.00"},
            { "LO_Limit_T", "0.000"},
            { "Ramp_Up", "0.4" },
            { "Dwell_Time", "1.0" },
            { "Ramp_Down", "0.0" },
            { "Charge_LO", "0.0" },
            { "Arc_Sense", "5"},
            { "Offset", "0.000" },
            { "Ramp_Hi", "0.0" },
            { "Arc_Detect", "OFF" },
            { "Continuity", "OFF" },
            { "Range", "Auto" },
            { "Low_Range", "OFF" }
        }, new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "V" },
            { "HI_Limit_T", "µA"},
            { "LO_Limit_T", "µA"},
            { "Ramp_Up", "sec" },
            { "Dwell_Time", "sec" },
            { "Ramp_Down", "sec" },
            { "Charge_LO", "µA" },
            { "Arc_Sense", "1-9" },
            { "Offset", "µA" },
            { "Ramp_Hi", "µA" },
            { "Arc_Detect", "ON/OFF" },
            { "Continuity", "ON/OFF" },
            { "Range", "Auto/Fixed" },
            { "Low_Range", "ON/OFF" }
        }, new string[] { "", "kV", "µA", "sec" }, "Status", "Voltage", "HI_Limit_T", "Dwell_Time");

        /// <summary>
        /// The result order Status, Current, HI_Limit, Voltage, Dwell_Time differs from the Mapping
        /// order, so ToString and the parsed result fields list values in different sequences.
        /// </summary>
        public static ParameterGroup GroundBond = new ParameterGroup("GND", new Dictionary<string, string>()
        {
            { "Status", "N/A" },
            { "Current", "35.00" },
            { "Voltage", "8.00" },
            { "HI_Limit", "100" }, // mOhms
            { "LO_Limit", "0"},
            { "HI_Limit_V", "6.00" },
            { "LO_Limit_V", "0.00" },
            { "Dwell_Time", "1.0" },
            { "Offset", "0" },
            { "Offset_V", "0" },
            { "Frequency", "60" }
        }, new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Current", "A" },
            { "Voltage", "V" },
            { "HI_Limit", "mΩ"}, // mOhms
            { "HI_Limit_V", "V"},
            { "LO_Limit", "mΩ"},
            { "LO_Limit_V", "V"},
            { "Dwell_Time", "sec" },
            { "Offset", "mΩ" },
            { "Offset_V", "V" },
            { "Frequency", "Hz" }
            
        }, new string[] { "", "A", "mΩ", "V", "sec" }, "Status", "Current", "HI_Limit", "Voltage", "Dwell_Time");

        /// <summary>
        /// Shares the test type "GND" with GroundBond but keeps the Test field: ResultsKeys start
        /// with Test and then Status, and ResultsUnits has six entries to match.
        /// </summary>
        public static ParameterGroup GroundBond_v1 = new ParameterGroup("GND", new Dictionary<string, string>()
        {
            { "Status", "N/A" },
            { "Test", "AC" },
            { "Dwell_Time", "1.0"},
            { "Current", "35.00" },
            { "Voltage", "8.00" },
            { "HI_Limit", "100" }, // mOhms
            { "HI_Limit_V", "6.00" },
            { "LO_Limit", "0"},
            { "LO_Limit_V", "0.00" },
            { "Offset", "0" },
            { "Offset_V", "0" },
            { "Frequency", "60" }
        }, new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Test", "AC/DC" },
            { "Dwell_Time", "sec"},
            { "Current", "A" },
            { "Voltage", "V" },
            { "HI_Limit", "mΩ"}, // mOhms
            { "HI_Limit_V", "V"},
            { "LO_Limit", "mΩ"},
            { "LO_Limit_V", "V"},
            { "Offset", "mΩ" },
            { "Offset_V", "V" },
            { "Frequency", "Hz" }
            
        }, new string[] { "", "", "A", "mΩ", "V", "sec" }, "Test", "Status", "Current", "HI_Limit", "Voltage", "Dwell_Time");

        /// <summary>
        /// Uses plain HI_Limit/LO_Limit names and adds the Cont_ entries in Ω; results fill four
        /// keys.
        /// </summary>
        public static ParameterGroup Acw_v1 = new ParameterGroup("ACW", new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "1240" },
            { "HI_Limit", "10.00" },
            { "LO_Limit", "0.000" },
            { "Ramp_Up", "0.1" },
            { "Dwell_Time", "1.0" },
            { "Ramp_Down", "0.0" },
            { "Arc_Sense", "5" },
            { "Arc_Detect", "OFF" },
            { "Frequency", "60" },
            { "Continuity", "OFF" },
            { "Cont_Hi_Limit", "1.50" },
            { "Cont_LO_Limit", "0.00" },
            { "Cont_Offset", "0.00" },
        }, new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "V" },
            { "HI_Limit", "mA"},
            { "LO_Limit", "mA"},
            { "Ramp_Up", "sec" },
            { "Dwell_Time", "sec" },
            { "Ramp_Down", "sec" },
            { "Arc_Sense", "1-9" },
            { "Arc_Detect", "ON/OFF" },
            { "Frequency", "Hz" },
            { "Continuity", "ON/OFF" },
            { "Cont_Hi_Limit", "Ω" },
            { "Cont_LO_Limit", "Ω" },
            { "Cont_Offset", "Ω" },
        }, new string[] { "", "kV", "mA", "sec" }, "Status", "Voltage", "HI_Limit", "Dwell_Time");

        /// <summary>
        /// Same four result keys as Acw_v1 but in µA, with Charge_LO and Ramp_Hi added and no
        /// Frequency entry.
        /// </summary>
        public static ParameterGroup Dcw_v1 = new ParameterGroup("DCW", new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "1240" },
            { "HI_Limit", "10.00"},
            { "LO_Limit", "0.000"},
            { "Ramp_Up", "0.1" },
            { "Dwell_Time", "1.0" },
            { "Ramp_Down", "0.0" },
            { "Charge_LO", "0.0" },
            { "Arc_Sense", "5" },
            { "Ramp_Hi", "0.0" },
            { "Arc_Detect", "OFF" },
            { "Continuity", "OFF" },
            { "Cont_Hi_Limit", "1.50" },
            { "Cont_LO_Limit", "0.00" },
            { "Cont_Offset", "0.00" },
        }, new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "V" },
            { "HI_Limit", "µA"},
            { "LO_Limit", "µA"},
            { "Ramp_Up", "sec" },
            { "Dwell_Time", "sec" },
            { "Ramp_Down", "sec" },
            { "Charge_LO", "µA" },
            { "Arc_Sense", "1-9" },
            { "Ramp_Hi", "µA" },
            { "Arc_Detect", "ON/OFF" },
            { "Continuity", "ON/OFF" },
            { "Cont_Hi_Limit", "Ω" },
            { "Cont_LO_Limit", "Ω" },
            { "Cont_Offset", "Ω" },
        }, new string[] { "", "kV", "µA", "sec" }, "Status", "Voltage", "HI_Limit", "Dwell_Time");

        /// <summary>
        /// Unlike InsulationResistance, Status starts empty and ResultsUnits reports Voltage in V
        /// rather than kV.
        /// </summary>
        public static ParameterGroup InsulationResistance_v1 = new ParameterGroup("IR", new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "500" },
            { "HI_Limit", "0.00" },
            { "LO_Limit", "0.10"},
            { "Ramp_Up", "0.1" },
            { "Delay_Time", "0.5" },
            { "Dwell_Time", "0.5" },
            { "Ramp_Down", "0.0" },
            { "Charge_Lo", "0.000" }
        }, new Dictionary<string, string>()
        {
            { "Status", "" },
            { "Voltage", "V" },
            { "HI_Limit", "mΩ" },
            { "LO_Limit", "mΩ"},
            { "Ramp_Up", "sec" },
            { "Delay_Time", "sec" },
            { "Dwell_Time", "sec" },
            { "Ramp_Down", "sec" },
            { "Charge_Lo", "µA" }
        }, new string[] { "", "V", "mΩ", "sec" }, "Status", "Voltage", "HI_Limit", "Dwell_Time");
    }
}
