using AlveZa;
using AlveZa.Components.Tags;
using LiveCharts;
using LiveCharts.Wpf;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using AxisSeparator = LiveCharts.Wpf.Separator;
using DatesSeparator = LiveCharts.Wpf.Separator;
using Color = System.Drawing.Color;

using SaveFileDialog = System.Windows.Forms.SaveFileDialog;
using DialogResult = System.Windows.Forms.DialogResult;
using Image = System.Drawing.Image;

namespace MeldeNor.HMI.Calibration
{
    //References: header for Live Charts https://lvcharts.net/App/examples/v1/wf/CartesianLine

    /// <summary>
    /// Panel displaying the full history of a meter's calibration
    /// </summary>
    public partial class ToolHistoryPanel : UserControl
    {
        /// <summary>
        /// Full record set as supplied. Every slider change rebuilds the chart from it, enumerating
        /// it again.
        /// </summary>
        private IEnumerable<CalibrationRecord> CalibrationRecords { get; set; }
        private LiveCharts.WinForms.CartesianChart CartesianChart { get; set; }
        private TagList TagList { get; set; }

        //default amount of data visible
        private int dataSize = 10;

        /// <summary>
        /// Builds only the designer layout. No records are stored and no chart is created.
        /// </summary>
        public ToolHistoryPanel()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a panel, generating a graph from the supplied calibration data
        /// </summary>
        /// <param name="toolConfiguration">Configuration with information about the tool</param>
        /// <param name="allCalibrationRecords">The full set of calibration records</param>
        public ToolHistoryPanel(ToolConfiguration toolConfiguration, TagList tagList, IEnumerable<CalibrationRecord> allCalibrationRecords)
        {
            InitializeComponent();

            TagList = tagList;
            ToolHistoryLabel.Text = toolConfiguration.Description;

            // Stores the full set first so later slider changes can rebuild from it.
            CreateChartFromRecords(CalibrationRecords = allCalibrationRecords);
        }

        // Displays a chart using the set of data provided
        private void CreateChartFromRecords(IEnumerable<CalibrationRecord> allCalibrationRecords)
        {
            // Removes the previous chart so each rebuild leaves exactly one chart docked in the
            // panel.
            CartesianChart?.Dispose();
            GraphPanel.Controls.Clear();

            // Takes the first dataSize records in the order supplied, then sorts only those by
            // date so the oldest plots leftmost. With 30 records and the default 10, only the
            // first ten supplied are charted. With fewer records than dataSize, all of them are
            // charted.
            List<CalibrationRecord> calibrationRecords = allCalibrationRecords.Take(dataSize).OrderBy(record => record.Date).ToList();

            CartesianChart = new LiveCharts.WinForms.CartesianChart
            {
                Dock = DockStyle.Fill,
                Background = Brushes.Transparent,
                DisableAnimations = true,
                DefaultLegend = new LiveCharts.Wpf.DefaultLegend
                {
                    Foreground = Brushes.RoyalBlue,
                    BulletSize = 12
                },
                LegendLocation = LegendLocation.Bottom,

                // configures font settings of everything on chart
                Font = new System.Drawing.Font("Segoe UI", 12),
                ForeColor = Color.Black
            };
            // dates axis configuration
            Axis dates = new Axis
            {
                Title = "Date",
                Foreground = Brushes.RoyalBlue,
                FontSize = 14,
                FontFamily = new FontFamily("Segoe UI"),
                FontWeight = FontStyle.Regular,
                ShowLabels = true,
                Separator = new DatesSeparator
                {
                    Step = 1   //one separator per record, and will always display record title, for ease of use
                },
                Labels = calibrationRecords.Select(record => record.Date.ToString("MM/dd/yy")).ToList()  //sets up records dates to display on
            };
            // vertical axis configuration
            Axis kFactor = new Axis
            {
                Title = "K-Factor",
                LabelFormatter = value => value.ToString("N2"),
                Foreground = Brushes.Black,
                FontSize = 12,
                FontFamily = new FontFamily("Segoe UI"),
                FontWeight = FontStyle.Regular,
                Separator = new AxisSeparator
                {
                    StrokeThickness = 1,
                    StrokeDashArray = new float[] { 8 },
                    Stroke = Brushes.RoyalBlue
                }
            };

            //general axis settings
            CartesianChart.AxisX = new AxesCollection { dates };
            // There is only one Y axis, so charge difference is plotted on the K-Factor scale.
            CartesianChart.AxisY = new AxesCollection { kFactor };

            //initialize a collection of series to be displayed
            var series = new SeriesCollection();

            //data configurations
            var kFactorValues = new ChartValues<double>();
            var kFactorDifferenceValues = new ChartValues<double>();

            //for each calibration record, adds as a point on the series of data
            foreach (CalibrationRecord record in calibrationRecords)
            {
                // Values are added in the same order as the date labels, so point i sits above
                // label i.
                kFactorValues.Add((double)record.KFactorNew);
                // Charge difference is requested minus measured. Requested 100 and measured 98.5
                // plot as 1.5.
                kFactorDifferenceValues.Add((double)(record.Requested - record.Measured));
            }

            //k-factor series settings for chart
            var kFactorSeries = new LineSeries
            {
                Title = "K-Factor",
                LineSmoothness = 1,

                //settings for color, styling and sizing of chart display
                StrokeThickness = 6,
                FontSize = 18,
                FontFamily = new FontFamily("Segoe UI"),
                FontWeight = FontStyle.Bold,
                Stroke = Brushes.RoyalBlue,
                Fill = Brushes.Transparent,
                PointGeometrySize = 10,   //size of each point on the graph
                Values = kFactorValues
            };
            //charge difference series settings for chart
            var differenceSeries = new LineSeries
            {
                StrokeThickness = 3,
                Title = "Charge Difference",
                LineSmoothness = 0,
                Foreground = Brushes.White,
                Stroke = Brushes.LightSeaGreen,
                Fill = Brushes.Transparent,
                PointGeometry = null,  //leaves the charge difference points as solid lines
                Values = kFactorDifferenceValues
            };

            //applies series to chart
            series.Add(differenceSeries);
            series.Add(kFactorSeries);
            CartesianChart.Series = series;

            GraphPanel.Controls.Add(CartesianChart);

        }

        // resizes the data set based on the slider value
        private void DataSizeSlider_Scroll(object sender, EventArgs e)
        {
            // The designer limits the slider to 5–25 and starts it at 10, matching the default
            // dataSize. Dragging can give any whole value in between, not only multiples of 5.
            dataSize = DataSizeSlider.Value;
            CreateChartFromRecords(CalibrationRecords);
        }

        // save the chart as a bitmap image
        private void SaveImageClick(object sender, EventArgs e)
        {
            // saves chart as bitmap image
            Bitmap bitmap = new Bitmap(CartesianChart.Width, CartesianChart.Height);
            // The chart fills GraphPanel, so its bounds start at the panel origin and match the
            // bitmap size.
            CartesianChart.DrawToBitmap(bitmap, CartesianChart.Bounds);

            // ToFileTime gives a number that changes with the clock, so repeated saves get
            // distinct default names.
            SaveFileDialog saveFileDialog = new SaveFileDialog()
            {
                Filter = "PNG|*.png",
                FileName = $"CalibrationChart-{DateTime.Now.ToFileTime()}.png"
            };

            if (saveFileDialog.ShowDialog() == DialogResult.OK)
            {
                // Nothing is written when the dialog is cancelled.
                bitmap.Save(saveFileDialog.FileName, System.Drawing.Imaging.ImageFormat.Png);
                // Opens the saved image with the program Windows associates with PNG files.
                System.Diagnostics.Process.Start(saveFileDialog.FileName);
            }
        }
    }
}
