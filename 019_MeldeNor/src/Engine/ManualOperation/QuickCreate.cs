using System;
using System.Collections.Generic;
using System.Windows.Forms;
using AlveZa;

namespace MeldeNor.Engine.ManualOperation
{
    public partial class QuickCreate : Form
    {
        public QuickCreate()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Shows the dialog modally, then builds the sequence from the fields whatever result the
        /// dialog closed with. The checkbox chooses between a prompt-and-spawn pair and a single
        /// tag-triggered operation.
        /// </summary>
        public UISequence GetSequence()
        {
            ShowDialog();
            // Suffix shared by every name made in this call, so the names within one sequence
            // match each other. It is the first four characters of the hash text, and a negative
            // hash keeps its minus sign as one of them.
            var suffix = DateTime.Now.GetHashCode().ToString().Substring(0, 4);

            var sequence = new UISequence {
                Name = "QuickSequence"+suffix,
                EntryPoint = "QuickOperation"+suffix,
                Operations = new List<UIOperation>()
            };

            // Write Prompt...
            if (checkBox1.Checked) {
                // First we create a prompt:
                var prompt = new UIOperation {
                    Name = "QuickPrompt"+suffix,
                    Display = "QuickPrompt"+suffix,
                    Type = ((int) OperationType.Prompt).ToString(),
                    TriggerType = ((int) TriggerTypes.UserInitiated).ToString()
                };

                // The prompt finds this spawn only by name, through prompt.SpawnOperation below,
                // so both must carry the same suffix.
                var spawn = new UIOperation {
                    Name = "QuickSpawn"+suffix,
                    Display = "QuickSpawn"+suffix,
                    Type = ((int) OperationType.PLCWrite).ToString(),
                    TriggerType = ((int) TriggerTypes.ParentOperation).ToString(),
                    OperationFields = new List<UIOperationField>(), WriteTags = new List<UIWriteTag>()
                };

                var writeOp = new UIOperationField {
                    Name = "QuickWriteOperation"+suffix,
                    Display = "QuickWriteOperation"+suffix,
                    Destination = textBox3.Text,
                    Parent = prompt,
                    Direction = ((int) OperationFieldDirection.Input).ToString(),

                    Source = textBox4.Text,
                    DataType = "System.Int32",
                    Required = "true"
                };

                // The value box (textBox4) serves both as the field's Source and as the write tag
                // name.
                spawn.WriteTags.Add(new UIWriteTag {
                    Name = textBox4.Text
                });

                spawn.OperationFields.Add(writeOp);
                // Add A Spawn To The First Prompt...
                prompt.SpawnOperation = new UISpawnOperation {
                    Name = spawn.Name
                };

                //This is our prompt
                sequence.Operations.Add(prompt);
                sequence.EntryPoint = prompt.Name;

                //This is the spawn..
                sequence.Operations.Add(spawn);
            }
            else {
                // Write Times The Tag Equals The Value
                var tagTriggeredOp = new UIOperation {
                    Name = "QuickOperation"+suffix,
                    Display = "QuickOperation"+suffix,
                    Type = ((int) OperationType.PLCWrite).ToString(),
                    Trigger = textBox1.Text,
                    TriggerType = ((int) TriggerTypes.PLCValue).ToString(), //Tag Event
                    TriggerValue = textBox2.Text,
                    OperationFields = new List<UIOperationField>(),
                    WriteTags = new List<UIWriteTag>()
                };

                var writeOp = new UIOperationField {
                    Name = "QuickWriteOperation"+suffix,
                    Display = "QuickWriteOperation"+suffix,
                    Destination = textBox3.Text,
                    Parent = tagTriggeredOp,
                    Direction = ((int) OperationFieldDirection.Output).ToString(),
                    Source = textBox4.Text,
                    DataType = "System.Int32",
                    Required = "true"
                };

                tagTriggeredOp.WriteTags.Add(new UIWriteTag {
                    Name = textBox4.Text
                });

                tagTriggeredOp.OperationFields.Add(writeOp);

                sequence.Operations.Add(tagTriggeredOp);
            }

            return sequence;
        }

        /// <summary>
        /// Closing the modal dialog lets GetSequence carry on with building.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.OK;
        }

        private void textBox1_Leave(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Prompt mode hides the read tag and equals inputs, since only the tag-triggered branch
        /// reads textBox1 and textBox2.
        /// </summary>
        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            label1.Visible = !checkBox1.Checked;
            label3.Visible = !checkBox1.Checked;
            label4.Visible = !checkBox1.Checked;
            textBox1.Visible = !checkBox1.Checked;
            textBox2.Visible = !checkBox1.Checked;
        }
    }
}
