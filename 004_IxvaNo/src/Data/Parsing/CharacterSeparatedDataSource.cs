using CsvHelper;
using CsvHelper.Configuration;

using System.IO;
using System.Threading.Tasks;

using IxvaNo.Data.Model;

namespace IxvaNo.Data.Parsing
{
    public class CharacterSeparatedDataSource : AbstractDataSource
    {
        public string Separator { get; set; }
        public bool HasHeader { get; set; }

        /// <summary>
        /// Construct a new instance
        /// </summary>
        /// <param name="separator">The character to separate records on, default is comma</param>
        /// <param name="hasHeader">Does the data start with a header row</param>
        public CharacterSeparatedDataSource(string separator = ",", bool hasHeader = true)
        {
            Separator = separator;
            HasHeader = hasHeader;
        }

        /// <summary>
        /// Read the character separated data source
        /// </summary>
        /// <param name="filePath">The path of the file to read from</param>
        /// <returns>A matrix representation of the underlying character separated file</returns>
        public override async Task<DataModel> Read(string filePath) => await Task.Run(async () =>
        {
            // Table name comes from the file name, e.g. C:\in\orders.csv gives "orders".
            var data = new DataModel {TableName = Path.GetFileNameWithoutExtension(filePath)};

            var csvConfig = new Configuration
            {
                HasHeaderRecord = HasHeader,
                Delimiter = Separator
            };
            // Reads the whole file into memory before parsing.
            using (var csv = new CsvParser(new StringReader(File.ReadAllText(filePath)), csvConfig))
            {
                string[] headerColumns = null;
                if (HasHeader)
                {
                    // The header is read here by hand, so it is not returned again as a data row.
                    headerColumns = await csv.ReadAsync();
                }

                var rowCount = 0;
                var row = await csv.ReadAsync();
                while (row != null)
                {
                    // headerColumns[i] throws if a data row has more fields than the header;
                    // without a header every column name is the empty string.
                    for (var i = 0; i < row.Length; i++)
                    {
                        data.Elements.Add(new DataElement(
                            rowCount,
                            headerColumns == null ? "" : headerColumns[i],
                            null,
                            row[i]));
                    }

                    rowCount++;
                    row = await csv.ReadAsync();
                }
            }

            return data;
        });
    }
}
