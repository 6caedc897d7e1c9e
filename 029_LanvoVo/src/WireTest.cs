using System.Windows.Forms;
using System.Drawing;

namespace LanvoVo
{
    /// <summary>
    /// This class represents a collection of wires.
    /// </summary>
    class Wire_Collection : RestrictedCollection<Wire>
    {

    }

    /// <summary>
    /// This class represents a single wire.  It is a label with colors.
    /// </summary>
    class Wire
    {
        public Wire(string sLabel)
        {
            Label = sLabel;
        }
        public string Label { get; set; }
        /// <summary>
        /// Defaults give white text on black when no colors are set.
        /// </summary>
        public Color Background { get;  set; } = Color.Black;
        public Color Foreground { get; set; } = Color.White;
    }

    /// <summary>
    /// This class describes a wire test layout.
    /// </summary>
    class WireTest
    {
        /// <summary>
        /// Return an empty editor panel.
        /// </summary>
        /// <returns></returns>
        public Panel GetEditor()
        {
            // The panel is returned with no controls added.
            return new Panel();
        }

        public Wire_Collection VerticalWires { get; set; } = new Wire_Collection();
        public Wire_Collection HorizontalWires { get; set; } = new Wire_Collection();
        /// <summary>
        /// FirstRowHeight defaults to 1 and IntegerSize to 16; neither value is checked for range
        /// here.
        /// </summary>
        public int FirstRowHeight { get; set; } = 1;
        public int IntegerSize { get; set; } = 16;
        public Font LabelFont { get; set; } = SystemFonts.DefaultFont;
    }
}
