namespace MeldeNor.HMI.Calibration
{
    partial class ToolPanel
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
            this.iconPictureBox1 = new FontAwesome.Sharp.IconPictureBox();
            this.ToolNameLabel = new System.Windows.Forms.Label();
            this.KfactorLabel = new System.Windows.Forms.Label();
            this.LastCalibratedLabel = new System.Windows.Forms.Label();
            this.HistoryButton = new FontAwesome.Sharp.IconButton();
            this.CalibrateButton = new FontAwesome.Sharp.IconButton();
            ((System.ComponentModel.ISupportInitialize)(this.iconPictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // iconPictureBox1
            // 
            this.iconPictureBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.iconPictureBox1.BackColor = System.Drawing.Color.WhiteSmoke;
            this.iconPictureBox1.ForeColor = System.Drawing.Color.RoyalBlue;
            this.iconPictureBox1.IconChar = FontAwesome.Sharp.IconChar.ScrewdriverWrench;
            this.iconPictureBox1.IconColor = System.Drawing.Color.RoyalBlue;
            this.iconPictureBox1.IconFont = FontAwesome.Sharp.IconFont.Auto;
            this.iconPictureBox1.IconSize = 73;
            this.iconPictureBox1.Location = new System.Drawing.Point(123, 56);
            this.iconPictureBox1.Name = "iconPictureBox1";
            this.iconPictureBox1.Size = new System.Drawing.Size(89, 73);
            this.iconPictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.iconPictureBox1.TabIndex = 0;
            this.iconPictureBox1.TabStop = false;
            // 
            // ToolNameLabel
            // 
            this.ToolNameLabel.Font = new System.Drawing.Font("Segoe UI", 19.8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ToolNameLabel.ForeColor = System.Drawing.Color.Black;
            this.ToolNameLabel.Location = new System.Drawing.Point(3, 8);
            this.ToolNameLabel.Name = "ToolNameLabel";
            this.ToolNameLabel.Size = new System.Drawing.Size(313, 45);
            this.ToolNameLabel.TabIndex = 1;
            this.ToolNameLabel.Text = "Tool Name";
            this.ToolNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // KfactorLabel
            // 
            this.KfactorLabel.Font = new System.Drawing.Font("Segoe UI", 18F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.KfactorLabel.ForeColor = System.Drawing.Color.DimGray;
            this.KfactorLabel.Location = new System.Drawing.Point(3, 135);
            this.KfactorLabel.Name = "KfactorLabel";
            this.KfactorLabel.Size = new System.Drawing.Size(310, 40);
            this.KfactorLabel.TabIndex = 2;
            this.KfactorLabel.Text = "K-Factor:";
            this.KfactorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // LastCalibratedLabel
            // 
            this.LastCalibratedLabel.Font = new System.Drawing.Font("Segoe UI", 13.8F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LastCalibratedLabel.ForeColor = System.Drawing.Color.DimGray;
            this.LastCalibratedLabel.Location = new System.Drawing.Point(0, 184);
            this.LastCalibratedLabel.Name = "LastCalibratedLabel";
            this.LastCalibratedLabel.Size = new System.Drawing.Size(316, 29);
            this.LastCalibratedLabel.TabIndex = 5;
            this.LastCalibratedLabel.Text = "Date:";
            this.LastCalibratedLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // HistoryButton
            // 
            this.HistoryButton.BackColor = System.Drawing.Color.DimGray;
            this.HistoryButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.HistoryButton.Font = new System.Drawing.Font("Segoe UI", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.HistoryButton.ForeColor = System.Drawing.Color.White;
            this.HistoryButton.IconChar = FontAwesome.Sharp.IconChar.Book;
            this.HistoryButton.IconColor = System.Drawing.Color.White;
            this.HistoryButton.IconFont = FontAwesome.Sharp.IconFont.Auto;
            this.HistoryButton.IconSize = 24;
            this.HistoryButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.HistoryButton.Location = new System.Drawing.Point(6, 220);
            this.HistoryButton.Margin = new System.Windows.Forms.Padding(0);
            this.HistoryButton.Name = "HistoryButton";
            this.HistoryButton.Size = new System.Drawing.Size(153, 40);
            this.HistoryButton.TabIndex = 7;
            this.HistoryButton.Text = "History";
            this.HistoryButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.HistoryButton.UseVisualStyleBackColor = false;
            // 
            // CalibrateButton
            // 
            this.CalibrateButton.BackColor = System.Drawing.Color.RoyalBlue;
            this.CalibrateButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.CalibrateButton.Font = new System.Drawing.Font("Segoe UI", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CalibrateButton.ForeColor = System.Drawing.Color.White;
            this.CalibrateButton.IconChar = FontAwesome.Sharp.IconChar.WandMagicSparkles;
            this.CalibrateButton.IconColor = System.Drawing.Color.White;
            this.CalibrateButton.IconFont = FontAwesome.Sharp.IconFont.Auto;
            this.CalibrateButton.IconSize = 24;
            this.CalibrateButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.CalibrateButton.Location = new System.Drawing.Point(167, 220);
            this.CalibrateButton.Margin = new System.Windows.Forms.Padding(0);
            this.CalibrateButton.Name = "CalibrateButton";
            this.CalibrateButton.Size = new System.Drawing.Size(146, 40);
            this.CalibrateButton.TabIndex = 8;
            this.CalibrateButton.Text = "Calibrate";
            this.CalibrateButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.CalibrateButton.UseVisualStyleBackColor = false;
            // 
            // ToolPanel
            // 
            this.BackColor = System.Drawing.Color.WhiteSmoke;
            this.Controls.Add(this.CalibrateButton);
            this.Controls.Add(this.HistoryButton);
            this.Controls.Add(this.LastCalibratedLabel);
            this.Controls.Add(this.KfactorLabel);
            this.Controls.Add(this.ToolNameLabel);
            this.Controls.Add(this.iconPictureBox1);
            this.Name = "ToolPanel";
            this.Size = new System.Drawing.Size(319, 282);
            ((System.ComponentModel.ISupportInitialize)(this.iconPictureBox1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private FontAwesome.Sharp.IconPictureBox iconPictureBox1;
        private System.Windows.Forms.Label ToolNameLabel;
        private System.Windows.Forms.Label KfactorLabel;
        private System.Windows.Forms.Label LastCalibratedLabel;
        private FontAwesome.Sharp.IconButton HistoryButton;
        private FontAwesome.Sharp.IconButton CalibrateButton;
    }
}
