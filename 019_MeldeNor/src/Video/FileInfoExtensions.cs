using System.IO;

namespace MeldeNor.Video
{
    public static class FileInfoExtensions
    {
        /// <summary>
        /// Renames the file within its folder; the FileInfo then describes the renamed file.
        /// </summary>
        public static void Rename(this FileInfo file, string newName)
        {
            file.MoveTo(Path.Combine(file.DirectoryName, newName));
        }
    }
}
