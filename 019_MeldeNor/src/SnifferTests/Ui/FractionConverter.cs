using System;
using System.Globalization;
using System.Windows.Data;

namespace MeldeNor.SnifferTests.Ui
{
    /// <summary>
    /// Multiplies a fraction by a length, e.g. a point's X of 0.5 on a 300 px wide image gives 150, less the
    /// optional offset in the parameter (half a marker's size, so the marker is centred).
    /// </summary>
    public class FractionConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            if (values.Length < 2 || !(values[0] is double fraction) || !(values[1] is double length)) return 0.0;
            double offset = parameter == null ? 0 : System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture);
            return fraction * length - offset;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture) =>
            throw new NotSupportedException();
    }
}
