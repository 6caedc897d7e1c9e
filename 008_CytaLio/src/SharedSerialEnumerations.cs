namespace CytaLio
{
    /// <summary>Serial settings stored as numbers in the device rows.</summary>
    public static class SharedSerialEnumerations
    {
        /// <summary>Which serial library opens the port: 0 System.IO.Ports, 1 OpenNETCF.</summary>
        public enum SerialPortType
        {
            DefaultFramework = 0,
            OpenNETCF = 1
        }

        /// <summary>Each value is the rate in bits per second, as the ports are opened with (int)BaudRate.</summary>
        public enum BaudRate
        {
            SerialBaudRate_19200 = 19200
        }
    }
}
