/*
 * Shows a modal dialog and turns its four text boxes into a UISequence. GetSequence blocks on
 * ShowDialog and only then reads the boxes. With the prompt box checked, it builds a
 * user-initiated prompt that spawns a PLC write operation. Otherwise it builds a single PLC write
 * that is triggered when the read tag equals the given value. All generated names share one suffix
 * taken from the current time.
 */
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

        public UISequence GetSequence()
        {
            // The dialog result is not checked, so closing the dialog by any means still builds a
            // sequence from whatever the boxes hold.
            ShowDialog();
            // The suffix is the first four characters of DateTime.Now's hash as text; a hash of
            // 1234567 gives "1234", and a negative hash keeps its minus sign, as in "-123".
            var suffix = DateTime.Now.GetHashCode().ToString().Substring(0, 4);

            // EntryPoint starts as the name of the tag-triggered operation; the prompt branch
            // overwrites it.
            var sequence = new UISequence {
                Name = "QuickSequence"+suffix,
                EntryPoint = "QuickOperation"+suffix,
                Operations = new List<UIOperation>()
            };

            // Write Prompt...
            if (createPromptCheckBox.Checked) {
                // First we create a prompt:
                var prompt = new UIOperation {
                    Name = "QuickPrompt"+suffix,
                    Display = "QuickPrompt"+suffix,
                    Type = ((int) OperationType.Prompt).ToString(),
                    TriggerType = ((int) TriggerTypes.UserInitiated).ToString()
                };

                // The spawn uses a ParentOperation trigger and has no Trigger tag, so it runs when
                // the prompt spawns it rather than on a tag event.
                var spawn = new UIOperation {
                    Name = "QuickSpawn"+suffix,
                    Display = "QuickSpawn"+suffix,
                    Type = ((int) OperationType.PLCWrite).ToString(),
                    TriggerType = ((int) TriggerTypes.ParentOperation).ToString(),
                    OperationFields = new List<UIOperationField>(), WriteTags = new List<UIWriteTag>()
                };

                // Parent is the prompt object, although the field is added to the spawn's
                // OperationFields; Direction is Input here, but Output in the other branch.
                var writeOp = new UIOperationField {
                    Name = "QuickWriteOperation"+suffix,
                    Display = "QuickWriteOperation"+suffix,
                    Destination = writeTagBox.Text,
                    Parent = prompt,
                    Direction = ((int) OperationFieldDirection.Input).ToString(),

                    Source = writeValueBox.Text,
                    DataType = "System.Int32",
                    Required = "true"
                };

                // The value box (writeValueBox) serves both as the field's Source and as the write tag
                // name.
                spawn.WriteTags.Add(new UIWriteTag {
                    Name = writeValueBox.Text
                });

                spawn.OperationFields.Add(writeOp);
                // Add A Spawn To The First Prompt...
                prompt.SpawnOperation = new UISpawnOperation {
                    Name = spawn.Name
                };

                //This is our prompt
                sequence.Operations.Add(prompt);
                // This replaces the default QuickOperation name, which no operation in this branch
                // carries.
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
                    Trigger = readTagBox.Text,
                    TriggerType = ((int) TriggerTypes.PLCValue).ToString(), //Tag Event
                    TriggerValue = readEqualsBox.Text,
                    OperationFields = new List<UIOperationField>(),
                    WriteTags = new List<UIWriteTag>()
                };

                // Same field shape as in the prompt branch, but here Parent is the operation that
                // holds the field and Direction is Output.
                var writeOp = new UIOperationField {
                    Name = "QuickWriteOperation"+suffix,
                    Display = "QuickWriteOperation"+suffix,
                    Destination = writeTagBox.Text,
                    Parent = tagTriggeredOp,
                    Direction = ((int) OperationFieldDirection.Output).ToString(),
                    Source = writeValueBox.Text,
                    DataType = "System.Int32",
                    Required = "true"
                };

                tagTriggeredOp.WriteTags.Add(new UIWriteTag {
                    Name = writeValueBox.Text
                });

                tagTriggeredOp.OperationFields.Add(writeOp);

                sequence.Operations.Add(tagTriggeredOp);
            }

            return sequence;
        }

        /// <summary>
        /// The designer already gives doneButton DialogResult.OK; setting it here again closes the
        /// modal dialog the same way.
        /// </summary>
        private void doneButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Empty handler wired to the Leave event of all four TagTextBoxes.
        /// </summary>
        private void fieldBox_Leave(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Prompt mode hides the read tag and equals inputs, since only the tag-triggered branch
        /// reads readTagBox and readEqualsBox.
        /// </summary>
        private void createPromptCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // label1 is the bold Read heading, and label3 and label4 are the Tag and Equals
            // captions; the Write section stays visible in both modes.
            label1.Visible = !createPromptCheckBox.Checked;
            label3.Visible = !createPromptCheckBox.Checked;
            label4.Visible = !createPromptCheckBox.Checked;
            readTagBox.Visible = !createPromptCheckBox.Checked;
            readEqualsBox.Visible = !createPromptCheckBox.Checked;
        }
    }
}
