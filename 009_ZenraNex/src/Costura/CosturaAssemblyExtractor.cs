/*
 * Reads assemblies that are embedded as resources in the entry assembly under names like
 * "costura.<name>.dll.compressed". GetAssembly and GetBytes build the resource name and call
 * LoadStream, which opens the resource. For names ending in ".compressed", LoadStream also
 * inflates the Deflate data into a MemoryStream rewound to the start. ReadStream then copies the
 * stream into a byte array. Both public methods return null instead of throwing when any step
 * fails.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Reflection;

namespace ZenraNex.Costura
{
    /// <summary>
    /// Provides methods for loading embedded .NET assemblies, either as a full assemblies or
    /// a simple collection of bytes.
    /// </summary>
    public static class CosturaAssemblyExtractor
    {
        /// <summary>
        /// Load an embedded .Net Assembly
        /// </summary>
        public static Assembly GetAssembly(string name)
        {
            try
            {
                // Example: name "foo" opens resource "costura.foo.dll.compressed". If that
                // resource is missing, LoadStream returns null, ReadStream throws on it, and the
                // catch below turns the failure into null.
                return Assembly.Load(ReadStream(LoadStream(string.Format("costura.{0}.dll.compressed", name))));
            }
            catch (Exception)
            {
                return null;
            }
        }
        /// <summary>
        /// Returns the embedded assembly bytes for a given assembly.
        /// </summary>
        public static byte[] GetBytes(string name)
        {
            try
            {
                Stream manifestResourceStream;

                // A name that already starts with "costura" is used unchanged as the full resource
                // name, so it is only decompressed if it also ends with ".compressed".
                if (name.StartsWith("costura"))
                {
                    manifestResourceStream = LoadStream(name);
                }
                else
                {
                    manifestResourceStream = LoadStream(string.Format("costura.{0}.dll.compressed", name));
                }

                return ReadStream(manifestResourceStream);
            }
            catch (Exception)
            {
                return null;
            }
        }

        private static Stream LoadStream(string fullName)
        {
            var thisAssembly = Assembly.GetEntryAssembly();

            if (fullName.EndsWith(".compressed"))
            {
                using (var manifestResourceStream = thisAssembly?.GetManifestResourceStream(fullName))
                {
                    if (manifestResourceStream != null)
                    {
                        using (var archive = new DeflateStream(manifestResourceStream, CompressionMode.Decompress))
                        {
                            // This MemoryStream outlives both using blocks and is handed to the
                            // caller. Position is reset to 0 so ReadStream reads from the first
                            // byte.
                            var destination = new MemoryStream();
                            CopyTo(archive, destination);
                            destination.Position = 0;
                            return destination;
                        }
                    }
                    return null;
                }

            }

            // Any other name returns the raw resource stream, or null when there is no entry
            // assembly or no such resource.
            return thisAssembly?.GetManifestResourceStream(fullName);
        }

        private static byte[] ReadStream(Stream stream)
        {
            // The buffer size comes from stream.Length, so the stream must report its length.
            var buffer = new byte[stream.Length];
            stream.Read(buffer, 0, buffer.Length);
            return buffer;
        }

        private static void CopyTo(Stream source, Stream destination)
        {
            // Data is copied in 81920-byte chunks until Read returns 0 at the end of the
            // decompressed data.
            var buffer = new byte[81920];
            int read;

            while ((read = source.Read(buffer, 0, buffer.Length)) != 0)
                destination.Write(buffer, 0, read);
        }
    }
}
