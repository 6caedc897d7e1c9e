/*
 * Writes a data model's rows into a SQL Server table. When OBJECT_ID finds no user table of that
 * name, the table is created with one char(50) column per model column; otherwise it is truncated
 * after the user confirms in a dialog. Table and column names are bracket-quoted by QuoteName,
 * while values are placed inline as quoted literals with single quotes doubled. Rows are sent in
 * groups of 500 as multi-row INSERT statements, sized by GetTransactionCount.
 */
using IxvaNo.Data.Model;
using System;
using System.Linq;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace IxvaNo.Data.Output
{
    public class SqlServerDataWriter : AbstractDataWriter
    {
        public string TableName { get; set; }

        /// <summary>
        /// Initializes a new SQL Server Data Writer
        /// </summary>
        /// <param name="destination">The connection string</param>
        /// <param name="tableName">The destination table name</param>
        public SqlServerDataWriter(string destination, string tableName) : base(destination)
        {
            this.TableName = tableName;
        }

        public override bool Write(DataModel model)
        {
            string connectionString = $"{this.Destination}";
            using (SqlConnection conn = new SqlConnection(connectionString))
            {
            conn.Open();
            // Each dot-separated part is quoted on its own, so dbo.People becomes [dbo].[People].
            string table = string.Join(".", this.TableName.Split('.').Select(QuoteName));
            var columnNames = (from c in model.GetColumns() select QuoteName(c.ColumnName)).ToList();
            var existsCommand = new SqlCommand("SELECT OBJECT_ID(@table, 'U')", conn);
            existsCommand.Parameters.AddWithValue("@table", table);
            // OBJECT_ID yields NULL, read back as DBNull.Value, when no user table ('U') has that
            // name.
            if (existsCommand.ExecuteScalar() == DBNull.Value)
            {
                SqlCommand command = new SqlCommand("CREATE TABLE " + table + "(" + string.Join(" char(50),", columnNames) + " char(50))", conn);
                command.ExecuteNonQuery();
            }
            else
            {
                if(MessageBox.Show("Table will be wiped of data and (merge if selected) + new data will be inserted.", "Truncate?", MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    SqlCommand command = new SqlCommand("TRUNCATE TABLE " + table, conn);
                    command.ExecuteNonQuery();
                }
                else
                {
                    MessageBox.Show("Either use a different or new table, rows will not be inserted into existing data as conflicts will arise.");
                    // Cancelling exits the application and returns false with no rows written.
                    Application.Exit();
                    return false;
                }
            }
            var rowData = model.GetRows();
            int transactionSize = 500;
            // The group count rounds up as (rowCount + 499) / 500, and an empty model sends no
            // INSERT at all.
            for(int i = 0; i < (rowData.Count + transactionSize - 1) / transactionSize; i++)
            {
                var sqlString = "INSERT INTO " + table + " (" + string.Join(",", columnNames) + ") VALUES ";
                for (int row = 0; row < GetTransactionCount(rowData.Count, i, transactionSize); row++)
                {
                    // Each row adds "('v1','v2'), " to the statement, and null values become empty
                    // strings.
                    sqlString += "('" + string.Join("','", from e in rowData[(i*transactionSize) + row].Elements select e.Value?.Replace("'", "''")) + "'), ";
                }
                // Drops the trailing comma and space left by the last row.
                sqlString = sqlString.Substring(0, sqlString.Length - 2);
                var transactCommand = new SqlCommand(sqlString + ";", conn);
                // No exception handling or transaction wraps this call, so an error in one group
                // propagates out of Write after earlier groups have already been inserted.
                transactCommand.ExecuteNonQuery();
            }
            return true;
            }
        }

        /// <summary>
        /// Unquoting first keeps an already bracketed name such as [Name] from being quoted twice;
        /// QuoteIdentifier then wraps the name in brackets and doubles any ].
        /// </summary>
        private static string QuoteName(string name)
        {
            var builder = new SqlCommandBuilder();
            return builder.QuoteIdentifier(builder.UnquoteIdentifier(name));
        }

        /// <summary>
        /// Returns amount for a full group and rowCount - iteration * amount for the last one, for
        /// example 234 for 1234 rows in group 2.
        /// </summary>
        private int GetTransactionCount(int rowCount, int iteration, int amount)
        {
            int min = (iteration) * amount;
            int max = min + amount;
            if(rowCount > max)
            {
                return amount;
            } 
            else if(rowCount < min)
            {
                return 0;
            } 
            else
            {
                return rowCount - min;
            }
        }

        public static bool TableExists(string connection, string name)
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(connection))
                {
                    conn.Open();
                    // Matches sys.tables by bare name only, so a schema-qualified name finds no
                    // row, and the query returns 1 or 0.
                    SqlCommand command = new SqlCommand("IF EXISTS (SELECT * FROM sys.tables WHERE name = @name) SELECT 1 ELSE Select 0;", conn);
                    command.Parameters.AddWithValue("@name", (object)name ?? DBNull.Value);
                    // Any error, including a failed connection, falls through to false.
                    return int.Parse(command.ExecuteScalar().ToString()) == 1;
                }
            } 
            catch(Exception)
            {
                //silently fail, return false for default
            }
            return false;
        }
    }
}
