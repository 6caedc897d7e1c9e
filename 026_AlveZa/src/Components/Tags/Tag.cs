/*
 * Holds one named, typed value and converts each non-null assignment toward the .NET type chosen
 * by its Tag_Type; a tag that was never set reads as a type-specific default. A tag is built from
 * a DataRow or from explicit arguments, and in both cases an initial value goes through the same
 * Value setter as later writes. When a change stores a value that differs from the old one, the
 * static ValueChanged event fires, shared by all tags, with the tag as sender and a TagEventArgs
 * holding the old value. FullName gives a "TAGGROUP::group::TAG::name" string that TagList can
 * parse back. The To...Type methods map the tag type onto fixed integer code tables.
 */
using System;
using System.Data;
using Microsoft.VisualBasic;

namespace AlveZa.Components.Tags
{
    [Serializable]
    public class Tag
    {
        /// <summary>
        /// The numeric values are part of stored data: the DataRow constructor and TagGroup cast
        /// the "TagType" column straight to this enum, so renumbering members changes how saved
        /// rows load.
        /// </summary>
        public enum Tag_Type
        {
            Raw = 0,
            Bool = 1,       // Int16
            SInt = 2,       // Sint System.Byte
            Int = 3,        // System.Int16
            DInt = 4,       // System.Int32
            LInt = 5,       // System.Int64
            Real = 6,       // Single
            STR = 7,        // System.String
            Lookup = 8,     // Mapped Int to STR
            BitPos = 9,     // INT bit pos as Bool
            Composite = 10, // for prepping a readback
            SubString = 11,
            Special = 12
        }

        private string sName;
        private string sSource;
        /// <summary>
        /// Null until the first non-null assignment; while it is null, Value reports
        /// GetDefaultValue(Type) instead.
        /// </summary>
        private object oValue;
        private string sGroupName;
        private Tag_Type tTagType;
        /// <summary>
        /// Kept apart from the live value, so the starting value can still be read after later
        /// writes; both constructors assign it only when one is supplied.
        /// </summary>
        public object InitialValue { get; set; }
        /// <summary>
        /// Milliseconds since the Unix epoch of the last assignment attempt, updated even when null
        /// is assigned; it is not serialized, so a deserialized tag reads 0.
        /// </summary>
        [NonSerialized] public long LastUpdateTime;
        private int iBitPosition;

        /// <summary>
        /// Static, so one subscription receives changes from every Tag instance; handlers tell tags
        /// apart through sender or TagEventArgs.Tag.
        /// </summary>
        public static event EventHandler ValueChanged;

        /// <summary>
        /// Picks the target type for the Value setter and for its error message. Raw, Special,
        /// BitPos and any unlisted value map to Object, which every non-null value matches, while
        /// Lookup, SubString and Composite are handled as strings like STR.
        /// </summary>
        public static System.Type GetSystemTypeFromTagType(Tag_Type tt)
        {
            switch (tt)
            {
                case Tag.Tag_Type.Raw:
                    return typeof(System.Object);
                case Tag.Tag_Type.Special:
                    return typeof(System.Object);
                case Tag.Tag_Type.Bool:
                    return typeof(System.Boolean);
                case Tag.Tag_Type.SInt:

                    return typeof(System.SByte);
                case Tag.Tag_Type.Int:

                    return typeof(System.Int16);
                case Tag.Tag_Type.DInt:

                    return typeof(System.Int32);

                case Tag.Tag_Type.LInt:

                    return typeof(System.Int64);

                case Tag.Tag_Type.Real:

                    return typeof(System.Single);

                case Tag.Tag_Type.STR:

                    return typeof(System.String);

                case Tag.Tag_Type.Lookup:

                    return typeof(System.String);
                case Tag.Tag_Type.SubString:

                    return typeof(System.String);
                case Tag.Tag_Type.Composite:

                    return typeof(System.String);

                default:

                    return typeof(System.Object);
            }
        }

        /// <summary>
        /// Name, GroupName, Source, TagType and BitPos must hold non-null values of the cast types
        /// (string, an Int32 for the enum, int); a DBNull in any of them fails its cast. Alias and
        /// InitialValue may be DBNull and are then left unset.
        /// </summary>
        public Tag(DataRow dr)
        {
            if (dr == null) throw new NoNullAllowedException("Null DataRow is not allowed for a Tag!");
            this.sName = (string)dr["Name"];
            this.sGroupName = (string)dr["GroupName"];
            this.sSource = (string)dr["Source"];
            this.tTagType = (Tag_Type)dr["TagType"];
            this.iBitPosition = (int)dr["BitPos"];
            if (dr["Alias"] != System.DBNull.Value) this.sAlias = (string)dr["Alias"];
            if (dr["InitialValue"] != System.DBNull.Value)
            {
                this.InitialValue = dr["InitialValue"];
                // Goes through the setter, so the stored value is converted to the tag type, and
                // ValueChanged fires during construction because the old value is still null.
                this.Value = this.InitialValue;
            }
        }
        /// <summary>
        /// Field initializers run before any constructor body, so this default survives in the
        /// DataRow constructor when Alias is DBNull, while the other constructor always overwrites
        /// it, even with null.
        /// </summary>
        private string sAlias = "N/A";
        /// <summary>
        /// A null initialValue leaves both InitialValue and the live value unset, so Value returns
        /// the type default until the first write.
        /// </summary>
        public Tag(string name, string groupname, string sourcename, Tag_Type type, int bitpos, string @alias, object initialValue = null)
        {
            this.sName = name;
            this.sGroupName = groupname;
            this.sSource = sourcename;
            this.tTagType = type;
            this.iBitPosition = bitpos;
            this.sAlias = @alias;
            if (initialValue != null)
            {
                this.InitialValue = initialValue;
                this.Value = this.InitialValue;
            }
        }

        public string Alias
        {
            get
            {
                return sAlias;
            }
            set
            {
                sAlias = value;
            }
        }

        public string Name
        {
            get
            {
                return sName;
            }
            set
            {
                sName = value;
            }
        }
        public string GroupName
        {
            get
            {
                return sGroupName;
            }
            set
            {
                sGroupName = value;
            }
        }
        /// <summary>
        /// Group "Line1" and name "Speed" give "TAGGROUP::Line1::TAG::Speed", the form
        /// TagList.Tag(string) splits on "::"; a group or tag name that itself contains "::" would
        /// not parse back the same way.
        /// </summary>
        public string FullName
        {
            get
            {
                return "TAGGROUP::" + GroupName + "::TAG::" + Name;
            }
        }
        public string Source
        {
            get
            {
                return sSource;
            }
            set
            {
                sSource = value;
            }
        }

        /// <summary>
        /// Convert.ChangeType needs an IConvertible value and uses the current culture, so "1.5"
        /// may parse differently between cultures; overflow or bad format throws.
        /// </summary>
        private T ConvertValue<T>(object value)
        {
            return (T)Convert.ChangeType(value, typeof(T));
        }
        public object Value
        {
            get
            {
                // A tag that was never set reports a sentinel, e.g. -999 for DInt or "[NULL]" for
                // STR; Raw, BitPos, Lookup and the other unlisted types return null.
                if (this.oValue == null)
                {
                    return GetDefaultValue(Type);
                }
                return this.oValue;
            }
            // There are three paths, tried in order. If the value already has the exact target
            // type, it is stored as it is. If the target is Object (Raw, Special, BitPos), Raw and
            // Special keep the value and BitPos converts it to Boolean. Otherwise the value is
            // converted per type, and failures are rethrown as InvalidCastException.
            set
            {
                // Captured before any change, so the equality test and the event both see the
                // previous value.
                object oldvalue = this.oValue;
                System.Type systemType = GetSystemTypeFromTagType(Type);
                // Stamped before the null check, so assigning null refreshes LastUpdateTime but
                // keeps the old value and raises no event.
                LastUpdateTime = (long)DateTime.UtcNow.Subtract(new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalMilliseconds;
                if (value == null) return; // do nothing
                if (value.GetType() == systemType)
                {
                    this.oValue = value;
                    // Equals on the new boxed value decides whether to notify: the first
                    // assignment fires because oldvalue is null, and writing an equal value again
                    // is silent.
                    if (oValue.Equals(oldvalue) == false) ValueChanged?.Invoke(this, new TagEventArgs(this, oldvalue));

                }
                else if (systemType.IsInstanceOfType(value))
                {
                    switch (Type)
                    {
                        case Tag_Type.Bool:
                            this.oValue = ConvertValue<Boolean>(value);
                            break;
                        // BitPos arrives here for any non-null input; nonzero numbers give true,
                        // strings must read True or False, and a failure here is not wrapped in
                        // InvalidCastException.
                        case Tag_Type.BitPos:
                            this.oValue = ConvertValue<Boolean>(value);
                            break;
                        case Tag_Type.SInt:
                            this.oValue = ConvertValue<Byte>(value);
                            break;
                        case Tag_Type.Int:
                            this.oValue = ConvertValue<Int16>(value);
                            break;
                        case Tag_Type.DInt:
                            this.oValue = ConvertValue<Int32>(value);
                            break;
                        case Tag_Type.LInt:
                            this.oValue = ConvertValue<Int64>(value);
                            break;
                        case Tag_Type.Real:
                            this.oValue = ConvertValue<Single>(value);
                            break;
                        case Tag_Type.STR:
                        case Tag_Type.Lookup:
                        case Tag_Type.Composite:
                        case Tag_Type.SubString:
                            this.oValue = ConvertValue<String>(value);
                            break;
                        case Tag_Type.Raw:
                        case Tag_Type.Special:
                            this.oValue = value;
                            break;
                        default:
                            throw new NotSupportedException("There's no use-case for '" + Type.ToString() + "' setup in the tag class yet.");
                    }
                    if (oValue.Equals(oldvalue) == false) ValueChanged?.Invoke(this, new TagEventArgs(this, oldvalue));

                }
                else
                {
                    try
                    {
                        switch (Type)
                        {
                            case Tag_Type.Bool:
                                // Numeric input counts as true only when it equals 1 after Int16
                                // conversion: "1" gives true, while 0 and 2 give false;
                                // out-of-range numbers throw and are reported as
                                // InvalidCastException.
                                if (Information.IsNumeric(value))
                                {
                                    this.oValue = Convert.ToInt16(value) == 1;
                                }
                                else
                                {
                                    // Non-numeric input must be a Boolean string such as "True" or
                                    // "false".
                                    this.oValue = this.ConvertValue<Boolean>(value);
                                }
                                break;
                            case Tag_Type.SInt:
                                this.oValue = this.ConvertValue<SByte>(value);
                                break;
                            case Tag_Type.Int:
                                this.oValue = this.ConvertValue<Int16>(value);
                                break;
                            case Tag_Type.DInt:
                                this.oValue = this.ConvertValue<Int32>(value);
                                break;
                            case Tag_Type.LInt:
                                this.oValue = this.ConvertValue<Int64>(value);
                                break;
                            case Tag_Type.Real:
                                this.oValue = this.ConvertValue<Single>(value);
                                break;
                            case Tag_Type.STR:
                            case Tag_Type.Lookup:
                            case Tag_Type.Composite:
                            case Tag_Type.SubString:
                                this.oValue = this.ConvertValue<String>(value);
                                break;
                            case Tag_Type.Raw:
                            case Tag_Type.Special:
                                this.oValue = value;
                                break;
                            default:
                                throw new NotSupportedException("There's no use-case for '" + Type.ToString() + "' setup in the tag class yet.");
                        }

                        // This call sits inside the try, so an exception from a ValueChanged
                        // handler on this path also surfaces as an InvalidCastException.
                        if (oValue.Equals(oldvalue) == false) ValueChanged?.Invoke(this, new TagEventArgs(this, oldvalue));
                    }
                    catch (Exception)
                    {
                        // The original exception is not attached; the message names the value, the
                        // tag and the expected type, e.g. "Value abc was not correct type for Tag
                        // Speed; Expected System.Int32."
                        throw new InvalidCastException("Value " + value.ToString() + " was not correct type for Tag " + Name + "; Expected " + GetSystemTypeFromTagType(Type).ToString() + ".");
                    }
                }
            }
        }
        /// <summary>
        /// Changing Type does not convert the stored value, so the tag can keep a value of the old
        /// type until the next write.
        /// </summary>
        public Tag_Type Type
        {
            get
            {
                return tTagType;
            }
            set
            {
                tTagType = value;
            }
        }
        public int BitPosition
        {
            get
            {
                return iBitPosition;
            }
            set
            {
                iBitPosition = value;
            }
        }


        /// <summary>
        /// Only Bool through STR have their own codes; every other tag type shares the default
        /// code.
        /// </summary>
        public int ToLogixType()
        {
            switch (Type)
            {
                case Tag_Type.Bool:
                    return 0;
                case Tag_Type.SInt:
                    return 1;
                case Tag_Type.Int:
                    return 2;
                case Tag_Type.DInt:
                    return 3;
                case Tag_Type.LInt:
                    return 5;
                case Tag_Type.Real:
                    return 4;
                case Tag_Type.STR:
                    return 6;
                default:
                    return 7; // return raw; fileters seem to be working from pmon.
            }
        }
        /// <summary>
        /// Uses a different code table from ToLogixType, so a code only has meaning together with
        /// the method that produced it.
        /// </summary>
        public int ToSiemensS7Type()
        {
            switch (Type)
            {
                case Tag_Type.Bool:
                    return 0;
                case Tag_Type.SInt:
                    return 2;
                case Tag_Type.Int:
                    return 3;
                case Tag_Type.DInt:
                    return 5;
                case Tag_Type.LInt:
                    return 8;
                case Tag_Type.Real:
                    return 7;
                case Tag_Type.STR:
                    return 12;
                default:
                    return 7; // return raw; fileters seem to be working from pmon.
            }
        }

        /// <summary>
        /// A third code table, whose default differs from those of the other two methods.
        /// </summary>
        public int ToSLCType()
        {
            switch (Type)
            {
                case Tag_Type.Bool:
                    return 0;
                case Tag_Type.SInt:
                    return 7;
                case Tag_Type.Int:
                    return 1;
                case Tag_Type.DInt:
                    return 2;
                case Tag_Type.LInt:
                    return 5;
                case Tag_Type.Real:
                    return 3;
                case Tag_Type.STR:
                    return 4;
                default:
                    return 17; // return raw; fileters seem to be working from pmon.
            }
        }
        public override string ToString()
        {
            return this.FullName;
        }
        /// <summary>
        /// Reads Value, so an unset tag shows its type default rather than an empty field.
        /// </summary>
        public string DebugString()
        {
            return "[TAGGROUP::" + this.GroupName + "::TAG::" + this.Name + ",Alias:" + sAlias + ",Value:" + Value + "]";
        }
        /// <summary>
        /// Gives negative sentinels for the numeric types, false for Bool and "[NULL]" for STR;
        /// every other type, including Lookup and BitPos, yields null.
        /// </summary>
        public static object GetDefaultValue(Tag.Tag_Type type)
        {
            object defaultvalue = null;
            switch (type)
            {
                case Tag.Tag_Type.Bool:
                    defaultvalue = false;
                    break;
                case Tag.Tag_Type.SInt:
                    defaultvalue = SByte.Parse("-99");
                    break;
                case Tag.Tag_Type.Int:
                    defaultvalue = System.Int16.Parse("-999");
                    break;
                case Tag.Tag_Type.DInt:
                    defaultvalue = System.Int32.Parse("-999");
                    break;
                case Tag.Tag_Type.LInt:
                    defaultvalue = System.Int64.Parse("-999");
                    break;
                case Tag.Tag_Type.Real:
                    defaultvalue = Single.Parse("-999.9");
                    break;
                case Tag.Tag_Type.STR:
                    defaultvalue = "[NULL]";
                    break;
            }
            return defaultvalue;
        }
    }

    /// <summary>
    /// Carries the tag after its new value is stored, together with the value it held before, which
    /// is null on the first assignment.
    /// </summary>
    public class TagEventArgs : EventArgs
    {
        public Tag Tag;
        public object Previous;

        public TagEventArgs(Tag tag, object previous)
        {
            this.Tag = tag; this.Previous = previous;
        }
    }
}
