using System.Drawing;
using MeldeNor.HMI;
using Xunit;

/// <summary>The HMI's drawn controls.</summary>
public class ControlTests
{
    [Fact]
    public void ProgressCircle_DrawsTheArcForTheShareDone()
    {
        using (Bitmap half = ProgressCircle.GetRender(new Rectangle(0, 0, 120, 120), ProgressCircle.DefaultInner, ProgressCircle.DefaultOuter,
                   "Parts", 50, 100, 0, Color.Red, Color.White))
        {
            Assert.Equal(new Size(120, 120), half.Size);
            // Drawn clockwise from the top: the right half is red, the left half is not.
            Assert.Contains(Enumerable(half, 70, 118), c => c.R > 200 && c.G < 80);
            Assert.DoesNotContain(Enumerable(half, 0, 50), c => c.R > 200 && c.G < 80);
        }
    }

    static System.Collections.Generic.IEnumerable<Color> Enumerable(Bitmap b, int fromX, int toX)
    {
        for (int x = fromX; x <= toX; x++)
            for (int y = 0; y < b.Height; y++)
                yield return b.GetPixel(x, y);
    }

    [Fact]
    public void ColorSelector_StartsOnTheGivenColor()
    {
        using (var selector = new ColorSelector(Color.FromArgb(12, 34, 56)))
            Assert.Equal(Color.FromArgb(12, 34, 56).ToArgb(), selector.Color.ToArgb());
    }
}
