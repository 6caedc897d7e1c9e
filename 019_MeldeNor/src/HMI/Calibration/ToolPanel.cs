using AlveZa;
using AlveZa.Components;
using AlveZa.Components.Tags;
using AlveZa.Global;
using FontAwesome.Sharp;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace MeldeNor.HMI.Calibration
{
    /// <summary>
    /// Panel displaying information about a specific meter, with Calibrate and History buttons for their respective overlay screens
    /// Also contains current calibration information
    /// </summary>
    public partial class ToolPanel : UserControl
    {
        //text to prepend to their respective labels
        private const string KFactorPrependText = "K-Factor: ";
        private const string DatePrependText = "Date: ";

        private TagList TagList { get; set; }
        internal List<CalibrationRecord> CalibrationData { get; set; }
        protected internal ToolConfiguration ToolConfiguration { get; set; }

        /// <summary>
        /// Initializes a tool panel from configurations and calibration data passed
        /// Also attaches buttons to respective Action parameters so logic can run correctly
        /// </summary>
        /// <param name="toolConfiguration">Configuration with information about the tool</param>
        /// <param name="calibrationData">The full set of calibration records</param>
        /// <param name="showHistory">Action invoked to show history</param>
        /// <param name="showCalibration">Action invoked to show calibration</param>
        public ToolPanel(ToolConfiguration toolConfiguration, TagList tagList, List<CalibrationRecord> calibrationData, Action<ToolPanel> showHistory, Action<ToolPanel> showCalibration)
        {
            ToolConfiguration = toolConfiguration;
            InitializeComponent();

            // The first record is shown as the current calibration, so the list is expected
            // newest-first.
            CalibrationData = calibrationData;

            //wires up buttons to have correct handlers
            HistoryButton.Click += (_, __) => showHistory(this);
            // Both handlers pass this panel so the caller can read its configuration and records.
            CalibrateButton.Click += (_, __) => showCalibration(this);

            TagList = tagList;
            ToolNameLabel.Text = toolConfiguration.Description;

            // Null or empty data switches to a placeholder layout and returns early, so the
            // K-factor and date text are never set.
            if (CalibrationData is null || CalibrationData.Count == 0)
            {
                //if no records exist, configures a "no records yet" display with some text
                iconPictureBox1.Anchor = AnchorStyles.Top | AnchorStyles.Left;
                iconPictureBox1.Size = new System.Drawing.Size(96, 96);
                // Width is still the designer size here, so the icon is centred at x = (319 − 96)
                // / 2 = 111.
                iconPictureBox1.Location = new System.Drawing.Point((Width - 96) / 2, 56);
                iconPictureBox1.IconChar = IconChar.ClipboardList;
                iconPictureBox1.IconSize = 96;

                KfactorLabel.Font = new System.Drawing.Font("Segoe UI", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point);
                KfactorLabel.Text = "No Calibration Records Yet!";
                // Placed 8 px below the icon: 56 + 96 + 8 = 160.
                KfactorLabel.Location = new System.Drawing.Point(3, iconPictureBox1.Bottom + 8);

                LastCalibratedLabel.Visible = false;
                return;
            }

            //display newest kfactor object
            KfactorLabel.Text = KFactorPrependText + CalibrationData.First().KFactorNew.ToString("N2");


            //prepend most recent date
            LastCalibratedLabel.Text = DatePrependText + CalibrationData.First().Date.ToString("MM/dd/yyyy");
        }

    }
}
