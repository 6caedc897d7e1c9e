namespace Melvirex.DevCom.Data
{
    /// <summary>CIP elementary data type codes, as they lead a read reply and a write request.</summary>
    public enum DataType : ushort
    {
        Unknown = 0,
        Bool = 0xC1,
        SByte = 0xC2,
        Short = 0xC3,
        Int = 0xC4,
        Long = 0xC5,
        UShort = 0xC7,
        UInt = 0xC8,
        ULong = 0xC9,
        Real = 0xCA
    }

    public static class DataTypeExtensions
    {
        /// <summary>Bytes one value of the type takes on the wire; 0 for Unknown.</summary>
        public static ushort Size(this DataType type)
        {
            switch (type)
            {
                case DataType.Bool:
                case DataType.SByte: return 1;
                case DataType.Short:
                case DataType.UShort: return 2;
                case DataType.Int:
                case DataType.UInt:
                case DataType.Real: return 4;
                case DataType.Long:
                case DataType.ULong: return 8;
                default: return 0;
            }
        }
    }
}
