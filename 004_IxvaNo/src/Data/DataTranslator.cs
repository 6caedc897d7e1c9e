/*
 * Rewrites a DataModel in place on a thread-pool task: renaming the table and columns through
 * Mappings, dropping named columns, or reordering rows by one column and renumbering them. Each
 * method returns the same model instance it was given.
 */
using IxvaNo.Data.Model;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace IxvaNo.Data
{
    public class DataTranslator
    {
        // mappings from source column to dest column
        public Dictionary<string, string> Mappings = new Dictionary<string, string>();
        /// <summary>
        /// Names absent from Mappings are kept unchanged. For example, Mappings {"id": "Key"} turns
        /// the column "id" into "Key".
        /// </summary>
        public async Task<DataModel> Rename(DataModel model) => await Task.Run(() =>
        {
            model.TableName = Mappings.ContainsKey(model.TableName) ? Mappings[model.TableName] : model.TableName;
            model.Elements.ForEach(data =>
            {
                var name = data.ColumnName;
                data.ColumnName = Mappings.ContainsKey(name) ? Mappings[name] : data.ColumnName;
            });
            return model;
        });

        public async Task<DataModel> RemoveColumns(DataModel model, List<string> columnsToRemove) => await Task.Run(() =>
        {
            var columns = model.GetColumns();
            columns.RemoveAll(c => columnsToRemove.Contains(c.ColumnName));
            model.AcceptChanges(columns);
            return model;
        });

        public async Task<DataModel> Sort(DataModel model, string sortColumn, bool asNumber = false) => await Task.Run(() =>
        {
            var rows = model.GetRows();
            if (asNumber)
            {
                rows = new List<DataElementRow>(rows.OrderBy(x => double.Parse(x.GetByColumn(sortColumn).Value)));
            }
            else
            {
                // Ordinal comparison orders by character code, so "B" comes before "a" and "10"
                // before "9".
                rows.Sort((x, y) => string.Compare(x.GetByColumn(sortColumn).Value, y.GetByColumn(sortColumn).Value, System.StringComparison.Ordinal));
            }

            // Rows are renumbered 0..n-1 in their new order. The RowIndex setter copies the index
            // into every cell of the row, so the flattened Elements reflect the sort.
            Parallel.For(0, rows.Count, i => rows[i].RowIndex = i);

            model.AcceptChanges(rows);
            return model;
        });
    }
}
