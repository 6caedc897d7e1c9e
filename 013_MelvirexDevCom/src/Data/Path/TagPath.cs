/*
 * Parses a tag name into typed path segments and, separately, records whether the whole name ends
 * in a single array index. The constructor walks the dot-separated parts in order. A leading
 * "Program:" part becomes the program scope, and a numeric part after the first becomes a bit
 * index. Every other part becomes an element name followed by any bracketed, comma-separated
 * indices. Add appends each segment to Segments in that order.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace Melvirex.DevCom.Data.Path
{
    public enum PathSegmentType
    {
        Program,
        Element,
        ArrayIndex,
        BitIndex
    }

    public class PathSegment
    {
        public PathSegmentType SegmentType { get; set; }
        public object Value { get; set; }
    }

    /// <summary>
    /// A tag name split at its dots: "Program:Main.Arr[3].5" gives Program "Program:Main",
    /// Element "Arr", ArrayIndex 3, BitIndex 5. A name ending in one index "[n]" is an array
    /// element: ArrayPrefix is the name before it and ArrayValue is n.
    /// </summary>
    public class TagPath
    {
        private static readonly Regex ArrayElement = new Regex(@"^(.+)\[(\d+)\]$");

        public List<PathSegment> Segments { get; } = new List<PathSegment>();
        public string ArrayPrefix { get; }
        public int? ArrayValue { get; }

        public TagPath(string name)
        {
            var parts = name.Split('.');
            for (var i = 0; i < parts.Length; i++)
            {
                var part = parts[i];
                // Only the first part can be a program scope; a digits-only first part is still
                // treated as an element.
                if (i == 0 && part.StartsWith("Program:"))
                    Add(PathSegmentType.Program, part);
                else if (i > 0 && part.Length > 0 && part.All(char.IsDigit))
                    Add(PathSegmentType.BitIndex, int.Parse(part));
                else
                {
                    var bracket = part.IndexOf('[');
                    Add(PathSegmentType.Element, bracket < 0 ? part : part.Substring(0, bracket));
                    // "Arr[1,2]" gives array indices 1 and 2. int.Parse throws on an index that is
                    // not a number.
                    if (bracket >= 0)
                        foreach (var index in part.Substring(bracket + 1).TrimEnd(']').Split(','))
                            Add(PathSegmentType.ArrayIndex, int.Parse(index));
                }
            }

            // The regex matches only a name that ends in one [digits] index. So "Arr[1,2]" and
            // "Arr[3].5" leave ArrayPrefix and ArrayValue null, while "A.B[4]" gives prefix "A.B"
            // and value 4.
            var match = ArrayElement.Match(name);
            if (match.Success)
            {
                ArrayPrefix = match.Groups[1].Value;
                ArrayValue = int.Parse(match.Groups[2].Value);
            }
        }

        private void Add(PathSegmentType type, object value) => Segments.Add(new PathSegment {SegmentType = type, Value = value});
    }
}
