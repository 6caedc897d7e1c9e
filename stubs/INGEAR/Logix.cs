// Stand-in for the INGEAR.NET Logix driver (ControlLogix/CompactLogix): see MemoryDevice.cs.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using INGEAR;

namespace Logix
{
    public class Tag : DriverTag
    {
        /// <summary>Numbered as the tag model's ToLogixType gives them; 7 is a raw value kept as it comes.</summary>
        public enum ATOMIC { BIT = 0, SINT = 1, INT = 2, DINT = 3, REAL = 4, LINT = 5, STRING = 6 }

        private static readonly Dictionary<ATOMIC, Type> Types = new Dictionary<ATOMIC, Type>
        {
            {ATOMIC.BIT, typeof(bool)}, {ATOMIC.SINT, typeof(sbyte)}, {ATOMIC.INT, typeof(short)}, {ATOMIC.DINT, typeof(int)},
            {ATOMIC.REAL, typeof(float)}, {ATOMIC.LINT, typeof(long)}, {ATOMIC.STRING, typeof(string)}
        };

        private object _value;

        public Tag() { }
        public Tag(string name) : base(name) { }

        public ATOMIC DataType { get; set; } = ATOMIC.DINT;

        /// <summary>Converted to the tag's data type; a value that does not convert throws InvalidCastException.</summary>
        public override object Value
        {
            get => _value;
            set
            {
                try
                {
                    _value = value == null || !Types.ContainsKey(DataType) ? value : Convert.ChangeType(value, Types[DataType]);
                }
                catch (Exception e) when (!(e is InvalidCastException))
                {
                    throw new InvalidCastException(e.Message, e);
                }
            }
        }
    }

    public class TagGroup : DriverTagGroup<Tag> { }

    public class ControllerEventArgs : EventArgs { }

    /// <summary>A program and the tags it holds ("Program:Name.Tag"); controller-scope tags sit in a program with an empty name.</summary>
    public class Program
    {
        private readonly List<Tag> _tags;

        internal Program(string name, IEnumerable<Tag> tags)
        {
            Name = name;
            _tags = tags.ToList();
        }

        public string Name { get; }

        /// <summary>The program's tags; the device keeps no structure members, so includeMembers adds none.</summary>
        public IEnumerable<Tag> TagItems(bool includeMembers) => _tags;
    }

    public class Controller : DriverController<Tag>
    {
        public ReadOnlyCollection<Program> ProgramList { get; private set; } = new ReadOnlyCollection<Program>(new List<Program>());

        public object CreateNewTag() => new Tag();

        /// <summary>Lists the device's tags by program into ProgramList.</summary>
        public int UploadTags()
        {
            if (!IsConnected) return Result("Not connected.");
            ProgramList = Memory.Keys
                .GroupBy(name => name.StartsWith("Program:", StringComparison.OrdinalIgnoreCase) && name.Contains('.') ? name.Substring(0, name.IndexOf('.')) : "")
                .Select(g => new Program(g.Key, g.Select(name => new Tag(name)))).ToList().AsReadOnly();
            return Result("");
        }
    }
}
