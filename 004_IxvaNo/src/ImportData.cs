using System.Collections.Generic;

namespace IxvaNo
{
    /// <summary>
    /// Describes one import. Column names in RemovedColumns and MappedColumns refer to the source,
    /// because columns are filtered before any renaming.
    /// </summary>
    public class ImportData
    {
        public string SourceString { get; set; }

        public string SourceTableName { get; set; }

        public bool HasHeaders { get; set; }

        public bool ShouldSort { get; set; }

        public string SortColumn { get; set; }

        /// <summary>
        /// Only read when ShouldSort is true.
        /// </summary>
        public bool SortIsNumeric { get; set; }

        public string DestinationString { get; set; }

        public string DestinationTableName { get; set; }

        public List<string> RemovedColumns { get; set; } = new List<string>();

        public Dictionary<string, string> MappedColumns { get; set; } = new Dictionary<string, string>();

        public bool ShouldMerge { get; set; }

        /// <summary>
        /// Only read when ShouldMerge is true.
        /// </summary>
        public bool UpdateExisting { get; set; }

        public string SourceMergeColumn { get; set; }

        public string OutputMergeColumn { get; set; }
    }
}
