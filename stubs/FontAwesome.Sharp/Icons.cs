// A stand-in for FontAwesome.Sharp (not served here). The real library draws glyphs of the Font Awesome font; that
// font is not available here, so the WinForms controls draw a plain pictogram for each icon the project names, in the
// icon's colour and size. IconImage (WPF) only compiles: WPF does not run under Mono.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace FontAwesome.Sharp
{
    /// <summary>The icons the project names.</summary>
    public enum IconChar
    {
        None, Backward, Book, Check, CircleExclamation, ClipboardList, ExchangeAlt, Forward, Pause, Play,
        ScrewdriverWrench, ToggleOff, ToggleOn, WandMagicSparkles, X
    }

    public enum IconFont { Auto, Solid, Regular, Brands }

    /// <summary>Draws an icon as a pictogram into a square of the given size.</summary>
    public static class IconRenderer
    {
        public static Bitmap ToBitmap(this IconChar icon, Color color, int size)
        {
            var bitmap = new Bitmap(Math.Max(size, 1), Math.Max(size, 1));
            using (var g = Graphics.FromImage(bitmap))
            {
                g.SmoothingMode = SmoothingMode.AntiAlias;
                Draw(g, icon, color, new RectangleF(size * 0.1f, size * 0.1f, size * 0.8f, size * 0.8f));
            }
            return bitmap;
        }

        private static void Draw(Graphics g, IconChar icon, Color color, RectangleF r)
        {
            using (var brush = new SolidBrush(color))
            using (var pen = new Pen(color, Math.Max(1f, r.Width / 8f)) { StartCap = LineCap.Round, EndCap = LineCap.Round })
            {
                float l = r.Left, t = r.Top, w = r.Width, h = r.Height, cx = l + w / 2, cy = t + h / 2;
                switch (icon)
                {
                    case IconChar.None:
                        break;
                    case IconChar.Play:
                        g.FillPolygon(brush, new[] { new PointF(l + w * 0.2f, t), new PointF(l + w, cy), new PointF(l + w * 0.2f, t + h) });
                        break;
                    case IconChar.Pause:
                        g.FillRectangle(brush, l + w * 0.15f, t, w * 0.25f, h);
                        g.FillRectangle(brush, l + w * 0.6f, t, w * 0.25f, h);
                        break;
                    case IconChar.Forward:
                        g.FillPolygon(brush, new[] { new PointF(l, t), new PointF(cx, cy), new PointF(l, t + h) });
                        g.FillPolygon(brush, new[] { new PointF(cx, t), new PointF(l + w, cy), new PointF(cx, t + h) });
                        break;
                    case IconChar.Backward:
                        g.FillPolygon(brush, new[] { new PointF(l + w, t), new PointF(cx, cy), new PointF(l + w, t + h) });
                        g.FillPolygon(brush, new[] { new PointF(cx, t), new PointF(l, cy), new PointF(cx, t + h) });
                        break;
                    case IconChar.X:
                        g.DrawLine(pen, l, t, l + w, t + h);
                        g.DrawLine(pen, l + w, t, l, t + h);
                        break;
                    case IconChar.Check:
                        g.DrawLines(pen, new[] { new PointF(l, cy), new PointF(l + w * 0.35f, t + h * 0.85f), new PointF(l + w, t + h * 0.15f) });
                        break;
                    case IconChar.CircleExclamation:
                        g.FillEllipse(brush, r);
                        using (var white = new Pen(Color.White, pen.Width) { StartCap = LineCap.Round, EndCap = LineCap.Round })
                        {
                            g.DrawLine(white, cx, t + h * 0.2f, cx, t + h * 0.55f);
                            g.DrawLine(white, cx, t + h * 0.78f, cx, t + h * 0.8f);
                        }
                        break;
                    case IconChar.ToggleOn:
                    case IconChar.ToggleOff:
                        g.DrawRectangle(pen, l, t + h * 0.25f, w, h * 0.5f);
                        float knob = icon == IconChar.ToggleOn ? l + w * 0.55f : l + w * 0.05f;
                        g.FillEllipse(brush, knob, t + h * 0.3f, w * 0.4f, h * 0.4f);
                        break;
                    default:
                        // Icons without a pictogram of their own: a rounded frame with the icon name's initial.
                        g.DrawRectangle(pen, l, t, w, h);
                        using (var font = new Font(FontFamily.GenericSansSerif, Math.Max(1f, h * 0.5f), FontStyle.Bold, GraphicsUnit.Pixel))
                        using (var format = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                            g.DrawString(icon.ToString().Substring(0, 1), font, brush, r, format);
                        break;
                }
            }
        }
    }

    /// <summary>A button that shows an icon as its image.</summary>
    public class IconButton : Button
    {
        private IconChar iconChar = IconChar.None;
        private Color iconColor = Color.Black;
        private int iconSize = 48;

        public IconChar IconChar { get => iconChar; set { iconChar = value; UpdateIcon(); } }
        public Color IconColor { get => iconColor; set { iconColor = value; UpdateIcon(); } }
        public int IconSize { get => iconSize; set { iconSize = value; UpdateIcon(); } }
        /// <summary>
        /// IconFont is kept but never read here, so every icon comes out as the same pictogram
        /// whatever font is chosen, unlike FontAwesome.Sharp, where this setting picks the Font
        /// Awesome style (solid, regular or brands) that the glyph is drawn from.
        /// </summary>
        public IconFont IconFont { get; set; } = IconFont.Auto;

        private void UpdateIcon()
        {
            Image?.Dispose();
            Image = iconChar == IconChar.None ? null : iconChar.ToBitmap(iconColor, iconSize);
        }
    }

    /// <summary>A picture box that shows an icon, sized to IconSize.</summary>
    public class IconPictureBox : PictureBox
    {
        private IconChar iconChar = IconChar.None;
        private Color iconColor = Color.Black;
        private int iconSize = 32;

        public IconPictureBox()
        {
            SizeMode = PictureBoxSizeMode.CenterImage;
        }

        public IconChar IconChar { get => iconChar; set { iconChar = value; UpdateIcon(); } }
        public Color IconColor { get => iconColor; set { iconColor = value; UpdateIcon(); } }
        public int IconSize { get => iconSize; set { iconSize = value; Size = new Size(value, value); UpdateIcon(); } }
        /// <summary>
        /// As on IconButton, this stub ignores IconFont when drawing, while FontAwesome.Sharp uses
        /// it to pick the glyph's font style.
        /// </summary>
        public IconFont IconFont { get; set; } = IconFont.Auto;

        private void UpdateIcon()
        {
            Image?.Dispose();
            Image = iconChar.ToBitmap(iconColor, iconSize);
        }
    }

    /// <summary>A menu item that shows an icon as its image.</summary>
    public class IconMenuItem : ToolStripMenuItem
    {
        private IconChar iconChar = IconChar.None;

        public IconChar IconChar
        {
            get => iconChar;
            set { iconChar = value; Image = value == IconChar.None ? null : value.ToBitmap(Color.Black, 16); }
        }
    }
}
