// Stand-in for the INGEAR.NET ABLink driver (PLC-5, SLC, MicroLogix): see MemoryDevice.cs.
using System;
using INGEAR;

namespace ABLink
{
    public class Tag : DriverTag
    {
        public Tag() { }
        public Tag(string name) : base(name) { }
    }

    public class TagGroup : DriverTagGroup<Tag> { }

    /// <summary>DF1 serial link settings; the device behind it is the in-memory device named by the port.</summary>
    public class CommDF1
    {
        public enum BAUD { B9600 = 9600 }
        public enum COMMS { FULL }
        public enum CHECKSUM { CRC }

        public CommDF1(string portName) => PortName = portName;

        public string PortName { get; }
        public BAUD BaudRate { get; set; }
        public COMMS CommsType { get; set; }
        public CHECKSUM CheckSumValue { get; set; }
        public int Timeout { get; set; }
        public bool IsConnected { get; private set; }

        public int Connect()
        {
            IsConnected = true;
            return 0;
        }
    }

    public class Controller : DriverController<Tag>
    {
        public class ControllerEventArgs : EventArgs
        {
            public ControllerEventArgs(int result) => Result = result;
            public int Result { get; }
        }

        /// <summary>Raised after every connect, read and write with its result.</summary>
        public event EventHandler Action;

        public Enum DriverType { get; set; }
        public Enum CPUType { get; set; }
        public CommDF1 Transport { get; set; }

        protected override string Address => Transport?.PortName ?? IPAddress;

        protected override int Result(string error)
        {
            var result = base.Result(error);
            Action?.Invoke(this, new ControllerEventArgs(result));
            return result;
        }
    }
}
