using System;
using System.Drawing;
using System.Windows.Forms;

namespace MeldeNor.HMI
{
    /// <summary>
    /// Focusable tile. InnerText is large and centred, Text sits in the bottom 30%, and the tile
    /// draws an outline, a hover tint and a focus rectangle.
    /// </summary>
    public sealed class MatteTile : Panel
    {
        private bool Hovered { get; set; }

        public string InnerText { get; set; } = "Test";
        public Color OutlineColor { get; set; } = Color.FromArgb(0, 0, 0, 0);

        private readonly StringFormat format = new StringFormat();

        public MatteTile()
        {
            format.LineAlignment = StringAlignment.Center;
            format.Alignment = StringAlignment.Center;
            DoubleBuffered = true;
            // A Panel is not selectable by default. Without these two settings the tile would
            // never take focus or receive the arrow and Delete keys.
            TabStop = true;
            SetStyle(ControlStyles.Selectable, true);
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            Hovered = true;
            Invalidate();
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            Hovered = false;
            Invalidate();
        }

        /// <summary>
        /// Repaints on each focus change so OnPaint can add or drop the focus rectangle.
        /// </summary>
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            Invalidate();
        }

        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
            Invalidate();
        }

        // Arrow key navigation
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);

            // Offsets are (row, column). Handled keys are marked so they are not processed
            // further.
            switch (e.KeyCode)
            {
                case Keys.Up:
                    NavigateToAdjacentTile(-1, 0);
                    e.Handled = true;
                    break;
                case Keys.Down:
                    NavigateToAdjacentTile(1, 0);
                    e.Handled = true;
                    break;
                case Keys.Left:
                    NavigateToAdjacentTile(0, -1);
                    e.Handled = true;
                    break;
                case Keys.Right:
                    NavigateToAdjacentTile(0, 1);
                    e.Handled = true;
                    break;
                // Delete key to remove tile
                case Keys.Delete:
                    RemoveTile();
                    e.Handled = true;
                    break;
            }
        }

        // Navigate to adjacent tile based on arrow keys
        private void NavigateToAdjacentTile(int rowOffset, int colOffset)
        {
            // Find parent FlowLayoutPanel
            if (Parent is System.Windows.Forms.FlowLayoutPanel flowPanel)
            {
                // Get the index of the current tile
                var currentIndex = flowPanel.Controls.GetChildIndex(this);
                var totalControls = flowPanel.Controls.Count;

                // With a single child there is nothing to move to.
                if (totalControls <= 1) return;

                // Calculate number of rows/columns based on layout direction
                // For TopDown flow: controls are arranged in columns
                // For LeftToRight flow: controls are arranged in rows
                var newIndex = currentIndex;

                // TopDown moves up and down by one. Left and right jump by the computed count. For
                // example, a 600 px panel with 180 px tiles and panel margins of 10 + 10 gives 600
                // / 200 = 3.
                if (flowPanel.FlowDirection == FlowDirection.TopDown)
                {
                    // Vertical layout: up/down move linearly, left/right jump multiple items
                    if (rowOffset != 0)
                    {
                        newIndex = Math.Max(0, Math.Min(totalControls - 1, currentIndex + rowOffset));
                    }
                    else if (colOffset != 0)
                    {
                        // Skip to item N places away (horizontally) in the vertical layout
                        var itemsPerColumn = Math.Max(1, flowPanel.Height / (Height + flowPanel.Margin.Top + flowPanel.Margin.Bottom));
                        // Math.Max(1) keeps the jump at least 1 when a tile is taller than the
                        // panel. The result is clamped, so at either end it stays on the first or
                        // last child instead of wrapping.
                        newIndex = Math.Max(0, Math.Min(totalControls - 1, currentIndex + (colOffset * itemsPerColumn)));
                    }
                }
                else
                {
                    // Horizontal layout: left/right move linearly, up/down jump multiple items
                    if (colOffset != 0)
                    {
                        newIndex = Math.Max(0, Math.Min(totalControls - 1, currentIndex + colOffset));
                    }
                    else if (rowOffset != 0)
                    {
                        // Skip to item N places away (vertically) in the horizontal layout
                        var itemsPerRow = Math.Max(1, flowPanel.Width / (Width + flowPanel.Margin.Left + flowPanel.Margin.Right));
                        newIndex = Math.Max(0, Math.Min(totalControls - 1, currentIndex + (rowOffset * itemsPerRow)));
                    }
                }

                // Navigate to the new tile if it's different
                if (newIndex != currentIndex && newIndex >= 0 && newIndex < totalControls)
                {
                    // Only another MatteTile is a target. Any other control at that index stops
                    // the move. OnClick raises Click on the new tile as if it had been clicked.
                    if (flowPanel.Controls[newIndex] is MatteTile nextTile)
                    {
                        nextTile.Focus();
                        nextTile.OnClick(EventArgs.Empty);
                    }
                }
            }
        }

        // Remove this tile
        private void RemoveTile()
        {
            // Find and click the remove option in context menu
            if (ContextMenuStrip != null)
            {
                // Clicks the first context-menu item whose text contains "remove" in any case.
                // With no menu or no match, Delete does nothing.
                foreach (ToolStripItem item in ContextMenuStrip.Items)
                {
                    if (item is ToolStripMenuItem menuItem && menuItem.Text.ToLower().Contains("remove"))
                    {
                        menuItem.PerformClick();
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Paint order matters: hover tint first, then both texts, then the outline, then the focus
        /// rectangle on top.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);

            if (Hovered)
            {
                using (var hoverBrush = new SolidBrush(ControlPaint.Light(BackColor)))
                    e.Graphics.FillRectangle(hoverBrush, 0, 0, Width, Height);
            }

            // The bitmap has the control's own size, so the centring offset below works out to 0.
            var inner = new Bitmap(Width, Height);
            var gI = Graphics.FromImage(inner);
            var gB = e.Graphics;
            gI.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
            // The starting size scales with width. A 200 px wide tile starts at about 46 pt.
            var startI = new Font("Roboto", Width / 4.35f, FontStyle.Bold, GraphicsUnit.Point);
            var fontI = VisualTools.FindFont(gB, InnerText, Size, startI);
            using (var brushI = new SolidBrush(ForeColor))
                gI.DrawString(InnerText, fontI, brushI, new RectangleF(0, 0, Width, Height),
                    format);
            gB.DrawImageUnscaled(inner, Width / 2 - inner.Width / 2, Height / 2 - inner.Height / 2);
            gI.Dispose();
            inner.Dispose();
            fontI.Dispose();
            startI.Dispose();

            // Text is confined to the bottom band. A 200 px tall tile gives a band from y 140 to
            // 200.
            var startT = new Font("Roboto", Width / 12f, FontStyle.Regular, GraphicsUnit.Point);
            var fontT = VisualTools.FindFont(gB, Text, new Size(Width, (int)(Height * 0.3f)), startT);
            using (var brushT = new SolidBrush(ForeColor))
                gB.DrawString(Text, fontT, brushT, new RectangleF(0, Height * 0.7f, Width, Height * 0.3f),
                    format);
            fontT.Dispose();
            startT.Dispose();

            // The pen is 1/50 of the width and is inset by half its size so the stroke stays
            // inside the control. At 200 px wide, a 4 px pen is drawn from 2 to 198.
            var borderSize = Width / 50f;
            using (var pen = new Pen(OutlineColor, borderSize))
                e.Graphics.DrawRectangle(pen, borderSize / 2, borderSize / 2, Width - borderSize,
                    Height - borderSize);

            if (Focused)
            {
                ControlPaint.DrawFocusRectangle(e.Graphics, new Rectangle(2, 2, Width - 4, Height - 4));
            }
        }
    }
}
