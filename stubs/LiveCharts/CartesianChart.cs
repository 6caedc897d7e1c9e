// A stand-in for classic LiveCharts' WinForms CartesianChart (not served here): a control that draws its axes, the
// separators, the line series (straight or smoothed, with or without point markers) and the legend with GDI+.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using LiveCharts.Wpf;

namespace LiveCharts.WinForms
{
    public class CartesianChart : Control
    {
        public CartesianChart()
        {
            DoubleBuffered = true;
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor, true);
        }

        public Brush Background { get; set; }
        /// <summary>
        /// Nothing here animates, so this setting has no effect; in LiveCharts it turns the chart's
        /// animations off.
        /// </summary>
        public bool DisableAnimations { get; set; }
        public DefaultLegend DefaultLegend { get; set; } = new DefaultLegend();
        /// <summary>
        /// Top, Left and Right are not laid out here: any value other than None draws the legend in
        /// one row under the X labels, while LiveCharts places it on the named side.
        /// </summary>
        public LegendLocation LegendLocation { get; set; } = LegendLocation.None;
        public AxesCollection AxisX { get; set; } = new AxesCollection();
        public AxesCollection AxisY { get; set; } = new AxesCollection();

        private SeriesCollection series = new SeriesCollection();
        public SeriesCollection Series { get => series; set { series = value ?? new SeriesCollection(); Invalidate(); } }

        private static Color ToColor(Brush brush, Color fallback) => brush is SolidBrush s ? s.Color : fallback;

        private Font AxisFont(Axis axis, FontStyle style = FontStyle.Regular) =>
            new Font(axis.FontFamily?.Name ?? Font.FontFamily.Name, (float)axis.FontSize, style, GraphicsUnit.Pixel);

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics;
            g.SmoothingMode = SmoothingMode.AntiAlias;
            Color back = ToColor(Background, BackColor);
            if (back.A > 0) g.Clear(back);

            var lines = Series.OfType<LineSeries>().Where(s => s.Values != null).ToList();
            var values = lines.SelectMany(s => s.Values.Cast<object>().Select(Convert.ToDouble)).ToList();
            int count = lines.Count == 0 ? 0 : lines.Max(s => s.Values.Count);
            // Only the first axis of each collection is drawn, and an empty collection draws a
            // default axis; LiveCharts draws every axis it is given.
            Axis x = AxisX.FirstOrDefault() ?? new Axis();
            Axis y = AxisY.FirstOrDefault() ?? new Axis();

            double min = values.Count == 0 ? 0 : values.Min(), max = values.Count == 0 ? 1 : values.Max();
            if (max - min < 1e-9) { min -= 1; max += 1; }
            double pad = (max - min) * 0.1;
            min -= pad; max += pad;

            // The axes' FontWeight is never passed to AxisFont, so axis text is always regular,
            // unlike LiveCharts, which applies it.
            using (Font yFont = AxisFont(y))
            using (Font xFont = AxisFont(x))
            using (Font legendFont = new Font(Font.FontFamily, Font.Size))
            {
                string Format(double v) => y.LabelFormatter != null ? y.LabelFormatter(v) : v.ToString("G4");
                float labelWidth = Enumerable.Range(0, 6).Max(i => g.MeasureString(Format(min + (max - min) * i / 5), yFont).Width);
                float legendHeight = LegendLocation == LegendLocation.None ? 0 : legendFont.Height + 10;
                float titleHeight = yFont.Height + 4;
                var plot = new RectangleF(labelWidth + titleHeight + 8, 10,
                    Width - labelWidth - titleHeight - 18, Height - 20 - xFont.Height * 2 - 8 - legendHeight);
                if (plot.Width <= 0 || plot.Height <= 0) return;

                PointF At(int i, double v) => new PointF(
                    plot.Left + (count <= 1 ? plot.Width / 2 : plot.Width * i / (count - 1)),
                    plot.Bottom - (float)((v - min) / (max - min)) * plot.Height);

                // Y separators and labels
                using (var sepPen = new Pen(ToColor(y.Separator?.Stroke, Color.LightGray), (float)(y.Separator?.StrokeThickness ?? 1)))
                using (var yBrush = new SolidBrush(ToColor(y.Foreground, Color.Gray)))
                {
                    if (y.Separator?.StrokeDashArray != null && y.Separator.StrokeDashArray.Length > 0)
                        sepPen.DashPattern = y.Separator.StrokeDashArray.Select(d => (float)Math.Max(d, 0.1)).ToArray();
                    for (int i = 0; i <= 5; i++)
                    {
                        double value = min + (max - min) * i / 5;
                        float py = plot.Bottom - plot.Height * i / 5;
                        g.DrawLine(sepPen, plot.Left, py, plot.Right, py);
                        string label = Format(value);
                        g.DrawString(label, yFont, yBrush, plot.Left - g.MeasureString(label, yFont).Width - 4, py - yFont.Height / 2f);
                    }
                    if (!string.IsNullOrEmpty(y.Title))
                    {
                        var state = g.Save();
                        g.TranslateTransform(2, plot.Top + plot.Height / 2 + g.MeasureString(y.Title, yFont).Width / 2);
                        g.RotateTransform(-90);
                        g.DrawString(y.Title, yFont, yBrush, 0, 0);
                        g.Restore(state);
                    }
                }

                // X labels and title
                using (var xBrush = new SolidBrush(ToColor(x.Foreground, Color.Gray)))
                using (var axisPen = new Pen(ToColor(x.Foreground, Color.Gray)))
                {
                    g.DrawLine(axisPen, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
                    int step = double.IsNaN(x.Separator?.Step ?? double.NaN) ? 1 : Math.Max(1, (int)x.Separator.Step);
                    if (x.ShowLabels)
                        for (int i = 0; i < count; i += step)
                        {
                            string label = x.Labels != null && i < x.Labels.Count ? x.Labels[i] : (i + 1).ToString();
                            var size = g.MeasureString(label, xFont);
                            g.DrawString(label, xFont, xBrush, At(i, min).X - size.Width / 2, plot.Bottom + 4);
                        }
                    if (!string.IsNullOrEmpty(x.Title))
                    {
                        var size = g.MeasureString(x.Title, xFont);
                        g.DrawString(x.Title, xFont, xBrush, plot.Left + plot.Width / 2 - size.Width / 2, plot.Bottom + 4 + xFont.Height);
                    }
                }

                // Series
                foreach (var s in lines)
                {
                    var points = s.Values.Cast<object>().Select((v, i) => At(i, Convert.ToDouble(v))).ToArray();
                    if (points.Length == 0) continue;
                    Color color = ToColor(s.Stroke, Color.RoyalBlue);
                    using (var pen = new Pen(color, (float)s.StrokeThickness) { LineJoin = LineJoin.Round })
                    using (var brush = new SolidBrush(color))
                    {
                        if (points.Length > 1)
                        {
                            if (s.LineSmoothness > 0) g.DrawCurve(pen, points, (float)Math.Min(1, s.LineSmoothness) * 0.5f);
                            else g.DrawLines(pen, points);
                        }
                        // The marker is always a circle whatever PointGeometry holds, and a
                        // series' Fill is never painted, whereas LiveCharts draws the given
                        // geometry and fills the area under a line.
                        if (s.PointGeometry != null)
                        {
                            float pointSize = (float)s.PointGeometrySize;
                            foreach (var p in points)
                            {
                                g.FillEllipse(Brushes.White, p.X - pointSize / 2, p.Y - pointSize / 2, pointSize, pointSize);
                                g.DrawEllipse(new Pen(color, 2), p.X - pointSize / 2, p.Y - pointSize / 2, pointSize, pointSize);
                            }
                        }
                        else if (points.Length == 1) g.FillEllipse(brush, points[0].X - 2, points[0].Y - 2, 4, 4);
                    }
                }

                // Legend
                if (LegendLocation != LegendLocation.None)
                {
                    float bullet = (float)(DefaultLegend?.BulletSize ?? 12);
                    float lx = plot.Left, ly = Height - legendHeight + 2;
                    using (var textBrush = new SolidBrush(ToColor(DefaultLegend?.Foreground, ForeColor)))
                        foreach (var s in Series)
                        {
                            using (var bulletBrush = new SolidBrush(ToColor(s.Stroke, Color.RoyalBlue)))
                                g.FillEllipse(bulletBrush, lx, ly + (legendFont.Height - bullet) / 2, bullet, bullet);
                            lx += bullet + 4;
                            g.DrawString(s.Title ?? "", legendFont, textBrush, lx, ly);
                            lx += g.MeasureString(s.Title ?? "", legendFont).Width + 16;
                        }
                }
            }
        }
    }
}
