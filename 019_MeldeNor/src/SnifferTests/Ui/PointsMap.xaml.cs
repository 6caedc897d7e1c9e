/*
 * Lets a user view and edit the points of a SnifferTest placed over its image. Every action is
 * exposed as a command for the XAML, which binds to this control because it is its own
 * DataContext. Editing is gated by InEdit: toggling it on snapshots the test into _testOriginal,
 * and toggling it off copies the snapshot back. HandleSave instead pushes the test to TestsRepo
 * and saves it in the background. Point locations are stored as fractions of PART_Image's rendered
 * size, so dragging, adding and placing the floating current-point display all convert pixel
 * positions with the same division. Points travel through the clipboard as XML, and popups are
 * nudged to follow the parent window when it moves or resizes.
 */
using MeldeNor.SnifferTests.Ui.Utilities;
using AlveZa;
using AlveZa.Global;

using Microsoft.Win32;

using PropertyChanged;

using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media.Imaging;

namespace MeldeNor.SnifferTests.Ui
{
    public partial class PointsMap : UserControl, System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// Window found on Loaded; only its size, location and state events are used, to reposition
        /// popups.
        /// </summary>
        private Window parentWindow;


        /// <summary>
        /// True while points may be edited; read by the edit commands' CanExecute predicates and
        /// the drag handlers.
        /// </summary>
        bool inEdit;


        /// <summary>
        /// Set to true only for the duration of the PointEditWindow dialog in HandleEditPoint.
        /// </summary>
        bool windowOpen;

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raised with the point when the PointMouseEntered command runs; PointMouseLeave mirrors
        /// it for PointMouseLeft.
        /// </summary>
        public event EventHandler<SnifferPoint> PointMouseEnter;

        public event EventHandler<SnifferPoint> PointMouseLeave;

        /// <summary>
        /// The change callback forwards to PropertyChanged because bindings set the value through
        /// SetValue and skip the CLR setter, so notifications for dependents such as
        /// ShowLiveDisplay come from here.
        /// </summary>
        public static readonly DependencyProperty CanEditProperty = DependencyProperty.Register(nameof(CanEdit), typeof(bool), typeof(PointsMap), new PropertyMetadata(false, (sender, args) =>
        {
            (sender as PointsMap)?.PropertyChanged?.Invoke(sender, new System.ComponentModel.PropertyChangedEventArgs(nameof(CanEdit)));
        }));

        public static readonly DependencyProperty TestProperty =
            DependencyProperty.Register(nameof(Test), typeof(SnifferTest), typeof(PointsMap), new PropertyMetadata(null, (sender, args) =>
            {
                (sender as PointsMap)?.PropertyChanged?.Invoke(sender, new System.ComponentModel.PropertyChangedEventArgs(nameof(Test)));
            }));

        /// <summary>
        /// Unlike the other dependency properties, this one registers no callback and raises no
        /// PropertyChanged.
        /// </summary>
        public static readonly DependencyProperty TestsRepoProperty = DependencyProperty.Register(nameof(TestsRepo),
            typeof(SnifferTestRepoBase), typeof(PointsMap), new PropertyMetadata());

        public static readonly DependencyProperty DisplayModeProperty = DependencyProperty.Register(nameof(DisplayMode), typeof(bool), typeof(PointsMap), new PropertyMetadata(false, (sender, args) =>
        {
            (sender as PointsMap)?.PropertyChanged?.Invoke(sender, new System.ComponentModel.PropertyChangedEventArgs(nameof(DisplayMode)));
        }));

        public PointsMap()
        {
            InitializeComponent();
            // Measuring with unlimited space and arranging at the desired size runs a first layout
            // pass in the constructor, so the named parts have ActualWidth and ActualHeight values
            // early.
            Measure(new Size(double.PositiveInfinity, double.PositiveInfinity));
            Arrange(new Rect(0, 0, DesiredSize.Width, DesiredSize.Height));
            // Bindings in the XAML resolve against this control's own properties and commands.
            DataContext = this;

            EditToggle = new RelayCommand(_ => HandleEditToggle());
            ImageEdit = new RelayCommand(_ => HandleImageEdit());
            SaveTest = new RelayCommand(_ => HandleSave());
            PointMove = new RelayCommand<MouseEventArgs>(HandlePointMove);
            PointMoveStart = new RelayCommand<SnifferPoint>(HandlePointMoveStart);
            PointMoveFinish = new RelayCommand(_ => HandlePointMoveFinish());
            PointMouseEntered = new RelayCommand<SnifferPoint>(point => PointMouseEnter?.Invoke(this, point));
            PointMouseLeft = new RelayCommand<SnifferPoint>(point => PointMouseLeave?.Invoke(this, point));

            // EditPoint and DeletePoint need a non-null point and edit mode; CutPoint and
            // CopyPoint check only edit mode, so their handlers return early on a null point.
            EditPoint = new RelayCommand<SnifferPoint>(HandleEditPoint, point => point != null && InEdit);
            AddPoint = new RelayCommand(_ => HandleAddPoint(), _ => InEdit);
            DeletePoint = new RelayCommand<SnifferPoint>(HandleDeletePoint, point => point != null && InEdit);
            CutPoint = new RelayCommand<SnifferPoint>(HandleCutPoint, point => InEdit);
            CopyPoint = new RelayCommand<SnifferPoint>(HandleCopyPoint, point => InEdit);
            // Paste is enabled only when the clipboard holds text that parses as a SnifferPoint,
            // so HandlePastePoint calls FromXml directly.
            PastePoint = new RelayCommand(_ => HandlePastePoint(),
                __ => Clipboard.ContainsText() && SnifferPoint.TryFromXml(Clipboard.GetText(), out _));

            Loaded += (sender, args) =>
            {
                // The current-point display has been laid out by now, so its position properties
                // are re-read with real sizes.
                PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(nameof(PointDisplayLeft)));
                PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(nameof(PointDisplayTop)));
                ParentWindow = Window.GetWindow(this);
                // Window.GetWindow returns null when the control is not hosted in a window; in
                // that case no popup tracking is attached.
                if (ParentWindow != null)
                {
                    // Resizing, moving or changing the state of the window can leave popups at
                    // stale screen positions, so each of these events is routed to UpdatePopups.
                    ParentWindow.SizeChanged += (_, __) => UpdatePopups();
                }
                if (ParentWindow != null)
                {
                    ParentWindow.LocationChanged += (_, __) => UpdatePopups();
                }
                if (ParentWindow != null)
                {
                    ParentWindow.StateChanged += (_, __) => UpdatePopups();
                }
            };

            // A width change affects only the horizontal placement and a height change only the
            // vertical one, so each raises just the matching property.
            PART_PointDisplay.PropertyChanged += (sender, args) =>
            {
                switch (args.PropertyName)
                {
                    case nameof(ActualWidth):
                        PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(nameof(PointDisplayLeft)));
                        break;
                    case nameof(ActualHeight):
                        PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(nameof(PointDisplayTop)));
                        break;
                }
            };
        }

        public Window ParentWindow
        {
            get => parentWindow;

            set
            {
                if (Equals(parentWindow, value))
                {
                    return;
                }

                parentWindow = value;
            }
        }

        public bool InEdit
        {
            get => inEdit;

            set
            {
                if (inEdit == value)
                {
                    return;
                }

                inEdit = value;
            }
        }

        public bool WindowOpen
        {
            get => windowOpen;

            set
            {
                if (windowOpen == value)
                {
                    return;
                }

                windowOpen = value;
            }
        }

        public bool CanEdit
        {
            // The nullable cast with ?? false turns a null value into false; the registered
            // default is already false.
            get => (bool?)GetValue(CanEditProperty) ?? false;

            set
            {
                if (CanEdit == value)
                {
                    return;
                }

                SetValue(CanEditProperty, value);
            }
        }

        public SnifferTest Test
        {
            get => GetValue(TestProperty) as SnifferTest;

            set
            {
                if (Equals(Test, value))
                {
                    return;
                }

                SetValue(TestProperty, value);
            }
        }

        public SnifferTestRepoBase TestsRepo
        {
            get => GetValue(TestsRepoProperty) as SnifferTestRepoBase;

            set
            {
                if (Equals(TestsRepo, value))
                {
                    return;
                }

                SetValue(TestsRepoProperty, value);
            }
        }

        /// <summary>
        /// DependsOn comes from the PropertyChanged weaver: a change to any listed property also
        /// notifies this one.
        /// </summary>
        [DependsOn(nameof(CanEdit), nameof(DisplayMode))]
        public bool ShowLiveDisplay => CanEdit || DisplayMode;

        /// <summary>
        /// Parsed as (CanEdit &amp;&amp; InEdit) || DisplayMode, so DisplayMode alone makes it
        /// true, while otherwise both CanEdit and InEdit must hold.
        /// </summary>
        [DependsOn(nameof(CanEdit), nameof(InEdit), nameof(DisplayMode))]
        public bool InEditOrDisplay => CanEdit && InEdit || DisplayMode;

        /// <summary>
        /// Reads Test.CurrentPoint directly, so Test must be set whenever this is read.
        /// </summary>
        [DependsOn(nameof(Test))]
        public SnifferPoint DisplayPoint => Test.CurrentPoint;

        public ICommand EditToggle
        {
            get => editToggle;

            set
            {
                if (Equals(editToggle, value))
                {
                    return;
                }

                editToggle = value;
            }
        }

        public ICommand ImageEdit
        {
            get => imageEdit;

            set
            {
                if (Equals(imageEdit, value))
                {
                    return;
                }

                imageEdit = value;
            }
        }

        public ICommand SaveTest
        {
            get => saveTest;

            set
            {
                if (Equals(saveTest, value))
                {
                    return;
                }

                saveTest = value;
            }
        }

        public ICommand EditPoint
        {
            get => editPoint;

            set
            {
                if (Equals(editPoint, value))
                {
                    return;
                }

                editPoint = value;
            }
        }

        public ICommand PointMove
        {
            get => pointMove;

            set
            {
                if (Equals(pointMove, value))
                {
                    return;
                }

                pointMove = value;
            }
        }

        public ICommand PointMoveStart
        {
            get => pointMoveStart;

            set
            {
                if (Equals(pointMoveStart, value))
                {
                    return;
                }

                pointMoveStart = value;
            }
        }

        public ICommand PointMoveFinish
        {
            get => pointMoveFinish;

            set
            {
                if (Equals(pointMoveFinish, value))
                {
                    return;
                }

                pointMoveFinish = value;
            }
        }

        public ICommand PointMouseEntered
        {
            get => pointMouseEntered;

            set
            {
                if (Equals(pointMouseEntered, value))
                {
                    return;
                }

                pointMouseEntered = value;
            }
        }

        public ICommand PointMouseLeft
        {
            get => pointMouseLeft;

            set
            {
                if (Equals(pointMouseLeft, value))
                {
                    return;
                }

                pointMouseLeft = value;
            }
        }

        public ICommand AddPoint
        {
            get => addPoint;

            set
            {
                if (Equals(addPoint, value))
                {
                    return;
                }

                addPoint = value;
            }
        }

        public ICommand DeletePoint
        {
            get => deletePoint;

            set
            {
                if (Equals(deletePoint, value))
                {
                    return;
                }

                deletePoint = value;
            }
        }

        public ICommand CutPoint
        {
            get => cutPoint;

            set
            {
                if (Equals(cutPoint, value))
                {
                    return;
                }

                cutPoint = value;
            }
        }

        public ICommand CopyPoint
        {
            get => copyPoint;

            set
            {
                if (Equals(copyPoint, value))
                {
                    return;
                }

                copyPoint = value;
            }
        }

        public ICommand PastePoint
        {
            get => pastePoint;

            set
            {
                if (Equals(pastePoint, value))
                {
                    return;
                }

                pastePoint = value;
            }
        }

        /// <summary>
        /// Copy of Test taken when edit mode starts; HandleEditToggle copies it back when leaving
        /// edit mode, undoing unsaved changes.
        /// </summary>
        private SnifferTest _testOriginal;

        private ICommand editToggle;

        private ICommand imageEdit;

        private ICommand saveTest;

        private ICommand pointMove;

        private ICommand pointMoveStart;

        private ICommand pointMoveFinish;

        private ICommand pointMouseEntered;

        private ICommand pointMouseLeft;

        private ICommand editPoint;

        /// <summary>
        /// Point being dragged: HandlePointMoveStart sets it, HandlePointMove moves it and
        /// HandlePointMoveFinish clears it; null means no drag is in progress.
        /// </summary>
        private SnifferPoint _activePoint;

        private ICommand addPoint;

        private ICommand deletePoint;

        private ICommand cutPoint;

        private ICommand copyPoint;

        private ICommand pastePoint;

        /// <summary>
        /// Popups do not move along with their window. For each generated item container, every
        /// Popup inside has its HorizontalOffset changed by one and then restored, which makes it
        /// recompute its screen position.
        /// </summary>
        private void UpdatePopups()
        {
            if (Test != null)
            {
                for (int i = 0; i < Test.Points.Count; i++)
                {
                    // ContainerFromIndex yields the presenter that PART_Control generated for the
                    // point at index i.
                    var container = (PART_Control.ItemContainerGenerator.ContainerFromIndex(i) as ContentPresenter);
                    foreach (var popup in container.FindVisualChildren<Popup>())
                    {
                        var offset = popup.HorizontalOffset;
                        popup.HorizontalOffset += 1;
                        popup.HorizontalOffset = offset;
                    }
                }
            }
        }

        /// <summary>
        /// Entering edit mode snapshots Test, and leaving it through this toggle restores that
        /// snapshot, so every edit made since entering is discarded. HandleSave sets InEdit to
        /// false directly and so keeps the edits.
        /// </summary>
        public void HandleEditToggle()
        {
            InEdit = !InEdit;
            if (InEdit)
            {
                _testOriginal = Test.Clone();
            }
            else
            {
                _testOriginal?.CopyTo(Test);
            }
        }

        public async void HandleImageEdit()
        {
            var openFileDialog = new OpenFileDialog
            {
                Filter =
                    "All files (*.*)|*.*|Jpeg Files (*.jpeg)|*.jpeg|Jpg Files (*.jpg)|*.jpg|Png Files (*.png)|*.png|Bmp Files (*.bmp)|*.bmp|Gif Files (*.gif)|*.gif",
                Multiselect = false,
                CheckFileExists = true,
                InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures),
            };

            // ShowDialog returns a nullable bool, so only an explicit true, meaning a file was
            // chosen, replaces the image.
            if (openFileDialog.ShowDialog() == true)
            {
                Test.TestImage = new BitmapImage(new Uri(openFileDialog.FileName));
            }
        }

        /// <summary>
        /// The repo receives Test first, then edit mode ends without restoring the snapshot, and
        /// only then is the repo written on a background thread.
        /// </summary>
        public async void HandleSave()
        {
            TestsRepo?.Update(Test);
            InEdit = false;
            await TestsRepoSave();
        }

        public void HandlePointMove(MouseEventArgs args)
        {
            if (CanEdit && InEdit && _activePoint != null)
            {
                var point = args.GetPosition(PART_Image);
                // Converts the mouse position over PART_Image into fractions of its size: at (150,
                // 50) over a 300 by 200 image, the location becomes (0.5, 0.25).
                _activePoint.Location = new Point(point.X / PART_Image.ActualWidth, point.Y / PART_Image.ActualHeight);
            }
        }

        /// <summary>
        /// A drag starts only when editing is both allowed and active; otherwise _activePoint stays
        /// null and HandlePointMove ignores movement.
        /// </summary>
        public void HandlePointMoveStart(SnifferPoint point)
        {
            if (CanEdit && InEdit)
            {
                _activePoint = point;
            }
        }

        public void HandlePointMoveFinish()
        {
            _activePoint = null;
        }

        public async void HandleEditPoint(SnifferPoint point)
        {
            var windowInstance = new PointEditWindow();

            WindowOpen = true;
            var result = windowInstance.ShowDialog(point, Test);
            WindowOpen = false;

            // On acceptance only TestsRepo.Update is called here; the repo's Save call happens in
            // HandleSave.
            if (result == true)
            {
                TestsRepo.Update(Test);
            }
        }

        public async void HandleAddPoint()
        {
            // Counts up from 1 to the first free name, comparing without regard to case: with "New
            // point 1" and "new point 2" present, the new point becomes "New point 3".
            var nameOffset = 1;
            while (
                Test.Points.Any(x => x.Name.Equals("New point " + nameOffset, StringComparison.InvariantCultureIgnoreCase))
            )
            {
                nameOffset++;
            }

            // The point is placed where the mouse is over PART_Image and stored as fractions of
            // the image size.
            var mousePosition = Mouse.GetPosition(PART_Image);
            Test.Points.Add(new SnifferPoint
            {
                Name = "New point " + nameOffset,
                Location = GetOffsetPoint(mousePosition),
            });
        }

        public async void HandleDeletePoint(SnifferPoint point)
        {
            Test.Points.Remove(point);
        }

        public async void HandleCutPoint(SnifferPoint point)
        {
            if (point == null)
            {
                return;
            }
            // The point is serialized to XML before it is removed, so a later paste can bring it
            // back.
            Clipboard.Clear();
            Clipboard.SetText(point.ToXml());
            Test.Points.Remove(point);
        }

        public void HandleCopyPoint(SnifferPoint point)
        {
            if (point == null)
            {
                return;
            }
            Clipboard.Clear();
            Clipboard.SetText(point.ToXml());
        }

        public async void HandlePastePoint()
        {
            // The location comes from the clipboard XML; only the name is replaced below.
            var point = SnifferPoint.FromXml(Clipboard.GetText());
            // The name is built from the test's name, trimmed at the end, plus " Copy " and the
            // first free number: for a test named "Kitchen " with no copies yet, it becomes
            // "Kitchen Copy 1".
            var namePrefix = Test.Name.TrimEnd() + " Copy ";
            var nameOffset = 1;
            while (
                Test.Points.Any(x => x.Name.Equals(namePrefix + nameOffset, StringComparison.InvariantCultureIgnoreCase))
            )
            {
                nameOffset++;
            }
            point.Name = namePrefix + nameOffset;
            Test.Points.Add(point);
        }

        /// <summary>
        /// Places the current-point display above the point, in image fractions, when its top stays
        /// below the image's top edge, and below the point otherwise. With the point at Y 0.1 and a
        /// display height of 0.15, top is -0.05, so 0.25 is returned; a top of exactly 0 also falls
        /// back to below.
        /// </summary>
        [DependsOn(nameof(Test))]
        public double PointDisplayTop
        {
            get
            {
                if (Test?.CurrentPoint is null)
                {
                    return 0;
                }

                var currentPoint = Test.CurrentPoint;
                var currentPointSize = GetOffsetPoint(new Point(PART_PointDisplay.ActualWidth, PART_PointDisplay.ActualHeight));
                var top = currentPoint.Location.Y - currentPointSize.Y;
                var bottom = currentPoint.Location.Y + currentPointSize.Y;

                return top > 0 ? top : bottom;
            }
        }

        /// <summary>
        /// Centres the display horizontally on the point, then clamps it between 0 and 1 minus its
        /// width: with X 0.95 and width 0.2, left is 0.85, which is clamped to 0.8.
        /// </summary>
        [DependsOn(nameof(Test))]
        public double PointDisplayLeft
        {
            get
            {
                if (Test?.CurrentPoint is null)
                {
                    return 0;
                }

                var currentPoint = Test.CurrentPoint;
                var currentPointSize = GetOffsetPoint(new Point(PART_PointDisplay.ActualWidth, PART_PointDisplay.ActualHeight));
                var left = Math.Max(0, currentPoint.Location.X - currentPointSize.X / 2);
                return Math.Min(1 - currentPointSize.X, left);
            }
        }

        [DependsOn(nameof(Test))]
        public Visibility PointDisplayVisibility
        {
            get
            {
                if (Test?.CurrentPoint is null)
                {
                    return Visibility.Collapsed;
                }

                return Visibility.Visible;
            }
        }

        /// <summary>
        /// Divides by the rendered size of PART_Image; with a zero size the double division gives
        /// infinity or NaN instead of throwing.
        /// </summary>
        private Point GetOffsetPoint(Point point)
        {
            return new Point(point.X / PART_Image.ActualWidth, point.Y / PART_Image.ActualHeight);
        }

        private async Task TestsRepoSave()
        {
            // The dependency property is read here on the UI thread, because GetValue may not be
            // called from the thread-pool thread that runs Save.
            var testsRepo = TestsRepo;
            if (testsRepo == null)
            {
                return;
            }
            await Task.Run(() => testsRepo.Save());
        }

        /// <summary>
        /// Follows the same pattern as CanEdit; its callback keeps ShowLiveDisplay and
        /// InEditOrDisplay up to date.
        /// </summary>
        public bool DisplayMode
        {
            get => (bool?)GetValue(DisplayModeProperty) ?? false;

            set
            {
                if (DisplayMode == value)
                {
                    return;
                }

                SetValue(DisplayModeProperty, value);
            }
        }
    }
}
