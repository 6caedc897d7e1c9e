/*
 * Draws a gauge into a Bitmap when asked; the class is not a control. GetRender paints a rounded
 * bar with a gradient from red at the ends through yellow to green midway in the valid range. It
 * then adds tick lines and labels for Min, ValidMin, ValidMax and Max, and a triangle marking
 * Value. GetRender returns null when called within 250 ms of the last successful render, and on
 * any exception. Orientation follows whether Width exceeds Height. The range setters set ReDraw
 * when a value changes.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace MeldeNor.HMI
{
    public class TrackBar
    {
        /// <summary>
        /// Each zone colour has alpha 190, so the gradient and marker are partly see-through.
        /// </summary>
        private Color BadColor { get; set; } = Color.FromArgb(190, 192, 57, 43);
        private Color MediumColor { get; set; } = Color.FromArgb(190, 244, 208, 63);
        private Color GoodColor { get; set; } = Color.FromArgb(190, 39, 174, 96);

        public Color ForeColor { get; set; } = Color.FromArgb(225, 245, 245, 245);

        public bool ReDraw { get; set; } = true;
        public int Width { get; set; } = 135;
        public int Height { get; set; } = 400;

        /// <summary>
        /// The bar keeps 20 px of the length for margins and leaves 100 px of the cross axis for
        /// labels. With the defaults of 135x400 the layout is vertical: BarWidth is 35 and
        /// BarHeight is 380.
        /// </summary>
        public int BarWidth => OrientationHorizontal ? Width - 20 : Width - 100;

        public int BarHeight => OrientationHorizontal ? Height - 100 : Height - 20;

        public int PaddingSize = 10; // the arbitrarily picked size in pixels of the invisible border

        /// <summary>
        /// Replaced on every successful render with a very light tint of the marker colour.
        /// </summary>
        public SolidBrush FrontBrush;
        public void RequireRedraw() => ReDraw = true;

        /// <summary>
        /// The defaults of 135 and 400 already pass these minimums. Width and Height set after
        /// construction are not clamped.
        /// </summary>
        public TrackBar()
        {
            FrontBrush = new SolidBrush(ForeColor);
            if (Width < 120) Width = 120;
            if (Height < 120) Height = 120;
        }

        private bool _circleSlider = false;
        public bool CircleSlider
        {
            get => _circleSlider;
            set
            {
                if (_circleSlider != value)
                {
                    _circleSlider = value;
                    RequireRedraw();
                }
            }
        }

        /// <summary>
        /// A square counts as vertical.
        /// </summary>
        public bool OrientationHorizontal => Width > Height;

        private float _value = 0.5f;
        public float Value
        {
            get => _value;
            set
            {
                // A change of 0.001 or less is dropped, not stored: setting 0.5005 over 0.5 keeps
                // 0.5. The other range setters use the same rule.
                if (Math.Abs(_value - value) > 0.001f)
                {
                    _value = value;
                    RequireRedraw();
                }
            }
        }

        private float _min = 0; // Minimum value
        private float _max = 1; // Maximum value

        private float _validMin = 0.333f; // Minimum valid value
        private float _validMax = 0.666f; // Maximum valid value

        public float Min
        {
            get => _min;
            set
            {
                if (Math.Abs(_min - value) > 0.001f)
                {
                    _min = value;
                    RequireRedraw();
                }
            }
        }

        public float Max
        {
            get => _max;
            set
            {
                if (Math.Abs(_max - value) > 0.001f)
                {
                    _max = value;
                    RequireRedraw();
                }
            }
        }

        public float ValidMin
        {
            get => _validMin;
            set
            {
                if (Math.Abs(_validMin - value) > 0.001f)
                {
                    _validMin = value;
                    RequireRedraw();
                }
            }
        }

        public float ValidMax
        {
            get => _validMax;
            set
            {
                if (Math.Abs(_validMax - value) > 0.001f)
                {
                    _validMax = value;
                    RequireRedraw();
                }
            }
        }

        /// <summary>
        /// Not clamped: values outside Min..Max give results below 0 or above 1. Example: Min 0,
        /// Max 10, Value 2.5 gives 0.25.
        /// </summary>
        public float Percent => (_value - Min) / (Max - Min);

        public bool AutoDetermineOrientation { get; set; } = true;

        public bool ShowCurrent { get; set; } = true;

        /// <summary>
        /// The bitmap is created before the throttle check and disposed if the check fails.
        /// LastRender starts at construction time, so a call within 250 ms of creating the object
        /// also returns null.
        /// </summary>
        public Bitmap GetRender()
        {
            Bitmap bitmap = null;
            Graphics g = null;
            try
            {
                bitmap = new Bitmap(Width, Height);

                if (DateTime.Now.Subtract(LastRender).TotalMilliseconds < 250)
                {
                    bitmap.Dispose();
                    return null;
                }

                bitmap.MakeTransparent();
                g = Graphics.FromImage(bitmap);

                // With the defaults, Math.Min(35, 380) / 35 = 1, and this unit scales the corner
                // radius, pens, fonts and offsets below.
                var borderSize = Math.Min(BarWidth, BarHeight) / 35f;

                g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
                g.SmoothingMode = SmoothingMode.AntiAlias;
                g.InterpolationMode = InterpolationMode.High;

                // Colored part
                var validMinPercent = (ValidMin - Min) / (Max - Min);
                // These map the valid limits to 0..1 positions along the bar. They are used both
                // as gradient stops and for the middle tick lines.
                var validMaxPercent = (ValidMax - Min) / (Max - Min);

                var area = GetArea();

                // A LBG allows you to designate colors to be placed at their position on the track
                var colorBlend = new ColorBlend(5)
                {
                    Colors = new[] { BadColor, MediumColor, GoodColor, MediumColor, BadColor },
                    Positions = new[]
                        { 0, validMinPercent, (validMinPercent + validMaxPercent) / 2, validMaxPercent, 1 }
                };

                // Angle 0 runs the gradient left to right and 90 runs it top to bottom. Its five
                // stops go from position 0 to 1, matching the ColorBlend set as
                // InterpolationColors.
                using (var colorBlendingBrush = new LinearGradientBrush(area, Color.White, Color.White,
                           OrientationHorizontal ? 0 : 90))
                {
                    colorBlendingBrush.InterpolationColors = colorBlend;
                    // This resolves to the float overload in ExtendedGraphics, with a corner
                    // radius of twice borderSize.
                    g.FillRoundRectangle(colorBlendingBrush, area.X, area.Y, area.Width, area.Height, borderSize * 2);
                }

                // Lines
                area.Inflate(OrientationHorizontal ? 0 : (int)(borderSize * -1.5), !OrientationHorizontal ? 0 : (int)(borderSize * -1.5));

                // Lines will be drawn after 1.2 times the start of the area
                var startCorrection = 1.2f;
                var endCorrection = 0.75f;

                // Traced with the defaults in vertical layout: the area starts as (10, 10, 15,
                // 360), and the inflate by (int)-1.5 = -1 gives X 11 and Width 13. The min line
                // sits at y = 10 * 1.2 = 12 and the max line at 10 * 0.75 + 360 = 367.5. The valid
                // lines sit at about 129.9 and 249.8. The corrections scale the start coordinate,
                // not the length.
                var minStartCorrected = new PointF(OrientationHorizontal ? area.X * startCorrection : area.X,
                    OrientationHorizontal ? area.Y : area.Y * startCorrection);
                var minEnd = new PointF(OrientationHorizontal ? area.X * startCorrection : area.X + area.Width,
                    OrientationHorizontal ? area.Y + area.Height : area.Y * startCorrection);

                var validMinStart = new PointF(OrientationHorizontal ? area.X + area.Width * validMinPercent : area.X,
                    OrientationHorizontal ? area.Y : area.Y + area.Height * validMinPercent);
                var validMinEnd = new PointF(OrientationHorizontal ? area.X + area.Width * validMinPercent : area.X + area.Width,
                    OrientationHorizontal ? area.Y + area.Height : area.Y + area.Height * validMinPercent);

                var validMaxStart = new PointF(OrientationHorizontal ? area.X + area.Width * validMaxPercent : area.X,
                    OrientationHorizontal ? area.Y : area.Y + area.Height * validMaxPercent);
                var validMaxEnd = new PointF(OrientationHorizontal ? area.X + area.Width * validMaxPercent : area.X + area.Width,
                    OrientationHorizontal ? area.Y + area.Height : area.Y + area.Height * validMaxPercent);

                var maxStart = new PointF(OrientationHorizontal ? area.X * endCorrection + area.Width : area.X,
                    OrientationHorizontal ? area.Y : area.Y * endCorrection + area.Height);
                var maxEnd = new PointF(OrientationHorizontal ? area.X * endCorrection + area.Width : area.X + area.Width,
                    OrientationHorizontal ? area.Y + area.Height : area.Y * endCorrection + area.Height);

                // The semi-transparent dark grey lines are 1.5 times borderSize wide.
                using (var borderPen = new Pen(Color.FromArgb(160, 50, 50, 50), borderSize*1.5f))
                {
                    g.DrawLine(borderPen, minStartCorrected, minEnd);
                    g.DrawLine(borderPen, validMinStart, validMinEnd);
                    g.DrawLine(borderPen, validMaxStart, validMaxEnd);
                    g.DrawLine(borderPen, maxStart, maxEnd);
                }

                // Text
                var fontSize = borderSize * 11.5f;
                // Each label is placed at the end point of its line, moved 5 units across the bar
                // and back 7 units along it. With the defaults the Min label lands at (24 + 5, 12
                // - 7) = (29, 5), at size 11.5.
                var offSet = borderSize * 5f;
                var backOffSet = borderSize * -7f;
                var fontBrush = Brushes.Black;
                g.DrawString(Min.ToString() ?? "", new Font(FontFamily.GenericMonospace, fontSize),
                    fontBrush, new PointF(minEnd.X + (OrientationHorizontal ? backOffSet : offSet), minEnd.Y + (OrientationHorizontal ? offSet : backOffSet)));

                g.DrawString(ValidMin.ToString() ?? "",
                    new Font(FontFamily.GenericMonospace, fontSize), fontBrush,
                    new PointF(validMinEnd.X + (OrientationHorizontal ? backOffSet : offSet),
                        validMinEnd.Y + (OrientationHorizontal ? offSet : backOffSet)));

                g.DrawString(ValidMax.ToString() ?? "",
                    new Font(FontFamily.GenericMonospace, fontSize), fontBrush, new PointF(validMaxEnd.X + (OrientationHorizontal ? backOffSet : offSet), validMaxEnd.Y + (OrientationHorizontal ? offSet : backOffSet)));

                g.DrawString(Max.ToString() ?? "", new Font(FontFamily.GenericMonospace, fontSize),
                    fontBrush, new PointF(maxEnd.X + (OrientationHorizontal ? backOffSet : offSet), maxEnd.Y + (OrientationHorizontal ? offSet : backOffSet)));

                // Triangle
                var triangleSize = Math.Min(BarWidth, BarHeight) - (PaddingSize / 0.65f);
                // Defaults: 35 - 10 / 0.65 is about 19.6, so the vertical triangle is 19.6 wide
                // and about 22.6 tall. Its position uses BarHeight * Percent, not the inset area:
                // Value 0.5 puts its top at about 180.2.
                var width = OrientationHorizontal ? triangleSize * 1.15f : triangleSize;
                var height = OrientationHorizontal ? triangleSize : triangleSize * 1.15f;

                var x = OrientationHorizontal ? BarWidth * Percent - (triangleSize / 2) : PaddingSize / 2f;
                var y = OrientationHorizontal ? PaddingSize / 2f : BarHeight * Percent - (triangleSize / 2);

                var points = GetTriangle(new RectangleF(x, y, width, height));

                // The marker is filled with a very light tint of the zone colour and outlined in
                // the same colour at 60% brightness.
                FrontBrush = new SolidBrush(ControlPaint.LightLight(GetCurrentColor()));
                g.FillPolygon(FrontBrush, points);
                g.DrawPolygon(new Pen(AdjustBrightness(GetCurrentColor(), 0.6f), 1.8f), points);

                // Only a successful render restarts the 250 ms throttle.
                LastRender = DateTime.Now;
                return bitmap;
            }
            catch (Exception)
            {
                // Any failure while drawing discards the bitmap, and the caller gets null.
                bitmap?.Dispose();
                return null;
            }
            finally
            {
                g?.Dispose();
            }
        }


        /// <summary>
        /// Scales RGB, caps each channel at 255 and keeps alpha. Factor 0.6 on (39, 174, 96) gives
        /// (23, 104, 57).
        /// </summary>
        private Color AdjustBrightness(Color color, float factor)
        {
            var r = color.R * factor > 255 ? 255 : color.R * factor;
            var g = color.G * factor > 255 ? 255 : color.G * factor;
            var b = color.B * factor > 255 ? 255 : color.B * factor;

            return Color.FromArgb(color.A, (int)r, (int)g, (int)b);
        }


        /// <summary>
        /// Both limits are inclusive. The marker is only ever Good or Bad; MediumColor appears only
        /// in the gradient.
        /// </summary>
        private Color GetCurrentColor()
        {
            return Value >= ValidMin && Value <= ValidMax ? GoodColor : BadColor;
        }

        /// <summary>
        /// The horizontal triangle points down from its top edge. The vertical one points right,
        /// with its tip at mid-height on the right edge.
        /// </summary>
        private PointF[] GetTriangle(RectangleF area)
        {
            return OrientationHorizontal
                ? new[]
                {
                    // X
                    new PointF(area.X, area.Y),
                    new PointF(area.X + area.Width, area.Y),
                    new PointF(area.X + area.Width / 2, area.Y + area.Height)
                }
                : new[]
                {
                    // Y
                    new PointF(area.X, area.Y),
                    new PointF(area.X, area.Y + area.Height),
                    new PointF(area.X + area.Width, area.Y + area.Height / 2)
                };
        }

        /// <summary>
        /// With lineOffset 0 this is the bar size inset by PaddingSize on every side: (10, 10, 15,
        /// 360) for the defaults.
        /// </summary>
        private Rectangle GetArea()
        {
            var x = PaddingSize;
            var y = PaddingSize;
            const int lineOffset = 0;

            return new Rectangle(x + lineOffset, y + lineOffset,
                BarWidth - PaddingSize * 2 - lineOffset * 2, BarHeight - PaddingSize * 2 - lineOffset * 2);
        }

        /// <summary>
        /// An integer version of the rounded outline, with a plain rectangle for radius 0. Unlike
        /// GetRoundedRect it has no capsule fallback for large radii.
        /// </summary>
        public static GraphicsPath RoundedRect(Rectangle bounds, int radius)
        {
            int diameter = radius * 2;
            var size = new Size(diameter, diameter);
            var arc = new Rectangle(bounds.Location, size);
            var path = new GraphicsPath();
            if (radius == 0)
            {
                path.AddRectangle(bounds); // make normal rectangle
                return path;
            }

            // top left arc
            path.AddArc(arc, 180, 90);
            // top right 
            arc.X = bounds.Right - diameter;
            path.AddArc(arc, 270, 90);
            // bottom right
            arc.Y = bounds.Bottom - diameter;
            path.AddArc(arc, 0, 90);
            // bottom left
            arc.X = bounds.Left;
            path.AddArc(arc, 90, 90);

            path.CloseFigure();
            return path;
        }

        /// <summary>
        /// GetRender compares the current time with this value to enforce the 250 ms gap.
        /// </summary>
        public DateTime LastRender { get; set; } = DateTime.Now;
    }
}
