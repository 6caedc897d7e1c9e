// Stand-in for the FastColoredTextBox control (not served by the registry), written from what
// 025_AlveZa's ScanTextControl calls: a RichTextBox whose text ranges take marker and wavy-line
// styles (drawn as back and text colour, and as coloured underlined text), a TextChanged event that carries
// the changed range, and a ToolTipNeeded event raised when the mouse rests over a word.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace FastColoredTextBoxNS
{
    public class FastColoredTextBox : RichTextBox
    {
        private readonly List<StyleSpan> spans = new List<StyleSpan>();
        private readonly ToolTip toolTip = new ToolTip();
        private readonly Timer hoverTimer = new Timer();
        private Point lastMouse;
        private int updating;
        private bool styling;

        /// <summary>The changed text; the styles are dropped on every change and set again by its handlers.</summary>
        public new event EventHandler<TextChangedEventArgs> TextChanged;
        public event EventHandler<ToolTipNeededEventArgs> ToolTipNeeded;

        public FastColoredTextBox()
        {
            hoverTimer.Tick += (s, e) => { hoverTimer.Stop(); OnToolTipNeeded(lastMouse); };
        }

        /// <summary>Milliseconds the mouse rests before ToolTipNeeded is raised.</summary>
        public int ToolTipDelay
        {
            get { return hoverTimer.Interval; }
            set { hoverTimer.Interval = Math.Max(1, value); }
        }

        /// <summary>Several styles may mark the same characters (always so here).</summary>
        public bool AllowSeveralTextStyleDrawing { get; set; }

        /// <summary>All the text.</summary>
        public Range Range => new Range(this, 0, TextLength);

        /// <summary>The lines shown in the box.</summary>
        public Range VisibleRange
        {
            get
            {
                int first = GetFirstCharIndexFromLine(GetLineFromCharIndex(GetCharIndexFromPosition(Point.Empty)));
                int lastLine = GetLineFromCharIndex(GetCharIndexFromPosition(new Point(ClientSize.Width - 1, ClientSize.Height - 1)));
                int next = GetFirstCharIndexFromLine(lastLine + 1);
                return new Range(this, Math.Max(0, first), next < 0 ? TextLength : next);
            }
        }

        public void BeginUpdate() => updating++;

        public void EndUpdate()
        {
            if (updating > 0) updating--;
            if (updating == 0) ApplyStyles();
        }

        internal void AddSpan(int start, int end, Style style)
        {
            if (end > start) spans.Add(new StyleSpan { Start = start, End = end, Style = style });
            if (updating == 0) ApplyStyles();
        }

        internal void RemoveSpans(int start, int end, Style[] styles)
        {
            spans.RemoveAll(s => styles.Contains(s.Style) && s.Start < end && s.End > start);
            if (updating == 0) ApplyStyles();
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (styling) return;
            spans.Clear();
            TextChanged?.Invoke(this, new TextChangedEventArgs(Range));
            if (updating == 0) ApplyStyles();
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (e.Location == lastMouse) return;
            lastMouse = e.Location;
            toolTip.Hide(this);
            hoverTimer.Stop();
            hoverTimer.Start();
        }

        private void OnToolTipNeeded(Point location)
        {
            if (ToolTipNeeded == null || TextLength == 0) return;
            int index = GetCharIndexFromPosition(location);
            int line = GetLineFromCharIndex(index);
            var args = new ToolTipNeededEventArgs(new Place(index - GetFirstCharIndexFromLine(line), line), WordAt(index));
            ToolTipNeeded(this, args);
            if (string.IsNullOrEmpty(args.ToolTipText)) return;
            toolTip.ToolTipTitle = args.ToolTipTitle;
            toolTip.ToolTipIcon = args.ToolTipIcon;
            toolTip.Show(args.ToolTipText, this, location.X + 10, location.Y + 10);
        }

        private string WordAt(int index)
        {
            string text = Text;
            int start = index, end = index;
            while (start > 0 && char.IsLetterOrDigit(text[start - 1])) start--;
            while (end < text.Length && char.IsLetterOrDigit(text[end])) end++;
            return text.Substring(start, end - start);
        }

        /// <summary>Draws the spans: markers as back colour, wavy lines as coloured underlined text.</summary>
        private void ApplyStyles()
        {
            styling = true;
            int selStart = SelectionStart, selLength = SelectionLength;
            SelectAll();
            SelectionBackColor = BackColor;
            SelectionColor = ForeColor;
            SelectionFont = Font;
            foreach (var span in spans.Where(s => s.End <= TextLength))
            {
                Select(span.Start, span.End - span.Start);
                // The text takes the style's colour too: not every RichTextBox draws a back colour.
                if (span.Style is MarkerStyle marker)
                {
                    SelectionBackColor = Blend(marker.Color, BackColor);
                    SelectionColor = Color.FromArgb(255, marker.Color);
                }
                else if (span.Style is WavyLineStyle wavy)
                {
                    SelectionColor = Color.FromArgb(255, wavy.Color);
                    SelectionFont = new Font(Font, Font.Style | FontStyle.Underline);
                }
            }
            Select(selStart, selLength);
            styling = false;
        }

        private static Color Blend(Color color, Color back)
        {
            int Mix(int f, int b) => (f * color.A + b * (255 - color.A)) / 255;
            return Color.FromArgb(Mix(color.R, back.R), Mix(color.G, back.G), Mix(color.B, back.B));
        }

        private class StyleSpan
        {
            public int Start, End;
            public Style Style;
        }
    }

    /// <summary>A position: character iChar of line iLine (both from 0).</summary>
    public struct Place
    {
        public int iChar;
        public int iLine;

        public Place(int iChar, int iLine)
        {
            this.iChar = iChar;
            this.iLine = iLine;
        }
    }

    /// <summary>The characters from Start up to End (not included) of a box's text.</summary>
    public class Range
    {
        private readonly FastColoredTextBox tb;
        private readonly int start;
        private readonly int end;

        public Range(FastColoredTextBox tb, int start, int end)
        {
            this.tb = tb;
            this.start = start;
            this.end = end;
        }

        public string Text => tb.Text.Substring(start, end - start);

        public int FromLine => tb.GetLineFromCharIndex(start);

        /// <summary>The matches of the pattern inside each line of the range.</summary>
        public IEnumerable<Range> GetRangesByLines(string regexPattern, RegexOptions options)
        {
            var regex = new Regex(regexPattern, options);
            int lineStart = start;
            foreach (string line in Text.Split('\n'))
            {
                foreach (Match m in regex.Matches(line))
                    yield return new Range(tb, lineStart + m.Index, lineStart + m.Index + m.Length);
                lineStart += line.Length + 1;
            }
        }

        public IEnumerable<Range> GetRanges(string regexPattern)
        {
            foreach (Match m in Regex.Matches(Text, regexPattern))
                yield return new Range(tb, start + m.Index, start + m.Index + m.Length);
        }

        public void SetStyle(Style style) => tb.AddSpan(start, end, style);

        public void SetStyle(Style style, string regexPattern)
        {
            foreach (var r in GetRanges(regexPattern)) r.SetStyle(style);
        }

        public void ClearStyle(params Style[] styles) => tb.RemoveSpans(start, end, styles);

        public bool Contains(Place place)
        {
            int index = tb.GetFirstCharIndexFromLine(place.iLine) + place.iChar;
            return index >= start && index < end;
        }
    }

    public abstract class Style
    {
    }

    /// <summary>A highlight behind the text, in the brush's colour.</summary>
    public class MarkerStyle : Style
    {
        public Color Color { get; }

        public MarkerStyle(Brush brush)
        {
            Color = brush is SolidBrush solid ? solid.Color : Color.Yellow;
        }
    }

    /// <summary>An underline in the colour given, alpha as given.</summary>
    public class WavyLineStyle : Style
    {
        public Color Color { get; }

        public WavyLineStyle(int alpha, Color color)
        {
            Color = Color.FromArgb(alpha, color);
        }
    }

    public class TextChangedEventArgs : EventArgs
    {
        public Range ChangedRange { get; }

        public TextChangedEventArgs(Range changedRange)
        {
            ChangedRange = changedRange;
        }
    }

    public class ToolTipNeededEventArgs : EventArgs
    {
        public Place Place { get; }
        public string HoveredWord { get; }
        public string ToolTipTitle { get; set; }
        public string ToolTipText { get; set; }
        public ToolTipIcon ToolTipIcon { get; set; }

        public ToolTipNeededEventArgs(Place place, string hoveredWord)
        {
            Place = place;
            HoveredWord = hoveredWord;
        }
    }
}
