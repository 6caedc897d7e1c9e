/*
 * These tests cover the HMI's drawn controls: ProgressCircle's static render, checked by pixel
 * colour; ColorSelector's starting colour, hex entry and custom colours file; and MatteTile's
 * arrow-key movement between tiles in a flow layout.
 */
using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using MeldeNor.HMI;
using Xunit;

/// <summary>The HMI's drawn controls.</summary>
public class ControlTests
{
    [Fact]
    public void ProgressCircle_DrawsTheArcForTheShareDone()
    {
        // 50 of 100 done should fill half of the circle's arc.
        using (Bitmap half = ProgressCircle.GetRender(new Rectangle(0, 0, 120, 120), ProgressCircle.DefaultInner, ProgressCircle.DefaultOuter,
                   "Parts", 50, 100, 0, Color.Red, Color.White))
        {
            Assert.Equal(new Size(120, 120), half.Size);
            // Drawn clockwise from the top: the right half is red, the left half is not.
            Assert.Contains(Enumerable(half, 70, 118), c => c.R > 200 && c.G < 80);
            // Columns 0 to 50 lie left of the centre.
            Assert.DoesNotContain(Enumerable(half, 0, 50), c => c.R > 200 && c.G < 80);
        }
    }

    /// <summary>
    /// Yields every pixel of columns fromX through toX inclusive, top to bottom within each column.
    /// </summary>
    static System.Collections.Generic.IEnumerable<Color> Enumerable(Bitmap b, int fromX, int toX)
    {
        for (int x = fromX; x <= toX; x++)
            for (int y = 0; y < b.Height; y++)
                yield return b.GetPixel(x, y);
    }

    [Fact]
    public void ColorSelector_StartsOnTheGivenColor()
    {
        // Colours are compared by ToArgb because Color equality also compares how the colour was
        // named, not only its value.
        using (var selector = new ColorSelector(Color.FromArgb(12, 34, 56)))
            Assert.Equal(Color.FromArgb(12, 34, 56).ToArgb(), selector.Color.ToArgb());
    }

    [Fact]
    public void ColorSelector_TakesASixDigitHexTypedOneDigitAtATime()
    {
        using (var selector = new ColorSelector(Color.Black))
        {
            var hex = Support.Field<TextBox>(selector, "hexBox");
            // The text is cleared and then filled one character at a time, so the selector sees
            // every partial value before the sixth digit.
            hex.Text = "";
            foreach (char c in "1ABC9C")
                hex.AppendText(c.ToString());
            // 1A, BC and 9C in hex are 26, 188 and 156.
            Assert.Equal(Color.FromArgb(26, 188, 156).ToArgb(), selector.Color.ToArgb());
        }
    }

    [Fact]
    public void ColorSelector_LoadsACustomColourWhoseNameHasAComma()
    {
        string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"Config\Colors.csv");
        Directory.CreateDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config"));
        // The expected name keeps its comma, so only the last comma may split the name from the
        // colour. The trailing empty lines must add no entry.
        File.WriteAllText(file, "Sky, light,#87CEEB" + Environment.NewLine + Environment.NewLine);
        try
        {
            using (var selector = new ColorSelector())
            {
                // CustomColors is non-public and is read by reflection.
                var custom = (System.Collections.Generic.List<Tuple<string, Color>>)typeof(ColorSelector)
                    .GetProperty("CustomColors", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(selector);
                Assert.Equal(Tuple.Create("Sky, light", ColorTranslator.FromHtml("#87CEEB")), Assert.Single(custom));
            }
        }
        finally
        {
            // The file sits beside the binaries where other ColorSelectors would load it, so it is
            // removed even if an assertion fails.
            File.Delete(file);
        }
    }

    [Fact]
    public void MatteTile_DownMovesToTheTileBelowInARowLayout()
    {
        // Three 100-pixel tiles fit across the 330-pixel panel, so the tile below tiles[0] is
        // tiles[3].
        using (var panel = new FlowLayoutPanel { FlowDirection = FlowDirection.LeftToRight, Size = new Size(330, 500) })
        {
            MatteTile clicked = null;
            var tiles = new MatteTile[9];
            for (int i = 0; i < tiles.Length; i++)
            {
                tiles[i] = new MatteTile { Size = new Size(100, 100) };
                // Moving to a tile is observed through that tile's Click event.
                tiles[i].Click += (s, e) => clicked = (MatteTile)s;
                panel.Controls.Add(tiles[i]);
            }
            // OnKeyDown is invoked by reflection, so no window focus is needed.
            Support.Call(tiles[0], "OnKeyDown", new KeyEventArgs(Keys.Down));
            Assert.Same(tiles[3], clicked);
        }
    }
}
