/*
 * A WPF control that lets the user pick one test from a repo keyed by long Id and shows the
 * current choice. It is its own DataContext, so its properties are the binding sources, and each
 * setter raises PropertyChanged. A choice arrives either from the list through SelectedItemChanged
 * or by setting SelectedTestId, and both paths end in _selectedItemChanged, which moves the list
 * selection, scrolls to it and sets DisplayText and IconBrush. An Id of -1 means nothing is
 * chosen, and until SetSnifferTestRepo supplies a repo, a set Id is only stored.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Input;
using FontAwesome.Sharp;
using IconImage = FontAwesome.Sharp.IconImage;

namespace MeldeNor.SnifferTests.Recipe
{
    /// <summary>
    /// Interaction logic for SnifferTestSelector.xaml
    /// </summary>
    public partial class SnifferTestSelector : UserControl, INotifyPropertyChanged
    {
        private SnifferTest _selectedTest = null;
        private SnifferTestRepoBase _testRepo;

        public SnifferTestRepoBase TestRepo
        {
            get => _testRepo;
            set
            {
                if (Equals(_testRepo, value))
                {
                    return;
                }

                _testRepo = value;
                NotifyOfChange("TestRepo");
            }
        }

        public SnifferTest SelectedTest
        {
            get => _selectedTest;
            set
            {
                if (Equals(_selectedTest, value))
                {
                    return;
                }

                _selectedTest = value;
                NotifyOfChange("SelectedTest");
            }
        }

        /// <summary>
        /// Setting an Id looks it up in the repo. A known Id also sets SelectedTest, and an unknown
        /// one is turned back into -1; for example, 42 when absent gives -1, 'No Test Selected' and
        /// the red brush. Without a repo the value is only stored.
        /// </summary>
        public long SelectedTestId
        {
            get => _selectedTestId;
            set
            {
                if (_selectedTestId == value)
                {
                    return;
                }

                _selectedTestId = value;
                if (TestRepo != null)
                {
                    if (TestRepo.ContainsKey(value))
                    {
                        SelectedTest = TestRepo[value];
                    }
                    else
                    {
                        _selectedTestId = -1;
                        NotifyOfChange("SelectedTestId");
                    }
                    // Runs whether or not the Id was found, so the list and label follow the
                    // resolved value.
                    _selectedItemChanged();
                }
                NotifyOfChange("SelectedTestId");
            }
        }

        #region Styling Properties
        private System.Drawing.Brush _iconBrush = System.Drawing.Brushes.IndianRed;

        public System.Drawing.Brush IconBrush
        {
            get => _iconBrush;
            set
            {
                if (Equals(_iconBrush, value))
                {
                    return;
                }
                _iconBrush = value;
                NotifyOfChange("IconBrush");
            }
        }

        private string _displayText = "No Test Selected";
        /// <summary>
        /// -1 is the 'nothing chosen' marker tested in _selectedItemChanged.
        /// </summary>
        private long _selectedTestId = -1;

        public string DisplayText
        {
            get => _displayText;
            set
            {
                if (string.Equals(_displayText, value, StringComparison.Ordinal))
                {
                    return;
                }
                _displayText = value;
                NotifyOfChange("DisplayText");
            }
        }
        #endregion

        public SnifferTestSelector()
        {
            InitializeComponent();
            DataContext = this;
        }

        /// <summary>
        /// The repo is assigned at once so bindings see it before the queued load fills it.
        /// </summary>
        public void SetSnifferTestRepo(SnifferTestRepoBase repoBase)
        {
            TestRepo = repoBase;
            // Load is queued on the UI thread; TestRepo is announced again afterwards so the ListBox
            // re-reads the loaded items. A failed load is only written to the console.
            Dispatcher.BeginInvoke(new Action(() =>
            {
                try
                {
                    repoBase.Load();
                    NotifyOfChange("TestRepo");
                }
                catch (Exception e)
                {
                    Console.WriteLine(e);
                }
            }));
        }

        #region Property Stuff
        public event PropertyChangedEventHandler PropertyChanged;

        private void NotifyOfChange([CallerMemberName] string propertyName = "")
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
        #endregion

        /// <summary>
        /// Only the first added item is read. It is expected to be a KeyValuePair of Id and test,
        /// and anything else becomes the default pair and is skipped. Setting SelectedTestId
        /// already resolves the test through the repo, and the pair's value is then assigned over
        /// it.
        /// </summary>
        private void SelectedItemChanged(object sender, SelectionChangedEventArgs e)
        {
            if (e.AddedItems.Count == 0)
            {
                return;
            }

            var selectedKvp = e.AddedItems[0] as KeyValuePair<long, SnifferTest>? ?? default;
            if (!selectedKvp.Equals(default))
            {
                SelectedTestId = selectedKvp.Key;
                SelectedTest = selectedKvp.Value;
            }

            // Called even when the Id did not change and the setter returned early, which puts the
            // list selection back in line with SelectedTestId.
            _selectedItemChanged();
        }

        /// <summary>
        /// The index comes from the repo's key order, so it points at the right row only while the
        /// list shows the repo's entries in that order. An index of -1 clears the list selection
        /// and skips scrolling.
        /// </summary>
        private void _selectedItemChanged()
        {
            int index = TestRepo.Keys.ToList().IndexOf(this.SelectedTestId);
            this.PART_ListBox.SelectedIndex = index;
            if (index >= 0)
            {
                this.PART_ListBox.ScrollIntoView(this.PART_ListBox.SelectedItems[0]);
            }

            // SelectedTest is read only for a non-negative Id. For example, Id 7 shows that test's
            // Name with a sea-green brush, while -1 shows the fixed text with indian red.
            DisplayText = SelectedTestId < 0 ? "No Test Selected" : SelectedTest.Name;
            IconBrush = SelectedTestId < 0 ? System.Drawing.Brushes.IndianRed : System.Drawing.Brushes.SeaGreen;

        }

        /// <summary>
        /// Builds a new tooltip every time the pointer enters an icon. The icon's Tag is taken as
        /// the test, and an 800 by 600 PointsMap in display mode shows it below the icon. A Tag
        /// that is not a SnifferTest gives the map a null test.
        /// </summary>
        private void IconMouseEnter(object sender, MouseEventArgs e)
        {
            if (sender is IconImage imgSender)
            {
                var map = new Ui.PointsMap()
                {
                    Test = imgSender.Tag as SnifferTest,
                    CanEdit = true,
                    DisplayMode = true,
                    Height = 600,
                    Width = 800
                };
                imgSender.ToolTip = new ToolTip()
                {
                    Content = map,
                    Height = 600,
                    Width = 800,
                    HasDropShadow = true,
                    Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom
                };
            }
        }
    }
}
