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
        private Button button1;
        private CheckBox checkBox1;
        private TagTextBox textBox1;
        private TagTextBox textBox2;
        private TagTextBox textBox3;
        private TagTextBox textBox4;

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
            this.textBox1 = new TagTextBox();
            this.textBox2 = new TagTextBox();
            this.textBox3 = new TagTextBox();
            this.textBox4 = new TagTextBox();
            this.label1 = new Label();
            this.label2 = new Label();
            this.label3 = new Label();
            this.label4 = new Label();
            this.label5 = new Label();
            this.label6 = new Label();
            this.button1 = new Button();
            this.checkBox1 = new CheckBox();
            this.SuspendLayout();
            // 
            // textBox1
            // 
            this.textBox1.Location = new Point(91, 72);
            this.textBox1.Name = "textBox1";
            this.textBox1.Size = new Size(344, 20);
            this.textBox1.TabIndex = 0;
            this.textBox1.Leave += new System.EventHandler(this.textBox1_Leave);
            // 
            // textBox2
            // 
            this.textBox2.Location = new Point(91, 118);
            this.textBox2.Name = "textBox2";
            this.textBox2.Size = new Size(344, 20);
            this.textBox2.TabIndex = 1;
            this.textBox2.Leave += new System.EventHandler(this.textBox1_Leave);
            // 
            // textBox3
            // 
            this.textBox3.Location = new Point(91, 214);
            this.textBox3.Name = "textBox3";
            this.textBox3.Size = new Size(344, 20);
            this.textBox3.TabIndex = 2;
            this.textBox3.Leave += new System.EventHandler(this.textBox1_Leave);
            // 
            // textBox4
            // 
            this.textBox4.Location = new Point(91, 258);
            this.textBox4.Name = "textBox4";
            this.textBox4.Size = new Size(344, 20);
            this.textBox4.TabIndex = 3;
            this.textBox4.Leave += new System.EventHandler(this.textBox1_Leave);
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
            // button1
            // 
            this.button1.DialogResult = DialogResult.OK;
            this.button1.Location = new Point(360, 297);
            this.button1.Name = "button1";
            this.button1.Size = new Size(75, 23);
            this.button1.TabIndex = 10;
            this.button1.Text = "Done";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // checkBox1
            // 
            this.checkBox1.AutoSize = true;
            this.checkBox1.Location = new Point(91, 301);
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.Size = new Size(93, 17);
            this.checkBox1.TabIndex = 11;
            this.checkBox1.Text = "Create Prompt";
            this.checkBox1.UseVisualStyleBackColor = true;
            this.checkBox1.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
            // 
            // QuickCreate
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(459, 341);
            this.Controls.Add(this.checkBox1);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.textBox4);
            this.Controls.Add(this.textBox3);
            this.Controls.Add(this.textBox2);
            this.Controls.Add(this.textBox1);
            this.Name = "QuickCreate";
            this.Text = "QuickCreate";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
