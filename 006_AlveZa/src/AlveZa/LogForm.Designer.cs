using System;
using System.Windows.Forms;

namespace AlveZa
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class LogForm : Form
    {
        internal ColumnHeader ColumnHeader1;
        internal ColumnHeader ColumnHeader2;
        internal ColumnHeader ColumnHeader3;
        internal Label Label1;
        internal TextBox txtMSG;
        internal TextBox txtERR;
        internal Label Label2;
        internal TextBox txtTrace;
        internal Label Label3;
        internal ContextMenuStrip mnuPopUp;
        internal ToolStripMenuItem mnuFilterSubsequent;
        internal ToolStripSeparator ToolStripSeparator1;
        internal ListView lvLog;
        internal ToolStripMenuItem mnuFilterAll;
        internal ToolStripMenuItem mnuFilterPrevious;
        internal ToolStripMenuItem mnuUnHighlight;
        internal ToolStripMenuItem mnuMarkThis;
        internal ToolStripMenuItem mnuMarkAll;
        internal ToolStripMenuItem mnuFilterThis;
        private System.ComponentModel.IContainer components;
        private ToolTip toolTip1;
        private Button button1;
        private Button button2;
        private TextBox SearchText;
        internal Button cmdRefresh;
        internal ToolStripMenuItem mnuFilterOptions;
        internal ToolStripMenuItem mnuClearAllFilter;
        internal ToolStripMenuItem mnuClearSpecificFilter;
        internal ToolStripMenuItem mnuFilteredTypes;
        internal ToolStripMenuItem mnuMarks;
        internal ToolStripMenuItem mnuClearAllMarks;
        internal ToolStripMenuItem mnuClearSpecificItems;
        internal ToolStripMenuItem mnuHighlightedTypes;
        internal ToolStripMenuItem mnuSavedLogs;
        internal ToolStripMenuItem mnuLoadThisInstance;
        internal ToolStripMenuItem mnuLoadAllInstances;
        internal ToolStripMenuItem mnuDates;
        internal ToolStripMenuItem mnuThisWeek;
        internal ToolStripMenuItem mnuThisMonth;
        internal ToolStripMenuItem mnuThisQuarter;
        internal ToolStripMenuItem mnuThisYear;
        internal ToolStripMenuItem mnuInfinity;
        internal ToolStripMenuItem mnuDateRange;
        public void DisplayForm(Log log)
        {
            localLog = log;
            sLogPath = log.LogPath;
            Show();
        }

        public LogForm()
        {
            Load += frmLog_Load;
            InitializeComponent();
        }

        //Form overrides dispose to clean up the component list.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            var ListViewItem1 = new ListViewItem("All");
            var ListViewItem2 = new ListViewItem("Trace");
            var ListViewItem3 = new ListViewItem("Debug");
            var ListViewItem4 = new ListViewItem("Info");
            var ListViewItem5 = new ListViewItem("Error");
            var ListViewItem6 = new ListViewItem("Fatal");
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(LogForm));
            lvLog = new ListView();
            ColumnHeader2 = new ColumnHeader();
            ColumnHeader1 = new ColumnHeader();
            ColumnHeader3 = new ColumnHeader();
            Label1 = new Label();
            txtMSG = new TextBox();
            txtERR = new TextBox();
            Label2 = new Label();
            txtTrace = new TextBox();
            Label3 = new Label();
            mnuPopUp = new ContextMenuStrip(components);
            mnuFilterAll = new ToolStripMenuItem();
            mnuFilterThis = new ToolStripMenuItem();
            mnuFilterPrevious = new ToolStripMenuItem();
            mnuFilterSubsequent = new ToolStripMenuItem();
            toolStripSeparator2 = new ToolStripSeparator();
            mnuMarkAll = new ToolStripMenuItem();
            mnuUnHighlight = new ToolStripMenuItem();
            mnuMarkThis = new ToolStripMenuItem();
            ToolStripSeparator1 = new ToolStripSeparator();
            emailThisEntryToolStripMenuItem = new ToolStripMenuItem();
            toolTip1 = new ToolTip(components);
            button1 = new Button();
            button2 = new Button();
            SearchText = new TextBox();
            cmdRefresh = new Button();
            mnuFilterOptions = new ToolStripMenuItem();
            mnuClearAllFilter = new ToolStripMenuItem();
            mnuClearSpecificFilter = new ToolStripMenuItem();
            mnuFilteredTypes = new ToolStripMenuItem();
            mnuMarks = new ToolStripMenuItem();
            mnuClearAllMarks = new ToolStripMenuItem();
            mnuClearSpecificItems = new ToolStripMenuItem();
            mnuHighlightedTypes = new ToolStripMenuItem();
            mnuSavedLogs = new ToolStripMenuItem();
            mnuLoadThisInstance = new ToolStripMenuItem();
            mnuLoadAllInstances = new ToolStripMenuItem();
            mnuDates = new ToolStripMenuItem();
            mnuThisWeek = new ToolStripMenuItem();
            mnuThisMonth = new ToolStripMenuItem();
            mnuThisQuarter = new ToolStripMenuItem();
            mnuThisYear = new ToolStripMenuItem();
            mnuInfinity = new ToolStripMenuItem();
            mnuDateRange = new ToolStripMenuItem();
            mnuMain = new MenuStrip();
            cleanLogsToolStripMenuItem = new ToolStripMenuItem();
            daysToolStripMenuItem = new ToolStripMenuItem();
            daysToolStripMenuItem1 = new ToolStripMenuItem();
            allLogsToolStripMenuItem = new ToolStripMenuItem();
            listView1 = new ListView();
            columnHeader4 = new ColumnHeader();
            mnuPopUp.SuspendLayout();
            mnuMain.SuspendLayout();
            SuspendLayout();
            // 
            // lvLog
            // 
            lvLog.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvLog.Columns.AddRange(new ColumnHeader[] { ColumnHeader2, ColumnHeader1, ColumnHeader3 });
            lvLog.FullRowSelect = true;
            lvLog.Location = new System.Drawing.Point(200, 26);
            lvLog.Name = "lvLog";
            lvLog.Size = new System.Drawing.Size(1156, 320);
            lvLog.TabIndex = 0;
            lvLog.UseCompatibleStateImageBehavior = false;
            lvLog.View = View.Details;

            lvLog.SelectedIndexChanged += lvLog_SelectedIndexChanged;
            lvLog.MouseClick += lvLog_MouseClick;
            // 
            // ColumnHeader2
            // 
            ColumnHeader2.Text = "Type";
            ColumnHeader2.Width = 220;
            // 
            // ColumnHeader1
            // 
            ColumnHeader1.Text = "Message";
            ColumnHeader1.Width = 733;
            // 
            // ColumnHeader3
            // 
            ColumnHeader3.Text = "Event Date";
            ColumnHeader3.Width = 199;
            // 
            // Label1
            // 
            Label1.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(12, 349);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(50, 13);
            Label1.TabIndex = 2;
            Label1.Text = "Message";
            // 
            // txtMSG
            // 
            txtMSG.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            txtMSG.Location = new System.Drawing.Point(12, 371);
            txtMSG.Multiline = true;
            txtMSG.Name = "txtMSG";
            txtMSG.ScrollBars = ScrollBars.Vertical;
            txtMSG.Size = new System.Drawing.Size(363, 136);
            txtMSG.TabIndex = 3;
            // 
            // txtERR
            // 
            txtERR.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            txtERR.Location = new System.Drawing.Point(381, 370);
            txtERR.Multiline = true;
            txtERR.Name = "txtERR";
            txtERR.ScrollBars = ScrollBars.Vertical;
            txtERR.Size = new System.Drawing.Size(354, 136);
            txtERR.TabIndex = 5;
            // 
            // Label2
            // 
            Label2.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            Label2.AutoSize = true;
            Label2.Location = new System.Drawing.Point(382, 349);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(75, 13);
            Label2.TabIndex = 4;
            Label2.Text = "Error Message";
            // 
            // txtTrace
            // 
            txtTrace.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            txtTrace.Location = new System.Drawing.Point(741, 370);
            txtTrace.Multiline = true;
            txtTrace.Name = "txtTrace";
            txtTrace.ScrollBars = ScrollBars.Vertical;
            txtTrace.Size = new System.Drawing.Size(615, 136);
            txtTrace.TabIndex = 7;
            // 
            // Label3
            // 
            Label3.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            Label3.AutoSize = true;
            Label3.Location = new System.Drawing.Point(738, 349);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(66, 13);
            Label3.TabIndex = 6;
            Label3.Text = "Stack Trace";
            // 
            // mnuPopUp
            // 
            mnuPopUp.Items.AddRange(new ToolStripItem[] { mnuFilterAll, mnuFilterThis, mnuFilterPrevious, mnuFilterSubsequent, toolStripSeparator2, mnuMarkAll, mnuUnHighlight, mnuMarkThis, ToolStripSeparator1, emailThisEntryToolStripMenuItem });
            mnuPopUp.Name = "mnuPopUp";
            mnuPopUp.Size = new System.Drawing.Size(180, 192);
            // 
            // mnuFilterAll
            // 
            mnuFilterAll.Name = "mnuFilterAll";
            mnuFilterAll.Size = new System.Drawing.Size(179, 22);
            mnuFilterAll.Text = "Filter All";
            mnuFilterAll.Click += mnuFilterAll_Click;


            // 
            // mnuFilterThis
            // 
            mnuFilterThis.Name = "mnuFilterThis";
            mnuFilterThis.Size = new System.Drawing.Size(179, 22);
            mnuFilterThis.Text = "Filter this Entry";
            mnuFilterThis.Click += mnuFilterThis_Click;

            // 
            // mnuFilterPrevious
            // 
            mnuFilterPrevious.Name = "mnuFilterPrevious";
            mnuFilterPrevious.Size = new System.Drawing.Size(179, 22);
            mnuFilterPrevious.Text = "Filter Previous";
            mnuFilterPrevious.Click += mnuFilterPrevious_Click;
            // 
            // mnuFilterSubsequent
            // 
            mnuFilterSubsequent.Name = "mnuFilterSubsequent";
            mnuFilterSubsequent.Size = new System.Drawing.Size(179, 22);
            mnuFilterSubsequent.Text = "Filter Subsequent";
            // 
            // toolStripSeparator2
            // 
            toolStripSeparator2.Name = "toolStripSeparator2";
            toolStripSeparator2.Size = new System.Drawing.Size(176, 6);
            // 
            // mnuMarkAll
            // 
            mnuMarkAll.Name = "mnuMarkAll";
            mnuMarkAll.Size = new System.Drawing.Size(179, 22);
            mnuMarkAll.Text = "Highlight All";
            mnuMarkAll.Click += mnuMarkAll_Click;

            // 
            // mnuUnHighlight
            // 
            mnuUnHighlight.Name = "mnuUnHighlight";
            mnuUnHighlight.Size = new System.Drawing.Size(179, 22);
            mnuUnHighlight.Text = "Un-Highlight";
            mnuUnHighlight.Click += mnuUnHighlight_Click;

            // 
            // mnuMarkThis
            // 
            mnuMarkThis.Name = "mnuMarkThis";
            mnuMarkThis.Size = new System.Drawing.Size(179, 22);
            mnuMarkThis.Text = "Highlight This Entry";
            mnuMarkThis.Click += mnuMarkThis_Click;

            // 
            // ToolStripSeparator1
            // 
            ToolStripSeparator1.Name = "ToolStripSeparator1";
            ToolStripSeparator1.Size = new System.Drawing.Size(176, 6);
            // 
            // emailThisEntryToolStripMenuItem
            // 
            emailThisEntryToolStripMenuItem.Name = "emailThisEntryToolStripMenuItem";
            emailThisEntryToolStripMenuItem.Size = new System.Drawing.Size(179, 22);
            emailThisEntryToolStripMenuItem.Text = "Send In Outlook";
            emailThisEntryToolStripMenuItem.Visible = false;
            emailThisEntryToolStripMenuItem.Click += emailThisEntryToolStripMenuItem_Click;
            // 
            // toolTip1
            // 
            toolTip1.Active = false;
            toolTip1.AutoPopDelay = 5000;
            toolTip1.InitialDelay = 300;
            toolTip1.IsBalloon = true;
            toolTip1.ReshowDelay = 100;
            toolTip1.ToolTipIcon = ToolTipIcon.Info;
            // 
            // button1
            // 
            button1.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            button1.FlatStyle = FlatStyle.Popup;
            button1.Location = new System.Drawing.Point(1110, 1);
            button1.Name = "button1";
            button1.Size = new System.Drawing.Size(128, 23);
            button1.TabIndex = 10;
            button1.Text = "Search";
            button1.UseVisualStyleBackColor = true;
            button1.Click += button1_Click;

            // 
            // button2
            // 
            button2.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            button2.FlatAppearance.BorderSize = 0;
            button2.FlatStyle = FlatStyle.Popup;
            button2.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            button2.ForeColor = System.Drawing.Color.OrangeRed;
            button2.Location = new System.Drawing.Point(1091, 1);
            button2.Name = "button2";
            button2.Size = new System.Drawing.Size(18, 23);
            button2.TabIndex = 11;
            button2.TabStop = false;
            button2.Text = "X";
            button2.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            button2.UseCompatibleTextRendering = true;
            button2.UseVisualStyleBackColor = true;
            button2.Click += button2_Click;
            // 
            // SearchText
            // 
            SearchText.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right);
            SearchText.BackColor = System.Drawing.SystemColors.Window;
            SearchText.BorderStyle = BorderStyle.None;
            SearchText.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            SearchText.Location = new System.Drawing.Point(639, 1);
            SearchText.Multiline = true;
            SearchText.Name = "SearchText";
            SearchText.Size = new System.Drawing.Size(449, 22);
            SearchText.TabIndex = 12;
            // 
            // cmdRefresh
            // 
            cmdRefresh.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            cmdRefresh.FlatStyle = FlatStyle.Popup;
            cmdRefresh.Location = new System.Drawing.Point(1240, 1);
            cmdRefresh.Name = "cmdRefresh";
            cmdRefresh.Size = new System.Drawing.Size(116, 23);
            cmdRefresh.TabIndex = 1;
            cmdRefresh.Text = "Refresh";
            cmdRefresh.UseVisualStyleBackColor = true;
            cmdRefresh.Click += cmdRefresh_Click;

            // 
            // mnuFilterOptions
            // 
            mnuFilterOptions.DropDownItems.AddRange(new ToolStripItem[] { mnuClearAllFilter, mnuClearSpecificFilter, mnuFilteredTypes });
            mnuFilterOptions.Name = "mnuFilterOptions";
            mnuFilterOptions.Size = new System.Drawing.Size(45, 20);
            mnuFilterOptions.Text = "Filter";
            // 
            // mnuClearAllFilter
            // 
            mnuClearAllFilter.Name = "mnuClearAllFilter";
            mnuClearAllFilter.Size = new System.Drawing.Size(177, 22);
            mnuClearAllFilter.Text = "Clear All";
            mnuClearAllFilter.Click += mnuClearAllFilter_Click;
            // 
            // mnuClearSpecificFilter
            // 
            mnuClearSpecificFilter.Name = "mnuClearSpecificFilter";
            mnuClearSpecificFilter.Size = new System.Drawing.Size(177, 22);
            mnuClearSpecificFilter.Text = "Clear Specific Items";
            mnuClearSpecificFilter.Click += mnuClearSpecificFilter_Click;
            // 
            // mnuFilteredTypes
            // 
            mnuFilteredTypes.Name = "mnuFilteredTypes";
            mnuFilteredTypes.Size = new System.Drawing.Size(177, 22);
            mnuFilteredTypes.Text = "Filtered Types";
            // 
            // mnuMarks
            // 
            mnuMarks.DropDownItems.AddRange(new ToolStripItem[] { mnuClearAllMarks, mnuClearSpecificItems, mnuHighlightedTypes });
            mnuMarks.Name = "mnuMarks";
            mnuMarks.Size = new System.Drawing.Size(74, 20);
            mnuMarks.Text = "Highlights";
            // 
            // mnuClearAllMarks
            // 
            mnuClearAllMarks.Name = "mnuClearAllMarks";
            mnuClearAllMarks.Size = new System.Drawing.Size(180, 22);
            mnuClearAllMarks.Text = "Clear All";
            mnuClearAllMarks.Click += mnuClearAllMarks_Click;
            // 
            // mnuClearSpecificItems
            // 
            mnuClearSpecificItems.Name = "mnuClearSpecificItems";
            mnuClearSpecificItems.Size = new System.Drawing.Size(180, 22);
            mnuClearSpecificItems.Text = "Clear Specific Items";
            mnuClearSpecificItems.Click += mnuClearSpecificItems_Click;
            // 
            // mnuHighlightedTypes
            // 
            mnuHighlightedTypes.Name = "mnuHighlightedTypes";
            mnuHighlightedTypes.Size = new System.Drawing.Size(180, 22);
            mnuHighlightedTypes.Text = "Highlighted Types";
            // 
            // mnuSavedLogs
            // 
            mnuSavedLogs.DropDownItems.AddRange(new ToolStripItem[] { mnuLoadThisInstance, mnuLoadAllInstances, mnuDates, mnuDateRange });
            mnuSavedLogs.Name = "mnuSavedLogs";
            mnuSavedLogs.Size = new System.Drawing.Size(78, 20);
            mnuSavedLogs.Text = "Saved Logs";
            // 
            // mnuLoadThisInstance
            // 
            mnuLoadThisInstance.Name = "mnuLoadThisInstance";
            mnuLoadThisInstance.Size = new System.Drawing.Size(216, 22);
            mnuLoadThisInstance.Text = "Load This Instance";
            mnuLoadThisInstance.Click += mnuLoadThisInstance_Click;
            // 
            // mnuLoadAllInstances
            // 
            mnuLoadAllInstances.Name = "mnuLoadAllInstances";
            mnuLoadAllInstances.Size = new System.Drawing.Size(216, 22);
            mnuLoadAllInstances.Text = "Show All Intances and Files";
            mnuLoadAllInstances.Click += mnuLoadAllInstances_Click;
            // 
            // mnuDates
            // 
            mnuDates.DropDownItems.AddRange(new ToolStripItem[] { mnuThisWeek, mnuThisMonth, mnuThisQuarter, mnuThisYear, mnuInfinity });
            mnuDates.Name = "mnuDates";
            mnuDates.Size = new System.Drawing.Size(216, 22);
            mnuDates.Text = "Instance Dates";
            // 
            // mnuThisWeek
            // 
            mnuThisWeek.Name = "mnuThisWeek";
            mnuThisWeek.Size = new System.Drawing.Size(139, 22);
            mnuThisWeek.Text = "This Week";
            // 
            // mnuThisMonth
            // 
            mnuThisMonth.Name = "mnuThisMonth";
            mnuThisMonth.Size = new System.Drawing.Size(139, 22);
            mnuThisMonth.Text = "This Month";
            // 
            // mnuThisQuarter
            // 
            mnuThisQuarter.Name = "mnuThisQuarter";
            mnuThisQuarter.Size = new System.Drawing.Size(139, 22);
            mnuThisQuarter.Text = "This Quarter";
            // 
            // mnuThisYear
            // 
            mnuThisYear.Name = "mnuThisYear";
            mnuThisYear.Size = new System.Drawing.Size(139, 22);
            mnuThisYear.Text = "This Year";
            // 
            // mnuInfinity
            // 
            mnuInfinity.Name = "mnuInfinity";
            mnuInfinity.Size = new System.Drawing.Size(139, 22);
            mnuInfinity.Text = "∞";
            // 
            // mnuDateRange
            // 
            mnuDateRange.Name = "mnuDateRange";
            mnuDateRange.Size = new System.Drawing.Size(216, 22);
            mnuDateRange.Text = "Enter Date Range";
            mnuDateRange.Click += mnuDateRange_Click;
            // 
            // mnuMain
            // 
            mnuMain.AllowMerge = false;
            mnuMain.Items.AddRange(new ToolStripItem[] { mnuFilterOptions, mnuMarks, mnuSavedLogs, cleanLogsToolStripMenuItem });
            mnuMain.Location = new System.Drawing.Point(0, 0);
            mnuMain.Name = "mnuMain";
            mnuMain.Size = new System.Drawing.Size(1358, 24);
            mnuMain.TabIndex = 8;
            // 
            // cleanLogsToolStripMenuItem
            // 
            cleanLogsToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { daysToolStripMenuItem, daysToolStripMenuItem1, allLogsToolStripMenuItem });
            cleanLogsToolStripMenuItem.Name = "cleanLogsToolStripMenuItem";
            cleanLogsToolStripMenuItem.Size = new System.Drawing.Size(80, 20);
            cleanLogsToolStripMenuItem.Text = "Delete Logs";
            // 
            // daysToolStripMenuItem
            // 
            daysToolStripMenuItem.Name = "daysToolStripMenuItem";
            daysToolStripMenuItem.Size = new System.Drawing.Size(113, 22);
            daysToolStripMenuItem.Text = "30 days";
            daysToolStripMenuItem.Click += daysToolStripMenuItem_Click;
            // 
            // daysToolStripMenuItem1
            // 
            daysToolStripMenuItem1.Name = "daysToolStripMenuItem1";
            daysToolStripMenuItem1.Size = new System.Drawing.Size(113, 22);
            daysToolStripMenuItem1.Text = "90 days";
            daysToolStripMenuItem1.Click += daysToolStripMenuItem1_Click;
            // 
            // allLogsToolStripMenuItem
            // 
            allLogsToolStripMenuItem.Name = "allLogsToolStripMenuItem";
            allLogsToolStripMenuItem.Size = new System.Drawing.Size(113, 22);
            allLogsToolStripMenuItem.Text = "All logs";
            allLogsToolStripMenuItem.Click += allLogsToolStripMenuItem_Click;
            // 
            // listView1
            // 
            listView1.Columns.AddRange(new ColumnHeader[] { columnHeader4 });
            listView1.Items.AddRange(new ListViewItem[] { ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6 });
            listView1.Location = new System.Drawing.Point(17, 26);
            listView1.Name = "listView1";
            listView1.Size = new System.Drawing.Size(177, 320);
            listView1.TabIndex = 13;
            listView1.UseCompatibleStateImageBehavior = false;
            listView1.View = View.Details;
            listView1.SelectedIndexChanged += listView1_SelectedIndexChanged;
            // 
            // columnHeader4
            // 
            columnHeader4.Text = "Message Severity";
            columnHeader4.Width = 173;
            // 
            // LogForm
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(1358, 519);
            Controls.Add(listView1);
            Controls.Add(cmdRefresh);
            Controls.Add(SearchText);
            Controls.Add(button2);
            Controls.Add(button1);
            Controls.Add(mnuMain);
            Controls.Add(txtTrace);
            Controls.Add(Label3);
            Controls.Add(txtERR);
            Controls.Add(Label2);
            Controls.Add(txtMSG);
            Controls.Add(Label1);
            Controls.Add(lvLog);
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            MainMenuStrip = mnuMain;
            Name = "LogForm";
            Text = "Log Items";
            mnuPopUp.ResumeLayout(false);
            mnuMain.ResumeLayout(false);
            mnuMain.PerformLayout();
            ResumeLayout(false);
            PerformLayout();

        }

        #region VSConversionv9
        internal MenuStrip mnuMain;
        internal ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem emailThisEntryToolStripMenuItem;
        private ToolStripMenuItem cleanLogsToolStripMenuItem;
        private ToolStripMenuItem daysToolStripMenuItem;
        private ToolStripMenuItem daysToolStripMenuItem1;
        private ToolStripMenuItem allLogsToolStripMenuItem;
        private ListView listView1;
        private ColumnHeader columnHeader4;
        #endregion
    }
}
