using System;
using System.Linq;
using Melvirex.DevCom.Data.Path;

namespace Melvirex.DevCom.Data
{
    /// <summary>
    /// A controller tag and its last value. Values read from the controller come in through
    /// SetValue(value, false); setting Value is a change from outside and also raises
    /// ValueUpdatedExternally, which the ValueWatcher writes back when AutoWrite is on.
    /// </summary>
    public class Tag
    {
        public delegate void ValueUpdatedHandler(Tag tag, object oldValue, object newValue);
        public delegate void ValueUpdatedExternallyHandler(Tag tag, object oldValue, object newValue);

        /// <summary>Raised once per changed value.</summary>
        public event ValueUpdatedHandler ValueUpdated;
        public event ValueUpdatedExternallyHandler ValueUpdatedExternally;

        private object _value;

        public Tag(string name, DataType dataType = DataType.Unknown)
        {
            Name = name;
            DataType = dataType;
            TagPath = new TagPath(name);
        }

        public string Name { get; }
        public TagPath TagPath { get; }
        public DataType DataType { get; set; }
        public DateTime LastUpdate { get; private set; }

        /// <summary>The bit addressed by a trailing ".n", or 255 for a whole value.</summary>
        public byte BitIndex
        {
            get
            {
                var last = TagPath.Segments.LastOrDefault();
                return last?.SegmentType == PathSegmentType.BitIndex ? Convert.ToByte(last.Value) : byte.MaxValue;
            }
        }

        public object Value
        {
            get => _value;
            set => SetValue(value, true);
        }

        public void SetValue(object value, bool external)
        {
            var old = _value;
            _value = value;
            LastUpdate = DateTime.Now;
            if (Equals(old, value)) return;
            ValueUpdated?.Invoke(this, old, value);
            if (external) ValueUpdatedExternally?.Invoke(this, old, value);
        }

        public override string ToString() => Name;
    }
}
