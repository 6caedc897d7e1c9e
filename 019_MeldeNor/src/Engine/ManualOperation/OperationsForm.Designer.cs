
namespace MeldeNor.Engine.ManualOperation
{
    partial class OperationsForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.operationTree = new System.Windows.Forms.TreeView();
            this.TreeMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.addSequenceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sequenceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.operationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.quickOperationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.TValLabel = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.NameBox = new System.Windows.Forms.TextBox();
            this.SpawnBox = new System.Windows.Forms.TextBox();
            this.TriggerBox = new TagTextBox();
            this.DisplayBox = new System.Windows.Forms.TextBox();
            this.TTypeBox = new System.Windows.Forms.ComboBox();
            this.TValBox = new TagTextBox();
            this.ReadBox = new TagTextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.TableBox = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label20 = new System.Windows.Forms.Label();
            this.WriteTags = new System.Windows.Forms.ListBox();
            this.AddRemove = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.addToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.label19 = new System.Windows.Forms.Label();
            this.Fields = new System.Windows.Forms.ListBox();
            this.label18 = new System.Windows.Forms.Label();
            this.TypeBox = new System.Windows.Forms.ComboBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.SeqDisplayBox = new System.Windows.Forms.TextBox();
            this.SeqNameBox = new System.Windows.Forms.TextBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.button1 = new System.Windows.Forms.Button();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.FieldDestination = new TagTextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.FieldSource = new TagTextBox();
            this.label13 = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.label15 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.FieldLookup = new System.Windows.Forms.TextBox();
            this.FieldDisplay = new System.Windows.Forms.TextBox();
            this.FieldName = new System.Windows.Forms.TextBox();
            this.FieldDirection = new System.Windows.Forms.ComboBox();
            this.FieldDataType = new System.Windows.Forms.TextBox();
            this.SpawnGroupBox = new System.Windows.Forms.GroupBox();
            this.label23 = new System.Windows.Forms.Label();
            this.label28 = new System.Windows.Forms.Label();
            this.SpawnTVBox = new TagTextBox();
            this.label29 = new System.Windows.Forms.Label();
            this.SpawnTTBox = new System.Windows.Forms.ComboBox();
            this.label30 = new System.Windows.Forms.Label();
            this.SpawnNameBox = new System.Windows.Forms.TextBox();
            this.SpawnTBox = new TagTextBox();
            this.TreeMenuStrip.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.AddRemove.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.SpawnGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // operationTree
            // 
            this.operationTree.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.operationTree.ContextMenuStrip = this.TreeMenuStrip;
            this.operationTree.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.operationTree.Location = new System.Drawing.Point(0, 0);
            this.operationTree.Name = "operationTree";
            this.operationTree.Size = new System.Drawing.Size(485, 712);
            this.operationTree.TabIndex = 0;
            this.operationTree.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.operationTree_AfterSelect);
            this.operationTree.MouseClick += new System.Windows.Forms.MouseEventHandler(this.operationTree_MouseClick);
            // 
            // TreeMenuStrip
            // 
            this.TreeMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addSequenceToolStripMenuItem,
            this.quickOperationToolStripMenuItem,
            this.removeToolStripMenuItem});
            this.TreeMenuStrip.Name = "TreeMenuStrip";
            this.TreeMenuStrip.Size = new System.Drawing.Size(162, 70);
            // 
            // addSequenceToolStripMenuItem
            // 
            this.addSequenceToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.sequenceToolStripMenuItem,
            this.operationToolStripMenuItem});
            this.addSequenceToolStripMenuItem.Name = "addSequenceToolStripMenuItem";
            this.addSequenceToolStripMenuItem.Size = new System.Drawing.Size(161, 22);
            this.addSequenceToolStripMenuItem.Text = "Add";
            this.addSequenceToolStripMenuItem.Click += new System.EventHandler(this.addSequenceToolStripMenuItem_Click);
            // 
            // sequenceToolStripMenuItem
            // 
            this.sequenceToolStripMenuItem.Name = "sequenceToolStripMenuItem";
            this.sequenceToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
            this.sequenceToolStripMenuItem.Text = "Sequence";
            this.sequenceToolStripMenuItem.Click += new System.EventHandler(this.sequenceToolStripMenuItem_Click);
            // 
            // operationToolStripMenuItem
            // 
            this.operationToolStripMenuItem.Name = "operationToolStripMenuItem";
            this.operationToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
            this.operationToolStripMenuItem.Text = "Operation";
            this.operationToolStripMenuItem.Click += new System.EventHandler(this.operationToolStripMenuItem_Click);
            // 
            // quickOperationToolStripMenuItem
            // 
            this.quickOperationToolStripMenuItem.Name = "quickOperationToolStripMenuItem";
            this.quickOperationToolStripMenuItem.Size = new System.Drawing.Size(161, 22);
            this.quickOperationToolStripMenuItem.Text = "Quick Operation";
            this.quickOperationToolStripMenuItem.Click += new System.EventHandler(this.quickOperationToolStripMenuItem_Click);
            // 
            // removeToolStripMenuItem
            // 
            this.removeToolStripMenuItem.Name = "removeToolStripMenuItem";
            this.removeToolStripMenuItem.Size = new System.Drawing.Size(161, 22);
            this.removeToolStripMenuItem.Text = "Remove";
            this.removeToolStripMenuItem.Click += new System.EventHandler(this.removeToolStripMenuItem_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(91, 22);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(35, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Name";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(369, 22);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(41, 13);
            this.label2.TabIndex = 2;
            this.label2.Text = "Display";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(91, 200);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(89, 13);
            this.label3.TabIndex = 3;
            this.label3.Text = "Spawn Operation";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(369, 68);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(67, 13);
            this.label6.TabIndex = 6;
            this.label6.Text = "Trigger Type";
            // 
            // TValLabel
            // 
            this.TValLabel.AutoSize = true;
            this.TValLabel.Location = new System.Drawing.Point(369, 112);
            this.TValLabel.Name = "TValLabel";
            this.TValLabel.Size = new System.Drawing.Size(70, 13);
            this.TValLabel.TabIndex = 8;
            this.TValLabel.Text = "Trigger Value";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(91, 68);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(40, 13);
            this.label8.TabIndex = 7;
            this.label8.Text = "Trigger";
            // 
            // NameBox
            // 
            this.NameBox.Location = new System.Drawing.Point(94, 39);
            this.NameBox.Name = "NameBox";
            this.NameBox.Size = new System.Drawing.Size(212, 20);
            this.NameBox.TabIndex = 9;
            this.NameBox.TextChanged += new System.EventHandler(this.Operation_TextChanged);
            // 
            // SpawnBox
            // 
            this.SpawnBox.Location = new System.Drawing.Point(94, 217);
            this.SpawnBox.Name = "SpawnBox";
            this.SpawnBox.Size = new System.Drawing.Size(212, 20);
            this.SpawnBox.TabIndex = 11;
            this.SpawnBox.TextChanged += new System.EventHandler(this.SpawnBox_TextChanged);
            // 
            // TriggerBox
            // 
            this.TriggerBox.Location = new System.Drawing.Point(94, 85);
            this.TriggerBox.Name = "TriggerBox";
            this.TriggerBox.Size = new System.Drawing.Size(212, 20);
            this.TriggerBox.TabIndex = 12;
            this.TriggerBox.TextChanged += new System.EventHandler(this.Operation_TextChanged);
            // 
            // DisplayBox
            // 
            this.DisplayBox.Location = new System.Drawing.Point(372, 39);
            this.DisplayBox.Name = "DisplayBox";
            this.DisplayBox.Size = new System.Drawing.Size(212, 20);
            this.DisplayBox.TabIndex = 13;
            this.DisplayBox.TextChanged += new System.EventHandler(this.Operation_TextChanged);
            // 
            // TTypeBox
            // 
            this.TTypeBox.Location = new System.Drawing.Point(372, 85);
            this.TTypeBox.Name = "TTypeBox";
            this.TTypeBox.Size = new System.Drawing.Size(212, 21);
            this.TTypeBox.TabIndex = 14;
            this.TTypeBox.TextChanged += new System.EventHandler(this.Operation_TextChanged);
            // 
            // TValBox
            // 
            this.TValBox.Location = new System.Drawing.Point(372, 129);
            this.TValBox.Name = "TValBox";
            this.TValBox.Size = new System.Drawing.Size(212, 20);
            this.TValBox.TabIndex = 16;
            this.TValBox.TextChanged += new System.EventHandler(this.Operation_TextChanged);
            // 
            // ReadBox
            // 
            this.ReadBox.Location = new System.Drawing.Point(94, 129);
            this.ReadBox.Name = "ReadBox";
            this.ReadBox.Size = new System.Drawing.Size(212, 20);
            this.ReadBox.TabIndex = 18;
            this.ReadBox.TextChanged += new System.EventHandler(this.Operation_TextChanged);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(91, 112);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(55, 13);
            this.label4.TabIndex = 17;
            this.label4.Text = "Read Tag";
            // 
            // TableBox
            // 
            this.TableBox.Location = new System.Drawing.Point(372, 173);
            this.TableBox.Name = "TableBox";
            this.TableBox.Size = new System.Drawing.Size(212, 20);
            this.TableBox.TabIndex = 20;
            this.TableBox.TextChanged += new System.EventHandler(this.Operation_TextChanged);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(369, 156);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(65, 13);
            this.label5.TabIndex = 19;
            this.label5.Text = "Table Name";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label20);
            this.groupBox1.Controls.Add(this.WriteTags);
            this.groupBox1.Controls.Add(this.label19);
            this.groupBox1.Controls.Add(this.Fields);
            this.groupBox1.Controls.Add(this.label18);
            this.groupBox1.Controls.Add(this.TypeBox);
            this.groupBox1.Controls.Add(this.TableBox);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.ReadBox);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.TValBox);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.TTypeBox);
            this.groupBox1.Controls.Add(this.TValLabel);
            this.groupBox1.Controls.Add(this.DisplayBox);
            this.groupBox1.Controls.Add(this.NameBox);
            this.groupBox1.Controls.Add(this.TriggerBox);
            this.groupBox1.Controls.Add(this.SpawnBox);
            this.groupBox1.Location = new System.Drawing.Point(496, 94);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(675, 389);
            this.groupBox1.TabIndex = 21;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Operation";
            // 
            // label20
            // 
            this.label20.AutoSize = true;
            this.label20.Location = new System.Drawing.Point(372, 203);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(59, 13);
            this.label20.TabIndex = 26;
            this.label20.Text = "Write Tags";
            // 
            // WriteTags
            // 
            this.WriteTags.ContextMenuStrip = this.AddRemove;
            this.WriteTags.FormattingEnabled = true;
            this.WriteTags.Location = new System.Drawing.Point(372, 222);
            this.WriteTags.Name = "WriteTags";
            this.WriteTags.Size = new System.Drawing.Size(212, 160);
            this.WriteTags.TabIndex = 25;
            // 
            // AddRemove
            // 
            this.AddRemove.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addToolStripMenuItem,
            this.removeToolStripMenuItem1});
            this.AddRemove.Name = "AddRemove";
            this.AddRemove.Size = new System.Drawing.Size(118, 48);
            // 
            // addToolStripMenuItem
            // 
            this.addToolStripMenuItem.Name = "addToolStripMenuItem";
            this.addToolStripMenuItem.Size = new System.Drawing.Size(117, 22);
            this.addToolStripMenuItem.Text = "Add";
            this.addToolStripMenuItem.Click += new System.EventHandler(this.addToolStripMenuItem_Click);
            // 
            // removeToolStripMenuItem1
            // 
            this.removeToolStripMenuItem1.Name = "removeToolStripMenuItem1";
            this.removeToolStripMenuItem1.Size = new System.Drawing.Size(117, 22);
            this.removeToolStripMenuItem1.Text = "Remove";
            this.removeToolStripMenuItem1.Click += new System.EventHandler(this.removeToolStripMenuItem1_Click);
            // 
            // label19
            // 
            this.label19.AutoSize = true;
            this.label19.Location = new System.Drawing.Point(94, 242);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(83, 13);
            this.label19.TabIndex = 24;
            this.label19.Text = "Operation Fields";
            // 
            // Fields
            // 
            this.Fields.ContextMenuStrip = this.AddRemove;
            this.Fields.FormattingEnabled = true;
            this.Fields.Location = new System.Drawing.Point(94, 261);
            this.Fields.Name = "Fields";
            this.Fields.Size = new System.Drawing.Size(212, 121);
            this.Fields.TabIndex = 23;
            this.Fields.SelectedIndexChanged += new System.EventHandler(this.Fields_SelectedIndexChanged);
            // 
            // label18
            // 
            this.label18.AutoSize = true;
            this.label18.Location = new System.Drawing.Point(91, 156);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(31, 13);
            this.label18.TabIndex = 21;
            this.label18.Text = "Type";
            // 
            // TypeBox
            // 
            this.TypeBox.Location = new System.Drawing.Point(94, 173);
            this.TypeBox.Name = "TypeBox";
            this.TypeBox.Size = new System.Drawing.Size(212, 21);
            this.TypeBox.TabIndex = 22;
            this.TypeBox.TextChanged += new System.EventHandler(this.Operation_TextChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.label7);
            this.groupBox2.Controls.Add(this.label10);
            this.groupBox2.Controls.Add(this.SeqDisplayBox);
            this.groupBox2.Controls.Add(this.SeqNameBox);
            this.groupBox2.Location = new System.Drawing.Point(496, 13);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(675, 75);
            this.groupBox2.TabIndex = 22;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Sequence";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(91, 19);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(35, 13);
            this.label7.TabIndex = 1;
            this.label7.Text = "Name";
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(369, 19);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(58, 13);
            this.label10.TabIndex = 2;
            this.label10.Text = "Entry Point";
            // 
            // SeqDisplayBox
            // 
            this.SeqDisplayBox.Location = new System.Drawing.Point(372, 36);
            this.SeqDisplayBox.Name = "SeqDisplayBox";
            this.SeqDisplayBox.Size = new System.Drawing.Size(212, 20);
            this.SeqDisplayBox.TabIndex = 13;
            this.SeqDisplayBox.TextChanged += new System.EventHandler(this.SeqDisplayBox_TextChanged);
            // 
            // SeqNameBox
            // 
            this.SeqNameBox.Location = new System.Drawing.Point(94, 36);
            this.SeqNameBox.Name = "SeqNameBox";
            this.SeqNameBox.Size = new System.Drawing.Size(212, 20);
            this.SeqNameBox.TabIndex = 9;
            this.SeqNameBox.TextChanged += new System.EventHandler(this.SeqNameBox_TextChanged);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.button1);
            this.groupBox3.Controls.Add(this.checkBox1);
            this.groupBox3.Controls.Add(this.FieldDestination);
            this.groupBox3.Controls.Add(this.label9);
            this.groupBox3.Controls.Add(this.label11);
            this.groupBox3.Controls.Add(this.label12);
            this.groupBox3.Controls.Add(this.FieldSource);
            this.groupBox3.Controls.Add(this.label13);
            this.groupBox3.Controls.Add(this.label14);
            this.groupBox3.Controls.Add(this.label15);
            this.groupBox3.Controls.Add(this.label16);
            this.groupBox3.Controls.Add(this.FieldLookup);
            this.groupBox3.Controls.Add(this.FieldDisplay);
            this.groupBox3.Controls.Add(this.FieldName);
            this.groupBox3.Controls.Add(this.FieldDirection);
            this.groupBox3.Controls.Add(this.FieldDataType);
            this.groupBox3.Location = new System.Drawing.Point(496, 489);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(675, 220);
            this.groupBox3.TabIndex = 23;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Field";
            // 
            // button1
            // 
            this.button1.Location = new System.Drawing.Point(509, 171);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(75, 23);
            this.button1.TabIndex = 22;
            this.button1.Text = "Save All";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // checkBox1
            // 
            this.checkBox1.AutoSize = true;
            this.checkBox1.Location = new System.Drawing.Point(375, 173);
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.Size = new System.Drawing.Size(69, 17);
            this.checkBox1.TabIndex = 21;
            this.checkBox1.Text = "Required";
            this.checkBox1.UseVisualStyleBackColor = true;
            this.checkBox1.CheckedChanged += new System.EventHandler(this.OperationField_TextChanged);
            // 
            // FieldDestination
            // 
            this.FieldDestination.Location = new System.Drawing.Point(372, 129);
            this.FieldDestination.Name = "FieldDestination";
            this.FieldDestination.Size = new System.Drawing.Size(212, 20);
            this.FieldDestination.TabIndex = 20;
            this.FieldDestination.TextChanged += new System.EventHandler(this.OperationField_TextChanged);
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(91, 22);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(35, 13);
            this.label9.TabIndex = 1;
            this.label9.Text = "Name";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(369, 112);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(60, 13);
            this.label11.TabIndex = 19;
            this.label11.Text = "Destination";
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(369, 22);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(41, 13);
            this.label12.TabIndex = 2;
            this.label12.Text = "Display";
            // 
            // FieldSource
            // 
            this.FieldSource.Location = new System.Drawing.Point(94, 173);
            this.FieldSource.Name = "FieldSource";
            this.FieldSource.Size = new System.Drawing.Size(212, 20);
            this.FieldSource.TabIndex = 18;
            this.FieldSource.TextChanged += new System.EventHandler(this.OperationField_TextChanged);
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(91, 68);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(57, 13);
            this.label13.TabIndex = 3;
            this.label13.Text = "Data Type";
            // 
            // label14
            // 
            this.label14.AutoSize = true;
            this.label14.Location = new System.Drawing.Point(91, 156);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(41, 13);
            this.label14.TabIndex = 17;
            this.label14.Text = "Source";
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(369, 68);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(62, 13);
            this.label15.TabIndex = 6;
            this.label15.Text = "Lookup List";
            // 
            // label16
            // 
            this.label16.AutoSize = true;
            this.label16.Location = new System.Drawing.Point(91, 112);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(49, 13);
            this.label16.TabIndex = 7;
            this.label16.Text = "Direction";
            // 
            // FieldLookup
            // 
            this.FieldLookup.Location = new System.Drawing.Point(372, 85);
            this.FieldLookup.Name = "FieldLookup";
            this.FieldLookup.Size = new System.Drawing.Size(212, 20);
            this.FieldLookup.TabIndex = 14;
            this.FieldLookup.TextChanged += new System.EventHandler(this.OperationField_TextChanged);
            // 
            // FieldDisplay
            // 
            this.FieldDisplay.Location = new System.Drawing.Point(372, 39);
            this.FieldDisplay.Name = "FieldDisplay";
            this.FieldDisplay.Size = new System.Drawing.Size(212, 20);
            this.FieldDisplay.TabIndex = 13;
            this.FieldDisplay.TextChanged += new System.EventHandler(this.OperationField_TextChanged);
            // 
            // FieldName
            // 
            this.FieldName.Location = new System.Drawing.Point(94, 39);
            this.FieldName.Name = "FieldName";
            this.FieldName.Size = new System.Drawing.Size(212, 20);
            this.FieldName.TabIndex = 9;
            this.FieldName.TextChanged += new System.EventHandler(this.OperationField_TextChanged);
            // 
            // FieldDirection
            // 
            this.FieldDirection.Location = new System.Drawing.Point(94, 129);
            this.FieldDirection.Name = "FieldDirection";
            this.FieldDirection.Size = new System.Drawing.Size(212, 21);
            this.FieldDirection.TabIndex = 12;
            this.FieldDirection.SelectedIndexChanged += new System.EventHandler(this.OperationField_TextChanged);
            this.FieldDirection.TextChanged += new System.EventHandler(this.OperationField_TextChanged);
            // 
            // FieldDataType
            // 
            this.FieldDataType.Location = new System.Drawing.Point(94, 85);
            this.FieldDataType.Name = "FieldDataType";
            this.FieldDataType.Size = new System.Drawing.Size(212, 20);
            this.FieldDataType.TabIndex = 11;
            this.FieldDataType.TextChanged += new System.EventHandler(this.OperationField_TextChanged);
            // 
            // SpawnGroupBox
            // 
            this.SpawnGroupBox.Controls.Add(this.label23);
            this.SpawnGroupBox.Controls.Add(this.label28);
            this.SpawnGroupBox.Controls.Add(this.SpawnTVBox);
            this.SpawnGroupBox.Controls.Add(this.label29);
            this.SpawnGroupBox.Controls.Add(this.SpawnTTBox);
            this.SpawnGroupBox.Controls.Add(this.label30);
            this.SpawnGroupBox.Controls.Add(this.SpawnNameBox);
            this.SpawnGroupBox.Controls.Add(this.SpawnTBox);
            this.SpawnGroupBox.Location = new System.Drawing.Point(495, 96);
            this.SpawnGroupBox.Name = "SpawnGroupBox";
            this.SpawnGroupBox.Size = new System.Drawing.Size(675, 389);
            this.SpawnGroupBox.TabIndex = 28;
            this.SpawnGroupBox.TabStop = false;
            this.SpawnGroupBox.Text = "SpawnOperation";
            this.SpawnGroupBox.Visible = false;
            // 
            // label23
            // 
            this.label23.AutoSize = true;
            this.label23.Location = new System.Drawing.Point(91, 22);
            this.label23.Name = "label23";
            this.label23.Size = new System.Drawing.Size(35, 13);
            this.label23.TabIndex = 1;
            this.label23.Text = "Name";
            // 
            // label28
            // 
            this.label28.AutoSize = true;
            this.label28.Location = new System.Drawing.Point(369, 25);
            this.label28.Name = "label28";
            this.label28.Size = new System.Drawing.Size(67, 13);
            this.label28.TabIndex = 6;
            this.label28.Text = "Trigger Type";
            // 
            // SpawnTVBox
            // 
            this.SpawnTVBox.Location = new System.Drawing.Point(372, 86);
            this.SpawnTVBox.Name = "SpawnTVBox";
            this.SpawnTVBox.Size = new System.Drawing.Size(212, 20);
            this.SpawnTVBox.TabIndex = 16;
            this.SpawnTVBox.TextChanged += new System.EventHandler(this.SpawnItem_TextChanged);
            // 
            // label29
            // 
            this.label29.AutoSize = true;
            this.label29.Location = new System.Drawing.Point(91, 68);
            this.label29.Name = "label29";
            this.label29.Size = new System.Drawing.Size(40, 13);
            this.label29.TabIndex = 7;
            this.label29.Text = "Trigger";
            // 
            // SpawnTTBox
            // 
            this.SpawnTTBox.Location = new System.Drawing.Point(372, 42);
            this.SpawnTTBox.Name = "SpawnTTBox";
            this.SpawnTTBox.Size = new System.Drawing.Size(212, 21);
            this.SpawnTTBox.TabIndex = 14;
            this.SpawnTTBox.SelectedIndexChanged += new System.EventHandler(this.OperationField_TextChanged);
            this.SpawnTTBox.TextChanged += new System.EventHandler(this.SpawnItem_TextChanged);
            // 
            // label30
            // 
            this.label30.AutoSize = true;
            this.label30.Location = new System.Drawing.Point(369, 69);
            this.label30.Name = "label30";
            this.label30.Size = new System.Drawing.Size(70, 13);
            this.label30.TabIndex = 8;
            this.label30.Text = "Trigger Value";
            // 
            // SpawnNameBox
            // 
            this.SpawnNameBox.Location = new System.Drawing.Point(94, 39);
            this.SpawnNameBox.Name = "SpawnNameBox";
            this.SpawnNameBox.Size = new System.Drawing.Size(212, 20);
            this.SpawnNameBox.TabIndex = 9;
            this.SpawnNameBox.TextChanged += new System.EventHandler(this.SpawnItem_TextChanged);
            // 
            // SpawnTBox
            // 
            this.SpawnTBox.Location = new System.Drawing.Point(94, 85);
            this.SpawnTBox.Name = "SpawnTBox";
            this.SpawnTBox.Size = new System.Drawing.Size(212, 20);
            this.SpawnTBox.TabIndex = 12;
            this.SpawnTBox.TextChanged += new System.EventHandler(this.SpawnItem_TextChanged);
            // 
            // OperationsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1189, 711);
            this.Controls.Add(this.SpawnGroupBox);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.operationTree);
            this.Name = "OperationsForm";
            this.Text = "Manual Operations";
            this.TreeMenuStrip.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.AddRemove.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.SpawnGroupBox.ResumeLayout(false);
            this.SpawnGroupBox.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TreeView operationTree;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label TValLabel;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.TextBox NameBox;
        private System.Windows.Forms.TextBox SpawnBox;
        private TagTextBox TriggerBox;
        private System.Windows.Forms.TextBox DisplayBox;
        private System.Windows.Forms.ComboBox TTypeBox;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox TableBox;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.TextBox SeqDisplayBox;
        private System.Windows.Forms.TextBox SeqNameBox;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.TextBox FieldLookup;
        private System.Windows.Forms.TextBox FieldDisplay;
        private System.Windows.Forms.TextBox FieldName;
        private System.Windows.Forms.ComboBox FieldDirection;
        private System.Windows.Forms.TextBox FieldDataType;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.ComboBox TypeBox;
        private System.Windows.Forms.CheckBox checkBox1;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.ListBox WriteTags;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.ListBox Fields;
        private System.Windows.Forms.ContextMenuStrip TreeMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem addSequenceToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem sequenceToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem operationToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem removeToolStripMenuItem;
        private System.Windows.Forms.ContextMenuStrip AddRemove;
        private System.Windows.Forms.ToolStripMenuItem addToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem removeToolStripMenuItem1;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.GroupBox SpawnGroupBox;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.Label label28;
        private System.Windows.Forms.Label label29;
        private System.Windows.Forms.ComboBox SpawnTTBox;
        private System.Windows.Forms.Label label30;
        private System.Windows.Forms.TextBox SpawnNameBox;
        private System.Windows.Forms.ToolStripMenuItem quickOperationToolStripMenuItem;
        private TagTextBox TValBox;
        private TagTextBox ReadBox;
        private TagTextBox FieldDestination;
        private TagTextBox FieldSource;
        private TagTextBox SpawnTVBox;
        private TagTextBox SpawnTBox;
    }
}
