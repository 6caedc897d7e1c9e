/*
 * Keeps a static list of shown toasts and lays them out again whenever one is added or removed.
 * AddToast ignores null, disposed or already listed toasts and places the new one before showing
 * it. RemoveToast closes the toast and re-stacks the rest, so gaps close up.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace MeldeNor.Toasts
{
    /// <summary>
    /// Shows toasts stacked upwards from the bottom-right corner of the working area of their owner's screen.
    /// </summary>
    public static class ToastManager
    {
        private const int Gap = 8;
        private static readonly List<ToastNotification> Toasts = new List<ToastNotification>();

        public static void AddToast(ToastNotification toast)
        {
            if (toast == null || toast.IsDisposed || Toasts.Contains(toast)) return;
            Toasts.Add(toast);
            Arrange();
            toast.Show();
        }

        public static void RemoveToast(ToastNotification toast)
        {
            if (toast == null || !Toasts.Remove(toast)) return;
            toast.Close();
            Arrange();
        }

        private static void Arrange()
        {
            var bottoms = new Dictionary<Screen, int>();
            foreach (var toast in Toasts)
            {
                Screen screen = toast.OwnerControl != null && !toast.OwnerControl.IsDisposed
                    ? Screen.FromControl(toast.OwnerControl) : Screen.PrimaryScreen;
                Rectangle area = screen.WorkingArea;
                // Each screen keeps its own running bottom edge, so toasts on different screens
                // stack separately. With a working area bottom of 1040 and toasts 64 high, the
                // first toast's top is 968 and the next one's bottom is 960.
                int bottom = bottoms.TryGetValue(screen, out int b) ? b : area.Bottom - Gap;
                toast.Location = new Point(area.Right - toast.Width - Gap, bottom - toast.Height);
                bottoms[screen] = bottom - toast.Height - Gap;
            }
        }
    }
}
