using System.IO;
using AlveZa;

namespace MeldeNor.Utilities.Extensions
{
    public static class BeltaDorFileEx
    {
        /// <summary>
        /// A BeltaDorFile named <paramref name="name"/> holding <paramref name="content"/>, made through a
        /// temporary file since BeltaDorFile is read from disk.
        /// </summary>
        public static BeltaDorFile Create(string name, byte[] content)
        {
            string temp = Path.GetTempFileName();
            try
            {
                File.WriteAllBytes(temp, content);
                return new BeltaDorFile(temp) { Name = name };
            }
            finally
            {
                File.Delete(temp);
            }
        }
    }
}
