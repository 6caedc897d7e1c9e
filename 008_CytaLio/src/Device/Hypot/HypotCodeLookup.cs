/*
 * Maps result text reported by the instrument to integer codes, and test type names to step
 * indices, using four static dictionaries that ignore case. Every lookup returns -1 when the key
 * is absent, so callers can tell unknown text from a real code. The caller picks one of three
 * result tables: the v1 table, the ground bond table, or the default table.
 */
using System;
using System.Collections.Generic;

namespace CytaLio.Device.Hypot
{
    public static class HypotCodeLookup
    {
        /// <summary>
        /// Holds the v1 result codes, 10100 to 10110. Keys ignore case, so "hi-limit" finds 10101.
        /// </summary>
        private static readonly Dictionary<string, int>
           FailureCodesv1 = new Dictionary<string, int>(StringComparer.InvariantCultureIgnoreCase)
        {
            {"Abort", 10100},
            {"HI-Limit", 10101},
            {"LO-Limit", 10102},
            {"CONT. HI-Limit", 10103},
            {"Arc-Fail", 10104},
            {"Short", 10105},
            {"Charge-LO", 10106},
            {"Breakdown", 10107},
            {"GND-FLT", 10108},
            {"Interlock Open", 10109},
            {"Ramp-Hi", 10110}
        };
        
        /// <summary>
        /// Holds the ground bond codes, 10120 to 10125. Only LookupGroundBondCode reads this table.
        /// </summary>
        private static readonly Dictionary<string, int>
            GroundBondFailureCodes = new Dictionary<string, int>(StringComparer.InvariantCultureIgnoreCase)
            {
                {"Abort", 10120},
                {"HI-Limit", 10121},
                {"LO-Limit", 10122},
                {"Interlock Open", 10123},
                {"Hi-Limit V", 10124},
                {"Lo-Limit V", 10125}
            };

        /// <summary>
        /// Holds the default result codes, 10130 to 10149. Texts such as "Abort" appear in all
        /// three tables with a different code in each.
        /// </summary>
        private static readonly Dictionary<string, int>
           FailureCodes = new Dictionary<string, int>(StringComparer.InvariantCultureIgnoreCase)
            {
                {"Abort", 10130},
                {"HI-Limit", 10131},
                {"HI-Limit T", 10132},
                {"HI-Limit R", 10133},
                {"LO-Limit", 10134},
                {"LO-Limit T", 10135},
                {"LO-Limit R", 10136},
                {"MAX-LIMIT", 10137},
                {"MIN-LIMIT", 10138},
                {"CONT-Fail", 10139},
                {"Arc-Fail", 10140},
                {"Short", 10141},
                {"Charge-LO", 10142},
                {"Breakdown", 10143},
                {"GND-FLT", 10144},
                {"Interlock Open", 10145},
                {"Ramp-Hi", 10146},
                {"Delay", 10147},
                {"Ramp Up", 10148},
                {"Dwell", 10149}
            };
        
        /// <summary>
        /// Maps each test type to an index from 1 to 5. With the invariant-culture comparer that
        /// ignores case, "acw" returns 4.
        /// </summary>
        private static readonly Dictionary<string, int>
            TestIndices = new Dictionary<string, int>(StringComparer.InvariantCultureIgnoreCase)
            {
                {"CONT", 1},
                {"IR", 2},
                {"DCW", 3},
                {"ACW", 4},
                {"GND", 5}
            };

        /// <summary>
        /// Returns -1 for an unknown type. A null test throws ArgumentNullException from
        /// ContainsKey.
        /// </summary>
        public static int LookupTestIndex(string test)
        {
            if (!TestIndices.ContainsKey(test))
            {
                return -1;
            }

            return TestIndices[test];
        }

        /// <summary>
        /// When version1 is true the v1 table is used, otherwise the default table. For example,
        /// "HI-Limit T" gives 10132 by default but -1 with version1 true, because the v1 table has
        /// no such key.
        /// </summary>
        public static int LookupCode(string result, bool version1 = false)
        {
            if (version1)
            {
                if (!FailureCodesv1.ContainsKey(result))
                {
                    return -1;
                }

                return FailureCodesv1[result];
            }
            else
            {
                if (!FailureCodes.ContainsKey(result))
                {
                    return -1;
                }

                return FailureCodes[result];
            }
        }

        public static int LookupGroundBondCode(string result)
        {
            if (!GroundBondFailureCodes.ContainsKey(result))
            {
                return -1;
            }
            
            return GroundBondFailureCodes[result];
        }
    }
}
