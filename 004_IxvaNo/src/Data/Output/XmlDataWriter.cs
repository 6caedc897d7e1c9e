using IxvaNo.Data.Model;
using System;
using System.Xml;

namespace IxvaNo.Data.Output
{
    /// <summary>
    /// A data writer to write XML formatted data to a location on the system
    /// </summary>
    public class XmlDataWriter : AbstractDataWriter
    {
        /// <summary>
        /// Getter/setter for the outer element value
        /// </summary>
        public string OuterElement { get; set; } = "Elements";

        /// <summary>
        /// Getter/setter for the inner element value
        /// </summary>
        public string InnerElement { get; set; } = "Element";

        /// <summary>
        /// Initializes a new <see cref="XmlDataWriter"/>
        /// </summary>
        /// <param name="destination">Where the file will be written</param>
        public XmlDataWriter(string destination) : base(destination) { }

        /// <summary>
        /// Writes
        /// &lt;OuterElement&gt;&lt;InnerElement&gt;&lt;column&gt;value&lt;/column&gt;…&lt;/InnerElement&gt;…&lt;/OuterElement&gt;.
        /// It returns false on any failure.
        /// </summary>
        public override bool Write(DataModel model)
        {
            // The declaration is omitted even though WriteStartDocument is called.
            XmlWriterSettings settings = new XmlWriterSettings
            {
                OmitXmlDeclaration = true,
                Indent = true,
                NewLineOnAttributes = true
            };
            try
            {
                using (XmlWriter writer = XmlWriter.Create(this.Destination, settings))
                {
                    writer.WriteStartDocument();
                    writer.WriteStartElement(OuterElement);
                    foreach (var row in model.GetRows())
                    {
                        writer.WriteStartElement(InnerElement);
                        row.Elements.ForEach(e =>
                        {
                            // Column names become element names, so a name that is not a valid XML
                            // name throws, and Write returns false.
                            writer.WriteElementString(e.ColumnName, e.Value);
                        });
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                    writer.WriteEndDocument();
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }
    }
}
