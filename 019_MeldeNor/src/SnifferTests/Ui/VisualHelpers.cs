/*
 * Extension that walks the visual tree below an element depth-first and yields every descendant of
 * a given type.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;

namespace MeldeNor.SnifferTests.Ui
{
    static class VisualHelpers
    {
        /// <summary>
        /// Each match is yielded before its own descendants, in VisualTreeHelper child order; the
        /// parent itself is never returned.
        /// </summary>
        public static IEnumerable<T> FindVisualChildren<T>(this DependencyObject parent) where T : DependencyObject
        {
            int childrenCount = VisualTreeHelper.GetChildrenCount(parent);
            for (int i = 0; i < childrenCount; i++)
            {
                var child = VisualTreeHelper.GetChild(parent, i);
                if (child is T t)
                {
                    yield return t;
                }

                foreach (var descendant in child.FindVisualChildren<T>())
                {
                    yield return descendant;
                }
            }
        }
    }
}
