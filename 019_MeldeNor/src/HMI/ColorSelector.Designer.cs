namespace MeldeNor.HMI
{
    partial class ColorSelector
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.FlowLayoutPanel flowPanel;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.TrackBar greenTracker;
        private System.Windows.Forms.TrackBar blueTracker;
        private System.Windows.Forms.TrackBar redTracker;
        private System.Windows.Forms.Panel ColorPanel;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.NumericUpDown blueValue;
        private System.Windows.Forms.NumericUpDown greenValue;
        private System.Windows.Forms.NumericUpDown redValue;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox hexBox;
        private System.Windows.Forms.GroupBox groupBox2;
        private MatteTile RENSANORPaletteTile;
        private MatteTile CustomPaletteTile;
        private MatteTile IndustrialPaletteTile;
        private MatteTile MaterialPaletteTile;
        private System.Windows.Forms.Panel DarkenPanel;
        private System.Windows.Forms.Panel LightenPanel;
        private System.Windows.Forms.Button button3;
        private System.Windows.Forms.Button button2;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.flowPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.blueTracker = new System.Windows.Forms.TrackBar();
            this.label1 = new System.Windows.Forms.Label();
            this.hexBox = new System.Windows.Forms.TextBox();
            this.blueValue = new System.Windows.Forms.NumericUpDown();
            this.greenValue = new System.Windows.Forms.NumericUpDown();
            this.redValue = new System.Windows.Forms.NumericUpDown();
            this.button1 = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.greenTracker = new System.Windows.Forms.TrackBar();
            this.redTracker = new System.Windows.Forms.TrackBar();
            this.ColorPanel = new System.Windows.Forms.Panel();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.CustomPaletteTile = new MeldeNor.HMI.MatteTile();
            this.IndustrialPaletteTile = new MeldeNor.HMI.MatteTile();
            this.MaterialPaletteTile = new MeldeNor.HMI.MatteTile();
            this.RENSANORPaletteTile = new MeldeNor.HMI.MatteTile();
            this.button2 = new System.Windows.Forms.Button();
            this.button3 = new System.Windows.Forms.Button();
            this.LightenPanel = new System.Windows.Forms.Panel();
            this.DarkenPanel = new System.Windows.Forms.Panel();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.blueTracker)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.blueValue)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.greenValue)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.redValue)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.greenTracker)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.redTracker)).BeginInit();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // flowPanel
            // 
            this.flowPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.flowPanel.AutoScroll = true;
            this.flowPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.flowPanel.BackColor = System.Drawing.SystemColors.ControlLight;
            this.flowPanel.Location = new System.Drawing.Point(0, 55);
            this.flowPanel.Name = "flowPanel";
            this.flowPanel.Padding = new System.Windows.Forms.Padding(1);
            this.flowPanel.Size = new System.Drawing.Size(928, 466);
            this.flowPanel.TabIndex = 0;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.DarkenPanel);
            this.groupBox1.Controls.Add(this.LightenPanel);
            this.groupBox1.Controls.Add(this.button3);
            this.groupBox1.Controls.Add(this.button2);
            this.groupBox1.Controls.Add(this.blueTracker);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.hexBox);
            this.groupBox1.Controls.Add(this.blueValue);
            this.groupBox1.Controls.Add(this.greenValue);
            this.groupBox1.Controls.Add(this.redValue);
            this.groupBox1.Controls.Add(this.button1);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.greenTracker);
            this.groupBox1.Controls.Add(this.redTracker);
            this.groupBox1.Controls.Add(this.ColorPanel);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.groupBox1.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox1.Location = new System.Drawing.Point(0, 527);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(928, 108);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Custom Color";
            // 
            // blueTracker
            // 
            this.blueTracker.LargeChange = 25;
            this.blueTracker.Location = new System.Drawing.Point(285, 77);
            this.blueTracker.Maximum = 255;
            this.blueTracker.Name = "blueTracker";
            this.blueTracker.Size = new System.Drawing.Size(210, 45);
            this.blueTracker.TabIndex = 5;
            this.blueTracker.TickFrequency = 15;
            this.blueTracker.Scroll += new System.EventHandler(this.tracker_Scroll);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(630, 81);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(35, 16);
            this.label1.TabIndex = 16;
            this.label1.Text = "Hex:";
            // 
            // hexBox
            // 
            this.hexBox.Location = new System.Drawing.Point(671, 79);
            this.hexBox.Name = "hexBox";
            this.hexBox.Size = new System.Drawing.Size(100, 22);
            this.hexBox.TabIndex = 14;
            this.hexBox.TextChanged += new System.EventHandler(this.hexBox_TextChanged);
            // 
            // blueValue
            // 
            this.blueValue.Location = new System.Drawing.Point(501, 77);
            this.blueValue.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.blueValue.Name = "blueValue";
            this.blueValue.Size = new System.Drawing.Size(120, 22);
            this.blueValue.TabIndex = 13;
            this.blueValue.ValueChanged += new System.EventHandler(this.textChanged);
            // 
            // greenValue
            // 
            this.greenValue.Location = new System.Drawing.Point(501, 45);
            this.greenValue.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.greenValue.Name = "greenValue";
            this.greenValue.Size = new System.Drawing.Size(120, 22);
            this.greenValue.TabIndex = 12;
            this.greenValue.ValueChanged += new System.EventHandler(this.textChanged);
            // 
            // redValue
            // 
            this.redValue.Location = new System.Drawing.Point(501, 13);
            this.redValue.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.redValue.Name = "redValue";
            this.redValue.Size = new System.Drawing.Size(120, 22);
            this.redValue.TabIndex = 11;
            this.redValue.ValueChanged += new System.EventHandler(this.textChanged);
            // 
            // button1
            // 
            this.button1.Location = new System.Drawing.Point(796, 42);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(98, 27);
            this.button1.TabIndex = 10;
            this.button1.Text = "Select";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(205, 49);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(83, 16);
            this.label4.TabIndex = 9;
            this.label4.Text = "Green Value:";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(213, 80);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(74, 16);
            this.label3.TabIndex = 8;
            this.label3.Text = "Blue Value:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(216, 17);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(71, 16);
            this.label2.TabIndex = 7;
            this.label2.Text = "Red Value:";
            // 
            // greenTracker
            // 
            this.greenTracker.LargeChange = 25;
            this.greenTracker.Location = new System.Drawing.Point(285, 45);
            this.greenTracker.Maximum = 255;
            this.greenTracker.Name = "greenTracker";
            this.greenTracker.Size = new System.Drawing.Size(210, 45);
            this.greenTracker.TabIndex = 6;
            this.greenTracker.TickFrequency = 15;
            this.greenTracker.Scroll += new System.EventHandler(this.tracker_Scroll);
            // 
            // redTracker
            // 
            this.redTracker.LargeChange = 25;
            this.redTracker.Location = new System.Drawing.Point(285, 11);
            this.redTracker.Maximum = 255;
            this.redTracker.Name = "redTracker";
            this.redTracker.Size = new System.Drawing.Size(210, 45);
            this.redTracker.TabIndex = 4;
            this.redTracker.TickFrequency = 15;
            this.redTracker.Scroll += new System.EventHandler(this.tracker_Scroll);
            // 
            // ColorPanel
            // 
            this.ColorPanel.Location = new System.Drawing.Point(5, 17);
            this.ColorPanel.Name = "ColorPanel";
            this.ColorPanel.Size = new System.Drawing.Size(200, 84);
            this.ColorPanel.TabIndex = 0;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.CustomPaletteTile);
            this.groupBox2.Controls.Add(this.IndustrialPaletteTile);
            this.groupBox2.Controls.Add(this.MaterialPaletteTile);
            this.groupBox2.Controls.Add(this.RENSANORPaletteTile);
            this.groupBox2.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBox2.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox2.Location = new System.Drawing.Point(0, 0);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(928, 55);
            this.groupBox2.TabIndex = 2;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Color Groups";
            // 
            // CustomPaletteTile
            // 
            this.CustomPaletteTile.InnerText = "Test";
            this.CustomPaletteTile.Location = new System.Drawing.Point(408, 14);
            this.CustomPaletteTile.Name = "CustomPaletteTile";
            this.CustomPaletteTile.OutlineColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.CustomPaletteTile.Size = new System.Drawing.Size(100, 35);
            this.CustomPaletteTile.TabIndex = 3;
            // 
            // IndustrialPaletteTile
            // 
            this.IndustrialPaletteTile.InnerText = "Test";
            this.IndustrialPaletteTile.Location = new System.Drawing.Point(302, 14);
            this.IndustrialPaletteTile.Name = "IndustrialPaletteTile";
            this.IndustrialPaletteTile.OutlineColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.IndustrialPaletteTile.Size = new System.Drawing.Size(100, 35);
            this.IndustrialPaletteTile.TabIndex = 2;
            // 
            // MaterialPaletteTile
            // 
            this.MaterialPaletteTile.InnerText = "Test";
            this.MaterialPaletteTile.Location = new System.Drawing.Point(196, 14);
            this.MaterialPaletteTile.Name = "MaterialPaletteTile";
            this.MaterialPaletteTile.OutlineColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.MaterialPaletteTile.Size = new System.Drawing.Size(100, 35);
            this.MaterialPaletteTile.TabIndex = 1;
            // 
            // RENSANORPaletteTile
            // 
            this.RENSANORPaletteTile.InnerText = "Test";
            this.RENSANORPaletteTile.Location = new System.Drawing.Point(90, 14);
            this.RENSANORPaletteTile.Name = "RENSANORPaletteTile";
            this.RENSANORPaletteTile.OutlineColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.RENSANORPaletteTile.Size = new System.Drawing.Size(100, 35);
            this.RENSANORPaletteTile.TabIndex = 0;
            // 
            // button2
            // 
            this.button2.Location = new System.Drawing.Point(671, 12);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(100, 27);
            this.button2.TabIndex = 17;
            this.button2.Text = "Lighten";
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new System.EventHandler(this.button2_Click);
            // 
            // button3
            // 
            this.button3.Location = new System.Drawing.Point(671, 45);
            this.button3.Name = "button3";
            this.button3.Size = new System.Drawing.Size(100, 27);
            this.button3.TabIndex = 18;
            this.button3.Text = "Darken";
            this.button3.UseVisualStyleBackColor = true;
            this.button3.Click += new System.EventHandler(this.button3_Click);
            // 
            // LightenPanel
            // 
            this.LightenPanel.Location = new System.Drawing.Point(628, 13);
            this.LightenPanel.Name = "LightenPanel";
            this.LightenPanel.Size = new System.Drawing.Size(36, 24);
            this.LightenPanel.TabIndex = 19;
            // 
            // DarkenPanel
            // 
            this.DarkenPanel.Location = new System.Drawing.Point(628, 47);
            this.DarkenPanel.Name = "DarkenPanel";
            this.DarkenPanel.Size = new System.Drawing.Size(36, 24);
            this.DarkenPanel.TabIndex = 20;
            // 
            // ColorSelector
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(928, 635);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.flowPanel);
            this.Controls.Add(this.groupBox2);
            this.Name = "ColorSelector";
            this.Text = "ColorSelector";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.blueTracker)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.blueValue)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.greenValue)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.redValue)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.greenTracker)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.redTracker)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
