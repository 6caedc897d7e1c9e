/*
 * Results window that points a selector control and a result control at one host and port, loads
 * the selector's lookups, and then fills the selector with table definitions read from that
 * server. LoadData fetches the table configuration and the table relations as XML over HTTP, each
 * into a DataSet shaped by an inline schema. It keeps the tables flagged IsSnifferTable and wraps
 * each one, together with its field and key-field rows, as a Table. If the first sniffer table is
 * the child in a relation, its parent becomes the selector's OutputTable. Any exception while
 * loading is written to the console, and the window opens with whatever had been set.
 */
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace MeldeNor.SnifferTests.Viewer
{
    /// <summary>
    /// Interaction logic for ResultsViewer.xaml
    /// </summary>
    public partial class ResultsViewer : Window
    {
        /// <summary>
        /// Host and port are given to both parts before LoadLookups and LoadData run, since both
        /// read the selector's Host and Port.
        /// </summary>
        public ResultsViewer(string host, string port)
        {
            InitializeComponent();

            FontFamily = new FontFamily("Segoe UI");

            PART_Selector.Host = host;
            PART_Selector.Port = port;
            PART_Result.Host = host;
            PART_Result.Port = port;

            PART_Selector.LoadLookups();
            LoadData();
        }
		/// <summary>
		/// Same setup as the other constructor, but CircuitId is set before LoadLookups runs.
		/// </summary>
		public ResultsViewer(string host, string port, long circuitId)
		{
			InitializeComponent();

			FontFamily = new FontFamily("Segoe UI");

			PART_Selector.Host = host;
			PART_Selector.Port = port;
			PART_Selector.CircuitId = circuitId;
			PART_Result.Host = host;
			PART_Result.Port = port;

			PART_Selector.LoadLookups();
			LoadData();
		}

		private void LoadData()
        {
            try
            {
                DataSet ds = new DataSet();
                // The schema nests KeyField and Field under Table; DataSet maps these to separate
                // tables linked by a generated Table_Id column, which the row filters below rely
                // on. Table names must be unique.
                ds.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"TABLES\">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=\"unbounded\" name=\"Table\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"Name\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"DatabaseName\" type=\"xs:string\" />              <xs:element name=\"Display\" type=\"xs:string\" />              <xs:element name=\"StorageType\" type=\"xs:int\" />              <xs:element name=\"CommandType\" type=\"xs:int\" />              <xs:element name=\"IdentityColumn\" type=\"xs:string\" />              <xs:element name=\"AppendMethod\" type=\"xs:int\" />              <xs:element name=\"ConnectionString\" type=\"xs:string\" />              <xs:element name=\"SchemaStyle\" type=\"xs:int\" />              <xs:element name=\"SchemaLocation\" type=\"xs:string\" />              <xs:element name=\"ShownInOutputView\" type=\"xs:boolean\" />              <xs:element name=\"DisableProcessing\" type=\"xs:boolean\" default=\"false\" />              <xs:element name=\"DisableProcessing_User\" type=\"xs:string\" default=\"\" />              <xs:element name=\"DisableProcessing_Date\" type=\"xs:dateTime\" default=\"1970-01-01T00:00:00\" />              <xs:element name=\"IsSnifferTable\" type=\"xs:boolean\" default=\"false\" />              <xs:element name=\"AutoLoad\" type=\"xs:boolean\" default=\"false\" />              <xs:element name=\"LoadRange\" type=\"xs:int\" default=\"30\" />              <xs:element name=\"UseUTC\" type=\"xs:boolean\" default=\"false\" />              <xs:element minOccurs=\"0\" name=\"TemplateFile\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"CodeField\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"SerialField\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"ModelField\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"DateField\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"LocalCacheTable\" type=\"xs:string\" />              <xs:element minOccurs=\"0\" name=\"LocalCacheStyle\" type=\"xs:int\" />              <xs:element minOccurs=\"0\" name=\"LocalCacheFailoverStyle\" type=\"xs:int\" />              <xs:element maxOccurs=\"unbounded\" name=\"KeyField\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"Name\" type=\"xs:string\" />                  </xs:sequence>                </xs:complexType>              </xs:element>              <xs:element maxOccurs=\"unbounded\" name=\"Field\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"Name\" type=\"xs:string\" />                    <xs:element name=\"Display\" type=\"xs:string\" />                    <xs:element name=\"DataType\" type=\"xs:string\" />                    <xs:element name=\"DefaultValue\" type=\"xs:string\" default=\"\" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType> <xs:unique name=\"Constraint2\">\r\n              <xs:selector xpath=\".//Table\" />\r\n              <xs:field xpath=\"Name\" />\r\n              </xs:unique> </xs:element></xs:schema>"));
                // The %%SPECIAL::CONFIGURATIONDATAPATH%% token is sent literally in the path; a
                // failed request or data that does not fit the schema throws into the catch.
                ds.ReadXml($"http://{PART_Selector.Host}:{PART_Selector.Port}/%%SPECIAL::CONFIGURATIONDATAPATH%%Table.xml");

                DataSet tableRelations = new DataSet();
                // Each TableRelation names a parent table, a child table and one parent/child
                // field pair.
                tableRelations.ReadXmlSchema(new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"BeltaDorTableRelations\">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=\"unbounded\" name=\"TableRelation\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"ParentTable\" type=\"xs:string\" />              <xs:element name=\"ChildTable\" type=\"xs:string\" />              <xs:element name=\"Field\">                <xs:complexType>                  <xs:sequence>                    <xs:element name=\"ParentField\" type=\"xs:string\" />                    <xs:element name=\"ChildField\" type=\"xs:string\" />                  </xs:sequence>                </xs:complexType>              </xs:element>            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"));
                tableRelations.ReadXml($"http://{PART_Selector.Host}:{PART_Selector.Port}/%%SPECIAL::CONFIGURATIONDATAPATH%%TableRelation.xml");

                 // Yields null only when the "Table" table is missing; no matching rows gives an
                 // empty array.
                 DataRow[] tables = ds.Tables["Table"]?.Select("IsSnifferTable='True'");

                // An empty array passes this check, and the tables[0] lookup below then throws
                // into the catch, so ValidTables stays unset.
                if (tables == null) return;

                // A table row with Table_Id 3 gets the Field and KeyField rows filtered by
                // "Table_Id=3".
                var validTables = tables.Where((DataRow dr) => { return (dr != null); }).Select((DataRow dr) => { return new AlveZa.FenbeTro.Table(dr, ds.Tables["Field"].Select("Table_Id=" + dr["Table_Id"]?.ToString()), ds.Tables["KeyField"].Select("Table_Id=" + dr["Table_Id"]?.ToString())); }).ToList();

                // Only the first sniffer table's name is looked up as a child. Single quotes are
                // doubled to escape them in the filter, so a name like A'B becomes 'A''B'.
                DataRow[] OutputTableRelation = tableRelations.Tables["TableRelation"]?.Select(string.Format("ChildTable='{0}'", tables[0]["Name"]?.ToString().Replace("'", "''")));

                // Check we have a relation
                if (OutputTableRelation != null && OutputTableRelation.Length > 0)
                {
                    // Find the table this relates to
                    var OutputTable = ds.Tables["Table"]?.Select(string.Format("Name='{0}'", OutputTableRelation[0]["ParentTable"]?.ToString().Replace("'", "''")));

                    // The parent is taken from the first matching relation; if no table has that
                    // name, the empty result makes the [0] index throw into the catch.
                    PART_Selector.OutputTable = new AlveZa.FenbeTro.Table(OutputTable[0], ds.Tables["Field"].Select("Table_Id=" + OutputTable[0]["Table_Id"]?.ToString()), ds.Tables["KeyField"].Select("Table_Id=" + OutputTable[0]["Table_Id"]?.ToString()));
                }


                // Assigned only after every step above has succeeded, after OutputTable when a
                // relation exists.
                PART_Selector.ValidTables = validTables;

            }
            catch (Exception ex)
            {
                // Load errors are only logged; the user gets no message, and the selector keeps
                // any values set before the failure.
                Console.WriteLine(ex);
            }
        }
    }
}
