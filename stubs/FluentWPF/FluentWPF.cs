// A stand-in for FluentWPF (SourceChord.FluentWPF, not served here): an AcrylicWindow that is a plain WPF Window with
// a translucent background, and the global light/dark theme switch that sets the window colours.
using System.Windows;
using System.Windows.Media;

namespace SourceChord.FluentWPF
{
    public enum ElementTheme { Default, Light, Dark }

    public static class ResourceDictionaryEx
    {
        private static ElementTheme globalTheme = ElementTheme.Default;

        /// <summary>Setting the theme recolours every open AcrylicWindow.</summary>
        public static ElementTheme GlobalTheme
        {
            get => globalTheme;
            set
            {
                globalTheme = value;
                if (Application.Current == null) return;
                foreach (Window window in Application.Current.Windows)
                    (window as AcrylicWindow)?.ApplyTheme();
            }
        }
    }

    public class AcrylicWindow : Window
    {
        public AcrylicWindow()
        {
            ApplyTheme();
        }

        internal void ApplyTheme()
        {
            bool dark = ResourceDictionaryEx.GlobalTheme == ElementTheme.Dark;
            Background = new SolidColorBrush(dark ? Color.FromArgb(0xCC, 0x20, 0x20, 0x20) : Color.FromArgb(0xCC, 0xF0, 0xF0, 0xF0));
            Foreground = dark ? Brushes.White : Brushes.Black;
        }
    }
}
