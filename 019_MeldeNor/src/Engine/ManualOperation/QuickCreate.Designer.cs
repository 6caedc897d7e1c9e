using System.Drawing;
using System.Windows.Forms;

namespace MeldeNor.Engine.ManualOperation
{
    partial class QuickCreate
    {
        private System.ComponentModel.IContainer components;
        private Label label1;
        private Label label2;
        private Label label3;
        private Label label4;
        private Label label5;
        private Label label6;
        private Button doneButton;
        private CheckBox createPromptCheckBox;
        private TagTextBox readTagBox;
        private TagTextBox readEqualsBox;
        private TagTextBox writeTagBox;
        private TagTextBox writeValueBox;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.readTagBox = new TagTextBox();
            this.readEqualsBox = new TagTextBox();
            this.writeTagBox = new TagTextBox();
            this.writeValueBox = new TagTextBox();
            this.label1 = new Label();
            this.label2 = new Label();
            this.label3 = new Label();
            this.label4 = new Label();
            this.label5 = new Label();
            this.label6 = new Label();
            this.doneButton = new Button();
            this.createPromptCheckBox = new CheckBox();
            this.SuspendLayout();
            // 
            // readTagBox
            // 
            this.readTagBox.Location = new Point(91, 72);
            this.readTagBox.Name = "readTagBox";
            this.readTagBox.Size = new Size(344, 20);
            this.readTagBox.TabIndex = 0;
            this.readTagBox.Leave += new System.EventHandler(this.fieldBox_Leave);
            // 
            // readEqualsBox
            // 
            this.readEqualsBox.Location = new Point(91, 118);
            this.readEqualsBox.Name = "readEqualsBox";
            this.readEqualsBox.Size = new Size(344, 20);
            this.readEqualsBox.TabIndex = 1;
            this.readEqualsBox.Leave += new System.EventHandler(this.fieldBox_Leave);
            // 
            // writeTagBox
            // 
            this.writeTagBox.Location = new Point(91, 214);
            this.writeTagBox.Name = "writeTagBox";
            this.writeTagBox.Size = new Size(344, 20);
            this.writeTagBox.TabIndex = 2;
            this.writeTagBox.Leave += new System.EventHandler(this.fieldBox_Leave);
            // 
            // writeValueBox
            // 
            this.writeValueBox.Location = new Point(91, 258);
            this.writeValueBox.Name = "writeValueBox";
            this.writeValueBox.Size = new Size(344, 20);
            this.writeValueBox.TabIndex = 3;
            this.writeValueBox.Leave += new System.EventHandler(this.fieldBox_Leave);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new Point(12, 27);
            this.label1.Name = "label1";
            this.label1.Size = new Size(59, 24);
            this.label1.TabIndex = 4;
            this.label1.Text = "Read";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new Font("Microsoft Sans Serif", 14.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new Point(12, 167);
            this.label2.Name = "label2";
            this.label2.Size = new Size(58, 24);
            this.label2.TabIndex = 5;
            this.label2.Text = "Write";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new Point(41, 72);
            this.label3.Name = "label3";
            this.label3.Size = new Size(29, 13);
            this.label3.TabIndex = 6;
            this.label3.Text = "Tag:";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new Point(29, 121);
            this.label4.Name = "label4";
            this.label4.Size = new Size(42, 13);
            this.label4.TabIndex = 7;
            this.label4.Text = "Equals:";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new Point(33, 261);
            this.label5.Name = "label5";
            this.label5.Size = new Size(37, 13);
            this.label5.TabIndex = 9;
            this.label5.Text = "Value:";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new Point(41, 214);
            this.label6.Name = "label6";
            this.label6.Size = new Size(29, 13);
            this.label6.TabIndex = 8;
            this.label6.Text = "Tag:";
            // 
            // doneButton
            // 
            this.doneButton.DialogResult = DialogResult.OK;
            this.doneButton.Location = new Point(360, 297);
            this.doneButton.Name = "doneButton";
            this.doneButton.Size = new Size(75, 23);
            this.doneButton.TabIndex = 10;
            this.doneButton.Text = "Done";
            this.doneButton.UseVisualStyleBackColor = true;
            this.doneButton.Click += new System.EventHandler(this.doneButton_Click);
            // 
            // createPromptCheckBox
            // 
            this.createPromptCheckBox.AutoSize = true;
            this.createPromptCheckBox.Location = new Point(91, 301);
            this.createPromptCheckBox.Name = "createPromptCheckBox";
            this.createPromptCheckBox.Size = new Size(93, 17);
            this.createPromptCheckBox.TabIndex = 11;
            this.createPromptCheckBox.Text = "Create Prompt";
            this.createPromptCheckBox.UseVisualStyleBackColor = true;
            this.createPromptCheckBox.CheckedChanged += new System.EventHandler(this.createPromptCheckBox_CheckedChanged);
            // 
            // QuickCreate
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(459, 341);
            this.Controls.Add(this.createPromptCheckBox);
            this.Controls.Add(this.doneButton);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.writeValueBox);
            this.Controls.Add(this.writeTagBox);
            this.Controls.Add(this.readEqualsBox);
            this.Controls.Add(this.readTagBox);
            this.Name = "QuickCreate";
            this.Text = "QuickCreate";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
