using System.ComponentModel;
using System.Windows.Forms;

namespace AlveZa
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class FileSelectionForm : Form
    {
        // Form overrides dispose to clean up the component list.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer

        private IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            lvFiles = new ListView();
            ColumnHeader1 = new ColumnHeader();
            cmdSelectTheseFiles = new Button();
            ColumnHeader2 = new ColumnHeader();
            SuspendLayout();
            // 
            // lvFiles
            // 
            lvFiles.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvFiles.Columns.AddRange(new ColumnHeader[] { ColumnHeader1, ColumnHeader2 });
            lvFiles.FullRowSelect = true;
            lvFiles.Location = new System.Drawing.Point(0, 0);
            lvFiles.Name = "lvFiles";
            lvFiles.Size = new System.Drawing.Size(826, 262);
            lvFiles.TabIndex = 0;
            lvFiles.UseCompatibleStateImageBehavior = false;
            lvFiles.View = View.Details;
            // 
            // ColumnHeader1
            // 
            ColumnHeader1.Text = "Instance Date";
            ColumnHeader1.Width = 162;
            // 
            // cmdSelectTheseFiles
            // 
            cmdSelectTheseFiles.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            cmdSelectTheseFiles.Location = new System.Drawing.Point(668, 268);
            cmdSelectTheseFiles.Name = "cmdSelectTheseFiles";
            cmdSelectTheseFiles.Size = new System.Drawing.Size(158, 23);
            cmdSelectTheseFiles.TabIndex = 1;
            cmdSelectTheseFiles.Text = "Select These Files";
            cmdSelectTheseFiles.UseVisualStyleBackColor = true;
            // 
            // ColumnHeader2
            // 
            ColumnHeader2.Text = "File Name";
            ColumnHeader2.Width = 651;
            // 
            // frmFileSelection
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(827, 297);
            Controls.Add(cmdSelectTheseFiles);
            Controls.Add(lvFiles);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            Name = "FileSelectionForm";
            Text = "Select Files";
            ResumeLayout(false);
        }

        internal ListView lvFiles;
        internal ColumnHeader ColumnHeader1;
        private Button withEventsField_cmdSelectTheseFiles;

        internal Button cmdSelectTheseFiles
        {
            get
            {
                return withEventsField_cmdSelectTheseFiles;
            }

            set
            {
                if (withEventsField_cmdSelectTheseFiles != null)
                {
                    withEventsField_cmdSelectTheseFiles.Click -= cmdSelectTheseFiles_Click;
                }

                withEventsField_cmdSelectTheseFiles = value;
                if (withEventsField_cmdSelectTheseFiles != null)
                {
                    withEventsField_cmdSelectTheseFiles.Click += cmdSelectTheseFiles_Click;
                }
            }
        }

        internal ColumnHeader ColumnHeader2;
    }
}
