/*
 * Keeps the names of the reserved subfolders under a base Path, creates them, and reports which
 * ones are missing. Path is read from the configuration once, in the static constructor, but can
 * be reassigned later; every check joins Path and a folder name by plain concatenation.
 */
using System.IO;
using System.Collections.Generic;

namespace AlveZa
{
    public class Directories
    {
        public static readonly string BACKUP = "BACKUP";
        public static readonly string DOCUMENTATION = "DOCUMENTATION";
        public static readonly string LOG = "LOG";
        public static readonly string OUTPUTCACHE = "OUTPUTCACHE";
        public static readonly string SCRIPTS = "SCRIPTS";

        /// <summary>
        /// GetNonExistent reports folders in this order.
        /// </summary>
        public static readonly string[] RESERVED = {
                                                   BACKUP, 
                                                   DOCUMENTATION, 
                                                   LOG, 
                                                   OUTPUTCACHE, 
                                                   SCRIPTS
                                               };

        public static string Path { get; set; }

        static Directories()
        {
            Path = Global.Configuration.ConfigurationDataPath;
        }

        public static bool CreateAll()
        {
            System.Array.ForEach(RESERVED, 
                dir => {
                    // CreateDirectory does nothing for a folder that already exists, so repeat
                    // calls are harmless; the result is true only if every reserved folder exists
                    // afterwards.
                    Directory.CreateDirectory(Path + dir);
                });
            
            return System.Array.TrueForAll(RESERVED, Exists);
        }

        public static bool Exists(string dir)
        {
            // For example, Path "D:\cfg\" with "LOG" checks "D:\cfg\LOG"; without the trailing
            // separator it would check "D:\cfgLOG".
            return Directory.Exists(Path + dir);
        }

        public static List<string> GetNonExistent()
        {
            List<string> nonExistent = new List<string>();
            System.Array.ForEach(RESERVED, 
                dir => {
                    if (!Exists(dir))
                    {
                        nonExistent.Add(dir);
                    }
                });
            // The list is empty when every reserved folder is present.
            return nonExistent;
        }
    }
}
