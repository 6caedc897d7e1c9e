// A stand-in for the ExcelDataReader.DataSet package (not served here): copies each sheet that
// ExcelDataReader's IExcelDataReader reads into a DataTable of a DataSet, with the members its
// callers use.
using System;
using System.Collections.Generic;
using System.Data;

namespace ExcelDataReader
{
    /// <summary>How AsDataSet builds its tables.</summary>
    public class ExcelDataSetConfiguration
    {
        /// <summary>Called once per sheet, with the reader on that sheet.</summary>
        public Func<IExcelDataReader, ExcelDataTableConfiguration> ConfigureDataTable { get; set; }
    }

    /// <summary>How one sheet becomes a table.</summary>
    public class ExcelDataTableConfiguration
    {
        /// <summary>The sheet's first row gives the column names instead of a data row.</summary>
        public bool UseHeaderRow { get; set; }
    }

    public static class ExcelDataReaderExtensions
    {
        /// <summary>
        /// Reads every sheet into a table named after it, leaving the reader on the first sheet;
        /// without a header row (or for a blank header cell) a column is named "Column" plus its
        /// position.
        /// </summary>
        public static DataSet AsDataSet(this IExcelDataReader reader, ExcelDataSetConfiguration configuration = null)
        {
            var dataSet = new DataSet();
            reader.Reset();
            do
            {
                var tableConfig = configuration?.ConfigureDataTable?.Invoke(reader) ?? new ExcelDataTableConfiguration();
                var table = new DataTable(reader.Name);
                var rows = new List<object[]>();
                while (reader.Read())
                {
                    var values = new object[reader.FieldCount];
                    for (var i = 0; i < values.Length; i++)
                        values[i] = reader.GetValue(i);
                    rows.Add(values);
                }

                var width = 0;
                rows.ForEach(r => width = Math.Max(width, r.Length));
                object[] header = null;
                if (tableConfig.UseHeaderRow && rows.Count > 0)
                {
                    header = rows[0];
                    rows.RemoveAt(0);
                }

                for (var i = 0; i < width; i++)
                {
                    var name = header != null && i < header.Length ? Convert.ToString(header[i]) : null;
                    if (string.IsNullOrEmpty(name) || table.Columns.Contains(name))
                        name = "Column" + i;
                    table.Columns.Add(name, typeof(object));
                }

                foreach (var values in rows)
                {
                    var row = table.NewRow();
                    for (var i = 0; i < values.Length; i++)
                        row[i] = values[i] ?? DBNull.Value;
                    table.Rows.Add(row);
                }

                dataSet.Tables.Add(table);
            } while (reader.NextResult());

            // Back on the first sheet, so the reader's Name is that of the first table.
            reader.Reset();
            return dataSet;
        }
    }
}
