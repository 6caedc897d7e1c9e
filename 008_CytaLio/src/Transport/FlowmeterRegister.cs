/*
 * Describes a block of holding registers to read, keeps the raw words from the last poll and
 * decodes them by type for display; QueueWrite marks a value for the poll to write back.
 */
using System;
using System.Linq;

namespace CytaLio.Transport
{
    public class FlowmeterRegister
    {
        private int iAddress;

        public ushort ReadAddress
        {
            get
            {
                // Example: 40039 keeps 39 and subtracts one, giving 38; a multiple of 10000 gives
                // -1 and throws OverflowException.
                return Convert.ToUInt16((iAddress % 10000) - 1);
            }
        }

        public FlowmeterRegisterResolver.RegisterType RegisterDataType { get; set; }

        public string Display { get; set; }

        public ushort Length { get; set; }

        public FlowmeterRegister(int Address, String Display, int Length, FlowmeterRegisterResolver.RegisterType Type)
        {
            iAddress = Address;
            this.Display = Display;
            this.Length = (ushort)Length;
            this.RegisterDataType = Type;
        }

        public object DisplayValue
        {
            get
            {
                if (this.RawData == null) return null;

                switch (RegisterDataType)
                {
                    case FlowmeterRegisterResolver.RegisterType.Lookup:
                        // Passes the full configured address, not ReadAddress, together with the
                        // first word.
                        return FlowmeterRegisterResolver.GetLookupValue(this.iAddress, this.RawData[0]);

                    case FlowmeterRegisterResolver.RegisterType.Float:
                        // Lays out word 0's low byte, then its high byte, then word 1's bytes. On
                        // a little-endian host word 0 becomes the low half of the float, and
                        // RawData needs at least two words.
                        byte[] reverseOrder = new byte[]
                            {
                                 Convert.ToByte(RawData[0] & 0xFF),
                                 Convert.ToByte((RawData[0] >> 8) & 0xFF),
                                 Convert.ToByte(RawData[1] & 0xFF),
                                 Convert.ToByte((RawData[1] >> 8) & 0xFF)
                            };
                        return BitConverter.ToSingle(reverseOrder, 0);

                    case FlowmeterRegisterResolver.RegisterType.Integer:
                        return Convert.ToInt32(RawData[0]);

                    // Ascii, and any other type, gives null.
                    default:
                        return null;
                }
            }
        }

        public ushort[] RawData { get; set; }

        public bool AwatingWrite { get; set; }

        public object WriteValue { get; private set; }

        /// <summary>
        /// The next poll writes this value after reading the register, then clears AwatingWrite
        /// whether or not the write succeeded.
        /// </summary>
        public void QueueWrite(object oValue)
        {
            this.WriteValue = oValue;
            this.AwatingWrite = true;
        }
    }
}
