using System.Collections.Generic;
using System.Linq;

namespace IxvaNo.Data.Model
{
    
    /// <summary>
    /// A representation of a column of a matrix. 
    /// </summary>
    public class DataElementColumn
    {
        /// <summary>
        /// The identifer for this column
        /// </summary>
        public string ColumnName { get; set; }

        /// <summary>
        /// List of data elements that house both the value and index of this column
        /// </summary>
        public List<DataElement> Elements { get; set; } = new List<DataElement>();

        /// <summary>
        /// Equals is overridden but GetHashCode is not, so these columns should not be used as hash
        /// keys; a null ColumnName makes this throw.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (!(obj is DataElementColumn data))
            {
                return false;
            }

            return ColumnName.Equals(data.ColumnName) &&
                   Elements.SequenceEqual(data.Elements);
        }
    }
}
