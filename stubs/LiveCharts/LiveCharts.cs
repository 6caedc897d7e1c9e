// A stand-in for classic LiveCharts (not served here): the value, series and axis collections.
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
    using System.Windows;
    using System.Windows.Media;

    public class DefaultLegend
    {
        public Brush Foreground { get; set; } = Brushes.Black;
        public double BulletSize { get; set; } = 15;
    }

    public class Separator
    {
        public double Step { get; set; } = double.NaN;
        public double StrokeThickness { get; set; } = 1;
        public DoubleCollection StrokeDashArray { get; set; }
        public Brush Stroke { get; set; } = Brushes.LightGray;
    }

    public class Axis
    {
        public string Title { get; set; }
        public Brush Foreground { get; set; } = Brushes.Gray;
        public double FontSize { get; set; } = 11;
        public FontFamily FontFamily { get; set; }
        public FontWeight FontWeight { get; set; } = FontWeights.Normal;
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
        public FontWeight FontWeight { get; set; } = FontWeights.Normal;
    }

    public class LineSeries : Series
    {
        public double LineSmoothness { get; set; } = 0.7;
        public double PointGeometrySize { get; set; } = 8;
        /// <summary>Null draws the line without point markers.</summary>
        public Geometry PointGeometry { get; set; } = DefaultGeometries.Circle;
    }

    public static class DefaultGeometries
    {
        public static readonly Geometry Circle = new EllipseGeometry(new Point(0, 0), 1, 1);
    }
}
