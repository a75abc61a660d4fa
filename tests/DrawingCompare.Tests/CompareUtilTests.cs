/*
 * Compares two 4 x 3 bitmaps with CompareUtil.Compare and checks the percentage of differing
 * pixels and the colours of the difference image.
 */
using System.Drawing;
using DrawingCompare;
using Xunit;

public class CompareUtilTests
{
    /// <summary>
    /// A new Bitmap starts fully transparent, so every pixel is set to white to match the
    /// background colour passed to Compare.
    /// </summary>
    static Bitmap Blank(int w, int h)
    {
        var bmp = new Bitmap(w, h);
        for (int x = 0; x < w; x++)
            for (int y = 0; y < h; y++)
                bmp.SetPixel(x, y, Color.White);
        return bmp;
    }

    [Fact]
    public void CountsDifferingPixelsAndColoursRemovedAndAdded()
    {
        // 4 x 3 sheets: (1,1) is drawn in both, (2,1) only in the original, (3,2) only in the new one.
        var original = Blank(4, 3);
        var modified = Blank(4, 3);
        original.SetPixel(1, 1, Color.Black);
        modified.SetPixel(1, 1, Color.Black);
        original.SetPixel(2, 1, Color.Black);
        modified.SetPixel(3, 2, Color.Black);

        float percent = CompareUtil.Compare(original, modified, Color.Green, Color.Blue,
            Color.White.ToArgb(), Color.White, out Bitmap diff);

        // Two of the 12 pixels differ, so 2 / 12 * 100 is about 16.667, checked to three decimals.
        Assert.Equal(2f / 12f * 100f, percent, 3);
        Assert.Equal(Color.Green.ToArgb(), diff.GetPixel(2, 1).ToArgb()); // removed: original colour
        Assert.Equal(Color.Blue.ToArgb(), diff.GetPixel(3, 2).ToArgb());  // added: new colour
        Assert.Equal(Color.White.ToArgb(), diff.GetPixel(1, 1).ToArgb()); // unchanged
        Assert.Equal(Color.White.ToArgb(), diff.GetPixel(0, 0).ToArgb());
    }
}
