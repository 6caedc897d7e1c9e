using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace MeldeNor.Utilities.Extensions
{
    public static class ScreenExtensions
    {
        /// <summary>
        /// The DPI of the monitor that holds the screen's top-left corner, from shcore.dll. Where that
        /// library is missing the call throws, which callers treat as an unknown DPI.
        /// </summary>
        public static void GetDpi(this Screen screen, DpiType dpiType, out uint dpiX, out uint dpiY)
        {
            var point = new Point(screen.Bounds.Left + 1, screen.Bounds.Top + 1);
            var monitor = MonitorFromPoint(point, MonitorDefaultToNearest);
            int result = GetDpiForMonitor(monitor, dpiType, out dpiX, out dpiY);
            if (result != 0)
                Marshal.ThrowExceptionForHR(result);
        }

        private const uint MonitorDefaultToNearest = 2;

        [DllImport("user32.dll")]
        private static extern IntPtr MonitorFromPoint(Point pt, uint dwFlags);

        [DllImport("shcore.dll")]
        private static extern int GetDpiForMonitor(IntPtr hmonitor, DpiType dpiType, out uint dpiX, out uint dpiY);
    }
}
