// Stand-in for the INGEAR.NET PLC drivers (ABLink, Logix, S7Link), which are commercial and not
// served here. Instead of a PLC, each address names a device that holds its tag values in memory:
// a group write stores the values, a group read hands back what was stored. Only the members the
// program calls.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;

namespace INGEAR.NET.Interfaces
{
    public enum DeviceErrorReturn
    {
        SUCCESS = 0,
        ERROR = -1
    }
}

namespace INGEAR
{
    public class DriverTag
    {
        public DriverTag() { }
        public DriverTag(string name) => Name = name;

        public string Name { get; set; }
        public virtual object Value { get; set; }
    }

    public class DriverTagGroup<T> where T : DriverTag
    {
        public List<T> Tags { get; } = new List<T>();
        public int Count => Tags.Count;
        public void AddTag(T tag) => Tags.Add(tag);
        public void Clear() => Tags.Clear();
    }

    /// <summary>Connects to the in-memory device at its address; reads and writes return 0 or -1 with ErrorString set.</summary>
    public abstract class DriverController<T> where T : DriverTag
    {
        protected static readonly ConcurrentDictionary<string, ConcurrentDictionary<string, object>> Devices =
            new ConcurrentDictionary<string, ConcurrentDictionary<string, object>>(StringComparer.OrdinalIgnoreCase);

        public string IPAddress { get; set; }
        public string Path { get; set; }
        public int Timeout { get; set; }
        public bool IsConnected { get; private set; }
        public string ErrorString { get; protected set; } = "";

        protected virtual string Address => IPAddress;

        protected ConcurrentDictionary<string, object> Memory =>
            Devices.GetOrAdd(Address, a => new ConcurrentDictionary<string, object>(StringComparer.OrdinalIgnoreCase));

        public int Connect()
        {
            IsConnected = !string.IsNullOrEmpty(Address);
            return Result(IsConnected ? "" : "No address to connect to.");
        }

        public int GroupRead(DriverTagGroup<T> group)
        {
            if (!IsConnected) return Result("Not connected.");
            var missing = new List<string>();
            foreach (var tag in group.Tags)
                if (Memory.TryGetValue(tag.Name ?? "", out var value)) tag.Value = value;
                else missing.Add(tag.Name);
            return Result(missing.Any() ? "Tags not found: " + string.Join(", ", missing) : "");
        }

        public int GroupWrite(DriverTagGroup<T> group)
        {
            if (!IsConnected) return Result("Not connected.");
            group.Tags.ForEach(tag => Memory[tag.Name ?? ""] = tag.Value);
            return Result("");
        }

        protected virtual int Result(string error)
        {
            ErrorString = error;
            return error == "" ? 0 : -1;
        }
    }
}
