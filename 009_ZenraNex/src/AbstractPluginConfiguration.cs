/*
 * Gives each plugin configuration class XML persistence to its own file. The constructor fixes the
 * name and path. Save serializes the runtime subclass to that path. Load deserializes a separate
 * copy and then copies its public writable state onto this instance, so callers holding this
 * object see the loaded values without replacing it.
 */
using System.IO;
using System.Reflection;
using System.Xml.Serialization;
using AlveZa;
using AlveZa.FenbeTro;
using Global = AlveZa.Global;

namespace ZenraNex
{
    public abstract class AbstractPluginConfiguration
    {
        #region constructors

        protected AbstractPluginConfiguration(string name)
        {
            Name = name;
            // With name "Mail" the path is ConfigurationDataPath combined with
            // Scripts/Config/Mail.xml.
            Filename = Path.Combine(Global.Configuration.ConfigurationDataPath,
                string.Format("Scripts/Config/{0}.xml", name));
        }

        protected AbstractPluginConfiguration(string name, string filename)
        {
            Name = name;
            Filename = filename;
        }

        #endregion

        #region properties

        [XmlIgnore]
        public string Name { get; }

        [XmlIgnore]
        public string Filename { get; }

        #endregion

        #region load/save methods

        public void Load()
        {
            object loaded;
            // The runtime type, so the serializer reads and writes the subclass's members.
            var type = GetType();

            using (var file = File.OpenRead(Filename))
            {
                loaded = new XmlSerializer(type).Deserialize(file);
            }

            foreach (var field in type.GetFields(BindingFlags.Instance | BindingFlags.Public))
            {
                // Readonly and const fields cannot be assigned, so they are skipped.
                if (field.IsInitOnly || field.IsLiteral || field.IsSpecialName)
                {
                    continue;
                }
                field.SetValue(this, field.GetValue(loaded));
            }
            foreach (var prop in type.GetProperties(BindingFlags.Instance | BindingFlags.Public))
            {
                // Getter-only properties such as Name and Filename are skipped, so this instance
                // keeps its own name and path.
                if (!prop.CanRead || !prop.CanWrite)
                {
                    continue;
                }
                prop.SetValue(this, prop.GetValue(loaded));
            }
        }

        public void Save()
        {
            if (!Directory.Exists(Path.GetDirectoryName(Filename)))
            {
                Directory.CreateDirectory(Path.GetDirectoryName(Filename));
            }
            // FileMode.Create overwrites any existing file.
            using (var file = File.Open(Filename, FileMode.Create, FileAccess.Write))
            {
                new XmlSerializer(GetType()).Serialize(file, this);
            }
        }

        #endregion
    }

}
