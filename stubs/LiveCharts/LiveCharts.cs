// A stand-in for classic LiveCharts (not served here): the value, series and axis collections. Their settings are GDI+
// types (brushes, font family and style, dash pattern, marker path) in place of WPF's, which Mono does not have.
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace LiveCharts
{
    public enum LegendLocation { None, Top, Bottom, Left, Right }

    public interface IChartValues : System.Collections.IList { }

    public class ChartValues<T> : ObservableCollection<T>, IChartValues { }

    public class SeriesCollection : ObservableCollection<Wpf.Series> { }

    public class AxesCollection : ObservableCollection<Wpf.Axis> { }
}

namespace LiveCharts.Wpf
{
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;

    public class DefaultLegend
    {
        public Brush Foreground { get; set; } = Brushes.Black;
        public double BulletSize { get; set; } = 15;
    }

    public class Separator
    {
        public double Step { get; set; } = double.NaN;
        public double StrokeThickness { get; set; } = 1;
        public float[] StrokeDashArray { get; set; }
        public Brush Stroke { get; set; } = Brushes.LightGray;
    }

    public class Axis
    {
        public string Title { get; set; }
        public Brush Foreground { get; set; } = Brushes.Gray;
        public double FontSize { get; set; } = 11;
        public FontFamily FontFamily { get; set; }
        public FontStyle FontWeight { get; set; } = FontStyle.Regular;
        public bool ShowLabels { get; set; } = true;
        public Separator Separator { get; set; } = new Separator();
        public IList<string> Labels { get; set; }
        public Func<double, string> LabelFormatter { get; set; }
    }

    public abstract class Series
    {
        public string Title { get; set; }
        public IChartValues Values { get; set; }
        public Brush Stroke { get; set; }
        public Brush Fill { get; set; }
        public Brush Foreground { get; set; }
        public double StrokeThickness { get; set; } = 2;
        public double FontSize { get; set; } = 11;
        public FontFamily FontFamily { get; set; }
        public FontStyle FontWeight { get; set; } = FontStyle.Regular;
    }

    public class LineSeries : Series
    {
        public double LineSmoothness { get; set; } = 0.7;
        public double PointGeometrySize { get; set; } = 8;
        /// <summary>Null draws the line without point markers.</summary>
        public GraphicsPath PointGeometry { get; set; } = DefaultGeometries.Circle;
    }

    /// <summary>
    /// Only Circle is defined here; LiveCharts' DefaultGeometries also has Square, Diamond,
    /// Triangle, Cross and None.
    /// </summary>
    public static class DefaultGeometries
    {
        public static readonly GraphicsPath Circle = Ellipse();

        private static GraphicsPath Ellipse()
        {
            var path = new GraphicsPath();
            path.AddEllipse(-1, -1, 2, 2);
            return path;
        }
    }
}
