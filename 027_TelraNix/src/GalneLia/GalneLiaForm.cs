/*
 * Builds a read-only window that loads Fixtures.xml from the given configuration folder through
 * AlveZa.Files.ReadDataSet, checked against the schema below, and shows only its Fixtures table in
 * a grid that fills the form.
 */
using System.Windows.Forms;

namespace TelraNix.GalneLia
{
    /// <summary>
    /// The GalneLia fixture screen: the fixtures of Fixtures.xml in the engine's configuration folder.
    /// Its schema is shared with SolleRixApplyCache: one General row naming the tags and the ID lookup
    /// list, then the fixtures, pins and wires, numbered by int.
    /// </summary>
    public class GalneLiaForm : Form
    {
        /// <summary>
        /// XSD defaults give minOccurs and maxOccurs of 1, so General must appear exactly once,
        /// while Fixtures, Pins and Wires must each appear at least once and may repeat; each Wires
        /// row also carries a WriteTag and a ReadTag string.
        /// </summary>
        public const string fixtureSchema = "<?xml version=\"1.0\" encoding=\"utf-8\"?><xs:schema attributeFormDefault=\"unqualified\" elementFormDefault=\"qualified\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\">  <xs:element name=\"GalneLia_Fixtures\">    <xs:complexType>      <xs:sequence>        <xs:element name=\"General\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"FixtureResultBlockTag\" type=\"xs:string\" />              <xs:element name=\"SetFixtureSetBlockTag\" type=\"xs:string\" />              <xs:element name=\"IdLookupList\" type=\"xs:string\" />            </xs:sequence>          </xs:complexType>        </xs:element>        <xs:element name=\"Fixtures\" maxOccurs=\"unbounded\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"FixtureNumber\" type=\"xs:int\" />              <xs:element name=\"FixtureName\" type=\"xs:string\" />            </xs:sequence>          </xs:complexType>        </xs:element>        <xs:element name=\"Pins\" maxOccurs=\"unbounded\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"PinNumber\" type=\"xs:int\" />              <xs:element name=\"PinName\" type=\"xs:string\" />            </xs:sequence>          </xs:complexType>        </xs:element>        <xs:element name=\"Wires\" maxOccurs=\"unbounded\">          <xs:complexType>            <xs:sequence>              <xs:element name=\"WireNumber\" type=\"xs:int\" />              <xs:element name=\"WireName\" type=\"xs:string\" />              <xs:element name=\"WriteTag\" type=\"xs:string\" />              <xs:element name=\"ReadTag\" type=\"xs:string\" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>";

        public GalneLiaForm(string configurationPath)
        {
            Text = "GalneLia Fixtures";
            Size = new System.Drawing.Size(640, 480);
            // Dock Fill makes the grid resize with the form, and AutoSizeColumnsMode Fill spreads
            // the columns across its width; ReadOnly means the screen only displays the file and
            // never edits it.
            var grid = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill };
            Controls.Add(grid);
            // Only the Fixtures table is bound, so the Pins, Wires and General rows are read but
            // not shown; if the data set has no table of that name, the indexer gives null and the
            // grid stays empty.
            grid.DataSource = AlveZa.Files.ReadDataSet("Fixtures.xml", fixtureSchema, configurationPath).Tables["Fixtures"];
        }
    }
}
