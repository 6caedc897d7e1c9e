using System.Drawing;
using System.Windows.Forms;

namespace MeldeNor.Engine.ManualOperation
{
    partial class SimpleTagSelector
    {
        private System.ComponentModel.IContainer components;
        internal ListView tagView;
        internal ColumnHeader ColumnHeader1;
        internal ColumnHeader ColumnHeader2;
        internal ColumnHeader ColumnHeader3;
        internal Label label7;
        internal TextBox searchBox;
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
            this.tagView = new ListView();
            this.ColumnHeader1 = new ColumnHeader();
            this.ColumnHeader2 = new ColumnHeader();
            this.ColumnHeader3 = new ColumnHeader();
            this.label7 = new Label();
            this.searchBox = new TextBox();
            this.searchTimer = new Timer(this.components);
            this.SuspendLayout();
            // 
            // tagView
            // 
            this.tagView.BackColor = Color.White;
            this.tagView.BorderStyle = BorderStyle.None;
            this.tagView.Columns.AddRange(new ColumnHeader[] {
            this.ColumnHeader1,
            this.ColumnHeader2,
            this.ColumnHeader3});
            this.tagView.FullRowSelect = true;
            this.tagView.Location = new Point(17, 69);
            this.tagView.Name = "tagView";
            this.tagView.Size = new Size(455, 320);
            this.tagView.TabIndex = 16;
            this.tagView.UseCompatibleStateImageBehavior = false;
            this.tagView.View = View.Details;
            this.tagView.DoubleClick += new System.EventHandler(this.tagView_DoubleClick);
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
            // searchBox
            // 
            this.searchBox.BackColor = Color.White;
            this.searchBox.BorderStyle = BorderStyle.None;
            this.searchBox.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.searchBox.Location = new Point(17, 34);
            this.searchBox.Multiline = true;
            this.searchBox.Name = "searchBox";
            this.searchBox.Size = new Size(455, 22);
            this.searchBox.TabIndex = 14;
            this.searchBox.TextChanged += new System.EventHandler(this.searchBox_TextChanged);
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
            this.Controls.Add(this.tagView);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.searchBox);
            this.Name = "SimpleTagSelector";
            this.Text = "SimpleTagSelector";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
