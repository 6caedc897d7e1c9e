/*
 * Turns ASCII lines from a serial device into tag/value pairs using rules loaded from DataRows.
 * The DataRow constructor reads trim flags and a fallback tag pattern from the device row. It then
 * stores regex validator rows and accepted-value rows in two dictionaries keyed by Name.
 * ProcessRegexValidators tries the validators against an input line to pull out a tag name and a
 * value, falls back to the default pattern, trims as configured, and passes the pair to
 * ProcessAcceptedValues, which may swap the value for a configured error value. CleanBuffer, an
 * override of the base class hook, strips five-byte runs that start with ESC from raw byte
 * buffers.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO.Ports;
using System.Linq;
using AlveZa;
using System.Text.RegularExpressions;

namespace CytaLio.Device.GenericSerial
{
    public class ASCIISerialDevice : GenericSerialDevice
    {
        /// <summary>
        /// When true, the extracted tag name is trimmed of surrounding whitespace before the
        /// accepted-value lookup; it stays false unless the device row sets TrimTag.
        /// </summary>
        private bool _trimTag;
        /// <summary>
        /// When true, the extracted value is trimmed before accepted-value checking; it stays false
        /// unless the device row sets TrimValue.
        /// </summary>
        private bool _trimValue;
        /// <summary>
        /// Fallback pattern with two capture groups (tag, value), tried only when no validator
        /// produced either part; an empty string disables it.
        /// </summary>
        private string _defaultTagRegex = "";

        /// <summary>
        /// Validators keyed by Name; a later row with the same Name replaces the earlier one.
        /// </summary>
        private Dictionary<string, RegexValidator> _regexValidators = new Dictionary<string, RegexValidator>();
        /// <summary>
        /// Accepted-value rules keyed by the tag name they check, looked up by
        /// ProcessAcceptedValues.
        /// </summary>
        private Dictionary<string, AcceptedValues> _acceptedValues = new Dictionary<string, AcceptedValues>();

        public Dictionary<string, RegexValidator> RegexValidators
        {
            // Returns a new dictionary so callers cannot add or remove entries in the device's own
            // one; the validator objects inside are shared.
            get { return new Dictionary<string, RegexValidator>(_regexValidators); }
        }

        /// <summary>
        /// Builds a device with no rules, no trimming and no default pattern, so
        /// ProcessRegexValidators returns null for every input.
        /// </summary>
        public ASCIISerialDevice(string deviceName, string portName, int baudRate, Parity parity, int dataBits, StopBits stopBits, Handshake handshake, byte[] lineEnd)
            : base(deviceName, portName, baudRate, parity, dataBits, stopBits, handshake, lineEnd, "", "")
        {
        }

        /// <summary>
        /// TrimTag, TrimValue and DefaultTagRegex are read only when the column exists and is not
        /// DBNull; otherwise the field defaults stay. Rule rows are then added in array order, so
        /// with a duplicate Name the last row wins.
        /// </summary>
        public ASCIISerialDevice(DataRow device, DataRow[] regexValidators, DataRow[] acceptedValues) : base(device)
        {
            if (device.Table.Columns.Contains("TrimTag") && device["TrimTag"] != DBNull.Value)
            {
                _trimTag = Convert.ToBoolean(device["TrimTag"]);
            }

            if (device.Table.Columns.Contains("TrimValue") && device["TrimValue"] != DBNull.Value)
            {
                _trimValue = Convert.ToBoolean(device["TrimValue"]);
            }

            if (device.Table.Columns.Contains("DefaultTagRegex") && device["DefaultTagRegex"] != DBNull.Value)
            {
                _defaultTagRegex = device["DefaultTagRegex"].ToString();
            }

            foreach (DataRow rv in regexValidators)
            {
                AddRegexValidator(rv);
            }

            foreach (DataRow av in acceptedValues)
            {
                AddAcceptedValues(av);
            }
        }

        /// <summary>
        /// Removing before adding turns a repeated Name into an overwrite instead of the
        /// ArgumentException that Dictionary.Add throws on a duplicate key.
        /// </summary>
        protected virtual void AddRegexValidator(DataRow dr)
        {
            var regexValidator = new RegexValidator(dr);
            if (_regexValidators.ContainsKey(regexValidator.Name))
            {
                _regexValidators.Remove(regexValidator.Name);
            }
            _regexValidators.Add(regexValidator.Name, regexValidator);
        }

        /// <summary>
        /// Same overwrite rule as AddRegexValidator, keyed by the tag name the rule applies to.
        /// </summary>
        protected virtual void AddAcceptedValues(DataRow dr)
        {
            var aValues = new AcceptedValues(dr);
            if (_acceptedValues.ContainsKey(aValues.Name))
            {
                _acceptedValues.Remove(aValues.Name);
            }
            _acceptedValues.Add(aValues.Name, aValues);
        }

        protected override byte[] CleanBuffer(byte[] buffer)        // Override CleanBuffer to remove Red Start/Reset codes from buffer.
        {
            if (buffer != null)
            {
                // Each removal cuts five bytes starting at the found position. Example: a 12-byte
                // buffer with the pair at index 3 becomes 7 bytes, keeping bytes 0-2 followed by
                // bytes 8-11.
                int fPos = FindTerminator(buffer, new[] { Convert.ToByte(27), Convert.ToByte(91) });
                while (fPos > -1)
                {
                    // A run that would reach past the end is left in place and the loop stops, so
                    // a cut-off sequence at the tail survives.
                    if (fPos + 5 > buffer.Length)
                    {
                        break;
                    }

                    var newbuff = new byte[buffer.Length - 5];
                    Array.Copy(buffer, 0, newbuff, 0, fPos);
                    Array.Copy(buffer, fPos + 5, newbuff, fPos, newbuff.Length - fPos);
                    buffer = newbuff;

                    // Later passes look for any ESC byte in the shortened buffer, not only ESC
                    // followed by '['.
                    fPos = Array.IndexOf(buffer, Convert.ToByte(27));
                }
            }
            return buffer;
        }

        /// <summary>
        /// Returns (tag, value) after accepted-value checking, or null when no tag name was found.
        /// Only validators whose RegexMatch matches the input take part, in dictionary enumeration
        /// order. The first one that leaves both tag and value non-empty ends the search.
        /// </summary>
        public Tuple<string, string> ProcessRegexValidators(string input)
        {
            Tuple<string, string> ret = null;                  // nullify

            string tagname = "";
            string tagvalue = "";

            // Tag and value are not reset between validators, so a part found by an earlier
            // matching validator carries into later ones.
            foreach (RegexValidator item in RegexValidators.Values)
            {
                if (Regex.IsMatch(input, item.RegexMatch))
                {

                    if (String.IsNullOrEmpty(item.TagRegex))
                    {
                        tagname = item.Name;           // Just set a Tagname to whatever name we are currently processing.
                    }
                    else
                    {
                        var tagRegex = new Regex(item.TagRegex);

                        // Only matches with exactly one capture group count (group 0 plus group
                        // 1); with several matches the last one wins.
                        foreach (Match m in tagRegex.Matches(input))     // If we've got a TagRegex, then find the capture groups.
                        {
                            if (m.Groups.Count == 2)
                            {
                                tagname = m.Groups[1].Value;      // Get first Capture group as tag name
                            }
                        }
                    }

                    // ValueRegex follows the same one-group, last-match-wins rule; if it never
                    // matches, tagvalue keeps its earlier value.
                    var valueRegex = new Regex(item.ValueRegex);

                    foreach (Match m in valueRegex.Matches(input))
                    {
                        if (m.Groups.Count == 2)
                        {
                            tagvalue = m.Groups[1].Value;        // Get first Capture group as Tag Value
                        }
                    }


                    if (!String.IsNullOrEmpty(tagname) && !String.IsNullOrEmpty(tagvalue))
                    {
                        break;                          // stop processing if we found a match
                    }
                }
            }

            // The fallback runs only when both parts are still empty; a tag found without a value
            // skips it.
            if (String.IsNullOrEmpty(tagname) && String.IsNullOrEmpty(tagvalue) && !String.IsNullOrEmpty(_defaultTagRegex))        // if we didn't find a tag&value, then lets try Default TagRegex, if there is one.
            {
                var defaultRegex = new Regex(_defaultTagRegex);

                foreach (Match m in defaultRegex.Matches(input))     // If we've got a TagRegex, then find the capture groups.
                {
                    // A Groups.Count of 3 means exactly two capture groups. For example, a pattern
                    // (\w+)=(\d+) applied to "T1=42" gives tag T1 and value 42.
                    if (m.Groups.Count == 3)
                    {
                        tagname = m.Groups[1].Value;       // Get first capture group as Tagname
                        tagvalue = m.Groups[2].Value;      // Get second capture group as Tagvalue;   
                    }
                }
            }

            // A missing tag name yields null; an empty value is still passed on for checking.
            if (!String.IsNullOrEmpty(tagname))
            {
                if (_trimTag)
                {
                    tagname = tagname.Trim();
                }

                if (_trimValue)
                {
                    tagvalue = tagvalue.Trim();
                }

                ret = ProcessAcceptedValues(tagname, tagvalue);

            }

            return ret;
        }

        /// <summary>
        /// Looks up a rule by tag name. With no rule the pair passes unchanged. With a rule the
        /// value must match AcceptedRegexTest, or it is replaced by ErrorValue while the tag name
        /// is kept.
        /// </summary>
        private Tuple<string, string> ProcessAcceptedValues(string tagname, string tagvalue)
        {
            Tuple<string, string> ret = null;              // nullify
            AcceptedValues aValues = null;

            _acceptedValues.TryGetValue(tagname, out aValues);

            if (aValues != null)
            {
                // Run regex test against tagvalue versus our accepted value.
                if (Regex.IsMatch(tagvalue, aValues.AcceptedRegexTest))
                {
                    ret = new Tuple<string, string>(tagname, tagvalue);           // All Good
                }
                else
                {
                    ret = new Tuple<string, string>(tagname, aValues.ErrorValue);    // Row exists in table but failed validation
                }
            }
            else
            {
                ret = new Tuple<string, string>(tagname, tagvalue);                   // Row not defined, so assume it's good.
            }

            return ret;
        }

    }

    /// <summary>
    /// Immutable rule: RegexMatch decides whether the rule applies to a line, ValueRegex extracts
    /// the value, and TagRegex, when set, extracts the tag name in place of Name.
    /// </summary>
    public class RegexValidator
    {
        private readonly string _name;
        private readonly string _regexMatch;
        private readonly string _valueRegex;
        private readonly string _tagRegex;

        public string Name { get { return _name; } }
        public string RegexMatch { get { return _regexMatch; } }
        public string ValueRegex { get { return _valueRegex; } }
        public string TagRegex { get { return _tagRegex; } }

        public RegexValidator(string name, string regexMatch, string valueRegex, string tagRegex)
        {
            _name = name;
            _regexMatch = regexMatch;
            _valueRegex = valueRegex;
            _tagRegex = tagRegex;

        }

        /// <summary>
        /// The Name, RegexMatch and ValueRegex columns must exist in the row. TagRegex is optional
        /// and stays null when absent or DBNull, which makes ProcessRegexValidators use Name as the
        /// tag.
        /// </summary>
        public RegexValidator(DataRow dr)
        {
            _name = dr["Name"].ToString();
            _regexMatch = dr["RegexMatch"].ToString();
            _valueRegex = dr["ValueRegex"].ToString();

            if (dr.Table.Columns.Contains("TagRegex") && dr["TagRegex"] != DBNull.Value)
            {
                _tagRegex = dr["TagRegex"].ToString();
            }

        }
    }

    /// <summary>
    /// Validation rule for one tag: AcceptedRegexTest is matched against the extracted value, and
    /// ErrorValue replaces a value that fails.
    /// </summary>
    public class AcceptedValues
    {
        private readonly string _name;
        private readonly string _acceptedRegexTest;
        private readonly string _errorValue;

        public string Name {get { return _name; }}
        public string AcceptedRegexTest { get { return _acceptedRegexTest; } }
        public string ErrorValue { get { return _errorValue; } }

        public AcceptedValues(string name, string acceptedRegexTest, string errorValue)
        {
            _name = name;
            _acceptedRegexTest = acceptedRegexTest;
            _errorValue = errorValue;
        }

        /// <summary>
        /// The Name, AcceptedValueRegex and ErrorValue columns must all exist. A DBNull cell
        /// becomes an empty string through ToString, and an empty AcceptedRegexTest matches every
        /// value.
        /// </summary>
        public AcceptedValues(DataRow dr)
        {
            _name = dr["Name"].ToString();
            _acceptedRegexTest = dr["AcceptedValueRegex"].ToString();
            _errorValue = dr["ErrorValue"].ToString();
        }
    }
}
