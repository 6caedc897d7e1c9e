using CsvHelper;
using IxvaNo.Data.Model;
using System;
using System.IO;
using System.Linq;

namespace IxvaNo.Data.Output
{
    /// <summary>
    /// A data writer to write character separated data to a file
    /// </summary>
    public class CharacterSeparatedDataWriter : AbstractDataWriter
    {
        /// <summary>
        /// Getter/setter for the separator character
        /// </summary>
        public string Separator { get; set; } = ",";

        /// <summary>
        /// Initializes a new <see cref="CharacterSeparatedDataWriter"/>
        /// </summary>
        /// <param name="destination">Absolute file path that the data will be written to</param>
        public CharacterSeparatedDataWriter(string destination) : base(destination) { }

        /// <summary>
        /// Writes a header line of column names, then one record per row; returns false instead of
        /// throwing when anything fails.
        /// </summary>
        public override bool Write(DataModel model)
        {
            try
            {
                using (CsvWriter csv = new CsvWriter(new StreamWriter(this.Destination)))
                {
                    csv.Configuration.Delimiter = this.Separator;
                    // The header goes straight to the underlying text writer, ahead of any record,
                    // so it appears once as the first line.
                    csv.Context.Writer.WriteLine(string.Join(this.Separator, from c in model.GetColumns() select c.ColumnName));
                    model.GetRows().ForEach(row =>
                    {
                        row.Elements.ForEach(element =>
                        {
                            csv.WriteField(element.Value);
                        });
                        // Ends the current row so the next row's fields start on a new line.
                        csv.NextRecord();
                    });
                }
            }
            catch (Exception)
            {
                // Any failure, including an unwritable path, is reported only through the false
                // result.
                return false;
            }
            return true;
        }
    }
}
