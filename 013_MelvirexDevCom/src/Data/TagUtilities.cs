using System;
using System.Collections.Generic;
using System.Linq;

namespace Melvirex.DevCom.Data
{
  internal static class TagUtilities
  {
    private static Dictionary<DataType, Func<byte[], object>> toNet = new Dictionary<DataType, Func<byte[], object>>()
    {
      {
        DataType.Bool,
        (Func<byte[], object>) (bytes => (object) ((int) bytes[0] != 0))
      },
      {
        DataType.SByte,
        (Func<byte[], object>) (bytes => (object) (sbyte) bytes[0])
      },
      {
        DataType.UShort,
        (Func<byte[], object>) (bytes => (object) BitConverter.ToUInt16(bytes, 0))
      },
      {
        DataType.UInt,
        (Func<byte[], object>) (bytes => (object) BitConverter.ToUInt32(bytes, 0))
      },
      {
        DataType.ULong,
        (Func<byte[], object>) (bytes => (object) BitConverter.ToUInt64(bytes, 0))
      },
      {
        DataType.Short,
        (Func<byte[], object>) (bytes => (object) BitConverter.ToInt16(bytes, 0))
      },
      {
        DataType.Int,
        (Func<byte[], object>) (bytes => (object) BitConverter.ToInt32(bytes, 0))
      },
      {
        DataType.Long,
        (Func<byte[], object>) (bytes => (object) BitConverter.ToInt64(bytes, 0))
      },
      {
        DataType.Real,
        (Func<byte[], object>) (bytes => (object) BitConverter.ToSingle(bytes, 0))
      }
    };
    private static Dictionary<DataType, Func<object, byte[]>> fromNet = new Dictionary<DataType, Func<object, byte[]>>()
    {
      {
        DataType.Bool,
        (Func<object, byte[]>) (val => !(bool) val ? new byte[1] : new byte[1]
        {
          byte.MaxValue
        })
      },
      {
        DataType.SByte,
        (Func<object, byte[]>) (val => new byte[1]
        {
          (byte) System.Convert.ToSByte(val)
        })
      },
      {
        DataType.UShort,
        (Func<object, byte[]>) (val => BitConverter.GetBytes(System.Convert.ToUInt16(val)))
      },
      {
        DataType.UInt,
        (Func<object, byte[]>) (val => BitConverter.GetBytes(System.Convert.ToUInt32(val)))
      },
      {
        DataType.ULong,
        (Func<object, byte[]>) (val => BitConverter.GetBytes(System.Convert.ToUInt64(val)))
      },
      {
        DataType.Short,
        (Func<object, byte[]>) (val => BitConverter.GetBytes(System.Convert.ToInt16(val)))
      },
      {
        DataType.Int,
        (Func<object, byte[]>) (val => BitConverter.GetBytes(System.Convert.ToInt32(val)))
      },
      {
        DataType.Long,
        (Func<object, byte[]>) (val => BitConverter.GetBytes(System.Convert.ToInt64(val)))
      },
      {
        DataType.Real,
        (Func<object, byte[]>) (val => BitConverter.GetBytes(System.Convert.ToSingle(val)))
      }
    };

    internal static object Convert(DataType type, IEnumerable<byte> value) => !TagUtilities.toNet.ContainsKey(type) ? (object) value : TagUtilities.toNet[type](value.ToArray<byte>());

    internal static object Convert(DataType type, object value) => !TagUtilities.fromNet.ContainsKey(type) ? value : TagUtilities.fromNet[type](value);
  }
}
