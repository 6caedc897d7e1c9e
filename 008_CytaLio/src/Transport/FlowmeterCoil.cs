/*
 * Holds one coil's address, label, last read value and a pending write. QueueWrite stores the
 * value and raises AwatingWrite together; nothing in this class clears the flag.
 */
namespace CytaLio.Transport
{
    public class FlowmeterCoil
    {
        public enum CoilAccessType : int
        {
            Read,
            Write,
            ReadWrite
        }

        private ushort iAddress = 0;
        public FlowmeterCoil(ushort iCoilAddress, string sCoilDisplay)
        {
            this.iAddress = iCoilAddress;
            this.Display = sCoilDisplay;
        }

        public void QueueWrite(bool bValue)
        {
            this.WriteValue = bValue;
            this.AwatingWrite = true;
        }

        public bool WriteValue { get; set; } = false;

        public bool AwatingWrite { get; set; } = false;

        public string Display { get; set; }

        public CoilAccessType AccessType { get; set; }

        public bool Value { get; set; } = false;

        public ushort ReadAddress
        {
            get
            {
                // Keeps the last four digits and subtracts one: coil 3 gives 2, and 10003 also
                // gives 2. An address of 0 or any multiple of 10000 gives -1, which makes
                // Convert.ToUInt16 throw OverflowException.
                return System.Convert.ToUInt16((iAddress % 10000 - 1));
            }
        }



    }
}
