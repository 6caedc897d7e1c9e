using System.Drawing;
using System.Windows.Forms;

namespace MeldeNor.Engine.ManualOperation
{
    partial class SimpleTagSelector
    {
        private System.ComponentModel.IContainer components;
        internal ListView ListView1;
        internal ColumnHeader ColumnHeader1;
        internal ColumnHeader ColumnHeader2;
        internal ColumnHeader ColumnHeader3;
        internal Label label7;
        internal TextBox textBox5;
        private Timer searchTimer;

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
            this.components = new System.ComponentModel.Container();
            this.ListView1 = new ListView();
            this.ColumnHeader1 = new ColumnHeader();
            this.ColumnHeader2 = new ColumnHeader();
            this.ColumnHeader3 = new ColumnHeader();
            this.label7 = new Label();
            this.textBox5 = new TextBox();
            this.searchTimer = new Timer(this.components);
            this.SuspendLayout();
            // 
            // ListView1
            // 
            this.ListView1.BackColor = Color.White;
            this.ListView1.BorderStyle = BorderStyle.None;
            this.ListView1.Columns.AddRange(new ColumnHeader[] {
            this.ColumnHeader1,
            this.ColumnHeader2,
            this.ColumnHeader3});
            this.ListView1.FullRowSelect = true;
            this.ListView1.Location = new Point(17, 69);
            this.ListView1.Name = "ListView1";
            this.ListView1.Size = new Size(455, 320);
            this.ListView1.TabIndex = 16;
            this.ListView1.UseCompatibleStateImageBehavior = false;
            this.ListView1.View = View.Details;
            this.ListView1.DoubleClick += new System.EventHandler(this.ListView1_DoubleClick);
            // 
            // ColumnHeader1
            // 
            this.ColumnHeader1.Text = "Name";
            this.ColumnHeader1.Width = 161;
            // 
            // ColumnHeader2
            // 
            this.ColumnHeader2.Text = "Group";
            this.ColumnHeader2.Width = 150;
            // 
            // ColumnHeader3
            // 
            this.ColumnHeader3.Text = "Value";
            this.ColumnHeader3.Width = 143;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label7.Location = new Point(210, 11);
            this.label7.Name = "label7";
            this.label7.Size = new Size(75, 15);
            this.label7.TabIndex = 15;
            this.label7.Text = "Search Text:";
            // 
            // textBox5
            // 
            this.textBox5.BackColor = Color.White;
            this.textBox5.BorderStyle = BorderStyle.None;
            this.textBox5.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.textBox5.Location = new Point(17, 34);
            this.textBox5.Multiline = true;
            this.textBox5.Name = "textBox5";
            this.textBox5.Size = new Size(455, 22);
            this.textBox5.TabIndex = 14;
            this.textBox5.TextChanged += new System.EventHandler(this.textBox5_TextChanged);
            // 
            // searchTimer
            // 
            this.searchTimer.Interval = 500;
            // 
            // SimpleTagSelector
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(490, 405);
            this.Controls.Add(this.ListView1);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.textBox5);
            this.Name = "SimpleTagSelector";
            this.Text = "SimpleTagSelector";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
