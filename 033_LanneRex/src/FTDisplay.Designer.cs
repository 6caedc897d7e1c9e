namespace LanneRex {
	partial class FTDisplay {
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}

			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			this.DataView = new System.Windows.Forms.ListView();
			this.Register = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
			this.Value = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
			this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.setAsDefaultToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.TxtEdit = new System.Windows.Forms.TextBox();
			this.contextMenuStrip1.SuspendLayout();
			this.SuspendLayout();
			// 
			// DataView
			// 
			this.DataView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.DataView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.Register,
            this.Value});
			this.DataView.ContextMenuStrip = this.contextMenuStrip1;
			this.DataView.Dock = System.Windows.Forms.DockStyle.Fill;
			this.DataView.FullRowSelect = true;
			this.DataView.Location = new System.Drawing.Point(0, 0);
			this.DataView.MultiSelect = false;
			this.DataView.Name = "DataView";
			this.DataView.Size = new System.Drawing.Size(412, 296);
			this.DataView.TabIndex = 0;
			this.DataView.UseCompatibleStateImageBehavior = false;
			this.DataView.View = System.Windows.Forms.View.Details;
			this.DataView.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.DataView_MouseDoubleClick);
			this.DataView.MouseDown += new System.Windows.Forms.MouseEventHandler(this.DataView_MouseDown);
			// 
			// Register
			// 
			this.Register.Text = "Register";
			this.Register.Width = 207;
			// 
			// Value
			// 
			this.Value.Text = "Value";
			this.Value.Width = 204;
			// 
			// contextMenuStrip1
			// 
			this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.setAsDefaultToolStripMenuItem});
			this.contextMenuStrip1.Name = "contextMenuStrip1";
			this.contextMenuStrip1.Size = new System.Drawing.Size(153, 48);
			// 
			// setAsDefaultToolStripMenuItem
			// 
			this.setAsDefaultToolStripMenuItem.Name = "setAsDefaultToolStripMenuItem";
			this.setAsDefaultToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
			this.setAsDefaultToolStripMenuItem.Text = "Set To Default";
			this.setAsDefaultToolStripMenuItem.Click += new System.EventHandler(this.setAsDefaultToolStripMenuItem_Click);
			// 
			// TxtEdit
			// 
			this.TxtEdit.Location = new System.Drawing.Point(427, 276);
			this.TxtEdit.Name = "TxtEdit";
			this.TxtEdit.Size = new System.Drawing.Size(100, 20);
			this.TxtEdit.TabIndex = 1;
			this.TxtEdit.KeyUp += new System.Windows.Forms.KeyEventHandler(this.TxtEdit_KeyUp);
			this.TxtEdit.Leave += new System.EventHandler(this.TxtEdit_Leave);
			// 
			// FTDisplay
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(412, 296);
			this.Controls.Add(this.TxtEdit);
			this.Controls.Add(this.DataView);
			this.Name = "FTDisplay";
			this.Text = "FTDisplay";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FTDisplay_FormClosing);
			this.Load += new System.EventHandler(this.FTDisplay_Load);
			this.contextMenuStrip1.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		private System.Windows.Forms.ListView DataView;
		private System.Windows.Forms.ColumnHeader Register;
		private System.Windows.Forms.ColumnHeader Value;
		private System.Windows.Forms.TextBox TxtEdit;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
		private System.Windows.Forms.ToolStripMenuItem setAsDefaultToolStripMenuItem;
	}
}
