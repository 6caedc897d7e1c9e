using System.Collections.Generic;

namespace MeldeNor.Utilities.Extensions
{
    public static class KeyValuePairExtensions
    {
        /// <summary>
        /// Lets "foreach (var (key, value) in dictionary)" take pairs apart on .NET Framework.
        /// </summary>
        public static void Deconstruct<TKey, TValue>(this KeyValuePair<TKey, TValue> pair, out TKey key, out TValue value)
        {
            key = pair.Key;
            value = pair.Value;
        }
    }
}
