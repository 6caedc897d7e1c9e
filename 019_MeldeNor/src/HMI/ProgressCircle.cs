/*
 * Renders a circular progress indicator into a new Bitmap that the caller owns. GetRender clears
 * the bitmap to the parent background and draws four layers in order: the disc (DrawInner), an arc
 * for the fraction (current - min) / (max - min) (DrawArc), a caption (DrawText), and an optional
 * centred number (DrawPercent). The brushes, font and StringFormat these methods share are static
 * and set in the static constructor. GetPartialRender draws only the disc.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace MeldeNor.HMI
{
    public class ProgressCircle
    {
        public static SolidBrush DefaultInner;
        public static SolidBrush DefaultOuter;

        private static Font _textFont;

        public static Font TextFont
        {
            get => _textFont;
            set
            {
                // Null is ignored, so TextFont, which DrawPercent and DrawText read, keeps its
                // last non-null font.
                if (value == null) return;
                _textFont = value;
            }
        }

        static ProgressCircle()
        {
            DefaultInner = new SolidBrush(Color.FromArgb(220, 220, 220));
            DefaultOuter = new SolidBrush(Color.FromArgb(97, 169, 219));
            TextFormat = new StringFormat()
            {
                Alignment = StringAlignment.Center,
                LineAlignment = StringAlignment.Center
            };
            TextFont = new Font("Arial", 12f, FontStyle.Regular);
        }

        /// <summary>
        /// Example: current 30, min 0, max 120 gives 0.25, a 90 degree arc. percentType selects the
        /// centre label, as described at DrawPercent.
        /// </summary>
        public static Bitmap GetRender(Rectangle bounds, SolidBrush inner, SolidBrush outer, string text, int current,
            int max, int percentType, Color arcColor, Color parentBack, int min = 0)
        {
            var width = bounds.Width;
            var height = bounds.Height;

            // Solve a rare bug where a Product is found complete due to being deleted by this ||partial|| method
            // It simply ignores it being complete (if we set max to 1 above min, the percent becomes 0 1 maybe but < 1 will never be complete)
            if (max == min) max = min + 1;

            var bitmap = new Bitmap(bounds.Width, bounds.Height);
            var g = Graphics.FromImage(bitmap);
            g.Clear(parentBack);
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
            g.SmoothingMode = SmoothingMode.AntiAlias;

            // Order matters: the disc is painted first, and the arc and both texts are drawn on
            // top of it.
            DrawInner(g, bounds, inner);
            // Because max was raised when it equalled min, the divisor is never zero. With min =
            // max = 5 and current 5, max becomes 6 and the fraction is 0.
            DrawArc(g, bounds, new SolidBrush(arcColor), (current - min) / (float)(max - min));
            DrawText(g, bounds, text);
            DrawPercent(g, bounds, current, max, percentType, outer, min);


            return bitmap;
        }

        public static Bitmap GetPartialRender(Rectangle bounds, SolidBrush inner)
        {
            var width = bounds.Width;
            var height = bounds.Height;

            var bitmap = new Bitmap(bounds.Width, bounds.Height);
            // Only the disc is drawn, so the corners outside the circle stay transparent.
            bitmap.MakeTransparent();
            var g = Graphics.FromImage(bitmap);
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
            g.SmoothingMode = SmoothingMode.AntiAlias;

            DrawInner(g, bounds, inner);
            return bitmap;
        }

        /// <summary>
        /// Fractions above 1 wrap. For 1.25, the first arc is given a 450 degree sweep, which
        /// covers the whole ring, and the darker arc then sweeps 90 degrees from the top. For
        /// exactly 2.0, 2 % 1 is 0, so no darker arc is drawn.
        /// </summary>
        public static void DrawArc(Graphics g, Rectangle bounds, SolidBrush outer, float percent)
        {
            // subtract of 1 so the circle never goes under the cutoff
            bounds.Width -= 1;
            bounds.Height -= 1;

            float percentMore = percent > 1f ? percent % 1f : 0f;

            // Example: width 201 shrinks to 200, so max is 95, the pen is 7.6 wide and the padding
            // is 3.325.
            float max = (bounds.Width / 2f) - 5;
            float penSize = max * 0.08f;
            float padding = max * 0.035f;
            var rect = new RectangleF(bounds.X + padding, bounds.Y + padding, bounds.Width - (padding * 2),
                bounds.Height - (padding * 2));

            var pen = new Pen(outer, penSize);
            pen.SetLineCap(LineCap.Square, LineCap.Square, DashCap.Flat);
            // The arc starts at -90 degrees (the top) and positive sweeps run clockwise.
            g.DrawArc(pen, rect, -90, 360 * percent);

            var outerDarkerPen = new Pen(new SolidBrush(ControlPaint.Dark(outer.Color, 0.3f)), penSize);
            outerDarkerPen.SetLineCap(LineCap.Square, LineCap.Square, DashCap.Flat);
            g.DrawArc(outerDarkerPen, rect, -90, 360 * percentMore);
        }

        /// <summary>
        /// percentType 0 draws nothing, 1 draws a percentage, 2 draws "current / max" and 3 draws
        /// current alone; any other value also draws nothing. The font size uses integer division:
        /// width 250 gives 250 / 100 * 10 = 20, and widths below 200 fall to the floor of 12.
        /// </summary>
        public static void DrawPercent(Graphics g, Rectangle bounds, int current, int max, int percentType,
            SolidBrush outer, int min = 0)
        {
            var textF = new Font(TextFont.FontFamily, Math.Max(12, bounds.Width / 100 * 10), FontStyle.Regular);
            switch (percentType)
            {
                // no text
                case 0:
                    return;

                // against max
                case 1:
                    // The cast truncates, so 2 of 3 shows 66%.
                    var percentIntMax = max == min ? 0 : (int)(((current - min) / (float)(max - min)) * 100f);
                    g.DrawString($"{percentIntMax}%", textF,
                        outer,
                        bounds,
                        TextFormat);
                    break;

                // just max
                case 2:
                    g.DrawString($"{current} / {max}", textF,
                        outer,
                        bounds,
                        TextFormat);
                    break;

                // just absolute current
                case 3:
                    g.DrawString($"{current}", textF,
                        outer,
                        bounds,
                        TextFormat);
                    break;
            }
        }

        /// <summary>
        /// Returns without drawing for a null or empty caption. Scaling Y and Height by 1.2 moves
        /// the centred text lower. For bounds (0, 0, 200, 200) the box becomes 240 high, so the
        /// text centre moves from y 100 to 120.
        /// </summary>
        public static void DrawText(Graphics g, Rectangle bounds, string text)
        {
            var textF = new Font(TextFont.Name, Math.Max(12, bounds.Width / 100 * 10), FontStyle.Regular);
            if (string.IsNullOrEmpty(text)) return;

            float offsetPercent = 1.2f; // Move the product name away a bit from the circle
            var percentBounds = new Rectangle(bounds.X, (int)(bounds.Y * offsetPercent), bounds.Width,
                (int)(bounds.Height * offsetPercent));
            g.DrawString(text, textF, Brushes.SlateGray, percentBounds, TextFormat);
        }

        /// <summary>
        /// Width alone sets the size: width 200 gives a lighter disc of diameter 200, then the
        /// inner disc inset by 5 with diameter 190.
        /// </summary>
        private static void DrawInner(Graphics g, Rectangle bounds, SolidBrush inner)
        {
            var innerSurround = new SolidBrush(ControlPaint.Light(inner.Color));

            var max = bounds.Width / 2f;
            FillCircle(g, innerSurround, bounds.X, bounds.Y, max);

            var padding = max * 0.05f;
            FillCircle(g, inner, bounds.X + padding, bounds.Y + padding, max - padding);
        }

        private static void DrawCircle(Graphics g, Pen pen, float x, float y, float radius)
        {
            g.DrawEllipse(pen, x, y, radius + radius, radius + radius);
        }

        /// <summary>
        /// x and y are the top-left of the bounding square, not the centre; the diameter is twice
        /// the radius.
        /// </summary>
        private static void FillCircle(Graphics g, Brush brush, float x, float y, float radius)
        {
            g.FillEllipse(brush, x, y, radius + radius, radius + radius);
        }

        /// <summary>
        /// Centred both ways; set by the static constructor and shared by DrawPercent and DrawText.
        /// </summary>
        internal static StringFormat TextFormat;
    }
}
