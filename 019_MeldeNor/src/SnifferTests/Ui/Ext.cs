/*
 * Extension that returns an element's full rendered bounds, expressed in the coordinate space of
 * one of its visual ancestors.
 */
using System.Windows;
using System.Windows.Media;

namespace MeldeNor.SnifferTests.Ui
{
    static class Ext
    {
        public static Rect BoundsRelativeTo(this FrameworkElement element, Visual relativeTo) =>
            element.TransformToAncestor(relativeTo)
                .TransformBounds(new Rect(0, 0, element.ActualWidth, element.ActualHeight));
    }
}
