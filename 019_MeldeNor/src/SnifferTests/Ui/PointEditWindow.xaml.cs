/*
 * Modal editor for one point of a sniffer test that works on a clone of the whole test.
 * ShowDialog(point, test) keeps the originals, clones the test and selects the clone's point with
 * the same name as PointEdited. The propagate buttons copy that point's min rate, max rate or
 * allowed time onto every point of the clone. Save checks the rates, then hands the clone's point
 * list to the original test and closes with true. Cancel closes with false and assigns nothing
 * back.
 */
using System;
using System.CodeDom.Compiler;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Input;
using MeldeNor.SnifferTests.Ui.Utilities;
using PropertyChanged;

namespace MeldeNor.SnifferTests.Ui
{
    /// <summary>
    /// Interaction logic for PointEditWindow.xaml
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public partial class PointEditWindow : Window
    {
        #region Fields

        private SnifferTest _Test;
        private SnifferTest _TestEdited;
        private SnifferPoint _Point;
        private SnifferPoint _PointEdited;
        private ICommand _Save;
        private ICommand _Cancel;
        private ICommand _Delete;

        #endregion

        #region Properties

        public SnifferTest Test
        {
            get { return _Test; }
            set
            {
                if (Equals(_Test, value)) return;
                _Test = value;
            }
        }

        public SnifferTest TestEdited
        {
            get { return _TestEdited; }
            set
            {
                if (Equals(_TestEdited, value)) return;
                _TestEdited = value;
            }
        }

        public SnifferPoint Point
        {
            get { return _Point; }
            set
            {
                if (Equals(_Point, value)) return;
                _Point = value;
            }
        }

        public SnifferPoint PointEdited
        {
            get { return _PointEdited; }
            set
            {
                if (Equals(_PointEdited, value)) return;
                _PointEdited = value;
            }
        }

        public ICommand Save
        {
            get { return _Save; }
            set
            {
                if (Equals(_Save, value)) return;
                _Save = value;
            }
        }

        public ICommand Cancel
        {
            get { return _Cancel; }
            set
            {
                if (Equals(_Cancel, value)) return;
                _Cancel = value;
            }
        }

        public ICommand Delete
        {
            get { return _Delete; }
            set
            {
                if (Equals(_Delete, value)) return;
                _Delete = value;
            }
        }

        #endregion

        public PointEditWindow()
        {
            InitializeComponent();
            Save = new RelayCommand(_ => HandleSave());
            Cancel = new RelayCommand(_ => HandleCancel());
        }

        public bool? ShowDialog(SnifferPoint point, SnifferTest test)
        {
            // Both arguments are required; a null for either throws before the window opens.
            Test = test ?? throw new ArgumentNullException(nameof(test));
            TestEdited = test.Clone();

            Point = point ?? throw new ArgumentNullException(nameof(point));
            // First throws if the clone has no point with this name; if names repeat, the first
            // match is edited.
            PointEdited = TestEdited.Points.First(x => x.Name == Point.Name);

            // Blocks until HandleSave or HandleCancel sets DialogResult, which becomes the return
            // value.
            return ShowDialog();
        }

        public void HandleSave()
        {
            // These guards only trip if the command runs without going through ShowDialog(point,
            // test).
            if (Point == null)
                throw new NullReferenceException("Point is null");
            if (PointEdited == null)
                throw new NullReferenceException("PointEdited is null");


            // Both rates must be zero or more, and Max must be strictly greater than Min, so equal
            // rates are rejected. This holds for the edited point and for every other point whose
            // rates a "To all points" click changed. On failure the dialog stays open for correction.
            var changedPoints = TestEdited.Points.Where((p, i) => p == PointEdited ||
                p.MinRate != Test.Points[i].MinRate || p.MaxRate != Test.Points[i].MaxRate).ToList();
            // Pairing by index i assumes the clone keeps the original's point order and count.
            if (changedPoints.Any(p => p.MinRate < 0 || p.MaxRate < 0))
            {
                MessageBox.Show("Point Min and Max Rate must be greater than or equal to zero!");
                return;
            }
            // MinRate 5 with MaxRate 5 fails here because 5 <= 5.
            if (changedPoints.Any(p => p.MaxRate <= p.MinRate))
            {
                MessageBox.Show("Point Max Rate must be greater than Min Rate.");
                return;
            }

            // From here the original test holds the clone's point list, so Test and TestEdited
            // share those points.
            Test.Points = TestEdited.Points;

            DialogResult = true;
            Close();
        }

        public void HandleCancel()
        {
            DialogResult = false;
            Close();
        }

        private void HandleMinRatePropagateClick(object sender, RoutedEventArgs e)
        {
            // Overwrites every point of the clone, PointEdited included; the new values are only
            // validated when Save runs.
            TestEdited.Points.ToList()
                .ForEach(point => { point.MinRate = PointEdited.MinRate; });
        }

        /// <summary>
        /// Same as the min rate copy: all points of the clone get PointEdited's MaxRate.
        /// </summary>
        private void HandleMaxRatePropagateClick(object sender, RoutedEventArgs e)
        {
            TestEdited.Points.ToList()
                .ForEach(point => { point.MaxRate = PointEdited.MaxRate; });
        }

        /// <summary>
        /// Allowed time is not checked by Save, so copied values go through as they are.
        /// </summary>
        private void HandleAllowedTimePropagateClick(object sender, RoutedEventArgs e)
        {
            TestEdited.Points.ToList()
                .ForEach(point => { point.AllowedTime = PointEdited.AllowedTime; });
        }
    }
}
