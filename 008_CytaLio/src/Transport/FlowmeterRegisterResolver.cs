/*
 * Maps raw unit codes read from lookup registers to readable unit names. GetLookupValue picks a
 * table by the register's full configured address, and each private table maps one code to a fixed
 * string.
 */
using System;
using System.Linq;
using System.Text;

namespace CytaLio.Transport
{
    public class FlowmeterRegisterResolver
    {
        /// <summary>
        /// Set per register; FlowmeterRegister.DisplayValue decodes Integer, Lookup and Float, and
        /// returns null for Ascii.
        /// </summary>
        public enum RegisterType
        {
            Integer,
            Lookup,
            Float,
            Ascii
        }

        #region Lookup Tables
        /// <summary>
        /// Keyed by the address as configured, so FlowmeterRegister passes its stored address
        /// rather than the zero-based read address. An address with no table gives null, while a
        /// code missing from a table gives Unknown.
        /// </summary>
        public static String GetLookupValue(int iAddress, ushort iValue)
        {
            // The address is compared exactly as an int, so the zero-based form, such as 38
            // instead of 40039, matches no case.
            switch (iAddress)
            {
                // Example: address 40039 with code 75 goes to the mass flow table and returns
                // Kilograms/hour.
                case 40039:
                    return GetLookupValue_MassFlowUnits(iValue);

                case 40040:
                    return GetLookupValue_DensityUnits(iValue);

                case 40041:
                    return GetLookupValue_TemperatureUnits(iValue);

                case 40042:
                    return GetLookupValue_VolumeFlowUnits(iValue);

                // 40043 has no case and falls through to the default, returning null.
                case 40044:
                    return GetLookupValue_PressureUnits(iValue);

                case 40045:
                    return GetLookupValue_MassTotalizerUnits(iValue);

                // Returning null here, not Unknown, lets a caller tell an unmapped register apart
                // from an unmapped code.
                default:
                    return null;
            }
        }

        /// <summary>
        /// Codes come in groups: 15 to 19, 22 to 31, 130 to 138, then 235 and 253. The gaps between
        /// them, such as 20 and 21, return Unknown.
        /// </summary>
        private static String GetLookupValue_VolumeFlowUnits(ushort iValue)
        {
            switch (iValue)
            {
                // Example: code 17 read from register 40042 returns Liters/minute.
                case 15:
                    return "Cubic feet/minute";

                case 16:
                    return "Gallons/minute";

                case 17:
                    return "Liters/minute";

                case 18:
                    return "Imperial gallons/Minute";

                case 19:
                    return "Cubic meters/hour";

                case 22:
                    return "Gallons/second";

                case 23:
                    return "Million U.S. gallons/day";

                case 24:
                    return "Liters/second";

                case 25:
                    return "Million liters/day";

                case 26:
                    return "Cubic feet/second";

                case 27:
                    return "Cubic feet/day";

                case 28:
                    return "Cubic Meters/second";

                case 29:
                    return "Cubic Meters/day";

                case 30:
                    return "Imperial gallons/hour";

                case 31:
                    return "Imperial gallons/day";

                case 130:
                    return "Cubic feet/hour";

                case 131:
                    return "Cubic meters/minute";

                case 132:
                    return "Barrels/second";

                case 133:
                    return "Barrels/minute";

                case 134:
                    return "Barrels/hour";

                case 135:
                    return "Barrels/day";

                case 136:
                    return "U.S. gallons/hour";

                case 137:
                    return "Imperial gallons second";

                case 138:
                    return "Liters/hour";

                case 235:
                    return "U.S. gallons/day";

                // 253 returns Special here and in the mass totalizer and mass flow tables.
                case 253:
                    return "Special";

                // Unlisted codes, including 0, return Unknown rather than null, so a display
                // always gets text for any value read.
                default:
                    return "Unknown";
            }
        }

        /// <summary>
        /// Covers codes 1 to 14 without gaps; 0 and anything above 14 return Unknown.
        /// </summary>
        private static String GetLookupValue_PressureUnits(ushort iValue)
        {
            switch (iValue)
            {
                case 1:
                    return "Inches Water";

                case 2:
                    return "Inches Hg";

                case 3:
                    return "Feet Water";

                case 4:
                    return "mm Water";

                case 5:
                    return "mm Hg";

                case 6:
                    return "p.s.i.";

                case 7:
                    return "Bar";

                case 8:
                    return "Millibar";

                case 9:
                    return "Grams/square centimeter";

                case 10:
                    return "Kilograms/square centimeter";

                case 11:
                    return "Pascals";

                case 12:
                    return "Kilopascals";

                case 13:
                    return "Torr";

                case 14:
                    return "Atmospheres";

                default:
                    return "Unknown";
            }
        }

        /// <summary>
        /// Covers 90 to 99 and 104; 100 to 103 return Unknown.
        /// </summary>
        private static String GetLookupValue_DensityUnits(ushort iValue)
        {
            switch (iValue)
            {
                case 90:
                    return "Specific Gravity";

                case 91:
                    return "Grams/cc";

                case 92:
                    return "Kilograms/cubic meter";

                case 93:
                    return "Pounds/gallon";

                case 94:
                    return "Pounds/cubic foot";

                case 95:
                    return "Grams/ml";

                case 96:
                    return "Kilograms/L";

                case 97:
                    return "Grams/L";

                case 98:
                    return "Pounds/cubic inch";

                case 99:
                    return "Short tons/cubic yard";

                case 104:
                    return "Degrees API";

                default:
                    return "Unknown";
            }
        }

        /// <summary>
        /// Only 32 to 35 are named.
        /// </summary>
        private static String GetLookupValue_TemperatureUnits(ushort iValue)
        {
            switch (iValue)
            {
                case 32:
                    return "Celsius";

                case 33:
                    return "Fahrenheit";

                case 34:
                    return "Rankine";

                case 35:
                    return "Kelvin";

                // Any temperature code outside 32 to 35 returns Unknown, the same as unmatched
                // codes in the other tables.
                default:
                    return "Unknown";
            }
        }

        /// <summary>
        /// Covers 60 to 65 plus 253.
        /// </summary>
        private static String GetLookupValue_MassTotalizerUnits(ushort iValue)
        {
            switch (iValue)
            {
                case 60:
                    return "Grams";

                case 61:
                    return "Kilograms";

                case 62:
                    return "Metric tons";

                case 63:
                    return "Pounds";

                case 64:
                    return "Tons";

                case 65:
                    return "Long tons";

                case 253:
                    return "Special";

                // A code just past the named range, such as 66, returns Unknown.
                default:
                    return "Unknown";
            }
        }

        /// <summary>
        /// Covers 70 to 88 without gaps, plus 253.
        /// </summary>
        private static String GetLookupValue_MassFlowUnits(ushort iValue)
        {
            switch (iValue)
            {
                case 70:
                    return "Grams/second";

                case 71:
                    return "Grams/minute";

                case 72:
                    return "Grams/hour";

                case 73:
                    return "Kilograms/second";

                case 74:
                    return "Kilograms/Minute";

                case 75:
                    return "Kilograms/hour";

                case 76:
                    return "Kilograms/day";

                case 77:
                    return "Metric tons/minute";

                case 78:
                    return "Metric tons/hour";

                case 79:
                    return "Metric tons/day";

                case 80:
                    return "Pounds/second";

                case 81:
                    return "Pounds/minute";

                case 82:
                    return "Pounds/hour";

                case 83:
                    return "Pounds/day";
                case 84:
                    return "Tons/minute";

                case 85:
                    return "Tons/hour";

                case 86:
                    return "Tons/day";

                case 87:
                    return "Long tons/hour";

                case 88:
                    return "Long tons/day";

                case 253:
                    return "Special";

                // Example: code 89 returns Unknown, while 88 returns Long tons/day.
                default:
                    return "Unknown";
            }
        }

        #endregion
    }
}
