using System;
using Modbus.Device;
using System.IO.Ports;
using System.Net.Sockets;

namespace LanneRex {
	public static class FlowmeterTools {
		private const byte SlaveId = 111;
		public const ushort SpecialAddress = 365;
		public const ushort UnitsAddress = 38;
		public const ushort PulseAddress = 1107;
		public const ushort ValueAddress = 1100;
		public const ushort RtuAddress = 1132;
		public const ushort ModAddress = 313;
		public const ushort CalibrationAddress = 005;
		public const ushort ExpectedSpecial = 100;
		public const ushort ExpectedUnits = 80;
		public const ushort ExpectedPulse = 1;
		public const float ExpectedValue = 1600.0f;
		public const ushort ExpectedRtu = 2;
		public const ushort ExpectedMod = 1;
		public const bool ExpectedCalibration = true;

		/// <summary>
		/// The port from the host's setting: a serial port name, or host:port of an RTU link over TCP.
		/// </summary>
		public static string PortName = "COM1";
		public static SerialPort Port;
		public static ModbusSerialMaster Master;
		
		/// <summary>
		/// Uses PortName at 8N1 and returns false if it cannot open. Port and Master are shared
		/// statics used by every other method here.
		/// </summary>
		public static bool Open(int baud) {
			string[] link = PortName.Split(':');
			Port = new SerialPort(PortName) {
				BaudRate = baud,
				DataBits = 8,
				Parity = Parity.None,
				StopBits = StopBits.One,
				WriteTimeout = 500,
				ReadTimeout = 500
			};
			try {
				if (link.Length == 2) {
					Master = ModbusSerialMaster.CreateRtu(new TcpClient(link[0], int.Parse(link[1])));
				} else {
					Port.Open();
					Master = ModbusSerialMaster.CreateRtu(Port);
				}
			} catch (Exception) { Console.Out.WriteLine("Could not open " + PortName + "!"); return false; }
			Master.Transport.ReadTimeout = 500;
			Master.Transport.WriteTimeout = 500;
			return true;
		}

		/// <summary>
		/// Requires a prior successful Open, since Port and Master are used without a check.
		/// </summary>
		public static void Close() {
			Port.Close();
			Port.Dispose();
			Master.Transport.Dispose();
		}

		/// <summary>
		/// Reads holding registers, the ones WriteElement writes. With multiple set, it reads two consecutive registers, which
		/// together hold one float.
		/// </summary>
		public static ushort[] ReadElement(ushort register, bool multiple = false) {
			return Master.ReadHoldingRegisters(SlaveId, register, (ushort)(multiple ? 2 : 1));
		}

		public static void WriteElement(ushort register, object data, bool multiple = false) {
			// Writes holding registers. A non-float value must be a boxed ushort, because the
			// unboxing cast throws InvalidCastException for any other boxed type, including int.
			Master.WriteMultipleRegisters(SlaveId, register, multiple ? ToArray(Convert.ToSingle(data)) : new[] {(ushort) data});
		}

		public static bool ReadCoil(ushort register) {
			return Master.ReadCoils(SlaveId, register, 1)[0];
		}

		public static void WriteCoil(ushort register, bool data) {
			Master.WriteSingleCoil(SlaveId, register, data);
		}

		/// <summary>
		/// Joins two registers with the low word first. For example, 1600.0f is 0x44C80000 and
		/// arrives as {0x0000, 0x44C8}.
		/// </summary>
		public static float ToFloat(ushort[] data) {
			byte[] bytes = new byte[4];
			System.Buffer.BlockCopy(data, 0, bytes, 0, 4);
			return BitConverter.ToSingle(bytes, 0);
		}

		/// <summary>
		/// This is the inverse of ToFloat: the first register carries the float's low two bytes.
		/// </summary>
		public static ushort[] ToArray(float data) {
			byte[] bytes = BitConverter.GetBytes(data);
			return new ushort[] { (ushort)(bytes[1] << 8 | bytes[0]), (ushort)(bytes[3] << 8 | bytes[2]) };
		}
	}
}
