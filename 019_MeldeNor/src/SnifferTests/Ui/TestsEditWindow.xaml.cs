using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using MeldeNor.SnifferTests.Ui.Contexts;

namespace MeldeNor.SnifferTests.Ui
{
    /// <summary>
    /// The sniffer tests editor: the repository's tests on the left, the selected test's point map on the
    /// right, and the test commands of TestsEditContext in the tool bar.
    /// </summary>
    public partial class TestsEditWindow : Window
    {
        public TestsEditWindow(SnifferTestRepoBase repo, bool globalRateEnabled)
        {
            InitializeComponent();
            Context = new TestsEditContext(repo, globalRateEnabled);
            DataContext = Context;
        }

        public TestsEditContext Context { get; }

        private void HandleSelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (e.AddedItems.Count > 0 && e.AddedItems[0] is KeyValuePair<long, SnifferTest> pair)
                Context.TestClicked.Execute(pair.Value);
        }
    }
}
