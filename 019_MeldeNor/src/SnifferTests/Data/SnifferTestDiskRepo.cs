/*
 * Keeps the repo's tests in one XML file as a serialized List<SnifferTest>. Save writes every
 * value in the repo over the file. Load reads the list back and merges it into this repo by Id
 * through MergeTests, and a missing file leaves the repo as it is. Images cannot be loaded from
 * disk.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace MeldeNor.SnifferTests.Data
{
    public class SnifferTestDiskRepo : SnifferTestRepoBase
    {
        private string _fileName;

        public string FileName
        {
            get => _fileName;
            set
            {
                if (string.Equals(_fileName, value, System.StringComparison.Ordinal))
                {
                    return;
                }

                _fileName = value;
            }
        }

        public string DirectoryName
        {
            get
            {
                return System.IO.Path.GetDirectoryName(this.FileName);
            }
        }

        private readonly XmlSerializer _xmlSerializer = new XmlSerializer(typeof(List<SnifferTest>));

        public SnifferTestDiskRepo(string fileName)
        {
            FileName = fileName;
        }

        public override void Save()
        {
            // FileMode.Create truncates an existing file, so after each save the file holds
            // exactly the current Values.
            using (FileStream fs = File.Open(FileName, FileMode.Create, FileAccess.Write,
                FileShare.Write))
            {
                _xmlSerializer.Serialize(fs, this.Values.ToList());
            }
        }

        public override void Load()
        {
            // A missing file, including one removed after the Exists check, leaves the repo
            // unchanged; other read or XML errors reach the caller.
            try
            {
                if (!File.Exists(FileName))
                {
                    return;
                }

                using (var fs = File.OpenRead(FileName))
                {
                    // A document that does not deserialize to a list is ignored and nothing is
                    // merged.
                    if (!(_xmlSerializer.Deserialize(fs) is List<SnifferTest> tests))
                    {
                        return;
                    }

                    // ToDictionary throws when two loaded tests share an Id, and that exception is
                    // not caught here.
                    MergeTests(this, tests.ToDictionary(test => test.Id, test => test));
                }
            }
            catch (FileNotFoundException)
            {
            }
        }

        /// <summary>
        /// Disk storage has no separate image source, so asking it for a test's image always
        /// throws.
        /// </summary>
        public override Task LoadImage(SnifferTest test)
        {
            throw new System.NotSupportedException();
        }
    }
}
