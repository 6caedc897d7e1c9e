using IxvaNo.Data.Model;
using System;
using System.Collections.Generic;
using System.IO;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace IxvaNo.Data.Output
{
    /// <summary>
    /// A data writer to write JSON formatted data to a location on the system
    /// </summary>
    public class JsonDataWriter : AbstractDataWriter
    {
        /// <summary>
        /// Initializes a new JSON data writer
        /// </summary>
        /// <param name="destination">Where the file will be written</param>
        public JsonDataWriter(string destination) : base(destination) { }

        /// <summary>
        /// Writes the rows as a JSON array with one object per row, keyed by column name. An empty
        /// model gives "[]".
        /// </summary>
        public override bool Write(DataModel model)
        {
            try
            {
                var rows = model.GetRows();
                var outputRows = new List<JObject>();
                rows.ForEach(row =>
                {
                    var jRow = new JObject();
                    row.Elements.ForEach(element =>
                    {
                        // If two elements share a column name, the later value overwrites the
                        // earlier one in the object.
                        jRow[element.ColumnName] = element.Value;
                    });
                    outputRows.Add(jRow);
                });
                File.WriteAllText(this.Destination, JsonConvert.SerializeObject(outputRows));
            }
            catch (Exception)
            {
                // Serialization or file errors are reported only through the false result.
                return false;
            }
            return true;
        }
    }
}
