// A stand-in for FontAwesome.Sharp's WPF IconImage (not served here): an Image whose Icon can be bound. WPF does not
// run under Mono, so it only carries the Icon and Foreground the XAML sets.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace FontAwesome.Sharp
{
    public class IconImage : Image
    {
        public static readonly DependencyProperty IconProperty =
            DependencyProperty.Register(nameof(Icon), typeof(IconChar), typeof(IconImage), new PropertyMetadata(IconChar.None));

        public static readonly DependencyProperty ForegroundProperty =
            DependencyProperty.Register(nameof(Foreground), typeof(Brush), typeof(IconImage), new PropertyMetadata(Brushes.Black));

        public IconChar Icon { get => (IconChar)GetValue(IconProperty); set => SetValue(IconProperty, value); }
        public Brush Foreground { get => (Brush)GetValue(ForegroundProperty); set => SetValue(ForegroundProperty, value); }
    }
}
