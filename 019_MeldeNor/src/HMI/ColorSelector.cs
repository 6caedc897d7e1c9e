/*
 * Lets the user pick a color from one of four named palettes, shown as clickable tiles in the flow
 * panel, or build one with RGB sliders, numeric boxes, a hex box and lighten/darken buttons. Every
 * input ends up assigning the Color property. Its setter refreshes the preview panels and writes
 * the new value back into the other inputs, using the _formBusy flag so those writes don't
 * re-enter the handlers. Custom colors are read from a CSV file under the application directory
 * during construction and written back when the Select button commits a choice. The constructors
 * must run InitializeComponent before LoadColors, because loading fills and wires designer-created
 * controls.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace MeldeNor.HMI
{
    public partial class ColorSelector : Form
    {
        private Color _color;
        /// <summary>
        /// Refers to one of the four palette lists rather than a copy, so colors added to
        /// CustomColors also appear here when the custom palette is selected.
        /// </summary>
        private List<Tuple<string, Color>> _selectedColorList;
        /// <summary>
        /// Reentrancy guard: setting redValue.Value raises ValueChanged and setting hexBox.Text
        /// raises TextChanged, and each handler returns early while this is true instead of
        /// assigning Color again.
        /// </summary>
        private bool _formBusy;

        public Color Color
        {
            get
            {
                return _color;
            }
            set
            {
                // The preview panels are updated before the busy check, so they change even when
                // the input sync below is skipped.
                this._color = value;
                this.ColorPanel.BackColor = value;
                // Uses the same 0.2 factor as button2_Click and button3_Click, so these swatches
                // show exactly what Lighten and Darken will produce.
                this.LightenPanel.BackColor = ControlPaint.Light(value, 0.2f);
                this.DarkenPanel.BackColor = ControlPaint.Dark(value, 0.2f);
                this.Invalidate();
                
                if (_formBusy)
                    return;

                _formBusy = true;
                
                // Channel bytes are 0–255, which fits the designer range of the numeric boxes
                // (maximum 255) and trackers, so these assignments stay in range.
                redValue.Value = value.R;
                redTracker.Value = value.R;

                greenValue.Value = value.G;
                greenTracker.Value = value.G;

                blueValue.Value = value.B;
                blueTracker.Value = value.B;

                // Matching uses Color.Equals across all four palettes, which compares more than
                // the ARGB value alone.
                groupBox1.Text = ContainsColor(value) ? "Standard Color" : "Custom Color";

                // The caret is moved to the end so that typing in the box continues after the
                // generated text.
                hexBox.Text = ToHex(value);
                hexBox.SelectionStart = hexBox.Text.Length;
                hexBox.SelectionLength = 0;

                _formBusy = false;
            }
        }

        /// <summary>
        /// Each palette is a list of (display name, color) pairs, and PaletteSelect_Click turns
        /// every entry into one tile.
        /// </summary>
        private List<Tuple<string, Color>> MaterialColors { get; } = new List<Tuple<string, Color>>
        {
            new Tuple<string, Color>("Turquoise", Color.FromArgb(26, 188, 156)),
            new Tuple<string, Color>("Emerald", Color.FromArgb(46, 204, 113)),
            new Tuple<string, Color>("Peter River", Color.FromArgb(52, 152, 219)),
            new Tuple<string, Color>("Amethyst", Color.FromArgb(155, 89, 182)),
            new Tuple<string, Color>("Wet Asphalt", Color.FromArgb(52, 73, 94)),
            new Tuple<string, Color>("Green Sea", Color.FromArgb(22, 160, 133)),
            new Tuple<string, Color>("Nephritis", Color.FromArgb(39, 174, 96)),
            new Tuple<string, Color>("Belize Hole", Color.FromArgb(41, 128, 185)),
            new Tuple<string, Color>("Wisteria", Color.FromArgb(142, 68, 173)),
            new Tuple<string, Color>("Midnight Blue", Color.FromArgb(44, 62, 80)),
            new Tuple<string, Color>("Sun Flower", Color.FromArgb(241, 196, 15)),
            new Tuple<string, Color>("Carrot", Color.FromArgb(230, 126, 34)),
            new Tuple<string, Color>("Alizarin", Color.FromArgb(231, 76, 60)),
            new Tuple<string, Color>("Clouds", Color.FromArgb(236, 240, 241)),
            new Tuple<string, Color>("Concrete", Color.FromArgb(149, 165, 166)),
            new Tuple<string, Color>("Orange", Color.FromArgb(243, 156, 18)),
            new Tuple<string, Color>("Pumpkin", Color.FromArgb(211, 84, 0)),
            new Tuple<string, Color>("Pomegranate", Color.FromArgb(192, 57, 43)),
            new Tuple<string, Color>("Silver", Color.FromArgb(189, 195, 199)),
            new Tuple<string, Color>("Asbestos", Color.FromArgb(127, 140, 141))
        };

        private List<Tuple<string, Color>> RENSANORPalette { get; } = new List<Tuple<string, Color>>
        {
            new Tuple<string, Color>("RENSANOR Blue", Color.FromArgb(51, 153, 204)),
            new Tuple<string, Color>("Gray", Color.FromArgb(201, 211, 216)),
            new Tuple<string, Color>("Dark Gray", Color.FromArgb(126, 140, 140)),
            new Tuple<string, Color>("Very Dark Gray", Color.FromArgb(57, 63, 63)),
            new Tuple<string, Color>("Light Gray", Color.FromArgb(234, 244, 249)),
            new Tuple<string, Color>("Blue", Color.FromArgb(72, 92, 114)),
            new Tuple<string, Color>("Dark Blue", Color.FromArgb(44, 62, 80)),
            new Tuple<string, Color>("Light Blue", Color.FromArgb(176, 196, 218)),
            new Tuple<string, Color>("Green", Color.FromArgb(38, 174, 96)),
            new Tuple<string, Color>("Light Green", Color.FromArgb(46, 204, 112)),
            new Tuple<string, Color>("Dark Green", Color.FromArgb(26, 114, 63)),
            new Tuple<string, Color>("Red", Color.FromArgb(192, 56, 42)),
            new Tuple<string, Color>("Light Red", Color.FromArgb(230, 76, 60)),
            new Tuple<string, Color>("Dark Red", Color.FromArgb(127, 36, 28)),
            new Tuple<string, Color>("Light Text", Color.FromArgb(249, 252, 251)),
            new Tuple<string, Color>("Dark Text", Color.FromArgb(53, 53, 53))
        };

        private List<Tuple<string, Color>> IndustrialColors { get; } = new List<Tuple<string, Color>>
        {
            new Tuple<string, Color>("R-22a", Color.FromArgb(229, 229, 229)),
            new Tuple<string, Color>("R-134a", Color.FromArgb(106, 216, 246)),
            new Tuple<string, Color>("R-404a", Color.FromArgb(226, 90, 0)),
            new Tuple<string, Color>("R-410a", Color.FromArgb(255, 163, 220)),
            new Tuple<string, Color>("R-1234yf", Color.FromArgb(219, 12, 12)),
            new Tuple<string, Color>("Safety Yellow", Color.FromArgb(255, 212, 61)),
            new Tuple<string, Color>("Safety Red", Color.FromArgb(226, 39, 56)),
            new Tuple<string, Color>("Safety Blue", Color.FromArgb(0, 123, 187)),
            new Tuple<string, Color>("Safety Green", Color.FromArgb(0, 96, 49)),
            new Tuple<string, Color>("Safety Orange", Color.FromArgb(255, 106, 32)),
            new Tuple<string, Color>("Nitrogen", Color.FromArgb(44, 46, 53)),
            new Tuple<string, Color>("Helium", Color.FromArgb(69, 48, 29)),
            new Tuple<string, Color>("Water", Color.FromArgb(75, 142, 166))
        };

        /// <summary>
        /// Starts empty. It is filled from the file in LoadColors and by button1_Click, and it is
        /// the only list SaveColors writes.
        /// </summary>
        private List<Tuple<string, Color>> CustomColors { get; } = new List<Tuple<string, Color>>();

        /// <summary>
        /// Without a start color the setter never runs, so _color keeps its default value and the
        /// inputs keep their designer values. The assignment after LoadColors sets the same list
        /// that LoadPaletteSelectors already chose.
        /// </summary>
        public ColorSelector()
        {
            InitializeComponent();
            DisableScrollonTrackBars();
            LoadColors();
            _selectedColorList = RENSANORPalette;
        }

        public ColorSelector(Color start)
        {
            InitializeComponent();
            DisableScrollonTrackBars();
            LoadColors();
            _selectedColorList = RENSANORPalette;
            // Runs the full setter, which syncs the previews, sliders, boxes, caption and hex text
            // to the start color.
            Color = start;
        }

        /// <summary>
        /// Marks wheel events on the trackers as handled so the wheel cannot change a channel.
        /// Focusing the flow panel when the mouse enters it lets the wheel scroll the tiles
        /// instead.
        /// </summary>
        private void DisableScrollonTrackBars()
        {
            redTracker.MouseWheel += (sender, e) => ((HandledMouseEventArgs) e).Handled = true;
            blueTracker.MouseWheel += (sender, e) => ((HandledMouseEventArgs) e).Handled = true;
            greenTracker.MouseWheel += (sender, e) => ((HandledMouseEventArgs) e).Handled = true;
            flowPanel.MouseEnter += (sender, e) => flowPanel.Focus();
        }

        /// <summary>
        /// Tile size aims at about five tiles per row and four visible rows. With the designer
        /// panel size that is 928 / 5 = 185 wide and 466 / 4 = 116 high before the margin is
        /// subtracted. On the right-hand side of the initializer, Margin is the form's own Margin,
        /// because an object initializer cannot read the object being built.
        /// </summary>
        private void AddColorAsTile(string name, Color c)
        {
            MatteTile colorTile = new MatteTile
            {
                Text = name,
                InnerText = "",
                BackColor = c,
                Margin = new Padding(4),
                ForeColor = useBlack(c) ? Color.Black : Color.White,
                Width = flowPanel.Width / 5 - Margin.Left * 4,
                Height = flowPanel.Height / 4 - Margin.Bottom * 4
            };
            // A single click only previews the tile's color. A double click also accepts it and
            // closes the form with OK.
            colorTile.Click += (v, vv) =>
            {
                if (v is MatteTile t)
                    Color = t.BackColor;
            };
            colorTile.DoubleClick += (v, vv) =>
            {
                if (v is MatteTile t)
                {
                    Color = t.BackColor;
                    DialogResult = DialogResult.OK;
                    Close();
                }
            };
            flowPanel.Controls.Add(colorTile);
        }

        /// <summary>
        /// Black text is used only when all three channels exceed 180. For example, Clouds
        /// (236,240,241) gets black, while Sun Flower (241,196,15) gets white because its blue is
        /// 15.
        /// </summary>
        private bool useBlack(Color f)
        {
            return f.R > 180 && f.G > 180 && f.B > 180;
        }

        /// <summary>
        /// Handles ValueChanged for all three numeric boxes. It reads all three boxes, clamps each
        /// value to 0–255, and any exception is swallowed so the color simply stays unchanged.
        /// </summary>
        private void textChanged(object sender, EventArgs e)
        {
            if (_formBusy)
                return;

            try
            {
                int r = Math.Max(Math.Min((int) redValue.Value, 255), 0);
                int g = Math.Max(Math.Min((int) greenValue.Value, 255), 0);
                int b = Math.Max(Math.Min((int) blueValue.Value, 255), 0);

                Color = Color.FromArgb(r, g, b);
            }
            catch
            {
            }
        }

        private void tracker_Scroll(object sender, EventArgs e)
        {
            if (_formBusy)
                return;

            // Tracker ranges are 0–255, so their values go straight into FromArgb.
            Color = Color.FromArgb(redTracker.Value, greenTracker.Value, blueTracker.Value);
        }

        /// <summary>
        /// Commits the preview color. If it matches no palette, the user is offered to save it
        /// under a name, and an existing custom entry with the same name is replaced. SaveColors
        /// runs whether or not anything was added, and the form then closes with OK.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            Color = ColorPanel.BackColor;
            if (!ContainsColor(Color) && MessageBox.Show(this, "Color is not saved, would you like to save?",
                "Save New Color?", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                string name = Interaction.InputBox("Enter Color Name:", "Name Color", "");
                // Name matching is an exact, case-sensitive string comparison against custom
                // colors only.
                if (ContainsName(name) != null)
                    CustomColors.Remove(ContainsName(name));
                CustomColors.Add(new Tuple<string, Color>(name, Color));
                // Switches the view to the custom palette so the new entry appears as a tile.
                PaletteSelect_Click(CustomPaletteTile, null);
            }

            SaveColors();
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Palette selectors are wired first. Then each file line of the form name,color is parsed.
        /// LastIndexOf lets names contain commas: "Pipe, cold,#3399CC" gives the name "Pipe, cold".
        /// Lines without a comma are skipped, and colors that fail to parse are dropped silently.
        /// </summary>
        private void LoadColors()
        {
            LoadPaletteSelectors();

            if (!File.Exists(FilePath)) return;
            foreach (string line in File.ReadAllLines(FilePath))
            {
                int comma = line.LastIndexOf(',');
                if (comma < 0)
                    continue;
                try
                {
                    CustomColors.Add(new Tuple<string, Color>(line.Substring(0, comma), ColorTranslator.FromHtml(line.Substring(comma + 1))));
                }
                catch
                {
                }
            }
        }

        private void LoadPaletteSelectors()
        {
            // These texts are the keys that PaletteSelect_Click switches on, and they replace the
            // designer's placeholder text.
            RENSANORPaletteTile.InnerText = "RENSANOR";
            IndustrialPaletteTile.InnerText = "Industrial";
            MaterialPaletteTile.InnerText = "Material";
            CustomPaletteTile.InnerText = "Custom";
            SetPalettesUnselect();

            RENSANORPaletteTile.Click += PaletteSelect_Click;
            IndustrialPaletteTile.Click += PaletteSelect_Click;
            MaterialPaletteTile.Click += PaletteSelect_Click;
            CustomPaletteTile.Click += PaletteSelect_Click;

            // Starts with the RENSANOR palette highlighted and its tiles shown.
            PaletteSelect_Click(RENSANORPaletteTile, null);
        }

        /// <summary>
        /// Resets all four selector tiles to dark background with light text. PaletteSelect_Click
        /// then inverts these two colors on the chosen tile.
        /// </summary>
        private void SetPalettesUnselect()
        {
            RENSANORPaletteTile.BackColor = Color.FromArgb(44, 62, 80);
            RENSANORPaletteTile.ForeColor = Color.FromArgb(236, 240, 241);
            IndustrialPaletteTile.BackColor = Color.FromArgb(44, 62, 80);
            IndustrialPaletteTile.ForeColor = Color.FromArgb(236, 240, 241);
            MaterialPaletteTile.BackColor = Color.FromArgb(44, 62, 80);
            MaterialPaletteTile.ForeColor = Color.FromArgb(236, 240, 241);
            CustomPaletteTile.BackColor = Color.FromArgb(44, 62, 80);
            CustomPaletteTile.ForeColor = Color.FromArgb(236, 240, 241);
        }

        private void PaletteSelect_Click(object sender, EventArgs e)
        {
            // InnerText selects the list. Text matching no case keeps the previous list, but the
            // tiles are still rebuilt from it.
            if (sender is MatteTile tile)
            {
                SetPalettesUnselect();
                tile.ForeColor = Color.FromArgb(44, 62, 80);
                tile.BackColor = Color.FromArgb(236, 240, 241);
                switch (tile.InnerText)
                {
                    case "RENSANOR":
                        _selectedColorList = RENSANORPalette;
                        break;
                    case "Material":
                        _selectedColorList = MaterialColors;
                        break;
                    case "Industrial":
                        _selectedColorList = IndustrialColors;
                        break;
                    case "Custom":
                        _selectedColorList = CustomColors;
                        break;
                }
                // Tiles are rebuilt from scratch on each selection, so the panel always reflects
                // the current list contents.
                flowPanel.Controls.Clear();
                _selectedColorList.ForEach(t => { AddColorAsTile(t.Item1, t.Item2); });
            }
        }

        /// <summary>
        /// Writes only the custom colors, one name,HTML-color line each, replacing the whole file.
        /// Iteration runs over a copy of the list.
        /// </summary>
        private void SaveColors()
        {
            List<Tuple<string, Color>> toSave = new List<Tuple<string, Color>>(CustomColors);
            string output = "";
            toSave.ForEach(c => { output += c.Item1 + "," + ColorTranslator.ToHtml(c.Item2) + Environment.NewLine; });
            File.WriteAllText(FilePath, output);
        }

        /// <summary>
        /// Resolved against the application base directory, not the current working directory.
        /// </summary>
        private string FilePath => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"Config\Colors.csv");

        private bool ContainsColor(Color c)
        {
            return RENSANORPalette.Any(color => color.Item2.Equals(c)) ||
                   CustomColors.Any(color => color.Item2.Equals(c)) ||
                   MaterialColors.Any(color => color.Item2.Equals(c)) || IndustrialColors.Any(color => color.Item2.Equals(c));
        }

        private Tuple<string, Color> ContainsName(string name)
        {
            return CustomColors.FirstOrDefault(color => color.Item1.Equals(name));
        }

        /// <summary>
        /// Two uppercase hex digits per channel with alpha dropped, so (51,153,204) becomes
        /// "#3399CC".
        /// </summary>
        static string ToHex(Color c)
        {
            return "#" + c.R.ToString("X2") + c.G.ToString("X2") + c.B.ToString("X2");
        }

        /// <summary>
        /// A leading "#" is added if missing, so both "3399CC" and "#3399CC" are accepted. Text
        /// that ColorTranslator.FromHtml rejects is ignored, and the current color stays until the
        /// text parses.
        /// </summary>
        private void hexBox_TextChanged(object sender, EventArgs e)
        {
            if (_formBusy)
                return;

            string typed = hexBox.Text;
            string hex = typed;
            if (!hex.StartsWith("#"))
                hex = "#" + hex;

            Color c;
            try
            {
                c = ColorTranslator.FromHtml(hex);
            }
            catch
            {
                return;
            }

            // A parse that yields Color.Empty is ignored rather than applied.
            if(!c.Equals(Color.Empty))
            {
                // The setter overwrites hexBox.Text with its own #RRGGBB form, so the typed text
                // is put back under the busy flag, with the caret at the end.
                Color = c;
                // Keeps the text as typed so that a longer value can still be entered.
                _formBusy = true;
                hexBox.Text = typed;
                hexBox.SelectionStart = hexBox.Text.Length;
                hexBox.SelectionLength = 0;
                _formBusy = false;
            }
        }

        private void button2_Click(object sender, EventArgs e)
        {
            // The 0.2 factor matches LightenPanel, so this applies the color that panel previews.
            // Each press lightens the current color again.
            Color = ControlPaint.Light(Color, 0.2f);
        }

        private void button3_Click(object sender, EventArgs e)
        {
            // Applies the color that DarkenPanel previews. Repeated presses keep darkening from
            // the current color.
            Color = ControlPaint.Dark(Color, 0.2f);
        }
    }
}
