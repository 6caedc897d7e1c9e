/*
 * Maps a manual-operation sequence XML document onto plain classes for System.Xml.Serialization.
 * The SEQUENCEOFOPERATIONS root holds SEQUENCE elements, each SEQUENCE holds OPERATION elements,
 * and each OPERATION carries OperationField, SpawnOperation, WriteTag, ReadTag and ManOpTable
 * children. Every mapped value is kept as a string, so any typing or checking of those values
 * happens outside these classes. Two Parent properties let a caller walk from a field up to its
 * operation, and from there to its sequence.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace MeldeNor.Engine.ManualOperation
{
    [XmlRoot(ElementName = "OperationField")]
    public class UIOperationField
    {
        #region Other
        /// <summary>
        /// Back-reference to the operation that lists this field. It has no XmlElement attribute,
        /// unlike the mapped members, and nothing in these classes assigns it.
        /// </summary>
        public UIOperation Parent { get; set; }
        #endregion Other

        #region XmlElements
        [XmlElement(ElementName = "Name")]
        public string Name { get; set; }
        [XmlElement(ElementName = "Display")]
        public string Display { get; set; }
        [XmlElement(ElementName = "DataType")]
        public string DataType { get; set; }
        [XmlElement(ElementName = "LookupList")]
        public string LookupList { get; set; }
        /// <summary>
        /// Kept as raw XML text, so these classes do no bool conversion.
        /// </summary>
        [XmlElement(ElementName = "Required")]
        public string Required { get; set; }
        [XmlElement(ElementName = "Direction")]
        public string Direction { get; set; }
        [XmlElement(ElementName = "Source")]
        public string Source { get; set; }
        [XmlElement(ElementName = "Destination")]
        public string Destination { get; set; }
        #endregion XmlElements
    }

    [XmlRoot(ElementName = "SpawnOperation")]
    public class UISpawnOperation
    {
        #region XmlElements
        [XmlElement(ElementName = "Name")]
        public string Name { get; set; }
        [XmlElement(ElementName = "TriggerType")]
        public string TriggerType { get; set; }
        [XmlElement(ElementName = "Trigger")]
        public string Trigger { get; set; }
        [XmlElement(ElementName = "TriggerValue")]
        public string TriggerValue { get; set; }
        #endregion XmlElements
    }

    [XmlRoot(ElementName = "OPERATION")]
    public class UIOperation
    {
        #region Other
        public UISequence Parent { get; set; }
        #endregion Other

        #region XmlElements
        [XmlElement(ElementName = "Name")]
        public string Name { get; set; }
        [XmlElement(ElementName = "Type")]
        public string Type { get; set; }
        [XmlElement(ElementName = "Display")]
        public string Display { get; set; }
        [XmlElement(ElementName = "TriggerType")]
        public string TriggerType { get; set; }
        [XmlElement(ElementName = "Trigger")]
        public string Trigger { get; set; }
        [XmlElement(ElementName = "TriggerValue")]
        public string TriggerValue { get; set; }
        /// <summary>
        /// An XmlElement attribute on a list maps each repeated OperationField child of OPERATION
        /// to one entry, with no wrapping collection element. WriteTags works the same way.
        /// </summary>
        [XmlElement(ElementName = "OperationField")]
        public List<UIOperationField> OperationFields { get; set; }
        /// <summary>
        /// Holds at most one spawn entry per operation. Its trigger members mirror the operation's
        /// own TriggerType, Trigger and TriggerValue.
        /// </summary>
        [XmlElement(ElementName = "SpawnOperation")]
        public UISpawnOperation SpawnOperation { get; set; }
        [XmlElement(ElementName = "WriteTag")]
        public List<UIWriteTag> WriteTags { get; set; }
        [XmlElement(ElementName = "ReadTag")]
        public UIReadTag ReadTag { get; set; }
        /// <summary>
        /// The element read is ManOpTable, taken from the attribute rather than from the property
        /// name Table.
        /// </summary>
        [XmlElement(ElementName = "ManOpTable")]
        public UITable Table { get; set; }
        #endregion XmlElements
    }

    [XmlRoot(ElementName = "WriteTag")]
    public class UIWriteTag
    {
        [XmlElement(ElementName = "Name")]
        public string Name { get; set; }
    }

    /// <summary>
    /// EntryPoint is plain text, and these classes never check it against the Name of any entry in
    /// Operations.
    /// </summary>
    [XmlRoot(ElementName = "SEQUENCE")]
    public class UISequence
    {
        #region XmlElements
        [XmlElement(ElementName = "Name")]
        public string Name { get; set; }
        [XmlElement(ElementName = "EntryPoint")]
        public string EntryPoint { get; set; }
        [XmlElement(ElementName = "OPERATION")]
        public List<UIOperation> Operations { get; set; }
        #endregion XmlElements
    }

    [XmlRoot(ElementName = "ReadTag")]
    public class UIReadTag
    {
        #region XmlElements
        [XmlElement(ElementName = "Name")]
        public string Name { get; set; }
        #endregion XmlElements
    }

    [XmlRoot(ElementName = "ManOpTable")]
    public class UITable
    {
        #region XmlElements
        [XmlElement(ElementName = "Name")]
        public string Name { get; set; }
        #endregion XmlElements
    }

    /// <summary>
    /// Type to hand to XmlSerializer. Its root name must match the document's root element, while
    /// the XmlRoot names on the nested classes matter only when those classes are deserialized on
    /// their own.
    /// </summary>
    [XmlRoot(ElementName = "SEQUENCEOFOPERATIONS")]
    public class UIOperationSequence
    {
        [XmlElement(ElementName = "SEQUENCE")]
        public List<UISequence> Sequences { get; set; }

    }
}
