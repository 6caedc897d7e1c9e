using System;
using System.Windows;

namespace MeldeNor.SnifferTests.Ui
{
    /// <summary>
    /// Edits a test's name, unit and (where the system has one) global leak rate on a copy; Save copies the
    /// edits back to the test.
    /// </summary>
    public partial class TestEditWindow : Window
    {
        public TestEditWindow(bool globalRateEnabled)
        {
            GlobalRateEnabled = globalRateEnabled;
            InitializeComponent();
        }

        public bool GlobalRateEnabled { get; }

        public SnifferTest Test { get; private set; }

        public SnifferTest TestEdited { get; private set; }

        public bool? ShowDialog(SnifferTest test)
        {
            Test = test ?? throw new ArgumentNullException(nameof(test));
            TestEdited = test.Clone();
            return ShowDialog();
        }

        private void HandleSave(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(TestEdited.Name))
            {
                MessageBox.Show("The test needs a name.");
                return;
            }
            TestEdited.CopyTo(Test);
            DialogResult = true;
        }
    }
}
