/*
 * A multi-binding converter that picks a check icon when two bound values are the same long Id and
 * an exchange icon otherwise.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using FontAwesome.Sharp;

namespace MeldeNor.SnifferTests.Recipe
{
    public class TestIconSelectedConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            // Both values must be boxed longs. (5L, 5L) gives Check, while (5L, 7L), a null array
            // or an int 5 gives ExchangeAlt.
            if (values != null && values.Length == 2 && values[0] is long test1Id &&  values[1] is long test2Id)
            {
                if (test1Id == test2Id)
                {
                    return IconChar.Check;
                }
            }

            return IconChar.ExchangeAlt;
        }

        /// <summary>
        /// Only one-way bindings are supported.
        /// </summary>
        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
