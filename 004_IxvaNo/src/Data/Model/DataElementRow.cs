/*
 * Groups the cells that share one row index, so a row can be searched by column and renumbered as
 * a unit.
 */
using System.Collections.Generic;
using System.Linq;

namespace IxvaNo.Data.Model
{
    /// <summary>
    /// A representation of a row of a matrix. 
    /// </summary>
    public class DataElementRow
    {
        public List<DataElement> Elements { get; set; } = new List<DataElement>();

        private int _rowIndex;

        public int RowIndex
        {
            get => _rowIndex;
            // Setting the index also rewrites RowIndex on each element, which keeps the cells
            // consistent with their row when rows are moved and later flattened.
            set
            {
                _rowIndex = value;
                Elements.ForEach(e => e.RowIndex = _rowIndex);
            }
        }

        /// <summary>
        /// Returns the first cell with that exact column name, or null when none matches.
        /// </summary>
        public DataElement GetByColumn(string columnName) => Elements.Find(e => e.ColumnName == columnName);

        public override bool Equals(object obj)
        {
            if (!(obj is DataElementRow data))
            {
                return false;
            }

            // DataElement does not override Equals, so cells are compared by reference.
            return RowIndex.Equals(data.RowIndex) &&
                   Elements.SequenceEqual(data.Elements);
        }
    }
}
