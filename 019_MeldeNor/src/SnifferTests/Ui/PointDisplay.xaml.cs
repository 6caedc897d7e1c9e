/*
 * User control that takes a SnifferTest through the Test dependency property so XAML can bind a
 * test into it.
 */
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using PropertyChanged;

namespace MeldeNor.SnifferTests.Ui
{
    [AddINotifyPropertyChangedInterface]
    public partial class PointDisplay : UserControl
    {
        public SnifferTest Test
        {
            get { return GetValue(TestProperty) as SnifferTest; }
            set
            {
                // Only assignments made from code pass this equality check; WPF bindings and
                // styles set TestProperty directly.
                if (Equals(Test, value)) return;
                SetValue(TestProperty, value);
            }
        }

        public static readonly DependencyProperty TestProperty =
            DependencyProperty.Register("Test", typeof(SnifferTest), typeof(PointDisplay));

        public PointDisplay()
        {
            InitializeComponent();

        }
    }
}
