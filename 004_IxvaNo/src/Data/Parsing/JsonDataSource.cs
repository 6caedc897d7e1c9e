using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

using System.IO;
using System.Linq;
using System.Threading.Tasks;

using IxvaNo.Data.Model;

namespace IxvaNo.Data.Parsing
{
    public class JsonDataSource : AbstractDataSource
    {
        /// <summary>
        /// Read the json data from the filePath
        /// </summary>
        /// <param name="filePath">The path of the file to read from</param>
        /// <returns>A matrix representation of the underlying json file</returns>
        public override async Task<DataModel> Read(string filePath) => await Task.Run(async () =>
        {
            var data = new DataModel {TableName = Path.GetFileNameWithoutExtension(filePath)}; var row = 0;
            // The root is an object, or an array of records as JsonDataWriter writes.
            JToken root;
            using (var file = new StreamReader(filePath))
                root = await JToken.LoadAsync(new JsonTextReader(file));
            var tokens = root.Children().ToArray();
            // Goes down one level at a time while a single token other than a record stands at a
            // depth (none ends it), and treats those tokens as the records.
            while (tokens.Length == 1 && tokens[0].Type != JTokenType.Object)
            {
                tokens = tokens.Children().ToArray();
            }

            foreach (var child in tokens)
            {
                for (var jt = child.First; jt != null; jt = jt.Next)
                {
                    // The cast assumes each record is an object whose children are properties.
                    var property = (JProperty)jt;
                    data.Elements.Add(new DataElement(
                        row,
                        property.Name,
                        null,
                        property.Value.ToString()));
                }
                row++;
            }
            return data;
        });
    }
}
