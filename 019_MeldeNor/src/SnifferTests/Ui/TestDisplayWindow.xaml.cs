/*
 * Window that, once loaded, stretches itself over the monitor it is on, leaving TopMargin at the
 * top and 50 units on the other sides.
 */
using System.Windows;

namespace MeldeNor.SnifferTests.Ui
{
    public partial class TestDisplayWindow : Window, System.ComponentModel.INotifyPropertyChanged
    {
        public TestDisplayWindow()
        {
            InitializeComponent();
            Loaded += HandleLoaded;
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Runs on Loaded, when the window handle needed by Screen.FromHandle exists. On a 1920 by
        /// 1080 screen at the origin, with the default TopMargin of 266, the window goes to (50,
        /// 266) with a size of 1820 by 764.
        /// </summary>
        private void HandleLoaded(object sender, RoutedEventArgs e)
        {
            var screen = System.Windows.Forms.Screen.FromHandle(new
                System.Windows.Interop.WindowInteropHelper(this).Handle);
            var width = screen.Bounds.Width;
            var height = screen.Bounds.Height;

            Top = screen.Bounds.Top + TopMargin;
            Left = screen.Bounds.Left + 50;
            Width = width - 50 - 50;
            Height = height - TopMargin - 50;
        }

        private int topMargin = 266;

        private SnifferTest test;

        public SnifferTest Test
        {
            get => test;

            set
            {
                if (Equals(test, value))
                {
                    return;
                }

                test = value;
            }
        }

        public int TopMargin
        {
            get => topMargin;

            set
            {
                if (topMargin == value)
                {
                    return;
                }

                topMargin = value;
            }
        }
    }
}
