/*
 * Maps each supported DataType to a decoder from raw bytes and an encoder back to bytes, so tag
 * values can move between reply payloads and .NET values; other types pass through unconverted.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Melvirex.DevCom.Data
{
  internal static class TagUtilities
  {
    /// <summary>
    /// Decoders read from index 0 with BitConverter, which follows the host's byte order; Bool is
    /// true for any nonzero first byte.
    /// </summary>
    private static Dictionary<DataType, Func<byte[], object>> toNet = new Dictionary<DataType, Func<byte[], object>>()
    {
      {
        DataType.Bool,
        bytes => bytes[0] != 0
      },
      {
        DataType.SByte,
        bytes => (sbyte) bytes[0]
      },
      {
        DataType.UShort,
        bytes => BitConverter.ToUInt16(bytes, 0)
      },
      {
        DataType.UInt,
        bytes => BitConverter.ToUInt32(bytes, 0)
      },
      {
        DataType.ULong,
        bytes => BitConverter.ToUInt64(bytes, 0)
      },
      {
        DataType.Short,
        bytes => BitConverter.ToInt16(bytes, 0)
      },
      {
        DataType.Int,
        bytes => BitConverter.ToInt32(bytes, 0)
      },
      {
        DataType.Long,
        bytes => BitConverter.ToInt64(bytes, 0)
      },
      {
        DataType.Real,
        bytes => BitConverter.ToSingle(bytes, 0)
      }
    };
    /// <summary>
    /// True is encoded as a single 0xFF byte and false as 0x00. Numeric values go through Convert
    /// first, which throws OverflowException when a value does not fit the target type.
    /// </summary>
    private static Dictionary<DataType, Func<object, byte[]>> fromNet = new Dictionary<DataType, Func<object, byte[]>>()
    {
      {
        DataType.Bool,
        val => !(bool) val ? new byte[1] : new byte[1]
        {
          byte.MaxValue
        }
      },
      {
        DataType.SByte,
        val => new byte[1]
        {
          (byte) System.Convert.ToSByte(val)
        }
      },
      {
        DataType.UShort,
        val => BitConverter.GetBytes(System.Convert.ToUInt16(val))
      },
      {
        DataType.UInt,
        val => BitConverter.GetBytes(System.Convert.ToUInt32(val))
      },
      {
        DataType.ULong,
        val => BitConverter.GetBytes(System.Convert.ToUInt64(val))
      },
      {
        DataType.Short,
        val => BitConverter.GetBytes(System.Convert.ToInt16(val))
      },
      {
        DataType.Int,
        val => BitConverter.GetBytes(System.Convert.ToInt32(val))
      },
      {
        DataType.Long,
        val => BitConverter.GetBytes(System.Convert.ToInt64(val))
      },
      {
        DataType.Real,
        val => BitConverter.GetBytes(System.Convert.ToSingle(val))
      }
    };

    /// <summary>
    /// Types without a decoder get back the same input sequence object, not a converted value.
    /// </summary>
    internal static object Convert(DataType type, IEnumerable<byte> value) => !TagUtilities.toNet.ContainsKey(type) ? value : TagUtilities.toNet[type](value.ToArray());

    internal static object Convert(DataType type, object value) => !TagUtilities.fromNet.ContainsKey(type) ? value : TagUtilities.fromNet[type](value);
  }
}
