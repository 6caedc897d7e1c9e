namespace CanOpen
{
    public static class EndianHelper
    {
        public static ushort SwapBytes(ushort x)
        {
            // For example, 0x1234 becomes 0x3412.
            return (ushort)(((ushort)(x & 0xFF) << 8) | ((x >> 8) & 0xFF));
        }
        public static uint SwapBytes(uint x)
        {
            // swap adjacent 16-bit blocks
            x = (x >> 16) | (x << 16);
            // swap adjacent 8-bit blocks
            return ((x & 0xFF00FF00) >> 8) | ((x & 0x00FF00FF) << 8);
        }
        /// <summary>
        /// The uint cast keeps the shift from copying the sign bit. For example, 0x12345678 becomes
        /// 0x78563412.
        /// </summary>
        public static int SwapBytes(int x)
        {
            // swap adjacent 16-bit blocks
            x = (int)((uint)x >> 16) | (x << 16);
            // swap adjacent 8-bit blocks
            return (int)(((x & 0xFF00FF00) >> 8) | ((x & 0x00FF00FF) << 8));
        }
    }
}
