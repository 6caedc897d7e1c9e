// A stand-in for Gu.Wpf.NumericInput's DoubleBox (not served here): a TextBox whose Value is a double parsed from its
// text, with Up/Down keys calling the overridable Increase/Decrease steps.
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Gu.Wpf.NumericInput
{
    public class DoubleBox : TextBox
    {
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register(nameof(Value), typeof(double?),
            typeof(DoubleBox), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                (d, e) => ((DoubleBox)d).ShowValue()));

        public double? Value { get => (double?)GetValue(ValueProperty); set => SetValue(ValueProperty, value); }

        public double Increment { get; set; } = 1;

        protected virtual void Increase(object parameter) => Value = (Value ?? 0) + Increment;

        protected virtual void Decrease(object parameter) => Value = (Value ?? 0) - Increment;

        protected override void OnTextChanged(TextChangedEventArgs e)
        {
            base.OnTextChanged(e);
            if (double.TryParse(Text, NumberStyles.Float, CultureInfo.CurrentCulture, out double value) && value != Value)
                Value = value;
        }

        protected override void OnPreviewKeyDown(KeyEventArgs e)
        {
            if (e.Key == Key.Up) { Increase(null); e.Handled = true; }
            else if (e.Key == Key.Down) { Decrease(null); e.Handled = true; }
            base.OnPreviewKeyDown(e);
        }

        private void ShowValue()
        {
            string text = Value?.ToString(CultureInfo.CurrentCulture) ?? "";
            if (!double.TryParse(Text, NumberStyles.Float, CultureInfo.CurrentCulture, out double shown) || shown != Value)
                Text = text;
        }
    }
}
