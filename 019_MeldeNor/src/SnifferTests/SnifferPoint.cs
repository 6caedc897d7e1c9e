using System;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Xml.Serialization;

namespace MeldeNor.SnifferTests
{
    /// <summary>
    /// One point to sniff on a test's part image, with its allowed leak rates and time and the values
    /// measured in the last run. PropertyChanged.Fody raises PropertyChanged for every setter.
    /// </summary>
    public class SnifferPoint : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        public string Name { get; set; }
        /// <summary>Position in the test's point list when last saved.</summary>
        public int Index { get; set; }
        /// <summary>Where the point is on the image, as fractions of the image's width and height.</summary>
        public Point Location { get; set; }
        public double MinRate { get; set; }
        public double MaxRate { get; set; }
        public double AllowedTime { get; set; }
        public double ActualRate { get; set; }
        public double ActualTime { get; set; }

        private static readonly XmlSerializer Serializer = new XmlSerializer(typeof(SnifferPoint));

        public SnifferPoint Clone() => FromXml(ToXml());

        public string ToXml()
        {
            using (var writer = new StringWriter())
            {
                Serializer.Serialize(writer, this);
                return writer.ToString();
            }
        }

        public static SnifferPoint FromXml(string xml)
        {
            using (var reader = new StringReader(xml))
                return (SnifferPoint)Serializer.Deserialize(reader);
        }

        public static bool TryFromXml(string xml, out SnifferPoint point)
        {
            try
            {
                point = FromXml(xml);
                return point != null;
            }
            catch (Exception)
            {
                point = null;
                return false;
            }
        }
    }
}
