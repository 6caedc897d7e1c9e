using IxvaNo.Data.Model;
using System.Threading.Tasks;

namespace IxvaNo.Data.Parsing
{
    /// <summary>
    /// Implementing class describes how a data source exposes itself into a consumable Data Model
    /// </summary>
    public abstract class AbstractDataSource
    {
        /// <summary>
        /// Read the underlying data source and parse it into a model
        /// </summary>
        /// <param name="filePath">The file path to read from</param>
        /// <returns>A DataModel representing the underlying file</returns>
        public abstract Task<DataModel> Read(string filePath);
    }
}
