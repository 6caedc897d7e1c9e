/*
 * Adds extension methods on Graphics that fill or outline a rectangle with rounded corners. The
 * int overloads convert their arguments and forward to the float overloads. Those build a
 * GraphicsPath with GetRoundedRect and pass it to FillPath or DrawPath. GetRoundedRect returns one
 * of three shapes: a plain rectangle when the radius is zero or less, a capsule from GetCapsule
 * when the radius reaches half the shorter side, or otherwise four quarter arcs closed into one
 * figure.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace MeldeNor.HMI
{
    public static class ExtendedGraphics
    {
        public static void FillRoundRectangle(this Graphics g, Brush brush, int x, int y, int width, int height, int radius)
        {
            // Each argument goes through Convert.ToSingle, so int and float callers share the same
            // path-building code.
            g.FillRoundRectangle(brush, Convert.ToSingle(x), Convert.ToSingle(y), Convert.ToSingle(width), Convert.ToSingle(height), Convert.ToSingle(radius));
        }

        public static void FillRoundRectangle(this Graphics g, Brush brush, float x, float y, float width, float height,
            float radius)
        {
            var path = GetRoundedRect(new RectangleF(x, y, width, height), radius);
            g.FillPath(brush, path);
        }

        public static void DrawRoundRectangle(this Graphics g, Pen pen, int x, int y, int width, int height, int radius)
        {
            g.DrawRoundRectangle(pen, Convert.ToSingle(x), Convert.ToSingle(y), Convert.ToSingle(width), Convert.ToSingle(height), Convert.ToSingle(radius));
        }

        public static void DrawRoundRectangle(this Graphics g, Pen pen, float x, float y, float width, float height,
            float radius)
        {
            var path = GetRoundedRect(new RectangleF(x, y, width, height), radius);
            g.DrawPath(pen, path);
        }

        /// <summary>
        /// Example: a 100x40 rectangle with radius 10 gets 20x20 corner arcs. With radius 20 or
        /// more, 20 &gt;= 40 / 2 holds, so the capsule branch is taken instead.
        /// </summary>
        private static GraphicsPath GetRoundedRect(RectangleF baseRect, float radius)
        {
            // if corner radius is less than or equal to zero, 
            // return the original rectangle 
            if (radius <= 0.0F)
            {
                var mPath = new GraphicsPath();
                mPath.AddRectangle(baseRect);
                mPath.CloseFigure();
                return mPath;
            }

            // if the corner radius is greater than or equal to 
            // half the width, or height (whichever is shorter) 
            // then return a capsule instead of a lozenge 
            if (radius >= Math.Min(baseRect.Width, baseRect.Height) / 2.0)
                return GetCapsule(baseRect);

            // create the arc for the rectangle sides and declare 
            // a graphics path object for the drawing 
            var diameter = radius * 2.0F;
            // The arc box is a diameter-sized square starting at the top-left corner. Moving its
            // X, then Y, then X again walks it clockwise round the corners. Each AddArc joins the
            // previous arc's end with a straight line, and those lines form the sides.
            var sizeF = new SizeF(diameter, diameter);
            var arc = new RectangleF(baseRect.Location, sizeF);
            var path = new GraphicsPath();

            // top left arc   
            path.AddArc(arc, 180, 90);

            // top right arc   
            arc.X = baseRect.Right - diameter;
            path.AddArc(arc, 270, 90);

            // bottom right arc 
            arc.Y = baseRect.Bottom - diameter;
            path.AddArc(arc, 0, 90);

            // bottom left arc 
            arc.X = baseRect.Left;
            path.AddArc(arc, 90, 90);

            // Closing the figure adds the left side, from the bottom-left arc back to the start of
            // the top-left arc.
            path.CloseFigure();
            return path;
        }

        /// <summary>
        /// Puts half circles on both short ends. Example: for 100x40, the diameter is 40, the left
        /// arc sweeps 180 degrees starting at 90, and the right arc box sits at X = 60. Squares,
        /// and sizes with a zero or negative side, fall to AddEllipse. Any exception also adds an
        /// ellipse, and the finally block closes the figure in every case.
        /// </summary>
        private static GraphicsPath GetCapsule(RectangleF baseRect)
        {
            var path = new GraphicsPath();
            try
            {
                float diameter;
                RectangleF arc;
                if (baseRect.Width > baseRect.Height && baseRect.Height > 0)
                {
                    // return horizontal capsule 
                    diameter = baseRect.Height;
                    var sizeF = new SizeF(diameter, diameter);
                    arc = new RectangleF(baseRect.Location, sizeF);
                    path.AddArc(arc, 90, 180);
                    arc.X = baseRect.Right - diameter;
                    path.AddArc(arc, 270, 180);
                }
                else if (baseRect.Width < baseRect.Height && baseRect.Width > 0)
                {
                    // return vertical capsule 
                    diameter = baseRect.Width;
                    var sizeF = new SizeF(diameter, diameter);
                    arc = new RectangleF(baseRect.Location, sizeF);
                    // For a vertical capsule the top half circle starts at 180 degrees and the
                    // bottom one at 0, each sweeping 180 degrees.
                    path.AddArc(arc, 180, 180);
                    arc.Y = baseRect.Bottom - diameter;
                    path.AddArc(arc, 0, 180);
                }
                else
                {
                    path.AddEllipse(baseRect);
                }
            }
            catch (Exception)
            {
                // ellipse 
                path.AddEllipse(baseRect);
            }
            finally
            {
                path.CloseFigure();
            }

            return path;
        }
    }
}
