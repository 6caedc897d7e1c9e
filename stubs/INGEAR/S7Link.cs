// Stand-in for the INGEAR.NET S7Link driver (Siemens S7): see MemoryDevice.cs.
using INGEAR;

namespace S7Link
{
    public class Tag : DriverTag
    {
        /// <summary>Numbered as the tag model's ToSiemensS7Type gives them.</summary>
        public enum ATOMIC { INTEGER = 5, REAL = 7, S5STRING = 12 }

        public Tag() { }
        public Tag(string name) : base(name) { }

        public ATOMIC DataType { get; set; }
        public int Length { get; set; }
    }

    public class TagGroup : DriverTagGroup<Tag> { }

    public class Controller : DriverController<Tag>
    {
        public enum CPU { S7_300 }

        public CPU CPUType { get; set; }
    }
}
