using System;
using System.Threading.Tasks;

namespace IxvaNo
{
    public class ImportDataAdapter
    {
        /// <summary>
        /// Process ImportData object to retrieve, transform, and write data.
        /// </summary>
        /// <param name="data">ImportData object that contains all necessary information to import and export data.</param>
        /// <returns>A task that can be waited on or discarded to process data.</returns>
        public static async Task<Data.Model.DataModel> ProcessData(ImportData data, string inputtype = "", string outputtype = "")
        {
            Data.Model.DataModel cachedModel = null;
            try
            {
                // The reader is chosen from the source type (or else the source string), and the
                // same string is then passed to Read.
                cachedModel = await Data.Util.GetSourceFromString(data.SourceString, data.HasHeaders,
                    data.SourceTableName, inputtype).Read(data.SourceString);

                var destination = data.DestinationString;

                var translator = new Data.DataTranslator();
                // Columns are filtered before renaming, so renaming only applies to columns that
                // were kept.
                await translator.RemoveColumns(cachedModel, data.RemovedColumns);

                translator.Mappings = data.MappedColumns;
                if (translator.Mappings.Count > 0)
                    await translator.Rename(cachedModel);

                if (data.ShouldMerge)
                {
                    var update = data.UpdateExisting;
                    // The destination is read with the source's HasHeaders flag. When no reader
                    // matches the destination string, the merge is skipped.
                    var destinationSource = Data.Util.GetSourceFromString(destination, data.HasHeaders, data.DestinationTableName, outputtype);
                    if (destinationSource != null)
                    {
                        var originalModel = await destinationSource.Read(destination);
                        cachedModel.AcceptChanges(originalModel, update, data.SourceMergeColumn, data.OutputMergeColumn);
                    }
                }

                // Sorting runs after the merge, so merged destination rows are sorted too.
                if (data.ShouldSort)
                {
                    await translator.Sort(cachedModel, data.SortColumn, data.SortIsNumeric);
                }

                if (!Data.Util.GetWriterFromString(data.DestinationString, data.DestinationTableName, outputtype).Write(cachedModel))
                    cachedModel = null;
            }
            catch (Exception)
            {
                // A failed import returns no model, which the form reports.
                cachedModel = null;
            }

            return cachedModel;
        }
    }
}
