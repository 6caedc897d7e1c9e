using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using AlveZa.Components.Tags;

namespace MeldeNor.SnifferTests
{
    /// <summary>
    /// One sniffer (leak) test: its points on a part image and the limits for each, plus the values of the
    /// run in progress, which are not saved. PropertyChanged.Fody raises PropertyChanged for every setter.
    /// </summary>
    public class SnifferTest : INotifyPropertyChanged
    {
        public static readonly DateTime Epoch = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);

        /// <summary>A new test's Id is the UTC milliseconds since Epoch.</summary>
        public SnifferTest()
        {
            Id = (long)(DateTime.Now.ToUniversalTime() - Epoch).TotalMilliseconds;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public long Id { get; set; }
        public string Name { get; set; }
        public string Unit { get; set; }
        /// <summary>The unit as the number the PLC takes.</summary>
        public int UnitType { get; set; }
        public double GlobalLeakRate { get; set; }
        public ObservableCollection<SnifferPoint> Points { get; set; } = new ObservableCollection<SnifferPoint>();

        /// <summary>Index in Points of the point being sniffed; -1 when none is.</summary>
        [XmlIgnore] public int CurrentPointIndex { get; set; } = -1;
        [XmlIgnore] public double CurrentActualRate { get; set; }
        [XmlIgnore] public double CurrentGlobalLeakRate { get; set; }

        [XmlIgnore]
        public SnifferPoint CurrentPoint =>
            CurrentPointIndex >= 0 && CurrentPointIndex < Points.Count ? Points[CurrentPointIndex] : null;

        /// <summary>The engine the test's image is fetched from.</summary>
        [XmlIgnore] public string TestHostname { get; set; }
        [XmlIgnore] public ushort TestPort { get; set; }

        /// <summary>True while TestImage holds an image picked here and not yet saved.</summary>
        [XmlIgnore] public bool IsTestImageDirty { get; private set; }

        private object _testImage;
        private long _imageVersion;

        /// <summary>
        /// The image picked for the test (an image source); without one, the address the engine serves the
        /// saved image at, or null when no engine is known.
        /// </summary>
        [XmlIgnore]
        public object TestImage
        {
            get => _testImage ?? (TestHostname == null ? null
                : $"http://{TestHostname}:{TestPort}/SnifferTestsImageGet?Id={Id}&Version={_imageVersion}");
            set
            {
                _testImage = value;
                IsTestImageDirty = value != null;
            }
        }

        /// <summary>Makes views fetch the saved image again.</summary>
        public void TouchImage()
        {
            _imageVersion++;
            OnPropertyChanged(nameof(TestImage));
        }

        /// <summary>A deep copy through XML, keeping the engine and a picked image.</summary>
        public SnifferTest Clone()
        {
            var clone = FromXml(ToXml());
            clone.TestHostname = TestHostname;
            clone.TestPort = TestPort;
            clone._testImage = _testImage;
            clone.IsTestImageDirty = IsTestImageDirty;
            clone._imageVersion = _imageVersion;
            return clone;
        }

        /// <summary>Overwrites <paramref name="target"/>'s saved fields and image with this test's.</summary>
        public void CopyTo(SnifferTest target)
        {
            target.Id = Id;
            target.Name = Name;
            target.Unit = Unit;
            target.UnitType = UnitType;
            target.GlobalLeakRate = GlobalLeakRate;
            target.Points = new ObservableCollection<SnifferPoint>(Points.Select(p => p.Clone()));
            target._testImage = _testImage;
            target.IsTestImageDirty = IsTestImageDirty;
            target.OnPropertyChanged(nameof(TestImage));
        }

        private static readonly XmlSerializer Serializer = new XmlSerializer(typeof(SnifferTest));

        public string ToXml()
        {
            using (var writer = new StringWriter())
            {
                Serializer.Serialize(writer, this);
                return writer.ToString();
            }
        }

        public static SnifferTest FromXml(string xml)
        {
            using (var reader = new StringReader(xml))
                return (SnifferTest)Serializer.Deserialize(reader);
        }

        public static bool TryFromXml(string xml, out SnifferTest test)
        {
            try
            {
                test = FromXml(xml);
                return test != null;
            }
            catch (Exception)
            {
                test = null;
                return false;
            }
        }

        /// <summary>
        /// Takes the run from an Inficon's I-Guide tags (its device fields), in the first tag group holding
        /// InficonIGuideCurrentPoint: that count of points done is the index of the point being sniffed,
        /// InficonIGuideLeakRate_Point_n (n from 1) is point n-1's rate and InficonIGuideGlobalLevel the global one.
        /// </summary>
        public void SetValuesAndIndexFromInficon(TagList tagList)
        {
            var group = tagList.TagGroups.Cast<TagGroup>().FirstOrDefault(g => g.Tags.Get("InficonIGuideCurrentPoint") != null);
            if (group == null) return;
            CurrentPointIndex = Convert.ToInt32(group.Tags.Get("InficonIGuideCurrentPoint").Value);
            var global = group.Tags.Get("InficonIGuideGlobalLevel");
            if (global != null) CurrentGlobalLeakRate = Convert.ToDouble(global.Value);
            for (int i = 0; i < Points.Count; i++)
            {
                var rate = group.Tags.Get($"InficonIGuideLeakRate_Point_{i + 1}");
                if (rate == null) continue;
                Points[i].ActualRate = Convert.ToDouble(rate.Value);
                if (i == CurrentPointIndex) CurrentActualRate = Points[i].ActualRate;
            }
        }

        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
