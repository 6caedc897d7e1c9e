namespace LanneRex {
	partial class RegisterSpy {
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
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.Holding = new System.Windows.Forms.RadioButton();
			this.Coil = new System.Windows.Forms.RadioButton();
			this.Input = new System.Windows.Forms.RadioButton();
			this.Address = new System.Windows.Forms.TextBox();
			this.ValueButton = new System.Windows.Forms.Button();
			this.RegisterValue = new System.Windows.Forms.Label();
			this.FloatData = new System.Windows.Forms.CheckBox();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.Holding);
			this.groupBox1.Controls.Add(this.Coil);
			this.groupBox1.Controls.Add(this.Input);
			this.groupBox1.Location = new System.Drawing.Point(12, 12);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(108, 93);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Type";
			// 
			// Holding
			// 
			this.Holding.AutoSize = true;
			this.Holding.Location = new System.Drawing.Point(6, 65);
			this.Holding.Name = "Holding";
			this.Holding.Size = new System.Drawing.Size(64, 17);
			this.Holding.TabIndex = 2;
			this.Holding.TabStop = true;
			this.Holding.Text = "Register";
			this.Holding.UseVisualStyleBackColor = true;
			// 
			// Coil
			// 
			this.Coil.AutoSize = true;
			this.Coil.Location = new System.Drawing.Point(6, 42);
			this.Coil.Name = "Coil";
			this.Coil.Size = new System.Drawing.Size(42, 17);
			this.Coil.TabIndex = 1;
			this.Coil.TabStop = true;
			this.Coil.Text = "Coil";
			this.Coil.UseVisualStyleBackColor = true;
			// 
			// Input
			// 
			this.Input.AutoSize = true;
			this.Input.Enabled = false;
			this.Input.Location = new System.Drawing.Point(6, 19);
			this.Input.Name = "Input";
			this.Input.Size = new System.Drawing.Size(49, 17);
			this.Input.TabIndex = 0;
			this.Input.TabStop = true;
			this.Input.Text = "Input";
			this.Input.UseVisualStyleBackColor = true;
			// 
			// Address
			// 
			this.Address.Location = new System.Drawing.Point(12, 111);
			this.Address.Name = "Address";
			this.Address.Size = new System.Drawing.Size(108, 20);
			this.Address.TabIndex = 1;
			// 
			// ValueButton
			// 
			this.ValueButton.Location = new System.Drawing.Point(12, 137);
			this.ValueButton.Name = "ValueButton";
			this.ValueButton.Size = new System.Drawing.Size(108, 22);
			this.ValueButton.TabIndex = 2;
			this.ValueButton.Text = "Get Value";
			this.ValueButton.UseVisualStyleBackColor = true;
			this.ValueButton.Click += new System.EventHandler(this.ValueButton_Click);
			// 
			// RegisterValue
			// 
			this.RegisterValue.AutoSize = true;
			this.RegisterValue.Font = new System.Drawing.Font("Microsoft Sans Serif", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.RegisterValue.Location = new System.Drawing.Point(182, 46);
			this.RegisterValue.Name = "RegisterValue";
			this.RegisterValue.Size = new System.Drawing.Size(0, 25);
			this.RegisterValue.TabIndex = 3;
			// 
			// FloatData
			// 
			this.FloatData.AutoSize = true;
			this.FloatData.Location = new System.Drawing.Point(12, 163);
			this.FloatData.Name = "FloatData";
			this.FloatData.Size = new System.Drawing.Size(81, 17);
			this.FloatData.TabIndex = 4;
			this.FloatData.Text = "Float Data?";
			this.FloatData.UseVisualStyleBackColor = true;
			// 
			// RegisterSpy
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(420, 186);
			this.Controls.Add(this.FloatData);
			this.Controls.Add(this.RegisterValue);
			this.Controls.Add(this.ValueButton);
			this.Controls.Add(this.Address);
			this.Controls.Add(this.groupBox1);
			this.Name = "RegisterSpy";
			this.Text = "RegisterSpy";
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.RadioButton Holding;
		private System.Windows.Forms.RadioButton Coil;
		private System.Windows.Forms.RadioButton Input;
		private System.Windows.Forms.TextBox Address;
		private System.Windows.Forms.Button ValueButton;
		private System.Windows.Forms.Label RegisterValue;
		private System.Windows.Forms.CheckBox FloatData;
	}
}
