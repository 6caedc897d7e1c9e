/*
 * Reads an XML file into a DataModel, naming the table after the root element and turning each
 * child node of the root into one row.
 */
using IxvaNo.Data.Model;

using System.Threading.Tasks;
using System.Xml;

namespace IxvaNo.Data.Parsing
{
    public class XmlDataSource : AbstractDataSource
    {
        public override async Task<DataModel> Read(string filePath) => await Task.Run(() =>
        {
            // A null XmlResolver keeps Load from fetching external resources such as external DTDs
            // or entities.
            var doc = new XmlDocument { XmlResolver = null };
            doc.Load(filePath);

            if (doc.DocumentElement != null)
            {
                var data = new DataModel { TableName = doc.DocumentElement.Name };
                var row = 0;
                foreach (XmlNode node in doc.DocumentElement.ChildNodes)
                {
                    // An element with child nodes yields one cell per child, named by its tag and
                    // holding its inner text, so <r><a>1</a></r> gives a=1; bare text inside an
                    // element gives a cell named "#text". An element without children yields its
                    // attributes instead, so <r a="1"/> also gives a=1.
                    if (node.ChildNodes.Count > 0)
                    {
                        foreach (XmlNode child in node.ChildNodes)
                        {
                            data.Elements.Add(new DataElement(row, child.Name, null, child.InnerText));
                        }
                    }
                    else if (node.Attributes != null)
                    {
                        foreach (XmlAttribute child in node.Attributes)
                        {
                            data.Elements.Add(new DataElement(row, child.Name, null, child.Value));
                        }
                    }
                    // The counter advances for every child node, including comments that add no
                    // cells.
                    row++;
                }

                return data;
            }

            return null;
        });
    }
}
