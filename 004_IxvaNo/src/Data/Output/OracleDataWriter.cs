/*
 * Writes a data model's rows into an Oracle table. When the table is missing it is created with
 * one char(50) column per model column; when it exists it is truncated after the user confirms in
 * a dialog. Table and column names are checked with DBMS_ASSERT in SqlName before being placed
 * into the SQL text, while row values are placed inline as quoted literals with single quotes
 * doubled. Rows are sent in groups of 500, each as one INSERT ALL statement, and
 * GetTransactionCount gives the size of each group. TableExists opens its own connection from the
 * same connection string.
 */
using IxvaNo.Data.Model;
using System;
using System.Linq;
using System.Windows.Forms;
using Oracle.ManagedDataAccess.Client;
using System.Data;

namespace IxvaNo.Data.Output
{
    public class OracleDataWriter : AbstractDataWriter
    {
        public string TableName { get; set; }

        /// <summary>
        /// Initializes a new Oracle Data Writer
        /// </summary>
        /// <param name="destination">The connection string</param>
        /// <param name="tableName">The destination table name</param>
        public OracleDataWriter(string destination, string tableName) : base(destination)
        {
            this.TableName = tableName;
        }

        public override bool Write(DataModel model)
        {
            string connectionString = $"{this.Destination}";
            // The connection is disposed in the finally block, so every return path, including the
            // cancel branch, releases it.
            OracleConnection conn = new OracleConnection(connectionString);
            try
            {
            conn.Open();
            // DBMS_ASSERT raises an Oracle error for a name that is not a valid SQL name, and that
            // error propagates out of Write because only a finally block follows; the table name
            // may be owner-qualified, but column names must be simple.
            string table = SqlName(conn, this.TableName, true);
            var columnNames = (from c in model.GetColumns() select SqlName(conn, c.ColumnName, false)).ToList();
            // The existence check gets the name as entered rather than the asserted one, and it
            // returns false on any error, which sends control to the CREATE path.
            if (!TableExists(this.Destination, this.TableName))
            {
                OracleCommand command = new OracleCommand("CREATE TABLE " + table + "(" + string.Join(" char(50),", columnNames) + " char(50))", conn);
                command.ExecuteNonQuery();
            }
            else
            {
                // Cancelling exits the application and reports failure without inserting anything.
                if (MessageBox.Show("Table will be wiped of data and (merge if selected) + new data will be inserted.", "Truncate?", MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    OracleCommand command = new OracleCommand("TRUNCATE TABLE " + table, conn);
                    command.ExecuteNonQuery();
                }
                else
                {
                    MessageBox.Show("Either use a different or new table, rows will not be inserted into existing data as conflicts will arise.");
                    Application.Exit();
                    return false;
                }
            }
            // A failing group is logged and sets the result to false, but later groups are still
            // sent, so rows from other groups can already be in the table.
            bool ok = true;
            var rowData = model.GetRows();
            int transactionSize = 500;
            // The group count rounds up: 1234 rows give (1234 + 499) / 500 = 3 groups, and zero
            // rows give none.
            for (int i = 0; i < (rowData.Count + transactionSize - 1) / transactionSize; i++)
            {
                var sqlString = "INSERT ALL ";
                for (int row = 0; row < GetTransactionCount(rowData.Count, i, transactionSize); row++)
                {
                    // Null values become empty strings between the quotes because string.Join
                    // treats null as empty.
                    sqlString += @"INTO " + table + " (" + string.Join(",", columnNames) + @") VALUES ('" + string.Join(@"','", from e in rowData[(i * transactionSize) + row].Elements select e.Value?.Replace("'", "''")) + @"') ";
                }
                // INSERT ALL needs a subquery, and the one-row select from dual makes each INTO
                // clause run exactly once.
                sqlString += "SELECT 1 FROM dual";
                OracleCommand transactCommand = new OracleCommand(sqlString, conn);
                transactCommand.CommandType = CommandType.Text;
                try
                {
                    transactCommand.ExecuteNonQuery();
                }
                catch (OracleException ex)
                {
                    Console.WriteLine(ex.Message);
                    ok = false;
                }
            }
            return ok;
            }
            finally
            {
                conn.Dispose();
            }
        }

        private static string SqlName(OracleConnection conn, string name, bool qualified)
        {
            using (OracleCommand command = new OracleCommand(qualified ? "SELECT DBMS_ASSERT.QUALIFIED_SQL_NAME(:name) FROM dual" : "SELECT DBMS_ASSERT.SIMPLE_SQL_NAME(:name) FROM dual", conn))
            {
                command.Parameters.Add(new OracleParameter("name", name));
                // Returns the input name when it passes the check.
                return (string)command.ExecuteScalar();
            }
        }

        /// <summary>
        /// Gives the number of rows in group iteration: for 1234 rows and amount 500, groups 0 and
        /// 1 get 500 and group 2 gets 1234 - 1000 = 234; with exactly 1000 rows, group 1 gets 1000
        /// - 500 = 500 because 1000 &gt; 1000 is false.
        /// </summary>
        private int GetTransactionCount(int rowCount, int iteration, int amount)
        {
            int min = (iteration) * amount;
            int max = min + amount;
            if (rowCount > max)
            {
                return amount;
            }
            else if (rowCount < min)
            {
                return 0;
            }
            else
            {
                return rowCount - min;
            }
        }

        /// <summary>
        /// Looks up the name as passed or uppercased, plain or owner-qualified, against ALL_TABLES
        /// and returns false on any error.
        /// </summary>
        public static bool TableExists(string connection, string name)
        {
            try
            {
                using (OracleConnection conn = new OracleConnection(connection))
                {
                    conn.Open();
                    OracleCommand command = new OracleCommand("SELECT table_name FROM ALL_TABLES WHERE :name IN (table_name, owner || '.' || table_name) OR UPPER(:name) IN (table_name, owner || '.' || table_name)", conn);
                    // ODP.NET binds parameters by position by default; binding by name lets the
                    // single parameter fill both :name placeholders.
                    command.BindByName = true;
                    command.Parameters.Add(new OracleParameter("name", name));
                    // ExecuteScalar returns null when no row matches.
                    return command.ExecuteScalar() != null;
                }
            }
            catch (Exception)
            {
                //silently fail, return false for default
            }
            return false;
        }
    }
}
