// A stand-in for MetroFramework (a WinForms theming library, not served here): MetroForm, MetroLabel and
// MetroButton with the members the project calls, built on plain WinForms controls.
using System.Drawing;
using System.Windows.Forms;

namespace MetroFramework
{
    /// <summary>Label font sizes: Small, Medium (the default) and Tall.</summary>
    public enum MetroLabelSize
    {
        Small,
        Medium,
        Tall
    }
}

namespace MetroFramework.Forms
{
    /// <summary>A borderless-looking form; DisplayHeader shows the form's Text as a header line at the top.</summary>
    public class MetroForm : Form
    {
        private bool displayHeader = true;

        public MetroForm()
        {
            BackColor = Color.White;
            Padding = new Padding(20, 60, 20, 20);
        }

        public bool DisplayHeader
        {
            get { return displayHeader; }
            set
            {
                displayHeader = value;
                Padding = new Padding(20, value ? 60 : 30, 20, 20);
                Invalidate();
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (displayHeader)
                using (var font = new Font(Font.FontFamily, 18F))
                    TextRenderer.DrawText(e.Graphics, Text, font, new Point(20, 20), Color.Black);
        }
    }
}

namespace MetroFramework.Controls
{
    /// <summary>A label whose font follows FontSize; UseStyleColors draws its text in the style colour.</summary>
    public class MetroLabel : Label
    {
        private MetroLabelSize fontSize = MetroLabelSize.Medium;
        private bool useStyleColors;

        public MetroLabel()
        {
            ApplyFont();
        }

        public MetroLabelSize FontSize
        {
            get { return fontSize; }
            set { fontSize = value; ApplyFont(); }
        }

        public bool UseStyleColors
        {
            get { return useStyleColors; }
            set { useStyleColors = value; ForeColor = value ? Color.FromArgb(0, 174, 219) : Color.Black; }
        }

        private void ApplyFont()
        {
            float size = fontSize == MetroLabelSize.Small ? 8F : fontSize == MetroLabelSize.Tall ? 14F : 11F;
            Font = new Font(FontFamily.GenericSansSerif, size);
        }
    }

    /// <summary>A flat button; UseSelectable lets it take the focus.</summary>
    public class MetroButton : Button
    {
        public MetroButton()
        {
            FlatStyle = FlatStyle.Flat;
            BackColor = Color.FromArgb(238, 238, 238);
        }

        public bool UseSelectable
        {
            get { return GetStyle(ControlStyles.Selectable); }
            set { SetStyle(ControlStyles.Selectable, value); }
        }
    }
}
