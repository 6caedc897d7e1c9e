using System;
using System.Drawing;

namespace MeldeNor.HMI
{
    public static class VisualTools
    {
        /// <summary>
        /// The preferred font, made smaller where needed so that <paramref name="text"/> fits in
        /// <paramref name="room"/>; it is never made larger.
        /// </summary>
        public static Font FindFont(Graphics g, string text, Size room, Font preferred)
        {
            if (string.IsNullOrEmpty(text)) return preferred;
            SizeF size = g.MeasureString(text, preferred);
            float scale = Math.Min(room.Width / size.Width, room.Height / size.Height);
            if (scale >= 1 || scale <= 0 || float.IsNaN(scale)) return preferred;
            return new Font(preferred.FontFamily, preferred.Size * scale, preferred.Style, preferred.Unit);
        }
    }
}
