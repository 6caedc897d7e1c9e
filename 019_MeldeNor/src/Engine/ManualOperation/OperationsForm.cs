/*
 * Loads ManualOperation.xml from BasePath into one shared model, then mirrors it as a tree of
 * sequences, their operations and each operation's chain of spawned operations. Selecting a node
 * fills the sequence, operation, spawn or field panel. Edits typed into a focused box are written
 * straight back into the model, and the tree text is updated to match. Each tree node's Name is
 * kept equal to the model name, because lookups, renames and removals find nodes with Nodes.Find.
 * Operations and fields hold Parent back-references, which are cleared while Save All writes the
 * file and restored afterwards.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using MeldeNor.Properties;
using AlveZa.Components.Tags;
using File = System.IO.File;

namespace MeldeNor.Engine.ManualOperation
{
    public partial class OperationsForm : Form
    {
        /// <summary>
        /// Static, so every form instance shares one list; the Images getter builds it on first
        /// use.
        /// </summary>
        private static ImageList _imageList;
        /// <summary>
        /// Joined to the file name by plain concatenation, so it must end with a separator:
        /// "C:\cfg\" gives "C:\cfg\ManualOperation.xml".
        /// </summary>
        private string BasePath { get; set; }

        public static TagList TagList { get; set; }

        public OperationsForm(string path)
        {
            // InitializeComponent must run before the image list is assigned and the file is
            // loaded, because both use operationTree, which it creates; a missing file makes
            // File.ReadAllText throw out of the constructor.
            BasePath = path;
            InitializeComponent();
            operationTree.ImageList = Images;
            LoadOperations();
        }

        public ImageList Images
        {
            get
            {
                // The keys "next", "regular" and "spawn" are the ImageKey values that the node
                // builders give to sequence, operation and spawn nodes.
                if (_imageList != null) return _imageList;
                _imageList = new ImageList {ColorDepth = ColorDepth.Depth32Bit, ImageSize = new System.Drawing.Size(24,24)};
                _imageList.Images.Add("next", Resources.gem);
                _imageList.Images.Add("regular", Resources.forward);
                _imageList.Images.Add("spawn", Resources.lightning);
                return _imageList;
            }
        }

        /// <summary>
        /// Static model that every handler reads and edits; each call to LoadOperations replaces
        /// it, and Save All serializes it.
        /// </summary>
        private static Engine.ManualOperation.UIOperationSequence result;
        private void LoadOperations()
        {  
            var serializer = new XmlSerializer(typeof(UIOperationSequence));

            using (TextReader reader = new StringReader(File.ReadAllText(BasePath + "ManualOperation.xml")))
            {
                result = (UIOperationSequence)serializer.Deserialize(reader);
                // Each sequence adds its node first and then its operation nodes, which look that
                // node up by name.
                result.Sequences.ForEach(AddSequenceNode);
            }
        }

        private void AddSequenceNode(UISequence seq)
        {
            // A blank name gets "UN-NAMED " plus the first four characters of the current time's
            // hash code: hash 1234567 gives "1234", and a negative hash gives a leading minus such
            // as "-123".
            if (string.IsNullOrWhiteSpace(seq.Name))
            {
                seq.Name = "UN-NAMED " + DateTime.Now.GetHashCode().ToString().Substring(0, 4);
            }
            // Name equals seq.Name so that AddOperationNode can find this node; the text shows the
            // name and the entry point, for example "Seq1 -> Operation1".
            var node = new TreeNode(seq.Name + " -> " + seq.EntryPoint)
            {
                Name = seq.Name ?? "",
                ImageKey = "next",
                SelectedImageKey = "next",
                Tag = seq
            };
            operationTree.Nodes.Add(node);

            seq.Operations.ForEach(op => AddOperationNode(seq, op));
        }

        private void AddOperationNode(UISequence seq, UIOperation op)
        {
            // Parent is read later by RemoveOperation, ShowSequence and the sequence edit
            // handlers, so it must be set before any of them run.
            op.Parent = seq;
            var node = new TreeNode(op.Display + " (" + op.Name + ")")
            {
                Name = op.Name ?? "",
                ImageKey = "regular",
                SelectedImageKey = "regular",
                Tag = op
            };

            // Only root nodes are searched, by name. When two sequences share a name, the first
            // one gets the node; when none matches, the operation stays in the model without a
            // node.
            var collection = operationTree.Nodes.Find(seq.Name, false);
            if (collection.Length == 0)
                return;

            collection[0].Nodes.Add(node);

            AddSpawnOperations(seq, node, op.SpawnOperation?.Name);
        }

        /// <summary>
        /// Builds the spawn chain below an operation, one node per level through recursion. The
        /// string Tag on these nodes is how the selection, removal and spawn edit handlers
        /// recognize a spawn node.
        /// </summary>
        private void AddSpawnOperations(UISequence root, TreeNode parent, string name)
        {
            // Reached when an operation has no spawn, or when the next name in the chain has no
            // operation that carries one.
            if (name == null)
                return;

            var node = new TreeNode("Spawn: " + name)
            {
                Name = name ?? "",
                ImageKey = "spawn",
                SelectedImageKey = "spawn",
                Tag = name
            };

            // The node is added before the repeat check, so a repeated name shows once more before
            // the chain stops. Example: A spawns B and B spawns A gives A, Spawn: B, Spawn: A,
            // Spawn: B, and then stops.
            parent.Nodes.Add(node);

            // Spawn chains are followed only inside the same sequence. A chain ends when a name
            // has no spawn, when no operation in the sequence has that name, or when the name
            // already appears higher in the chain.
            for (var p = parent; p != null; p = p.Parent)
                if (p.Tag is string seen && seen == name)
                    return;

            // Takes the first operation in this sequence with that name; null makes the next call
            // end the chain.
            var next = root.Operations.Find(o => o.Name == name);

            AddSpawnOperations(root, node, next?.SpawnOperation?.Name);
        }

        private void operationTree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            var item = e.Node;
            switch(item.Tag)
            {
                case string name:
                    // The first operation in any sequence whose spawn carries this name supplies
                    // the details shown, even when the node sits under a different sequence.
                    var owner = result.Sequences.Select(seq => seq.Operations.Find(o => o.SpawnOperation?.Name == name)).FirstOrDefault(match => match != null);
                    if (owner != null)
                    {
                        // This path does not call ClearAll, so groupBox1.Tag still holds the last
                        // operation that was shown.
                        ShowSpawnOperation(owner.SpawnOperation);
                    }
                    break;

                case UIOperation op:
                    // ShowSequence clears every panel, so it has to run before ShowOperation; the
                    // other way round would blank the operation values.
                    ShowSequence(op.Parent);
                    ShowOperation(op);
                    break;

                case UISequence seq:
                    ShowSequence(seq);

                    if(item.Nodes.Count > 0)
                        item.Expand();
                    break;
            }
        }

        private void ShowSequence(UISequence sequence)
        {
            // A null sequence leaves every box empty.
            ClearAll();
            if (sequence == null)
                return;
            SeqNameBox.Text = sequence.Name;
            SeqDisplayBox.Text = sequence.EntryPoint;
        }

        /// <summary>
        /// The spawn box and groupBox1 sit at almost the same place and size, so only one is made
        /// visible at a time.
        /// </summary>
        private void ShowSpawnOperation(UISpawnOperation spawn)
        {
            SpawnGroupBox.Visible = true;
            groupBox1.Visible = false;

            SpawnNameBox.Text = spawn.Name;
            SpawnTBox.Text = spawn.Trigger;
            try
            {
                // TriggerType holds an index as text: "2" selects the third enum value. Text that
                // is not a number, or a number past the item count (which makes the int FillCombo
                // throw), falls back to 0.
                var index = int.Parse(spawn.TriggerType);
                FillCombo(SpawnTTBox, typeof(TriggerTypes), index);
            }
            catch (Exception e)
            {
                FillCombo(SpawnTTBox, typeof(TriggerTypes), 0);
            }

            SpawnTVBox.Text = spawn.TriggerValue;

        }

        

        private void ShowOperation(UIOperation operation)
        {
            groupBox1.Visible = true;
            SpawnGroupBox.Visible = false;
            // Remembers which operation the panel shows; SelectedField and the add and remove
            // handlers for the list boxes read it.
            groupBox1.Tag = operation;
            NameBox.Text = operation.Name;
            DisplayBox.Text = operation.Display;
            SpawnBox.Text = operation.SpawnOperation?.Name;
            // The string overload is used, so a null or non-numeric TriggerType or Type selects
            // item 0.
            FillCombo(TTypeBox, typeof(TriggerTypes), operation.TriggerType);
            TValBox.Text = operation.TriggerValue;
            TriggerBox.Text = operation.Trigger;
            ReadBox.Text = operation.ReadTag?.Name;
            TableBox.Text = operation.Table?.Name;
            FillCombo(TypeBox, typeof(OperationType), operation.Type);
            Fields.Items.Clear();
            WriteTags.Items.Clear();
            // Fields are added in OperationFields order, so a list index is also a model index. A
            // null list leaves the box empty. Each field's Parent is set again here, because
            // saving clears it.
            operation.OperationFields?.ForEach(f =>
            {
                f.Parent = operation;
                Fields.Items.Add(f.Display);
            });
            operation.WriteTags?.ForEach(w => WriteTags.Items.Add(w.Name));
        }

        private void ClearAll()
        {
            // Setting Text raises TextChanged; the edit handlers ignore these changes unless the
            // box itself has focus.
            SeqNameBox.Text = "";
            SeqDisplayBox.Text = "";
            NameBox.Text = "";
            DisplayBox.Text = "";
            SpawnBox.Text = "";
            TTypeBox.Text = "";
            TValBox.Text = "";
            TriggerBox.Text = "";
            ReadBox.Text = "";
            TableBox.Text = "";
            TypeBox.Text = "";
            Fields.Items.Clear();
            WriteTags.Items.Clear();
            FieldName.Text = "";
            FieldDisplay.Text = "";
            FieldDataType.Text = "";
            FieldDirection.Text = "";
            FieldSource.Text = "";
            FieldLookup.Text = "";
            checkBox1.Checked = false;
        }

        /// <summary>
        /// Fields.Items and OperationFields are parallel lists, so the field is taken at the
        /// selected index; null when no operation or no field is selected.
        /// </summary>
        private UIOperationField SelectedField()
        {
            var operation = groupBox1.Tag as UIOperation;
            var index = Fields.SelectedIndex;
            // With three fields, index 2 returns the third one; index -1 (nothing selected), or no
            // operation shown, returns null.
            return operation != null && index >= 0 && index < operation.OperationFields.Count ? operation.OperationFields[index] : null;
        }

        private void Fields_SelectedIndexChanged(object sender, EventArgs e)
        {
            var field = SelectedField();
            if (field == null)
                return;

            FieldName.Text = field.Name;
            FieldDisplay.Text = field.Display;
            FieldDataType.Text = field.DataType;
            // Direction is stored as an enum index in text form, as with TriggerType.
            FillCombo(FieldDirection, typeof(OperationFieldDirection), field.Direction);
            FieldSource.Text = field.Source;
            FieldDestination.Text = field.Destination;
            FieldLookup.Text = field.LookupList;
            // The file's xs:boolean holds "true" or "1"; "True" from earlier saves counts too.
            checkBox1.Checked = field.Required == "1" || string.Equals(field.Required, "true", StringComparison.OrdinalIgnoreCase);
        }

        private void sequenceToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The same four-character id names the sequence, its entry point and its one
            // operation. For id "5321" this gives "Sequence5321" with entry point "Operation5321",
            // and the entry point names the new operation.
            var id = DateTime.Now.GetHashCode().ToString().Substring(0, 4);
            var seq = new UISequence { EntryPoint = "Operation" + id, Name = "Sequence" + id,
                Operations = new List<UIOperation>()
                {
                    new UIOperation()
                    {
                        Name = "Operation" + id,
                        Display = "Operation" + id
                    }
                }
            };

            result.Sequences.Add(seq);
            // AddSequenceNode also sets the new operation's Parent through AddOperationNode.
            AddSequenceNode(seq);
        }

        private void operationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var node = operationTree.SelectedNode;
            if (node == null)
                return;

            // Operations can only be added under a sequence node; any other kind of node just
            // shows a message.
            if (!(node.Tag is UISequence seq))
            {
                MessageBox.Show("Select a Sequence to add an operation to...");
                return;
            }

            var id = DateTime.Now.GetHashCode().ToString().Substring(0, 4);
            var op = new UIOperation { Display = "Operation" + id, Name = "Operation" + id, Parent = seq};

            seq.Operations.Add(op);
            AddOperationNode(seq, op);

        }

        private void removeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var node = operationTree.SelectedNode;
            if (node == null)
                return;

            switch (node.Tag)
            {
                case string spawn:
                    // The owner is the operation node above the spawn, or for a chained spawn the
                    // operation named by the spawn node above it.
                    var op = node.Parent?.Tag as UIOperation;
                    if (op == null && node.Parent?.Tag is string ownerName)
                        op = result.Sequences.SelectMany(s => s.Operations).FirstOrDefault(o => o.Name == ownerName && o.SpawnOperation?.Name == spawn);
                    if (op != null)
                    {
                        // Only the link is cleared. The spawned operation itself stays in its
                        // sequence.
                        op.SpawnOperation = null;
                    }
                    break;

                case UIOperation operation:
                    RemoveOperation(operation);
                    break;

                case UISequence seq:
                    // The loop runs backwards because RemoveOperation deletes from this same list;
                    // a forward index would skip every other item.
                    for (int i = seq.Operations.Count - 1; i >= 0; i--)
                    {
                        RemoveOperation(seq.Operations[i]);
                    }

                    result.Sequences.Remove(seq);
                    
                    break;
            }

            // Runs for every kind of node, even when no owning operation was found, and takes the
            // node's whole subtree with it.
            node.Remove();
        }

        private void RemoveOperation(UIOperation operation)
        {
            // Needs Parent to be set; Save All clears it only while writing and restores it in its
            // finally block.
            operation.Parent.Operations.Remove(operation);
            RemoveLinks(operation.Name);
        }

        /// <summary>
        /// Clears every spawn link to the removed name in all sequences. Nodes.Find searches every
        /// depth by Name, so operation nodes with that name are removed along with spawn nodes, but
        /// only when at least one link matched.
        /// </summary>
        private void RemoveLinks(string operationName)
        {
            foreach (var seq in result.Sequences)
            {
                for (int i = 0; i < seq.Operations.Count; i++)
                {
                    var op = seq.Operations[i];

                    if (op.SpawnOperation?.Name != operationName)
                        continue;

                    op.SpawnOperation = null;
                    var nodes = operationTree.Nodes.Find(operationName, true);
                    foreach(var n in nodes)
                        n.Remove();
                }
            }
        }

        /// <summary>
        /// Runs on every edit, even when the name did not change. Find matches by Name at every
        /// depth, so any node named oldName is relabelled "Spawn: ...", operation nodes included;
        /// Operation_TextChanged then resets the selected node's text right after this call.
        /// </summary>
        private void UpdateLinks(string newName, string oldName)
        {
            foreach (var seq in result.Sequences)
            {
                foreach (var op in seq.Operations)
                {
                    if (op.SpawnOperation == null)
                        continue;

                    if (op.SpawnOperation.Name == oldName)
                    {
                        op.SpawnOperation.Name = newName;
                        var nodes = operationTree.Nodes.Find(oldName, true);
                        for (var i = nodes.Length - 1; i >= 0; i--)
                        {
                            nodes[i].Text = "Spawn: " + newName;
                            nodes[i].Name = newName;
                        }
                    }
                }
            }

        }

        /// <summary>
        /// Renames every operation in every sequence whose name equals the old entry point. The
        /// nodes found by that name get the bare new name as text, without the "Display (Name)"
        /// form.
        /// </summary>
        private void UpdateOperationName(string newName, string oldName)
        {
            foreach (var seq in result.Sequences)
            {
                foreach (var op in seq.Operations)
                {
                    if (op.Name == oldName)
                    {
                        op.Name = newName;
                        var nodes = operationTree.Nodes.Find(oldName, true);
                        for (var i = nodes.Length - 1; i >= 0; i--)
                        {
                            nodes[i].Text = newName;
                            nodes[i].Name = newName;
                        }
                    }
                }
            }
        }

        private void operationTree_MouseClick(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right) 
                return;

            // The node under the pointer becomes selected before the menu opens, so the menu
            // handlers act on it; this also raises AfterSelect. A click on empty space opens no
            // menu.
            operationTree.SelectedNode = operationTree.GetNodeAt(e.X, e.Y);
            if (operationTree.SelectedNode == null) 
                return;

            TreeMenuStrip.Show(operationTree, e.Location);
        }

        private void addToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // One context menu serves both list boxes; SourceControl tells which box opened it.
            var menu = (sender as ToolStripMenuItem)?.Owner as ContextMenuStrip;
            var list = menu?.SourceControl as ListBox;
            var operation = groupBox1.Tag as UIOperation;
            if (operation == null || list == null)
                return;

            // The entry goes into both the list box and the model list, so the two stay the same
            // length and in the same order.
            if (list == Fields)
            {
                Fields.Items.Add("NewField");
                operation.OperationFields.Add(new UIOperationField() {Name = "NewField", Display =  "NewField"});
            }
            else
            {
                WriteTags.Items.Add("NewTag");
                operation.WriteTags.Add(new UIWriteTag() {Name =  "NewTag"});
            }
        }

        private void removeToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            
            var menu = (sender as ToolStripMenuItem)?.Owner as ContextMenuStrip;
            
            var list = menu?.SourceControl as ListBox;
            var operation = groupBox1.Tag as UIOperation;
            if (operation == null||list == null)
                return;

            // Items are found by the selected text, so with duplicate entries the first match is
            // removed. For example, with two "NewField" items and the second one selected, the
            // first is removed from both lists.
            var text = list.Text;

            if (list == Fields)
            {
                var index = Fields.Items.IndexOf(text);
                if (index < 0) return;
                Fields.Items.RemoveAt(index);
                operation.OperationFields.RemoveAt(index);
                return;
            }

            var i = WriteTags.Items.IndexOf(text);
            if (i < 0) return;

            WriteTags.Items.RemoveAt(i);
            operation.WriteTags.RemoveAt(i);
            

        }

        private void SeqNameBox_TextChanged(object sender, EventArgs e)
        {
            // ShowSequence and ClearAll set this text from code too; the focus check limits model
            // writes to typing by the user.
            if (!((Control)sender).ContainsFocus)
                return;

            var node = operationTree.SelectedNode;
            var tag = node.Tag;
            UISequence seq = null;
            // When an operation node is selected, the edit goes to its parent sequence and that
            // sequence's node.
            if (tag is UIOperation op)
            {
                node = node.Parent;
                seq = (op).Parent;
            }
            else
            {
                seq = tag as UISequence;
            }

            if (seq == null)
                return;

            seq.Name = SeqNameBox.Text;
            // The node Name follows the new name, because AddOperationNode finds sequence nodes by
            // it.
            node.Name = seq.Name;
            node.Text = seq.Name + " -> " + seq.EntryPoint;

        }

        private void SeqDisplayBox_TextChanged(object sender, EventArgs e)
        {
            if (!((Control)sender).ContainsFocus)
                return;

            var node = operationTree.SelectedNode;
            var tag = node.Tag;
            UISequence seq = null;
            if (tag is UIOperation op)
            {
                node = node.Parent;
                seq = (op).Parent;
            }
            else
            {
                seq = tag as UISequence;
            }

            if (seq == null)
                return;

            // Must run before EntryPoint is overwritten, since it needs the old value. Typing
            // "OpAB" over "OpA" renames the operation OpA to OpAB, so the entry point still names
            // an operation.
            UpdateOperationName(SeqDisplayBox.Text, seq.EntryPoint);
            seq.EntryPoint = SeqDisplayBox.Text;
            node.Text = seq.Name + " -> " + seq.EntryPoint;

        }

        /// <summary>
        /// Every box in the operation panel shares this handler, so each change copies all of the
        /// panel's values into the selected operation.
        /// </summary>
        private void Operation_TextChanged(object sender, EventArgs e)
        {
            if (!((Control)sender).ContainsFocus)
                return;

            TreeNode node = operationTree.SelectedNode;
            var tag = node?.Tag;
            if (!(tag is UIOperation)) 
                return;

            var op = tag as UIOperation;

            // ReadTag and Table are created only once their box has text; after that, clearing the
            // box leaves an object with an empty name.
            if (op.ReadTag == null && ReadBox.Text != "")
                op.ReadTag = new UIReadTag();

            if (op.Table == null && TableBox.Text != "")
                op.Table = new UITable();

            // Called before op.Name is overwritten, because it matches links on the old name.
            UpdateLinks(NameBox.Text, op.Name);
            op.Name = NameBox.Text;
            op.Display = DisplayBox.Text;
            // The selected index is stored as text; -1 is stored when nothing is selected.
            op.Type = TypeBox.SelectedIndex.ToString();
            op.Trigger = TriggerBox.Text;
            op.TriggerValue = TValBox.Text;
            op.TriggerType = TTypeBox.SelectedIndex.ToString();
            if (op.ReadTag != null)
                op.ReadTag.Name = ReadBox.Text;
            if (op.Table != null)
                op.Table.Name = TableBox.Text;

            node.Text = op.Display + " (" + op.Name + ")";
            node.Name = op.Name;
        }

        /// <summary>
        /// Each keystroke rebuilds the spawn subtree under this operation. Empty text still creates
        /// a spawn with the name "" and a "Spawn: " node.
        /// </summary>
        private void SpawnBox_TextChanged(object sender, EventArgs e)
        {
            if (!((Control)sender).ContainsFocus)
                return;

            TreeNode node = operationTree.SelectedNode;
            var tag = node.Tag;
            if (!(tag is UIOperation))
                return;

            var op = tag as UIOperation;
            if (op.SpawnOperation == null)
            {
                op.SpawnOperation = new UISpawnOperation() {Name = SpawnBox.Text};
                AddSpawnOperations(op.Parent, node, SpawnBox.Text);
            }
            else
            {
                // Only this operation's link is renamed; other operations that spawn the old name
                // keep it.
                op.SpawnOperation.Name = SpawnBox.Text;
                node.Nodes.Clear();
                AddSpawnOperations(op.Parent, node, SpawnBox.Text);
            }
        }

        private void SpawnItem_TextChanged(object sender, EventArgs e)
        {
            if (!((Control)sender).ContainsFocus)
                return;

            TreeNode node = operationTree.SelectedNode;
            if (!(node.Tag is string name))
                return;

            // Edits go to every operation, in any sequence, whose spawn carries the node's current
            // name.
            List<UIOperation> operations = new List<UIOperation>();
            foreach (var seq in result.Sequences)
            {
                operations.AddRange(seq.Operations.FindAll(o => o.SpawnOperation?.Name == name));
            }

            operations.ForEach(op =>
            {
                op.SpawnOperation.Name = SpawnNameBox.Text;
                op.SpawnOperation.Trigger = SpawnTBox.Text;
                op.SpawnOperation.TriggerType = SpawnTTBox.SelectedIndex.ToString();
                op.SpawnOperation.TriggerValue = SpawnTVBox.Text;
            });
            

            node.Text = "Spawn: " + SpawnNameBox.Text;
            // Tag and Name move to the new name so the next keystroke still finds the same
            // operations. Example: node "B" becomes "BX", and the next keystroke searches for
            // "BX".
            node.Tag = SpawnNameBox.Text;
            node.Name = SpawnNameBox.Text;
        }

        private void OperationField_TextChanged(object sender, EventArgs e)
        {
            if (!((Control)sender).ContainsFocus)
                return;

            // Null when no operation or no field is selected, and the edit is then dropped. The
            // Fields list keeps its old display text.
            var field = SelectedField();

            if (field == null) 
                return;

            field.Name = FieldName.Text;
            field.Display = FieldDisplay.Text;
            field.DataType = FieldDataType.Text;
            field.Direction = FieldDirection.SelectedIndex.ToString();
            field.Destination = FieldDestination.Text;
            field.Source = FieldSource.Text;
            field.LookupList = FieldLookup.Text;
            // Written as "true" or "false"; reading also accepts "1" and "True".
            field.Required = checkBox1.Checked ? "true" : "false";
        }

        private void button1_Click(object sender, EventArgs e)
        {
            try
            {
                result.Sequences.ForEach(s =>
                {
                    s.Operations.ForEach(o =>
                    {
                        // Field Parent links are not restored after saving; ShowOperation sets
                        // them again the next time an operation is shown.
                        o.Parent = null;
                        o.OperationFields?.ForEach(f =>
                        {
                            if (f != null)
                                f.Parent = null;
                        });
                    });
                });

                // StreamWriter creates the file or overwrites it, at the same path that
                // LoadOperations reads.
                using (var writer = new StreamWriter(BasePath + "ManualOperation.xml"))
                {
                    var serializer = new XmlSerializer(typeof(UIOperationSequence));
                    serializer.Serialize(writer, result);
                    writer.Flush();
                }
            }
            catch (Exception ex)
            {
                // Any failure while writing is shown in a message box; the finally block runs on
                // both paths.
                MessageBox.Show(@"Unable to save file.. " + ex.Message);
            }
            finally
            {
                // Parent links are restored after writing so removal and sequence edits keep working.
                result.Sequences.ForEach(s => s.Operations.ForEach(o => o.Parent = s));
            }
        }

        /// <summary>
        /// Selects the enum value whose name equals initialValue; with null or no match, the box is
        /// left with no selection.
        /// </summary>
        private void FillComboString(ComboBox box, Type t, string initialValue)
        {
            box.Items.Clear();
            var values = Enum.GetValues(t);

            foreach (var val in values)
            {
                var index = box.Items.Add(val);
                if (initialValue != null && val.ToString() == initialValue)
                {
                    box.SelectedIndex = index;
                }
            }
        }

        private void FillCombo(ComboBox box, Type t, string initialIndex = "0")
        {
            box.Items.Clear();
            var values = Enum.GetValues(t);

            foreach (var val in values)
            {
                box.Items.Add(val);
            }
            try
            {
                // A null or non-numeric value, or an index past the item count, throws here and
                // selects item 0: "3" selects the fourth value only when the enum has at least
                // four values.
                box.SelectedIndex = int.Parse(initialIndex);
            }
            catch (Exception e)
            {
                box.SelectedIndex = 0;
            }
        }

        private void FillCombo(ComboBox box, Type t, int initialIndex =0)
        {
            box.Items.Clear();
            var values = Enum.GetValues(t);

            foreach (var val in values)
            {
                box.Items.Add(val);
            }

            // No range check, so a bad index throws ArgumentOutOfRangeException to the caller;
            // ShowSpawnOperation relies on this to fall back to 0.
            box.SelectedIndex = initialIndex;
        }

        private void quickOperationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            QuickCreate quickCreate = new QuickCreate();

            var seq = quickCreate.GetSequence();
            // The returned sequence goes into the model and the tree like a hand-made one, so Save
            // All writes it as well.
            result.Sequences.Add(seq);

            AddSequenceNode(seq);
        }

        private void addSequenceToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }
    }
}
