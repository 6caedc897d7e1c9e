using System.Windows;
using System.Windows.Input;

namespace MeldeNor.SnifferTests.Ui
{
    /// <summary>
    /// Hands the map's mouse events to its point commands: press a marker to start moving its point, move to
    /// drag it, release to drop it; entering and leaving a marker raise PointMouseEnter and PointMouseLeave.
    /// </summary>
    public partial class PointsMap
    {
        private static SnifferPoint PointOf(object sender) => (sender as FrameworkElement)?.DataContext as SnifferPoint;

        private void HandleMarkerDown(object sender, MouseButtonEventArgs e) => PointMoveStart.Execute(PointOf(sender));

        private void HandleMouseMove(object sender, MouseEventArgs e) => PointMove.Execute(e);

        private void HandleMouseUp(object sender, MouseButtonEventArgs e) => PointMoveFinish.Execute(null);

        private void HandleMarkerEnter(object sender, MouseEventArgs e) => PointMouseEntered.Execute(PointOf(sender));

        private void HandleMarkerLeave(object sender, MouseEventArgs e) => PointMouseLeft.Execute(PointOf(sender));
    }
}
