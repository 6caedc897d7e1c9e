// Stand-in for NModbus4 (see ModbusSerialMaster.cs): the frame checks.
using System.Linq;

namespace Modbus.Utility
{
    public static class ModbusUtility
    {
        /// <summary>Modbus CRC-16 (polynomial 0xA001, start 0xFFFF), low byte first.</summary>
        public static byte[] CalculateCrc(byte[] data)
        {
            ushort crc = 0xFFFF;
            foreach (var b in data)
            {
                crc ^= b;
                for (var i = 0; i < 8; i++)
                    crc = (ushort) ((crc & 1) != 0 ? crc >> 1 ^ 0xA001 : crc >> 1);
            }

            return new[] {(byte) crc, (byte) (crc >> 8)};
        }

        /// <summary>Modbus ASCII LRC: the two's complement of the byte sum.</summary>
        public static byte CalculateLrc(byte[] data) => (byte) -data.Aggregate(0, (sum, b) => sum + b);
    }
}
