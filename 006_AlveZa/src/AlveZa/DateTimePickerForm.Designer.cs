using System.ComponentModel;
using System.Windows.Forms;

namespace AlveZa
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class DateTimePickerForm : Form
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
            dtStart = new DateTimePicker();
            dtStop = new DateTimePicker();
            Label1 = new Label();
            Label2 = new Label();
            Label3 = new Label();
            Label4 = new Label();
            cmdLoad = new Button();
            SuspendLayout();
            // 
            // dtStart
            // 
            dtStart.Format = DateTimePickerFormat.Custom;
            dtStart.Location = new System.Drawing.Point(7, 50);
            dtStart.Name = "dtStart";
            dtStart.Size = new System.Drawing.Size(200, 20);
            dtStart.TabIndex = 0;
            // 
            // dtStop
            // 
            dtStop.Format = DateTimePickerFormat.Custom;
            dtStop.Location = new System.Drawing.Point(7, 102);
            dtStop.Name = "dtStop";
            dtStop.Size = new System.Drawing.Size(200, 20);
            dtStop.TabIndex = 1;
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(37, 34);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(141, 13);
            Label1.TabIndex = 2;
            Label1.Text = "Instances Starting at or After";
            // 
            // Label2
            // 
            Label2.AutoSize = true;
            Label2.Location = new System.Drawing.Point(23, 10);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(169, 13);
            Label2.TabIndex = 3;
            Label2.Text = "I am interested in seeing logs from:";
            // 
            // Label3
            // 
            Label3.AutoSize = true;
            Label3.Location = new System.Drawing.Point(95, 73);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(25, 13);
            Label3.TabIndex = 4;
            Label3.Text = "and";
            // 
            // Label4
            // 
            Label4.AutoSize = true;
            Label4.Location = new System.Drawing.Point(32, 86);
            Label4.Name = "Label4";
            Label4.Size = new System.Drawing.Size(150, 13);
            Label4.TabIndex = 5;
            Label4.Text = "Instances Starting at or Before";
            // 
            // cmdLoad
            // 
            cmdLoad.Location = new System.Drawing.Point(71, 134);
            cmdLoad.Name = "cmdLoad";
            cmdLoad.Size = new System.Drawing.Size(75, 23);
            cmdLoad.TabIndex = 6;
            cmdLoad.Text = "Load";
            cmdLoad.UseVisualStyleBackColor = true;
            // 
            // frmDateTimePicker
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(220, 169);
            Controls.Add(cmdLoad);
            Controls.Add(Label4);
            Controls.Add(Label3);
            Controls.Add(Label2);
            Controls.Add(Label1);
            Controls.Add(dtStop);
            Controls.Add(dtStart);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            Name = "DateTimePickerForm";
            Text = "Chose Date Ranges";
            ResumeLayout(false);
            PerformLayout();
        }

        internal DateTimePicker dtStart;
        internal DateTimePicker dtStop;
        internal Label Label1;
        internal Label Label2;
        internal Label Label3;
        internal Label Label4;
        private Button withEventsField_cmdLoad;

        internal Button cmdLoad
        {
            get
            {
                return withEventsField_cmdLoad;
            }

            set
            {
                if (withEventsField_cmdLoad != null)
                {
                    withEventsField_cmdLoad.Click -= cmdLoad_Click;
                }

                withEventsField_cmdLoad = value;
                if (withEventsField_cmdLoad != null)
                {
                    withEventsField_cmdLoad.Click += cmdLoad_Click;
                }
            }
        }
    }
}
