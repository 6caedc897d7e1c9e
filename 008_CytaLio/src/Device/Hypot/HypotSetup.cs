/*
 * Generates hipot-test configuration from the checked test boxes. Each Add or Create button reads
 * one XML file under Configuration.ConfigurationDataPath into a DataSet shaped by an inline
 * schema, appends rows for every group GetCheckedGroups returns, and writes the file back. It then
 * turns green, or red with a message if anything throws. Generate XAML instead builds a TabControl
 * fragment for the clipboard. All five build names alike (SafeTestType_parameter,
 * PRESET_SafeTestType_parameter, SafeTestType_Run), so tags, fields, recipe rows, output mappings
 * and XAML controls meet by name. Each click appends again; existing rows are not checked.
 */
namespace CytaLio.Device.Hypot
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Drawing;
    using System.IO;
    using System.Linq;
    using System.Text;
    using System.Windows.Forms;
    using AlveZa.Global;
    using Microsoft.VisualBasic;

    /// <summary>
    /// Tab V1.00 holds the four boxes that GetCheckedGroups maps to the _v1 groups, and tab V2.00
    /// holds the five others, CONT included. Boxes on both tabs are read together, whichever tab is
    /// showing.
    /// </summary>
    public class HypotSetup : Form
    {
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Button tableButton;
        private System.Windows.Forms.Button recipeButton;
        private System.Windows.Forms.Button outputButton;
        private System.Windows.Forms.Button xamlButton;
        private System.Windows.Forms.Button tagButton;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.CheckBox Ground1Box;
        private System.Windows.Forms.CheckBox Ir1Box;
        private System.Windows.Forms.CheckBox Dcw1Box;
        private System.Windows.Forms.CheckBox Acw1Box;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.CheckBox GroundBox;
        private System.Windows.Forms.CheckBox ContBox;
        private System.Windows.Forms.CheckBox IrBox;
        private System.Windows.Forms.CheckBox DcwBox;
        private System.Windows.Forms.CheckBox AcwBox;

        public HypotSetup()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Writes one TabItem per checked group. Its grid has field columns 0, 2 and 4 separated by
        /// GridPad spacers; row 0 holds the Run combo, and parameters fill the rows below three to
        /// a row.
        /// </summary>
        private void xaml_Click(object sender, EventArgs e)
        {
            try
            {
                StringBuilder output = new StringBuilder();

                // The fragment declares no xmlns, so its x:Name attributes resolve only once
                // pasted inside a document that maps the x prefix.
                output.AppendLine("<TabControl Width=\"550\" Height=\"550\" Background=\"#f5f5f5\" HorizontalAlignment=\"Stretch\" Grid.Row=\"2\" Grid.Column=\"0\" Grid.ColumnSpan=\"3\">");

                var checkGroups = GetCheckedGroups();

                checkGroups.ForEach((group) =>
                {
                    output.AppendLine(@"<TabItem>");
                    output.AppendLine(@"<TabItem.Header>");
                    // SafeTestType names the tab header and, with suffixes, every control inside
                    // it.
                    output.AppendLine(@"<TextBlock Text=""" + group.SafeTestType + @""" FontSize=""16"" FontWeight=""Bold"" />");
                    output.AppendLine(@"</TabItem.Header>");
                    output.AppendLine(@"<ScrollViewer Margin=""0,0,6,0"" HorizontalScrollBarVisibility=""Hidden"" VerticalScrollBarVisibility=""Visible"">");
                    output.AppendLine(@"<Grid>");
                    output.AppendLine(@"<Grid.ColumnDefinitions>");
                    output.AppendLine(@"<ColumnDefinition Width=""1*"" />");
                    output.AppendLine(@"<ColumnDefinition Width=""{StaticResource GridPad}"" />");
                    output.AppendLine(@"<ColumnDefinition Width=""1*"" />");
                    output.AppendLine(@"<ColumnDefinition Width=""{StaticResource GridPad}"" />");
                    output.AppendLine(@"<ColumnDefinition Width=""1*"" />");
                    output.AppendLine(@"</Grid.ColumnDefinitions>");
                    output.AppendLine(@"<Grid.RowDefinitions>");

                    // Integer division plus 2 always leaves room, because row 0 plus ceil(n/3)
                    // field rows never exceeds n/3 + 2. With 7 keys, Status among them, 7/3 + 2 =
                    // 4 rows, and the 6 fields fill rows 1 and 2.
                    var rows = (group.Mapping.Count / 3) + 2;
                    for (var x = 0; x < rows; x++)
                    {
                        //add some extra rows
                        output.AppendLine(@" <RowDefinition Height=""Auto"" />");
                    }

                    output.AppendLine(@"</Grid.RowDefinitions>");

                    // The Run combo sits in the middle field column of row 0; columns 0 and 4 of
                    // that row stay empty.
                    output.AppendLine(@"<Border Style=""{StaticResource StackPanelBorder}"" Grid.Row=""0"" Grid.Column=""2"">");
                    output.AppendLine(@"<StackPanel Background=""LightGray"" Style=""{DynamicResource PresetStackPanelStyle}"" >");
                    output.AppendLine(@"<Label x:Name=""lbl" + group.SafeTestType + @"_Run"" Content=""" + group.SafeTestType + @" Run State"" Style=""{DynamicResource ResourceKey=LabelStyle2}"" />");
                    output.AppendLine(@"<ComboBox Height=""25"" x:Name=""" + group.SafeTestType + @"_Run"" />");
                    output.AppendLine(@"</StackPanel>");
                    output.AppendLine(@"</Border>");

                    // startCol steps 0, 2, 4 and then wraps to 0 on the next row, so fields never
                    // use the spacer columns 1 and 3.
                    var startRow = 1;
                    var startCol = 0;
                    foreach (var parameter in group.Mapping.Keys)
                    {
                        // Status gets no preset input; the table, recipe and tag builders also
                        // skip it as a preset.
                        if (parameter != "Status")
                        {
                            // Doubled braces are String.Format escapes and come out as single
                            // literal braces around the resource reference.
                            output.AppendLine(string.Format(@"<Border Style=""{{ StaticResource StackPanelBorder}}"" Grid.Row=""{0}"" Grid.Column=""{1}"">", startRow, startCol));
                            output.AppendLine(@"<StackPanel Background=""LightGray"" Style=""{DynamicResource PresetStackPanelStyle}"" >");
                            // The unit comes from UnitMapping, or "?" when there is none; a
                            // parameter P with unit U shows as "P (U)".
                            output.AppendLine(@"<Label x:Name=""lbl" + @group.SafeTestType + "_" + @parameter + @""" Content=""" + @parameter + @" (" + (group.UnitMapping.ContainsKey(parameter) ? group.UnitMapping[parameter] : "?") + @")"" Style=""{DynamicResource ResourceKey=LabelStyle2}"" />");
                            // This name matches the PRESET_ tag, recipe field and output mapping
                            // that the other buttons create for the same parameter.
                            output.AppendLine(@"<TextBox Height=""25"" x:Name=""PRESET_" + @group.SafeTestType + "_" + parameter + @""" />");
                            output.AppendLine(@"</StackPanel>");

                            output.AppendLine(@"</Border>");

                            startCol += 2;
                            if (startCol > 4)
                            {
                                startRow++;
                                startCol = 0;
                            }
                        }
                    }

                    output.AppendLine(@"</Grid>");
                    output.AppendLine(@"</ScrollViewer>");
                    output.AppendLine(@"</TabItem>");
                });

                output.Append(@"</TabControl>");

                xamlButton.BackColor = Color.ForestGreen;

                Clipboard.SetText(output.ToString());

                MessageBox.Show("XAML is on clipboard. Have fun. ;)");
            }
            catch (Exception)
            {
                // Failure only shows a message; unlike the other buttons, this one is never
                // coloured red.
                MessageBox.Show("Failed to generate xaml");
            }
        }

        /// <summary>
        /// Appends Mapping rows to the first OUTPUTMAPPING in OutputMapping.xml. Each row links a
        /// BELTADORTAGS tag path as Source to the same name as Destination; rows are made for
        /// results, presets and one Run per group.
        /// </summary>
        private void output_Click(object sender, EventArgs e)
        {
            try
            {
                var path = Configuration.ConfigurationDataPath + "OutputMapping.xml";

                DataSet ods = new DataSet();
                // The schema is loaded before the data so that ReadXml keeps these table shapes.
                // The nested Mapping element gets a generated OUTPUTMAPPING_Id column that ties
                // each mapping to its parent, and the rows added below copy that id.
                ods.ReadXmlSchema(new StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""OUTPUTMAPPINGS""><xs:complexType><xs:sequence><xs:element name=""OUTPUTMAPPING""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element name=""Display"" type=""xs:string"" /><xs:element name=""Table"" type=""xs:string"" /><xs:element maxOccurs=""unbounded"" name=""Mapping""><xs:complexType><xs:sequence><xs:element name=""Source"" type=""xs:string"" /><xs:element name=""Destination"" type=""xs:string"" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType> <xs:unique name=""Constraint2"">" +
                                                                   @"<xs:selector xpath="".//OUTPUTMAPPING"" />" +
                                                                   @"<xs:field xpath=""Name"" />" +
                                                                   @"</xs:unique></xs:element></xs:schema>"));
                ods.ReadXml(path);

                // Only the first mapping receives the rows; a file with no OUTPUTMAPPING row
                // throws here, and nothing is written.
                var mapping = ods.Tables["OUTPUTMAPPING"].Rows[0];

                var checkGroups = GetCheckedGroups();

                checkGroups.ForEach((group) =>
                {
                    foreach (var parameter in group.Mapping.Keys)
                    {
                        // Only Mapping keys are visited, so a result key missing from Mapping gets
                        // no output row here; tagButton_Click, which walks ResultsKeys, still
                        // makes its tag.
                        if (group.ResultsKeys.Contains(parameter))
                        {
                            var name = group.SafeTestType + "_" + parameter;

                            // NewRow only creates a row shaped like the table; the row joins the
                            // table when Rows.Add runs.
                            DataRow dr = ods.Tables["Mapping"].NewRow();
                            dr["OUTPUTMAPPING_Id"] = mapping["OUTPUTMAPPING_Id"];
                            dr["Source"] = "TAGGROUP::BELTADORTAGS::TAG::" + name;
                            dr["Destination"] = name;

                            ods.Tables["Mapping"].Rows.Add(dr);
                        }

                        // A result other than Status therefore yields two rows, its result and its
                        // PRESET_ twin; Status yields at most the result row.
                        if (parameter != "Status")
                        {
                            var recName = "PRESET_" + group.SafeTestType + "_" + parameter;
                            
                            DataRow dr = ods.Tables["Mapping"].NewRow();
                            dr["OUTPUTMAPPING_Id"] = mapping["OUTPUTMAPPING_Id"];
                            dr["Source"] = "TAGGROUP::BELTADORTAGS::TAG::" + recName;
                            dr["Destination"] = recName;

                            ods.Tables["Mapping"].Rows.Add(dr);
                        }
                    }

                    // One Run row per group, after that group's parameter rows.
                    var runName = group.SafeTestType + "_Run";

                    DataRow runMapping = ods.Tables["Mapping"].NewRow();
                    runMapping["OUTPUTMAPPING_Id"] = mapping["OUTPUTMAPPING_Id"];
                    runMapping["Source"] = "TAGGROUP::BELTADORTAGS::TAG::" + runName;
                    runMapping["Destination"] = runName;

                    ods.Tables["Mapping"].Rows.Add(runMapping);
                });

                // Writes the whole DataSet back over the same file, including the rows read
                // earlier.
                ods.WriteXml(path);

                outputButton.BackColor = Color.ForestGreen;
            }
            catch (Exception)
            {
                outputButton.BackColor = Color.Red;
                MessageBox.Show("Failed to generate output");
            }
        }

        /// <summary>
        /// Prompts for the recipe and output table names and adds fields for every checked group to
        /// those two Table entries in Table.xml. It then appends a Hypot Test State lookup list to
        /// IdLookups.xml that points at each group's Run field in both tables.
        /// </summary>
        private void tableButton_Click(object sender, EventArgs e)
        {
            try
            {
                // The defaults offered are Recipe and Output; the names typed must match a Table's
                // Name in Table.xml.
                var recipeTableName = Interaction.InputBox("Recipe Table Name:", "Recipe Table Name", "Recipe");
                var outputTableName = Interaction.InputBox("Output Table Name:", "Output Table Name", "Output");

                var path = Configuration.ConfigurationDataPath + "Table.xml";

                // Answering No returns before any file is read or changed.
                if (recipeTableName == "Recipe" || outputTableName == "Output")
                {
                    //they entered defaults (or hit cancel), make sure it was intentional
                    if (MessageBox.Show("You have entered default values (or hit cancel), proceed anyway?", "Proceed?", MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        return;
                    }
                }

                DataSet tds = new DataSet();
                // Field and KeyField are nested under Table, so after ReadXml each Field row
                // carries a generated Table_Id linking it to its table. New fields are attached by
                // copying that id.
                tds.ReadXmlSchema(new StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""TABLES""><xs:complexType><xs:sequence><xs:element maxOccurs=""unbounded"" name=""Table""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""DatabaseName"" type=""xs:string"" /><xs:element name=""Display"" type=""xs:string"" /><xs:element name=""StorageType"" type=""xs:int"" /><xs:element name=""CommandType"" type=""xs:int"" /><xs:element name=""IdentityColumn"" type=""xs:string"" /><xs:element name=""AppendMethod"" type=""xs:int"" /><xs:element name=""ConnectionString"" type=""xs:string"" /><xs:element name=""SchemaStyle"" type=""xs:int"" /><xs:element name=""SchemaLocation"" type=""xs:string"" /><xs:element name=""ShownInOutputView"" type=""xs:boolean"" /><xs:element name=""DisableProcessing"" type=""xs:boolean"" default=""false"" /><xs:element name=""DisableProcessing_User"" type=""xs:string"" default="""" /><xs:element name=""DisableProcessing_Date"" type=""xs:dateTime"" default=""1970-01-01T00:00:00"" /><xs:element name=""IsSnifferTable"" type=""xs:boolean"" default=""false"" /><xs:element name=""AutoLoad"" type=""xs:boolean"" default=""false"" /><xs:element name=""LoadRange"" type=""xs:int"" default=""30"" /><xs:element name=""UseUTC"" type=""xs:boolean"" default=""false"" /><xs:element minOccurs=""0"" name=""TemplateFile"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""CodeField"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""SerialField"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""ModelField"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""DateField"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""LocalCacheTable"" type=""xs:string"" /><xs:element minOccurs=""0"" name=""LocalCacheStyle"" type=""xs:int"" /><xs:element minOccurs=""0"" name=""LocalCacheFailoverStyle"" type=""xs:int"" /><xs:element maxOccurs=""unbounded"" name=""KeyField""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /></xs:sequence></xs:complexType></xs:element><xs:element maxOccurs=""unbounded"" name=""Field""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element name=""Display"" type=""xs:string"" /><xs:element name=""DataType"" type=""xs:string"" /><xs:element name=""DefaultValue"" type=""xs:string"" default="""" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType> <xs:unique name=""Constraint2"">" +
                                                                   @"<xs:selector xpath="".//Table"" />" +
                                                                   @"<xs:field xpath=""Name"" />" +
                                                                   @"</xs:unique> </xs:element></xs:schema>"));
                tds.ReadXml(path);

                // Single quotes are doubled for DataTable.Select's filter syntax, so a'b becomes
                // Name='a''b'. A name matching no Table leaves Select empty and [0] throws, so the
                // catch runs before anything is written.
                var recipeTable = tds.Tables["Table"].Select("Name='" + recipeTableName.Replace("'", "''") + "'")[0];
                var outputTable = tds.Tables["Table"].Select("Name='" + outputTableName.Replace("'", "''") + "'")[0];

                var checkGroups = GetCheckedGroups();

                checkGroups.ForEach((group) =>
                {
                    foreach (var parameter in group.Mapping.Keys)
                    {
                        var recName = "PRESET_" + group.SafeTestType + "_" + parameter;
                        // recDisplay is "(unit)" or empty, giving a Display of "PRESET_X_P (U)",
                        // or "PRESET_X_P " with a trailing space when P has no unit.
                        var recDisplay = group.UnitMapping.ContainsKey(parameter) ? "(" + group.UnitMapping[parameter] + ")" : "";

                        var otpName = group.SafeTestType + "_" + parameter;
                        // ResultsUnits is read at the key's index in ResultsKeys, so the two
                        // arrays must stay parallel; -1 means the key is not a result and has no
                        // unit.
                        var indexer = Array.IndexOf(group.ResultsKeys, parameter);
                        var otpDisplay = indexer >= 0 ? "(" + group.ResultsUnits[indexer] + ")" : "";

                        if (parameter != "Status")
                        {
                            // Each preset becomes a field in both tables under the same name. Only
                            // the recipe copy gets a DefaultValue; the output copy takes the
                            // schema default of an empty string.
                            DataRow rec = tds.Tables["Field"].NewRow();
                            rec["Table_Id"] = recipeTable["Table_Id"];
                            rec["Display"] = recName + " " + recDisplay;
                            rec["Name"] = recName;
                            rec["DataType"] = "System.String";
                            // The preset's starting value is the group's Mapping entry for the
                            // parameter.
                            rec["DefaultValue"] = group.Mapping[parameter];

                            DataRow outputField = tds.Tables["Field"].NewRow();
                            outputField["Table_Id"] = outputTable["Table_Id"];
                            outputField["Display"] = recName + " " + recDisplay;
                            outputField["Name"] = recName;
                            outputField["DataType"] = "System.String";

                            tds.Tables["Field"].Rows.Add(rec);
                            tds.Tables["Field"].Rows.Add(outputField);
                        }

                        // Result fields go only to the output table and are named without the
                        // PRESET_ prefix.
                        if (group.ResultsKeys.Contains(parameter))
                        {
                            DataRow otp = tds.Tables["Field"].NewRow();
                            otp["Table_Id"] = outputTable["Table_Id"];
                            otp["Display"] = otpName + " " + otpDisplay;
                            otp["Name"] = otpName;
                            otp["DataType"] = "System.String";

                            tds.Tables["Field"].Rows.Add(otp);
                        }
                    }

                    var runName = group.SafeTestType + "_Run";

                    DataRow recipeRunField = tds.Tables["Field"].NewRow();
                    recipeRunField["Table_Id"] = recipeTable["Table_Id"];
                    recipeRunField["Display"] = runName;
                    recipeRunField["Name"] = runName;
                    // Run fields are System.Single, not strings, and the recipe copy defaults to
                    // 0, the value the lookup below shows as Disabled.
                    recipeRunField["DataType"] = "System.Single";
                    recipeRunField["DefaultValue"] = "0";

                    DataRow outputRunField = tds.Tables["Field"].NewRow();
                    outputRunField["Table_Id"] = outputTable["Table_Id"];
                    outputRunField["Display"] = runName;
                    outputRunField["Name"] = runName;
                    outputRunField["DataType"] = "System.Single";

                    tds.Tables["Field"].Rows.Add(recipeRunField);
                    tds.Tables["Field"].Rows.Add(outputRunField);
                });

                // Table.xml is saved before IdLookups.xml is read, so a failure in the lookup part
                // leaves the new fields already written.
                tds.WriteXml(path);

                path = Configuration.ConfigurationDataPath + "IdLookups.xml";

                DataSet ids = new DataSet();
                // IdLookups.xml follows the same pattern: UNKNOWNSTATE, SOURCE and ITEM rows reach
                // their list through a generated LOOKUPLIST_Id.
                ids.ReadXmlSchema(new StringReader(@"<?xml version=""1.0"" encoding=""utf-16""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""ROOT""><xs:complexType><xs:sequence><xs:element name=""LOOKUPLIST""><xs:complexType><xs:sequence><xs:element name=""UNKNOWNSTATE""><xs:complexType><xs:attribute name=""display"" type=""xs:string"" use=""required"" /><xs:attribute name=""spanish"" type=""xs:string"" use=""required"" /><xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" /><xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" /></xs:complexType></xs:element><xs:element name=""SOURCE""><xs:complexType><xs:attribute name=""path"" type=""xs:string"" use=""required"" /><xs:attribute name=""parameter1"" type=""xs:string"" use=""required"" /><xs:attribute name=""parameter2"" type=""xs:string"" use=""required"" /></xs:complexType></xs:element><xs:element maxOccurs=""unbounded"" name=""ITEM""><xs:complexType><xs:attribute name=""value"" type=""xs:decimal"" use=""required"" /><xs:attribute name=""display"" type=""xs:string"" use=""required"" /><xs:attribute name=""spanish"" type=""xs:string"" use=""required"" /><xs:attribute name=""forecolor"" type=""xs:int"" use=""required"" /><xs:attribute name=""backcolor"" type=""xs:int"" use=""required"" /><xs:attribute name=""isDefault"" type=""xs:boolean"" default=""false"" /><xs:attribute name=""isSubmitable"" type=""xs:boolean"" default=""true"" /></xs:complexType></xs:element></xs:sequence><xs:attribute name=""description"" type=""xs:string"" use=""required"" /></xs:complexType></xs:element></xs:sequence></xs:complexType>  </xs:element></xs:schema>"));
                ids.ReadXml(path);

                // Every click adds a new lookup list; the id generated for it links everything
                // below to it.
                var lookupList = ids.Tables["LOOKUPLIST"].NewRow();
                lookupList["description"] = "Hypot Test State";
                ids.Tables["LOOKUPLIST"].Rows.Add(lookupList);

                var unknownState = ids.Tables["UNKNOWNSTATE"].NewRow();
                unknownState["display"] = "Default Unknown State";
                unknownState["spanish"] = "Estado Desconocido";
                unknownState["forecolor"] = Color.Black.ToArgb();
                // Colours are stored as ARGB integers to fit the xs:int colour attributes.
                unknownState["backcolor"] = Color.FromKnownColor(KnownColor.Control).ToArgb();
                unknownState["LOOKUPLIST_Id"] = lookupList["LOOKUPLIST_Id"];
                ids.Tables["UNKNOWNSTATE"].Rows.Add(unknownState);

                var enabledItem = ids.Tables["ITEM"].NewRow();
                enabledItem["LOOKUPLIST_Id"] = lookupList["LOOKUPLIST_Id"];
                // The DataRow converts these strings to the decimal value column; 1 shows as
                // Enabled and 0 as Disabled.
                enabledItem["value"] = "1";
                enabledItem["display"] = "Enabled";
                enabledItem["spanish"] = "*";
                enabledItem["forecolor"] = Color.Black.ToArgb();
                enabledItem["backcolor"] = Color.FromKnownColor(KnownColor.Control).ToArgb();
                ids.Tables["ITEM"].Rows.Add(enabledItem);

                var disabledItem = ids.Tables["ITEM"].NewRow();
                disabledItem["LOOKUPLIST_Id"] = lookupList["LOOKUPLIST_Id"];
                disabledItem["value"] = "0";
                disabledItem["display"] = "Disabled";
                disabledItem["spanish"] = "*";
                disabledItem["forecolor"] = Color.Black.ToArgb();
                disabledItem["backcolor"] = Color.FromKnownColor(KnownColor.Control).ToArgb();
                ids.Tables["ITEM"].Rows.Add(disabledItem);

                // Two SOURCE rows per group bind the list to the group's Run field in the recipe
                // table and in the output table, using the names typed at the start.
                checkGroups.ForEach((group) =>
                {
                    var recRun = ids.Tables["SOURCE"].NewRow();
                    recRun["LOOKUPLIST_Id"] = lookupList["LOOKUPLIST_Id"];
                    // The path takes the form TABLE::name::FIELD::field and names the Run field
                    // created in Table.xml above.
                    recRun["path"] = "TABLE::" + recipeTableName + "::FIELD::" + group.SafeTestType + "_Run";
                    recRun["parameter1"] = "";
                    recRun["parameter2"] = "";
                    ids.Tables["SOURCE"].Rows.Add(recRun);

                    var otpRun = ids.Tables["SOURCE"].NewRow();
                    otpRun["LOOKUPLIST_Id"] = lookupList["LOOKUPLIST_Id"];
                    otpRun["path"] = "TABLE::" + outputTableName + "::FIELD::" + group.SafeTestType + "_Run";
                    otpRun["parameter1"] = "";
                    otpRun["parameter2"] = "";
                    ids.Tables["SOURCE"].Rows.Add(otpRun);
                });

                // IdLookups.xml is written last; the three files are saved one after another, not
                // as a unit.
                ids.WriteXml(path);


                tableButton.BackColor = Color.ForestGreen;
            }
            catch (Exception)
            {
                tableButton.BackColor = Color.Red;
                MessageBox.Show("Failed to generate tables");
            }
        }

        /// <summary>
        /// Appends RecipeField rows to the first RECIPE in Recipe.xml, mapping each preset column
        /// and the Run column of the recipe table to the BELTADORTAGS tag of the same name. The
        /// direction is the reverse of output_Click, where the tag is the source.
        /// </summary>
        private void recipeButton_Click(object sender, EventArgs e)
        {
            try
            {
                var path = Configuration.ConfigurationDataPath + "Recipe.xml";

                DataSet rds = new DataSet();
                rds.ReadXmlSchema(new StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""RECIPES""><xs:complexType><xs:sequence><xs:element name=""RECIPE""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element name=""Display"" type=""xs:string"" /><xs:element name=""ShowToUser"" type=""xs:boolean"" /><xs:element name=""SourceTable"" type=""xs:string"" /><xs:element name=""KeyComponentMaster"" minOccurs=""0"" type=""xs:string"" /><xs:element name=""LookupField"" type=""xs:string"" /><xs:element name=""XAMLFile"" type=""xs:string"" /><xs:element name=""TriggerField"" type=""xs:string"" /><xs:element name=""RequiresRevisionLogs"" minOccurs=""0"" type=""xs:boolean"" /><xs:element name=""RecipeField""><xs:complexType><xs:sequence><xs:element name=""Source"" type=""xs:string"" /><xs:element name=""Destination"" type=""xs:string"" /><xs:element name=""Display"" type=""xs:string"" minOccurs=""0"" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType> <xs:unique name=""Constraint2"">
            <xs:selector xpath="".//RECIPE"" />
            <xs:field xpath=""Name"" />
            </xs:unique>  </xs:element></xs:schema>"));
                rds.ReadXml(path);

                // Only the first recipe receives fields; a file without one throws here, and the
                // catch turns the button red.
                var recipe = rds.Tables["RECIPE"].Rows[0];

                var checkGroups = GetCheckedGroups();

                checkGroups.ForEach((group) =>
                {
                    foreach (var parameter in group.Mapping.Keys)
                    {
                        // Status has no preset, so it gets no recipe field.
                        if (parameter != "Status")
                        {
                            var recName = "PRESET_" + group.SafeTestType + "_" + parameter;

                            DataRow presetField = rds.Tables["RecipeField"].NewRow();
                            presetField["Recipe_Id"] = recipe["Recipe_Id"];
                            presetField["Source"] = recName;
                            // The destination uses the same TAGGROUP::BELTADORTAGS::TAG:: prefix
                            // that the tag paths in OutputMapping.xml use.
                            presetField["Destination"] = "TAGGROUP::BELTADORTAGS::TAG::" + recName;
                            presetField["Display"] = recName;

                            rds.Tables["RecipeField"].Rows.Add(presetField);
                        }
                    }

                    // The Run field is added for every group, even one whose parameters are all
                    // skipped.
                    var runName = group.SafeTestType + "_Run";

                    DataRow runField = rds.Tables["RecipeField"].NewRow();
                    runField["Recipe_Id"] = recipe["Recipe_Id"];
                    runField["Source"] = runName;
                    runField["Destination"] = "TAGGROUP::BELTADORTAGS::TAG::" + runName;
                    runField["Display"] = runName;

                    rds.Tables["RecipeField"].Rows.Add(runField);
                });

                rds.WriteXml(path);

                recipeButton.BackColor = Color.ForestGreen;
            }
            catch (Exception)
            {
                recipeButton.BackColor = Color.Red;
                MessageBox.Show("Failed to generate recipes");
            }
        }

        /// <summary>
        /// Appends BELTADORTAGS tags to Tag.xml. Each group gets one tag per result key, one per
        /// preset, a computed _Pass tag and a _Run tag; each click then adds one HipotParamFail
        /// tag.
        /// </summary>
        private void tagButton_Click(object sender, EventArgs e)
        {
            try
            {
                var path = Configuration.ConfigurationDataPath + "Tag.xml";

                DataSet tds = new DataSet();
                // Tag.xml's schema has no unique constraint, so a repeat click adds the same tag
                // names again without an error.
                tds.ReadXmlSchema(new StringReader(@"<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""TAGS""><xs:complexType><xs:sequence><xs:element name=""TAG""><xs:complexType><xs:sequence><xs:element name=""Name"" type=""xs:string"" /><xs:element name=""GroupName"" type=""xs:string"" /><xs:element name=""Source"" type=""xs:string"" /><xs:element name=""TagType"" type=""xs:int"" /><xs:element name=""BitPos"" type=""xs:int"" /><xs:element name=""Alias"" type=""xs:string"" minOccurs=""0"" /><xs:element name=""InitialValue"" type=""xs:string"" minOccurs=""0"" /></xs:sequence></xs:complexType></xs:element></xs:sequence></xs:complexType>  </xs:element></xs:schema>"));
                tds.ReadXml(path);

                var checkGroups = GetCheckedGroups();

                checkGroups.ForEach((group) =>
                {
                    // Walks ResultsKeys itself, so every result key gets a tag, even one absent
                    // from Mapping.
                    foreach (var parameter in group.ResultsKeys)
                    {
                        var otpName = group.SafeTestType + "_" + parameter;

                        DataRow otp = tds.Tables["TAG"].NewRow();
                        // These names match the output fields and mappings built for the same
                        // results.
                        otp["Name"] = otpName;
                        otp["GroupName"] = "BELTADORTAGS";
                        otp["Source"] = "";
                        // Result and preset tags share TagType 7 with an empty Source; the Pass
                        // and Run tags use 6.
                        otp["TagType"] = 7;
                        otp["BitPos"] = 0;

                        tds.Tables["TAG"].Rows.Add(otp);
                    }

                    foreach (var parameter in group.Mapping.Keys)
                    {
                        if (parameter != "Status")
                        {
                            var recName = "PRESET_" + group.SafeTestType + "_" + parameter;

                            DataRow rec = tds.Tables["TAG"].NewRow();
                            rec["Name"] = recName;
                            rec["GroupName"] = "BELTADORTAGS";
                            rec["Source"] = "";
                            rec["TagType"] = 7;
                            rec["BitPos"] = 0;

                            tds.Tables["TAG"].Rows.Add(rec);
                        }
                    }

                    var passName = group.SafeTestType + "_Pass";

                    DataRow passTag = tds.Tables["TAG"].NewRow();
                    passTag["Name"] = passName;
                    passTag["GroupName"] = "BELTADORTAGS";
                    // A nested IIF over the group's _Status tag: PASS gives 1, [NULL] gives 2, and
                    // anything else gives 0.
                    passTag["Source"] = "IIF(TAGGROUP::BELTADORTAGS::TAG::" + group.SafeTestType + "_Status=LITERAL::PASS, LITERAL::1, IIF(TAGGROUP::BELTADORTAGS::TAG::" + group.SafeTestType + "_Status=LITERAL::[NULL], LITERAL::2, LITERAL::0))";
                    passTag["TagType"] = 6;
                    passTag["BitPos"] = 0;

                    tds.Tables["TAG"].Rows.Add(passTag);

                    var runName = group.SafeTestType + "_Run";

                    DataRow runTag = tds.Tables["TAG"].NewRow();
                    runTag["Name"] = runName;
                    runTag["GroupName"] = "BELTADORTAGS";
                    runTag["Source"] = "";
                    // The Run tag has an empty Source, unlike _Pass.
                    runTag["TagType"] = 6;
                    runTag["BitPos"] = 0;

                    tds.Tables["TAG"].Rows.Add(runTag);
                });

                // Added once per click, after the group loop, so it appears even when no box is
                // checked.
                var faultName = "HipotParamFail";

                DataRow faultTag = tds.Tables["TAG"].NewRow();
                faultTag["Name"] = faultName;
                faultTag["GroupName"] = "BELTADORTAGS";
                faultTag["Source"] = "";
                faultTag["TagType"] = 7;
                faultTag["BitPos"] = 0;

                tds.Tables["TAG"].Rows.Add(faultTag);

                tds.WriteXml(path);

                tagButton.BackColor = Color.ForestGreen;
            }
            catch (Exception)
            {
                tagButton.BackColor = Color.Red;
                MessageBox.Show("Failed to generate tags");
            }
        }

        /// <summary>
        /// Builds the box-to-group table afresh on each call and keeps the groups whose boxes are
        /// ticked. With nothing ticked the list is empty: the file builders then write back only
        /// their fixed rows, and the XAML is an empty TabControl.
        /// </summary>
        private List<ParameterGroup> GetCheckedGroups()
        {
            var groups = new Dictionary<CheckBox, ParameterGroup>();

            groups[AcwBox] = ParameterGroup.Acw;
            groups[DcwBox] = ParameterGroup.Dcw;
            groups[IrBox] = ParameterGroup.InsulationResistance;
            groups[ContBox] = ParameterGroup.Continuity;
            groups[GroundBox] = ParameterGroup.GroundBond;

            // The V1.00 tab's boxes map to the _v1 groups.
            groups[Acw1Box] = ParameterGroup.Acw_v1;
            groups[Dcw1Box] = ParameterGroup.Dcw_v1;
            groups[Ir1Box] = ParameterGroup.InsulationResistance_v1;
            groups[Ground1Box] = ParameterGroup.GroundBond_v1;

            // Checked is read when the method runs, so every handler sees the boxes as they are at
            // its click.
            var checkedGroups = groups.Where((kvp) => kvp.Key.Checked).Select((kvp) => kvp.Value);

            return checkedGroups.ToList();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is disposed only when it was set; the base Form then releases its
            // controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Handler names differ from button names here: outputButton runs output_Click, and
        /// xamlButton runs xaml_Click.
        /// </summary>
        private void InitializeComponent()
        {
            this.tableButton = new System.Windows.Forms.Button();
            this.recipeButton = new System.Windows.Forms.Button();
            this.outputButton = new System.Windows.Forms.Button();
            this.xamlButton = new System.Windows.Forms.Button();
            this.tagButton = new System.Windows.Forms.Button();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.Ground1Box = new System.Windows.Forms.CheckBox();
            this.Ir1Box = new System.Windows.Forms.CheckBox();
            this.Dcw1Box = new System.Windows.Forms.CheckBox();
            this.Acw1Box = new System.Windows.Forms.CheckBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.GroundBox = new System.Windows.Forms.CheckBox();
            this.ContBox = new System.Windows.Forms.CheckBox();
            this.IrBox = new System.Windows.Forms.CheckBox();
            this.DcwBox = new System.Windows.Forms.CheckBox();
            this.AcwBox = new System.Windows.Forms.CheckBox();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableButton
            // 
            this.tableButton.Location = new System.Drawing.Point(40, 166);
            this.tableButton.Name = "tableButton";
            this.tableButton.Size = new System.Drawing.Size(104, 23);
            this.tableButton.TabIndex = 1;
            this.tableButton.Text = "Add To Table";
            this.tableButton.UseVisualStyleBackColor = true;
            this.tableButton.Click += new System.EventHandler(this.tableButton_Click);
            // 
            // recipeButton
            // 
            this.recipeButton.Location = new System.Drawing.Point(40, 208);
            this.recipeButton.Name = "recipeButton";
            this.recipeButton.Size = new System.Drawing.Size(104, 23);
            this.recipeButton.TabIndex = 2;
            this.recipeButton.Text = "Add To Recipe";
            this.recipeButton.UseVisualStyleBackColor = true;
            this.recipeButton.Click += new System.EventHandler(this.recipeButton_Click);
            // 
            // outputButton
            // 
            this.outputButton.Location = new System.Drawing.Point(164, 166);
            this.outputButton.Name = "outputButton";
            this.outputButton.Size = new System.Drawing.Size(104, 23);
            this.outputButton.TabIndex = 3;
            this.outputButton.Text = "Add to Output";
            this.outputButton.UseVisualStyleBackColor = true;
            this.outputButton.Click += new System.EventHandler(this.output_Click);
            // 
            // xamlButton
            // 
            this.xamlButton.Location = new System.Drawing.Point(164, 206);
            this.xamlButton.Name = "xamlButton";
            this.xamlButton.Size = new System.Drawing.Size(104, 23);
            this.xamlButton.TabIndex = 4;
            this.xamlButton.Text = "Generate XAML";
            this.xamlButton.UseVisualStyleBackColor = true;
            this.xamlButton.Click += new System.EventHandler(this.xaml_Click);
            // 
            // tagButton
            // 
            this.tagButton.Location = new System.Drawing.Point(101, 239);
            this.tagButton.Name = "tagButton";
            this.tagButton.Size = new System.Drawing.Size(104, 23);
            this.tagButton.TabIndex = 5;
            this.tagButton.Text = "Create Tags";
            this.tagButton.UseVisualStyleBackColor = true;
            this.tagButton.Click += new System.EventHandler(this.tagButton_Click);
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Location = new System.Drawing.Point(5, 2);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(313, 152);
            this.tabControl1.TabIndex = 6;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.groupBox1);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(305, 126);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "V1.00";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.groupBox2);
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(305, 126);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "V2.00";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.Ground1Box);
            this.groupBox1.Controls.Add(this.Ir1Box);
            this.groupBox1.Controls.Add(this.Dcw1Box);
            this.groupBox1.Controls.Add(this.Acw1Box);
            this.groupBox1.Location = new System.Drawing.Point(7, 25);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(290, 76);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Possible Tests";
            // 
            // Ground1Box
            // 
            this.Ground1Box.AutoSize = true;
            this.Ground1Box.Location = new System.Drawing.Point(203, 31);
            this.Ground1Box.Name = "Ground1Box";
            this.Ground1Box.Size = new System.Drawing.Size(50, 17);
            this.Ground1Box.TabIndex = 4;
            this.Ground1Box.Text = "GND";
            this.Ground1Box.UseVisualStyleBackColor = true;
            // 
            // Ir1Box
            // 
            this.Ir1Box.AutoSize = true;
            this.Ir1Box.Location = new System.Drawing.Point(159, 31);
            this.Ir1Box.Name = "Ir1Box";
            this.Ir1Box.Size = new System.Drawing.Size(37, 17);
            this.Ir1Box.TabIndex = 2;
            this.Ir1Box.Text = "IR";
            this.Ir1Box.UseVisualStyleBackColor = true;
            // 
            // Dcw1Box
            // 
            this.Dcw1Box.AutoSize = true;
            this.Dcw1Box.Location = new System.Drawing.Point(102, 31);
            this.Dcw1Box.Name = "Dcw1Box";
            this.Dcw1Box.Size = new System.Drawing.Size(52, 17);
            this.Dcw1Box.TabIndex = 1;
            this.Dcw1Box.Text = "DCW";
            this.Dcw1Box.UseVisualStyleBackColor = true;
            // 
            // Acw1Box
            // 
            this.Acw1Box.AutoSize = true;
            this.Acw1Box.Location = new System.Drawing.Point(43, 31);
            this.Acw1Box.Name = "Acw1Box";
            this.Acw1Box.Size = new System.Drawing.Size(51, 17);
            this.Acw1Box.TabIndex = 0;
            this.Acw1Box.Text = "ACW";
            this.Acw1Box.UseVisualStyleBackColor = true;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.GroundBox);
            this.groupBox2.Controls.Add(this.ContBox);
            this.groupBox2.Controls.Add(this.IrBox);
            this.groupBox2.Controls.Add(this.DcwBox);
            this.groupBox2.Controls.Add(this.AcwBox);
            this.groupBox2.Location = new System.Drawing.Point(7, 25);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(290, 76);
            this.groupBox2.TabIndex = 1;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Possible Tests";
            // 
            // GroundBox
            // 
            this.GroundBox.AutoSize = true;
            this.GroundBox.Location = new System.Drawing.Point(233, 31);
            this.GroundBox.Name = "GroundBox";
            this.GroundBox.Size = new System.Drawing.Size(50, 17);
            this.GroundBox.TabIndex = 4;
            this.GroundBox.Text = "GND";
            this.GroundBox.UseVisualStyleBackColor = true;
            // 
            // ContBox
            // 
            this.ContBox.AutoSize = true;
            this.ContBox.Location = new System.Drawing.Point(172, 31);
            this.ContBox.Name = "ContBox";
            this.ContBox.Size = new System.Drawing.Size(56, 17);
            this.ContBox.TabIndex = 3;
            this.ContBox.Text = "CONT";
            this.ContBox.UseVisualStyleBackColor = true;
            // 
            // IrBox
            // 
            this.IrBox.AutoSize = true;
            this.IrBox.Location = new System.Drawing.Point(128, 31);
            this.IrBox.Name = "IrBox";
            this.IrBox.Size = new System.Drawing.Size(37, 17);
            this.IrBox.TabIndex = 2;
            this.IrBox.Text = "IR";
            this.IrBox.UseVisualStyleBackColor = true;
            // 
            // DcwBox
            // 
            this.DcwBox.AutoSize = true;
            this.DcwBox.Location = new System.Drawing.Point(71, 31);
            this.DcwBox.Name = "DcwBox";
            this.DcwBox.Size = new System.Drawing.Size(52, 17);
            this.DcwBox.TabIndex = 1;
            this.DcwBox.Text = "DCW";
            this.DcwBox.UseVisualStyleBackColor = true;
            // 
            // AcwBox
            // 
            this.AcwBox.AutoSize = true;
            this.AcwBox.Location = new System.Drawing.Point(12, 31);
            this.AcwBox.Name = "AcwBox";
            this.AcwBox.Size = new System.Drawing.Size(51, 17);
            this.AcwBox.TabIndex = 0;
            this.AcwBox.Text = "ACW";
            this.AcwBox.UseVisualStyleBackColor = true;
            // 
            // HypotSetup
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(316, 269);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.tagButton);
            this.Controls.Add(this.xamlButton);
            this.Controls.Add(this.outputButton);
            this.Controls.Add(this.recipeButton);
            this.Controls.Add(this.tableButton);
            this.Name = "HypotSetup";
            this.Text = "HypotSetup";
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage2.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);
        }


    }
}
