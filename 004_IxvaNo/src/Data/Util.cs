using System;
using IxvaNo.Data.Model;
using IxvaNo.Data.Output;
using IxvaNo.Data.Parsing;

namespace IxvaNo.Data
{
    public static class Util
    {
        // The type names of the form's boxes, in the index order of GetSourceFromInt and GetWriterFromInt.
        private static readonly string[] TypeNames = { "csv", "xml", "json", "mssql", "oracle", "excel" };

        /// <summary>
        /// Get the correct data source to read from based on a given index.
        /// </summary>
        /// <param name="idx">The selected index</param>
        /// <param name="headers">Does the data have headers (if applicable)</param>
        /// <param name="table">What table is the data being read from (if applicable)</param>
        public static AbstractDataSource GetSourceFromInt(int idx, bool headers = false, string table = "")
        {
            // Index order matches the source choices 0-csv, 1-xml, 2-json, 3-mssql, 4-oracle,
            // 5-excel; any other index returns null.
            switch (idx)
            {
                case 0:
                    return new CharacterSeparatedDataSource(",", headers);
                case 1:
                    return new XmlDataSource();
                case 2:
                    return new JsonDataSource();
                case 3:
                    return new SqlServerDataSource(table);
                case 4:
                    return new OracleDataSource(table);
                case 5:
                    return new ExcelDataSource(headers);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Get the correct data source based on the given source text
        /// </summary>
        /// <param name="text">The source text</param>
        /// <param name="headers">Does the data have headers</param>
        /// <param name="outputTable">What table does the data use</param>
        /// <param name="type">What data type does the source use</param>
        /// <returns>A source that can read from the given text</returns>
        public static AbstractDataSource GetSourceFromString(string text, bool headers = false, string outputTable = "", string type = "")
        {
            // A type named in TypeNames picks the reader. Without one, the checks run in order and
            // are case-insensitive: a "database" prefix means a SQL Server connection string, a
            // "data source" prefix means Oracle, and any other text is treated as a file path
            // matched by its extension.
            if (Array.IndexOf(TypeNames, type) >= 0)
            {
                return GetSourceFromInt(Array.IndexOf(TypeNames, type), headers, outputTable);
            }

            if (text.ToLower().StartsWith("database"))
            {
                return new SqlServerDataSource(outputTable);
            }

            if (text.ToLower().StartsWith("data source"))
            {
                return new OracleDataSource(outputTable);
            }

            if (text.ToLower().EndsWith("csv"))
            {
                return new CharacterSeparatedDataSource(",", headers);
            }

            if (text.ToLower().EndsWith("xml"))
            {
                return new XmlDataSource();
            }

            // Any text not matched above, including one with an unknown extension, falls back to
            // the JSON source.
            return text.ToLower().EndsWith("xls") || text.ToLower().EndsWith("xlsx") ? new ExcelDataSource(headers) : new JsonDataSource();
        }

        /// <summary>
        /// Get the correct writer from the given index
        /// </summary>
        /// <param name="idx">The index to get for - 0-csv, 1-xml, 2-json, 3-mssql, 4-oracle</param>
        /// <param name="file">The file to write - for non-mssql or oracle</param>
        /// <param name="table">The name of the table to write - for mssql or oracle</param>
        /// <returns>An instance of the writer corresponding to the index</returns>
        public static AbstractDataWriter GetWriterFromInt(int idx, string file, string table = "")
        {
            // Index 5 (Excel) has no writer and returns null, like any other index outside 0 to 4.
            switch (idx)
            {
                case 0:
                    return new CharacterSeparatedDataWriter(file);
                case 1:
                    return new XmlDataWriter(file);
                case 2:
                    return new JsonDataWriter(file);
                case 3:
                    return new SqlServerDataWriter(file, table);
                case 4:
                    return new OracleDataWriter(file, table);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Get the corresponding writer based on the given text
        /// </summary>
        /// <param name="text">The text to parse</param>
        /// <param name="outputTable">Table name which may or may not be relevant</param>
        /// <param name="type">What data type the destination uses</param>
        /// <returns>Instance of a writer corresponding to the text</returns>
        public static AbstractDataWriter GetWriterFromString(string text, string outputTable = "", string type = "")
        {
            if (Array.IndexOf(TypeNames, type) >= 0)
            {
                return GetWriterFromInt(Array.IndexOf(TypeNames, type), text, outputTable);
            }

            // Without a type, uses the same prefix order as GetSourceFromString; any text that is not a connection
            // string and does not end in csv or xml gets a JSON writer.
            if (text.ToLower().StartsWith("database"))
            {
                return new SqlServerDataWriter(text, outputTable);
            }

            if (text.ToLower().StartsWith("data source"))
            {
                return new OracleDataWriter(text, outputTable);
            }
            if (text.ToLower().EndsWith("csv"))
            {
                return new CharacterSeparatedDataWriter(text);
            }

            return text.ToLower().EndsWith("xml") ? new XmlDataWriter(text) : (AbstractDataWriter)new JsonDataWriter(text);
        }
    }
}
