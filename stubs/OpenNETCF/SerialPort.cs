// Stand-in for OpenNETCF serial (OpenNETCF.IO.Ports), which is not served here. Only the members
// the program calls; each hands on to a System.IO.Ports.SerialPort. The enums carry the same values
// as their System.IO.Ports namesakes.
using System;
using System.IO;
using System.Linq;

namespace OpenNETCF.IO.Ports
{
    /// <summary>
    /// Values pass to and from the wrapped System.IO.Ports.SerialPort by number through casts, so
    /// the enums must keep matching numbers. Open accepts a name only if the system lists it as a
    /// port or a file of that path exists, and otherwise throws NonExistentPortException before the
    /// inner port is touched.
    /// </summary>
    public enum Handshake { None = 0, XOnXOff = 1, RequestToSend = 2, RequestToSendXOnXOff = 3 }

    public enum Parity { None = 0, Odd = 1, Even = 2, Mark = 3, Space = 4 }

    public enum StopBits { One = 1, Two = 2, OnePointFive = 3 }

    public class SerialPort : IDisposable
    {
        /// <summary>Thrown by Open when no port of that name exists on this machine.</summary>
        public class NonExistentPortException : IOException
        {
            public NonExistentPortException(string portName) : base("Port " + portName + " does not exist.") { }
        }

        private readonly System.IO.Ports.SerialPort _port;

        public SerialPort() => _port = new System.IO.Ports.SerialPort();

        public SerialPort(string portName) => _port = new System.IO.Ports.SerialPort(portName);

        public string PortName { get => _port.PortName; set => _port.PortName = value; }
        public int BaudRate { get => _port.BaudRate; set => _port.BaudRate = value; }
        public int DataBits { get => _port.DataBits; set => _port.DataBits = value; }
        public Parity Parity { get => (Parity) _port.Parity; set => _port.Parity = (System.IO.Ports.Parity) value; }
        public StopBits StopBits { get => (StopBits) _port.StopBits; set => _port.StopBits = (System.IO.Ports.StopBits) value; }
        public Handshake Handshake { get => (Handshake) _port.Handshake; set => _port.Handshake = (System.IO.Ports.Handshake) value; }
        public int ReadTimeout { get => _port.ReadTimeout; set => _port.ReadTimeout = value; }
        public int WriteTimeout { get => _port.WriteTimeout; set => _port.WriteTimeout = value; }
        public bool IsOpen => _port.IsOpen;
        public int BytesToRead => _port.BytesToRead;

        public void Open()
        {
            if (!System.IO.Ports.SerialPort.GetPortNames().Contains(PortName) && !File.Exists(PortName))
                throw new NonExistentPortException(PortName);
            _port.Open();
        }

        public void Close() => _port.Close();
        public void DiscardInBuffer() => _port.DiscardInBuffer();
        public void DiscardOutBuffer() => _port.DiscardOutBuffer();
        public int Read(byte[] buffer, int offset, int count) => _port.Read(buffer, offset, count);
        public void Write(byte[] buffer, int offset, int count) => _port.Write(buffer, offset, count);
        public void Dispose() => _port.Dispose();
    }
}
