/*
 * Zips every file under a directory tree that the filter accepts. Entry names are made relative to
 * the source folder, or to its parent when the base directory is included. File paths are listed
 * first and entry names are computed from them in the same order. The archive's parent folder is
 * created if it does not exist.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Text;

namespace LocalUpdate.Utility
{
	public static class ZipHelper
	{
		public static void CreateFromDirectory(string sourceDirectoryName, string destinationArchiveFileName, CompressionLevel compressionLevel, bool includeBaseDirectory, Encoding entryNameEncoding, Predicate<string> filter)
		{
			if (string.IsNullOrEmpty(sourceDirectoryName))
			{
				throw new ArgumentNullException("sourceDirectoryName");
			}

			if (string.IsNullOrEmpty(destinationArchiveFileName))
			{
				throw new ArgumentNullException("destinationArchiveFileName");
			}

			var files = Directory.GetFiles(sourceDirectoryName, "*", SearchOption.AllDirectories);
			// names[i] corresponds to files[i] by index, and the filter only decides which indices
			// are written.
			var names = GetEntryNames(files, sourceDirectoryName, includeBaseDirectory);

			if (!Directory.Exists(Path.GetDirectoryName(destinationArchiveFileName)))
				Directory.CreateDirectory(Path.GetDirectoryName(destinationArchiveFileName));

			using (var zipFileStream = new FileStream(destinationArchiveFileName, FileMode.Create))
			using (var archive = new ZipArchive(zipFileStream, ZipArchiveMode.Create))
			{
				for (int i = 0; i < files.Length; i++)
				{
					if (filter(files[i]))
					{
						archive.CreateEntryFromFile(files[i], names[i], compressionLevel);
					}
				}
			}
		}

		private static string[] GetEntryNames(string[] names, string sourceFolder, bool includeBaseName)
		{
			if (names == null || names.Length == 0)
				return new String[0];

			// Example: with includeBaseName set, the source C:\A\B becomes C:\A. That gives length
			// 4, plus 1 for the separator, so C:\A\B\x.txt becomes the entry B\x.txt.
			if (includeBaseName)
				sourceFolder = Path.GetDirectoryName(sourceFolder);

			int length = string.IsNullOrEmpty(sourceFolder) ? 0 : sourceFolder.Length;
			// One is added for the separator that follows the folder in every file path, unless
			// the folder already ends with a separator.
			if (length > 0 && sourceFolder != null && sourceFolder[length - 1] != Path.DirectorySeparatorChar && sourceFolder[length - 1] != Path.AltDirectorySeparatorChar)
				length++;

			var result = new String[names.Length];
			for (int i = 0; i < names.Length; i++)
			{
				result[i] = names[i].Substring(length);
			}
			return result;
		}
	}
}
