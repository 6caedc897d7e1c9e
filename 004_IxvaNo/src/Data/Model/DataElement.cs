/*
 * One cell of a table: its value plus the row index and column name that place it. The parsers
 * here pass null for ColumnType.
 */
namespace IxvaNo.Data.Model
{
    public class DataElement
    {
        public DataElement(int rowIndex = 0, string columnName = null, string columnType = null, string value = null)
        {
            RowIndex = rowIndex;
            ColumnName = columnName;
            ColumnType = columnType;
            Value = value;
        }

        public int RowIndex { get; set; }
        public string ColumnName { get; set; }
        public string ColumnType { get; set; }

        public string Value { get; set; }
    }
}
