using System;

namespace MeldeNor.HMI.Tag
{
    public static class Extensions
    {
        /// <summary>
        /// Compares a string to be empty, this is used to speed up false comparisons in Tags
        /// Extention on string
        /// </summary>
        /// <param name="str"></param>
        /// <returns>True if string is empty</returns>
        public static Boolean IsEmpty(this string str)
        {
            // Whitespace is not empty. A null string throws NullReferenceException.
            return str.Length == 0;
        }
    }
}
