/*
 * Exercises the WelvaTix structured-storage wrappers against a compound file built with OpenMcdf.
 * xUnit makes a new instance for each test, so each test starts from a fresh file that holds only
 * the five-byte stream AddIns/Data, and Dispose deletes it. The tests write property sets and read
 * them back, open raw streams by path, and copy metadata into a second file. They then check the
 * results through OpenMcdf directly.
 */
using System;
using System.IO;
using System.Linq;
using OpenMcdf;
using WelvaTix.StructuredStorage;
using Xunit;

public class StructuredStorageTests : IDisposable
{
    readonly string file = Path.Combine(Path.GetTempPath(), "ss-" + Guid.NewGuid().ToString("N") + ".cfb");

    public StructuredStorageTests()
    {
        using (RootStorage root = RootStorage.Create(file, OpenMcdf.Version.V3, StorageModeFlags.None))
        using (CfbStream s = root.CreateStorage("AddIns").CreateStream("Data"))
        {
            s.Write(new byte[] { 1, 2, 3, 4, 5 }, 0, 5);
        }
    }

    public void Dispose()
    {
        File.Delete(file);
    }

    [Fact]
    public void PropertySetsWrittenAreReadBackWithStatus()
    {
        // Opened writable with false; the changes, including the later edit of Title, are kept
        // once the object is disposed.
        using (PropertySets sets = PropertySets.Open(file, false))
        {
            PropertySet summary = sets.Add(PropertySetIds.SummaryInformation);
            summary.Add("Title", "Bracket");
            summary.Add("Part Weight", 12.5);
            sets.Status = DocumentStatus.Released;
            summary["Title"].Value = "Bracket B";
        }
        using (PropertySets sets = PropertySets.Open(file, true))
        {
            // Setting Status added a second property set besides the summary set.
            Assert.Equal(2, sets.Count);
            // Sets and properties are found by name regardless of case, and by id as well.
            PropertySet summary = sets["summaryinformation"];
            Assert.Equal("Bracket B", summary[SummaryInfoIds.Title].Value);
            Assert.Equal(12.5, summary["part weight"].Value);
            Assert.Equal(DocumentStatus.Released, sets.Status);
            // A set opened read-only refuses new properties.
            Assert.Throws<InvalidOperationException>(() => summary.Add("Subject", "x"));
        }
        using (PropertySets sets = PropertySets.Open(file, false))
        {
            sets[PropertySetIds.ExtendedSummaryInformation][7].Value = "In work";
            // Status comes from property 7 of the extended summary set, and the text written here
            // reads back as Unknown.
            Assert.Equal(DocumentStatus.Unknown, sets.Status);
        }
        using (RootStorage root = RootStorage.OpenRead(file, StorageModeFlags.None))
        {
            Assert.Contains("AddIns", root.EnumerateEntries().Select(e => e.Name));
            // The summary set is stored as a root stream whose name starts with the character 5,
            // next to the existing AddIns storage.
            Assert.Contains("\u0005SummaryInformation", root.EnumerateEntries().Select(e => e.Name));
        }
    }

    [Fact]
    public void StreamOpensInsideAStorageAndReportsMissingOnes()
    {
        var stream = new WelvaTix.StructuredStorage.Stream();
        stream.SetQ(16);
        // The stream path runs through the storage with a slash, and true opens it read-only.
        Assert.Equal(0, stream.Open(file, "AddIns/Data", true));
        Assert.Equal(WelvaTix.StructuredStorage.Stream.STATUS_READONLY, stream.GetStatus());
        Assert.Equal(5, stream.GetSize());
        Assert.Equal(0, stream.StartReading());
        // A read-only stream refuses to start writing and returns -2.
        Assert.Equal(-2, stream.StartWriting());
        stream.Close();
        Assert.Equal(WelvaTix.StructuredStorage.Stream.STATUS_CLOSED, stream.GetStatus());
        // STG_E_FILENOTFOUND maps to 9
        Assert.Equal(9, stream.Open(file, "AddIns/Missing", true));

        // A read-write open makes a missing stream; disposing the object, without Close, writes it to the file.
        using (var notes = new WelvaTix.StructuredStorage.Stream())
        {
            Assert.Equal(0, notes.Open(file, "AddIns/Notes", false));
        }
        using (RootStorage root = RootStorage.OpenRead(file, StorageModeFlags.None))
        {
            Assert.Contains("Notes", root.OpenStorage("AddIns").EnumerateEntries().Select(e => e.Name));
        }
    }

    [Fact]
    public void DumpCopiesPropertySetsAndDropsThePreview()
    {
        using (PropertySets sets = PropertySets.Open(file, false))
        {
            PropertySet summary = sets.Add(PropertySetIds.SummaryInformation);
            summary.Add("Author", "me");
            summary.Add(SummaryInfoIds.Thumbnail, new byte[] { 9, 9 });
        }
        string dest = file + ".dest";
        // The destination must already exist as an empty compound file.
        using (RootStorage.Create(dest, OpenMcdf.Version.V3, StorageModeFlags.None)) { }
        try
        {
            bool moved = false;
            using (var dump = new MetadataDump())
            {
                // The call and its ref flag must both report success; afterwards the author
                // survives in the copy and the thumbnail is gone.
                Assert.True(dump.DumpEx(file, dest, false, true, ref moved));
            }
            Assert.True(moved);
            using (PropertySets sets = PropertySets.Open(dest, true))
            {
                PropertySet summary = sets[PropertySetIds.SummaryInformation];
                Assert.Equal("me", summary["Author"].Value);
                Assert.False(summary.Contains(SummaryInfoIds.Thumbnail));
            }
        }
        finally
        {
            File.Delete(dest);
        }
    }
}
