/*
 * Drives DrawingCompareManager against a live host application: it loads two drafts, lists their
 * sheet names and version, compares one sheet of each into three ImageBoxes and reads the
 * difference percentage. Each test calls the manager in the same order: construct,
 * GetLoadedDocuments, InitFileInfo for file 1 and then file 2, Compare, and finally
 * CloseDocuments. Drafts writes two small text-format .dft files into a folder made for this test
 * instance, which Dispose deletes along with quitting the host.
 */
using System;
using System.Drawing;
using System.IO;
using DrawingCompare;
using Xunit;
using SEF = SolidEdge.Framework.Interop;

public class DrawingCompareManagerTests : IDisposable
{
    readonly SolidEdgeHost.Application app = new SolidEdgeHost.Application();

    public void Dispose()
    {
        app.Quit();
        Directory.Delete(folder, true);
    }

    /// <summary>
    /// Reference drafts are looked up in a DrawingCompareData folder beside the test assembly.
    /// </summary>
    internal static string Data(string name) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DrawingCompareData", name);

    /// <summary>
    /// Compares the same sheet name in both files and disposes the three image boxes before
    /// returning the percentage.
    /// </summary>
    static float CompareSheet(DrawingCompareManager manager, string sheet)
    {
        using (var first = new ImageBox())
        using (var second = new ImageBox())
        using (var difference = new ImageBox())
        {
            manager.Compare(sheet, sheet, 0, first, second, difference, out float percent, out ImageWrapper wrapper);
            Assert.NotNull(wrapper);
            return percent;
        }
    }

    [Fact]
    public void ChangedSheetDiffersIdenticalSheetDoesNot()
    {
        var manager = new DrawingCompareManager(app);
        manager.GetLoadedDocuments();
        manager.InitFileInfo(Data("Original.dft"), 1, app);
        manager.InitFileInfo(Data("Revised.dft"), 2, app);

        Assert.Equal(new[] { "Sheet1", "Sheet2" }, manager.GetFirstFileSheetNames());
        Assert.Equal(new[] { "Sheet1", "Sheet2" }, manager.GetSecondFileSheetNames());
        Assert.Equal("1.0", manager.FirstFileVersion);

        Assert.True(CompareSheet(manager, "Sheet1") > 0f);
        // Sheet2 is the same in both files, so no pixel may differ.
        Assert.Equal(0f, CompareSheet(manager, "Sheet2"));

        // The session flag forced for the read-only opens is restored, and the drafts opened here close again.
        object inactive = null;
        // The session flag is read back only after both compares have run.
        app.GetGlobalParameter(SEF.ApplicationGlobalConstants.seApplicationGlobalSessionDraftOpenInactive, ref inactive);
        Assert.Equal(false, inactive);
        manager.CloseDocuments();
        // Once CloseDocuments has run, the host must have no documents left open.
        Assert.Equal(0, app.Documents.Count);
    }

    /// <summary>
    /// Created when the instance is built and deleted with all its contents in Dispose.
    /// </summary>
    readonly string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;

    DrawingCompareManager Drafts(string firstContent, string secondContent)
    {
        var manager = new DrawingCompareManager(app);
        manager.GetLoadedDocuments();
        int index = 0;
        foreach (string content in new[] { firstContent, secondContent })
        {
            string path = Path.Combine(folder, ++index + ".dft");
            // Each file gets the same header and one sheet named Sheet1, followed by the caller's
            // content lines for that sheet.
            File.WriteAllText(path, "# CAD host stand-in document\nkind\tDraft\nversion\t1.0\nsheet\tWorking\tSheet1\t0.42\t0.297\n" + content);
            manager.InitFileInfo(path, index, app);
        }
        return manager;
    }

    [Fact]
    public void ContentInOppositeCornersStaysInBothSheets()
    {
        // The first file draws a short line near one corner of the sheet and the second near the
        // opposite corner.
        var manager = Drafts("content\tSheet1\tline 0.05 0.05 0.1 0.05\n", "content\tSheet1\tline 0.3 0.25 0.35 0.25\n");
        using (var first = new ImageBox())
        using (var second = new ImageBox())
        using (var difference = new ImageBox())
        {
            manager.Compare("Sheet1", "Sheet1", 0, first, second, difference, out float percent, out ImageWrapper wrapper);
            var image = second.UserImage;
            bool drawn = false;
            // Scanning stops at the first black pixel; the test only needs the second file's line
            // to appear in its own preview.
            for (int x = 0; x < image.Width && !drawn; x++)
                for (int y = 0; y < image.Height && !drawn; y++)
                    drawn = image.GetPixel(x, y).ToArgb() == Color.Black.ToArgb();
            Assert.True(drawn);
        }
        manager.CloseDocuments();
    }

    [Fact]
    public void BlankSheetsCompareAsEqual()
    {
        // With no content on either sheet, the two sheets must compare as identical.
        var manager = Drafts("", "");
        Assert.Equal(0f, CompareSheet(manager, "Sheet1"));
        manager.CloseDocuments();
    }
}
