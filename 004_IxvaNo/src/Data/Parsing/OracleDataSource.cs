using Oracle.ManagedDataAccess.Client;

using System;
using System.Data;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows.Forms;

using IxvaNo.Data.Model;


namespace IxvaNo.Data.Parsing
{
    public class OracleDataSource : AbstractDataSource
    {
        public string TableName { get; set; }

        /// <summary>
        /// Construct a new instance
        /// </summary>
        /// <param name="tableName">The name of the table to read from - the connection string is set by the form, not available outside this class</param>
        public OracleDataSource(string tableName)
        {
            TableName = tableName;
        }

        /// <summary>
        /// Read from the table
        /// </summary>
        /// <param name="connectionString">The connection string to connect to</param>
        /// <returns>A matrix representation of the underlying table</returns>
        public override async Task<DataModel> Read(string connectionString) => await Task.Run(async () =>
        {
            var model = new DataModel { TableName = TableName }; var dataSet = new DataSet();
            try
            {
                // Only a plain or schema-qualified identifier is allowed, because the name is
                // joined into the SELECT text directly.
                if (!IsValidTableName(TableName))
                {
                    // The same message is shown here as for connection failures, so the user
                    // cannot tell the two cases apart.
                    MessageBox.Show("Either table does not exist, or connection could not be established.");
                    return model;
                }

                using (var con = new OracleConnection(connectionString))
                {
                    await con.OpenAsync();
                    using (var adapter = new OracleDataAdapter("SELECT * FROM " + TableName, con))
                    {
                        adapter.Fill(dataSet);
                    }
                }
                // Every cell becomes a string through ToString, and DBNull becomes the empty
                // string.
                for (var i = 0; i < dataSet.Tables[0].Rows.Count; i++)
                {
                    var row = dataSet.Tables[0].Rows[i];
                    for (var j = 0; j < row.ItemArray.Length; j++)
                    {
                        model.Elements.Add(new DataElement(i, dataSet.Tables[0].Columns[j].ColumnName,
                            null, row.ItemArray[j].ToString()));
                    }
                }
            }
            catch (Exception)
            {
                MessageBox.Show("Either table does not exist, or connection could not be established.");
            }

            return model;
        });

        private static bool IsValidTableName(string name) =>
            name != null && Regex.IsMatch(name, @"^[A-Za-z_][A-Za-z0-9_$#]*(\.[A-Za-z_][A-Za-z0-9_$#]*)?$");
    }
}
