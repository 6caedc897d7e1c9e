/*
 * Describes one Modbus input to poll: its configured address, label and kind, plus the value last
 * stored by the poll.
 */
using System;

namespace CytaLio.Transport
{
    public class FlowmeterInput
    {
        private int iAddress;

        public FlowmeterInput(int Address, String Display, InputType type)
        {
            iAddress = Address;
            this.Display = Display;
            this.InputRegisterType = type;
        }

        public ushort ReadAddress
        {
            get
            {
                // Example: address 10003 gives 3 - 1 = 2, while any multiple of 10000 gives -1 and
                // throws OverflowException.
                return Convert.ToUInt16((iAddress % 10000) - 1);
            }
        }

        public InputType InputRegisterType { get; set; }

        public string Display { get; set; }

        public object Value { get; set; }

        public enum InputType
        {
            Boolean,
            Integer
        }
    }
}
