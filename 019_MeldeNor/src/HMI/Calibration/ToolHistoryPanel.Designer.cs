namespace MeldeNor.HMI.Calibration
{
    partial class ToolHistoryPanel
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.ToolHistoryLabel = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.GraphPanel = new System.Windows.Forms.Panel();
            this.DataSizeSlider = new System.Windows.Forms.TrackBar();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.button1 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.DataSizeSlider)).BeginInit();
            this.SuspendLayout();
            // 
            // ToolHistoryLabel
            // 
            this.ToolHistoryLabel.Font = new System.Drawing.Font("Segoe UI", 19.8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ToolHistoryLabel.Location = new System.Drawing.Point(0, 0);
            this.ToolHistoryLabel.Name = "ToolHistoryLabel";
            this.ToolHistoryLabel.Size = new System.Drawing.Size(834, 53);
            this.ToolHistoryLabel.TabIndex = 0;
            this.ToolHistoryLabel.Text = "...";
            this.ToolHistoryLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // label1
            // 
            this.label1.Font = new System.Drawing.Font("Segoe UI", 19.8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = System.Drawing.SystemColors.WindowFrame;
            this.label1.Location = new System.Drawing.Point(0, 44);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(834, 42);
            this.label1.TabIndex = 1;
            this.label1.Text = "History";
            this.label1.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // GraphPanel
            // 
            this.GraphPanel.BackColor = System.Drawing.SystemColors.ButtonShadow;
            this.GraphPanel.Location = new System.Drawing.Point(20, 89);
            this.GraphPanel.Name = "GraphPanel";
            this.GraphPanel.Size = new System.Drawing.Size(805, 434);
            this.GraphPanel.TabIndex = 2;
            // 
            // DataSizeSlider
            // 
            this.DataSizeSlider.Location = new System.Drawing.Point(243, 607);
            this.DataSizeSlider.Maximum = 25;
            this.DataSizeSlider.Minimum = 5;
            this.DataSizeSlider.Name = "DataSizeSlider";
            this.DataSizeSlider.Size = new System.Drawing.Size(346, 56);
            this.DataSizeSlider.SmallChange = 5;
            this.DataSizeSlider.TabIndex = 3;
            this.DataSizeSlider.TickFrequency = 5;
            this.DataSizeSlider.Value = 10;
            this.DataSizeSlider.Scroll += new System.EventHandler(this.DataSizeSlider_Scroll);
            // 
            // label2
            // 
            this.label2.Font = new System.Drawing.Font("Segoe UI", 16F, System.Drawing.FontStyle.Bold);
            this.label2.Location = new System.Drawing.Point(243, 563);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(346, 41);
            this.label2.TabIndex = 4;
            this.label2.Text = "Records Loaded";
            this.label2.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(243, 642);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(383, 17);
            this.label3.TabIndex = 5;
            this.label3.Text = "  5                 10                15               20               25";
            // 
            // button1
            // 
            this.button1.Font = new System.Drawing.Font("Segoe UI", 10F);
            this.button1.Location = new System.Drawing.Point(674, 529);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(151, 35);
            this.button1.TabIndex = 6;
            this.button1.Text = "Save Image";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.SaveImageClick);
            // 
            // ToolHistoryPanel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ButtonShadow;
            this.Controls.Add(this.button1);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.DataSizeSlider);
            this.Controls.Add(this.GraphPanel);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.ToolHistoryLabel);
            this.Name = "ToolHistoryPanel";
            this.Size = new System.Drawing.Size(840, 730);
            ((System.ComponentModel.ISupportInitialize)(this.DataSizeSlider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TrackBar DataSizeSlider;
        private System.Windows.Forms.Panel GraphPanel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label ToolHistoryLabel;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Button button1;
    }
}
