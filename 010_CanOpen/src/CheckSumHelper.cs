/*
 * Computes a bitwise 16-bit CRC over a byte array.
 */
namespace CanOpen
{
    public class CheckSumHelper
    {
        public static ushort CalculateCrc(byte[] data)
        {
            // Polynomial 0x1021, start value 0, most significant bit first and no final XOR, the
            // CRC-16/XMODEM form; empty input returns 0.
            ushort crc = 0x00;
            foreach (byte b in data)
            {
                crc ^= (ushort)(b << 8);
                for (int i = 0; i < 8; i++)
                {
                    if ((crc & 0x8000) > 0)
                        crc = (ushort)((crc << 1) ^ 0x1021);
                    else
                        crc <<= 1;
                }
            }
            return crc;
        }

     }
}
