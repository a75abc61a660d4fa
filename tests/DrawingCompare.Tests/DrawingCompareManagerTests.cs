using System;
using System.IO;
using DrawingCompare;
using Xunit;
using SEF = SolidEdge.Framework.Interop;

public class DrawingCompareManagerTests : IDisposable
{
    readonly SolidEdgeHost.Application app = new SolidEdgeHost.Application();

    public void Dispose() => app.Quit();

    internal static string Data(string name) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DrawingCompareData", name);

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
        Assert.Equal(0f, CompareSheet(manager, "Sheet2"));

        // The session flag forced for the read-only opens is restored, and the drafts opened here close again.
        object inactive = null;
        app.GetGlobalParameter(SEF.ApplicationGlobalConstants.seApplicationGlobalSessionDraftOpenInactive, ref inactive);
        Assert.Equal(false, inactive);
        manager.CloseDocuments();
        Assert.Equal(0, app.Documents.Count);
    }
}
