/*
 * Holds one shared table that turns the short reply codes an instrument sends back into readable
 * messages. Lookups match the key exactly, so a code that is not listed has no entry.
 */
using System.Collections.Generic;

namespace CytaLio.Device
{
    public class BeltadorInficonLookups
    {
        /// <summary>
        /// Both "E00" and "OK" give Success. The setter is private, but the dictionary is still
        /// mutable, so callers can add or change entries.
        /// </summary>
        public static Dictionary<string, string> ErrorCodes { get; private set; } = new Dictionary<string, string> {
            { "E00", "Success" }, { "OK", "Success" },
            { "E01", "Command Invalid, Must start with Asterisk" },
            { "E02", "Command Invalid, Illegal Blank" },
            { "E03", "Command Invalid, Illegal Word 1" },
            { "E04", "Command Invalid, Illegal Word 2" },
            { "E05", "Command Invalid, Illegal Word 3" },
            { "E06", "Command Invalid, RS232 Control Disabled" },
            { "E07", "Command Invalid, Incorrect Argument" },
            { "E08", "No Data Available" },
            { "E10", "Command Invalid, Not Available Currently" },
            { "E11", "Command Invalid, Not a queryable field" },
            { "E12", "Command Invalid, Field is query-only" },
            { "E13", "Command Invalid, Non-Implemented Feature" }
        };
    }
}
