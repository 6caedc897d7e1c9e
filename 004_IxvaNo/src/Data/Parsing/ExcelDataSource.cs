using System;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using System.Windows.Forms;

using ExcelDataReader;

using IxvaNo.Data.Model;

namespace IxvaNo.Data.Parsing
{
    public class ExcelDataSource : AbstractDataSource
    {

        private bool FirstRowHeader { get; set; }

        /// <summary>
        /// Construct a new instance
        /// </summary>
        /// <param name="firstRowHeader">Is the first row in the data a header?</param>
        public ExcelDataSource(bool firstRowHeader)
        {
            FirstRowHeader = firstRowHeader;
        }

        /// <summary>
        /// A file that cannot be opened or parsed shows a message and the error is thrown on to the
        /// caller; only the first sheet is read.
        /// </summary>
        override public async Task<DataModel> Read(string filePath)
        {
            var model = new DataModel();
            try
            {
                var ds = new DataSet();
                using (var stream = File.Open(filePath, FileMode.Open, FileAccess.Read))
                {
                    using (var reader = ExcelReaderFactory.CreateReader(stream))
                    {
                        var dsConfig = new ExcelDataSetConfiguration
                        {
                            ConfigureDataTable = _ => new ExcelDataTableConfiguration
                            {
                                UseHeaderRow = FirstRowHeader
                            }
                        };
                        ds = reader.AsDataSet(dsConfig);
                        model.TableName = reader.Name;
                    }
                }
                for (var i = 0; i < ds.Tables[0].Rows.Count; i++)
                {
                    var row = ds.Tables[0].Rows[i];
                    for (var j = 0; j < row.ItemArray.Length; j++)
                    {
                        model.Elements.Add(new DataElement(i, ds.Tables[0].Columns[j].ColumnName,
                            null, row.ItemArray[j].ToString()));
                    }
                }
            }
            catch (Exception)
            {
                MessageBox.Show("Either table does not exist, or connection could not be established.");
                throw;
            }

            return model;

        }
    }
}
