/*
 * Holds a table as a flat list of cells and derives row or column views by grouping on RowIndex or
 * ColumnName. Callers edit a view and pass it back to an AcceptChanges overload. That overload
 * clears Elements and refills it from the view, so the view's order becomes the element order. A
 * third overload merges rows from another model, matching them on column values.
 */
using System.Collections.Generic;
using System.Linq;
using IxvaNo.Data.Output;

namespace IxvaNo.Data.Model
{
    public class DataModel
    {
        public string TableName { get; set; }
        public List<DataElement> Elements { get; set; } = new List<DataElement>();

        /// <summary>
        /// Groups come in order of first appearance, and the views share the model's DataElement
        /// objects.
        /// </summary>
        public List<DataElementRow> GetRows() => Elements.GroupBy(e => e.RowIndex)
            .Select(g => new DataElementRow {RowIndex = g.Key, Elements = g.ToList()}).ToList();

        public List<DataElementColumn> GetColumns() => Elements.GroupBy(e => e.ColumnName)
            .Select(g => new DataElementColumn {ColumnName = g.Key, Elements = g.ToList()}).ToList();

        public void AcceptChanges(List<DataElementRow> rows)
        {
            Elements.Clear();
            rows.ForEach(r => Elements.AddRange(r.Elements));
        }

        public void AcceptChanges(List<DataElementColumn> columns)
        {
            Elements.Clear();
            columns.ForEach(c => c.Elements.ForEach(e => Elements.Add(e)));
        }

        /// <summary>
        /// For each incoming row, the value in destColumn is looked up among this model's srcColumn
        /// cells. A matching row is replaced only when update is true, and a row with no match is
        /// appended. For example, with srcColumn ids 1 and 2 and incoming ids 2 and 3, update false
        /// adds only id 3, with RowIndex 2.
        /// </summary>
        public void AcceptChanges(DataModel model, bool update, string srcColumn, string destColumn)
        {
            var sourceRows = GetRows();
            var src = GetColumns().Find(c => c.ColumnName == srcColumn);
            model.GetRows().ForEach(row =>
            {
                var destElement = row.GetByColumn(destColumn);
                var searchResult = src.Elements.Find(e => e.Value == destElement.Value);
                if (searchResult != null && searchResult.ColumnName != null)
                {
                    if (update)
                    {
                        var newRow = ExtractFromModel(this, row);
                        newRow.RowIndex = searchResult.RowIndex;
                        // The row is replaced at the list position equal to the matched cell's
                        // RowIndex. This relies on positions in sourceRows matching RowIndex
                        // values.
                        sourceRows.RemoveAt(searchResult.RowIndex);
                        sourceRows.Insert(newRow.RowIndex, newRow);
                    }
                }
                else
                {
                    var newRow = ExtractFromModel(this, row);
                    newRow.RowIndex = sourceRows.Count;
                    sourceRows.Insert(newRow.RowIndex, newRow);
                }
            });

            AcceptChanges(sourceRows);
        }

        private DataElementRow ExtractFromModel(DataModel model, DataElementRow row)
        {
            var columns = model.GetColumns();
            // Drops cells whose column the model lacks, editing the incoming row object itself.
            row.Elements.RemoveAll(e => columns.All(c => c.ColumnName != e.ColumnName));

            return row;
        }

        public void Write(AbstractDataWriter writer) => writer.Write(this);

        public override bool Equals(object obj)
        {
            if (!(obj is DataModel data))
            {
                return false;
            }

            return TableName.Equals(data.TableName) && Elements.SequenceEqual(data.Elements);
        }
    }
}
