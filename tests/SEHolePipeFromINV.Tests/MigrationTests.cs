using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using NPOI.SS.UserModel;
using Xunit;

// The program runs as its own process (console mode ends waiting for a key, which a closed input
// answers at once), on the sample tables of 030_SEHolePipeFromINV/testdata.
public class MigrationTests
{
    private static readonly string Out = AppDomain.CurrentDomain.BaseDirectory;
    private static readonly string Samples = Path.Combine(Out, "SEHolePipeFromINV.testdata");

    private static string Run(params string[] args)
    {
        var start = new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName,
            "\"" + Path.Combine(Out, "SEHolePipeFromINV.exe") + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
        {
            UseShellExecute = false,
            RedirectStandardInput = true,
            RedirectStandardOutput = true,
        };
        start.EnvironmentVariables["MONO_IOMAP"] = "all";
        using (var p = Process.Start(start))
        {
            p.StandardInput.Close();
            string output = p.StandardOutput.ReadToEnd();
            Assert.True(p.WaitForExit(120000), "the migration did not end");
            return output;
        }
    }

    private static string NewFolder()
    {
        string dir = Path.Combine(Path.GetTempPath(), "holes_" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        return dir;
    }

    private static IWorkbook Open(string path)
    {
        using (var stream = File.OpenRead(path)) return WorkbookFactory.Create(stream);
    }

    /// <summary>The rows below the header of a sheet, each as its cell texts (numbers invariant).</summary>
    private static string[][] Rows(IWorkbook book, int sheet, int columns)
    {
        ISheet s = book.GetSheetAt(sheet - 1);
        return Enumerable.Range(1, s.LastRowNum).Select(s.GetRow).Where(r => r != null)
            .Select(r => Enumerable.Range(0, columns).Select(c =>
            {
                ICell cell = r.GetCell(c);
                if (cell == null) return "";
                return cell.CellType == CellType.Numeric ? cell.NumericCellValue.ToString("0.####", System.Globalization.CultureInfo.InvariantCulture) : cell.StringCellValue;
            }).ToArray()).ToArray();
    }

    [Fact]
    public void ThreadsAndClearanceHolesGoIntoCopiesOfTheTemplateOfTheirUnitSystem()
    {
        string target = NewFolder();
        try
        {
            string log = Run(Path.Combine(Samples, "Inventor"), target, Path.Combine(Samples, "ANSI Inch.xlsx"), Path.Combine(Samples, "ISO Metric.xlsx"));
            Assert.Contains("Hole Data is successfully Migrated", log);
            // One database per standard (the first word of a known standard, else the whole sheet name) and unit system.
            Assert.Equal(new[]
            {
                "INV_AFBMA Standard Locknuts Inch.xlsx", "INV_ANSI Inch.xlsx", "INV_ANSI Metric.xlsx", "INV_BSP Metric.xlsx",
                "INV_DIN Metric.xlsx", "INV_GB Metric.xlsx", "INV_GOST Metric.xlsx", "INV_ISO Metric.xlsx", "INV_JIS Metric.xlsx",
                "INV_NPT Inch.xlsx", "INV_NPT for PVC Pipe and Fitting Inch.xlsx",
            }, Directory.GetFiles(target).Select(Path.GetFileName).OrderBy(n => n, StringComparer.Ordinal));

            IWorkbook inch = Open(Path.Combine(target, "INV_ANSI Inch.xlsx"));
            Assert.Equal("inch", inch.GetSheetAt(1).GetRow(0).GetCell(0).StringCellValue);
            // Threads: the template's example rows are gone; the row without a tap drill (3/8-16) is left out;
            // the pitch is 1 / threads per inch (A1 "IQ").
            Assert.Equal(new[]
            {
                "1|Standard Thread|UNC|1/4|0.25|0.201|0.1887|0.05",
                "1|Standard Thread|UNF|1/4|0.25|0.213|0.2062|0.0357",
                "1|Standard Thread|UNC|5/16|0.3125|0.257|0.2443|0.0556",
            }, Rows(inch, 4, 22).Select(r => string.Join("|", r.Take(7).Concat(new[] { r[21] }))));
            // Holes: each clearance row gives Close, Normal and Loose on Simple and on Counterbore (column H = 1)
            // or Countersink (-1 in column G).
            Assert.Equal(new[] { "1/4|0.25|Close|0.257", "1/4|0.25|Normal|0.266", "1/4|0.25|Loose|0.281", "5/16|0.3125|Close|0.323", "5/16|0.3125|Normal|0.332", "5/16|0.3125|Loose|0.344" },
                Rows(inch, 3, 4).Select(r => string.Join("|", r)));
            Assert.Equal(new[] { "1/4|Close|0.257|0.438|0.25", "1/4|Normal|0.266|0.438|0.25", "1/4|Loose|0.281|0.438|0.25" },
                Rows(inch, 5, 6).Select(r => string.Join("|", r[0], r[2], r[3], r[4], r[5])));
            Assert.Equal(new[] { "5/16|Close|0.625|82|-1", "5/16|Normal|0.625|82|-1", "5/16|Loose|0.625|82|-1" },
                Rows(inch, 6, 7).Select(r => string.Join("|", r[0], r[2], r[4], r[5], r[6])));

            IWorkbook metric = Open(Path.Combine(target, "INV_ISO Metric.xlsx"));
            Assert.Equal("mm", metric.GetSheetAt(1).GetRow(0).GetCell(0).StringCellValue);
            // The four ISO thread sheets one after the other: standard (metric names carry the pitch), trapezoidal
            // without a known prefix (column D without digits, with the class), straight pipe (name with "Pipe"),
            // tapered (A1 "MT").
            Assert.Equal(new[]
            {
                "1|Standard Thread|Mx1|6|1", "1|Standard Thread|Mx1.25|8|1.25", "1|Standard Thread|Trx2_Class7H|Tr|2",
                "2|Straight Pipe Thread|G|1/8|0.907", "3|Tapered Pipe Thread|Rcx0.907|Rc1/8|0.907",
            }, Rows(metric, 4, 22).Select(r => string.Join("|", r[0], r[1], r[2], r[3], r[21])));
            // The clearance sheets "ISO Metric" (counterbore) and "ISO" (countersink) both go into it.
            Assert.Equal(6, Rows(metric, 3, 1).Length);
            Assert.Equal(new[] { "M6", "M6", "M6" }, Rows(metric, 5, 1).Select(r => r[0]));
            Assert.Equal(new[] { "M8", "M8", "M8" }, Rows(metric, 6, 1).Select(r => r[0]));

            // A tapered sheet (A1 "ITQ"): the full name goes to D, N and O.
            IWorkbook npt = Open(Path.Combine(target, "INV_NPT Inch.xlsx"));
            Assert.Equal(new[] { "3|Tapered Pipe Thread|NPT|1/8-27 NPT|1/8-27 NPT|1/8-27 NPT|0.037", "3|Tapered Pipe Thread|NPT|1/4-18 NPT|1/4-18 NPT|1/4-18 NPT|0.0556" },
                Rows(npt, 4, 22).Select(r => string.Join("|", r[0], r[1], r[2], r[3], r[13], r[14], r[21])));
        }
        finally
        {
            Directory.Delete(target, true);
        }
    }

    [Fact]
    public void ADatabaseThatExistedBeforeTheRunIsLeftAsItWas()
    {
        string target = NewFolder();
        try
        {
            string existing = Path.Combine(target, "INV_ANSI Inch.xlsx");
            File.Copy(Path.Combine(Samples, "ANSI Inch.xlsx"), existing);
            byte[] before = File.ReadAllBytes(existing);

            string log = Run(Path.Combine(Samples, "Inventor"), target, Path.Combine(Samples, "ANSI Inch.xlsx"), Path.Combine(Samples, "ISO Metric.xlsx"));

            Assert.Contains("Hole Data is successfully Migrated", log);
            Assert.Equal(before, File.ReadAllBytes(existing));
            // The others are still written, also the one of the clearance pass.
            Assert.Equal(5, Rows(Open(Path.Combine(target, "INV_ISO Metric.xlsx")), 4, 1).Length);
            Assert.Equal(6, Rows(Open(Path.Combine(target, "INV_ISO Metric.xlsx")), 3, 1).Length);
        }
        finally
        {
            Directory.Delete(target, true);
        }
    }

    [Fact]
    public void RowsWithoutAKnownThreadNameAndAHeaderOnlyTemplateSheet()
    {
        string target = NewFolder();
        try
        {
            // A second trapezoidal thread (no known prefix) and a metric template whose Threaded sheet holds only its header.
            string inventor = Path.Combine(target, "Inventor");
            Directory.CreateDirectory(inventor);
            File.Copy(Path.Combine(Samples, "Inventor", "clearance.xls"), Path.Combine(inventor, "clearance.xls"));
            IWorkbook threads = Open(Path.Combine(Samples, "Inventor", "thread.xls"));
            ISheet tr = threads.GetSheet("ISO Metric Trapezoidal Threads");
            IRow row = tr.CopyRow(3, 4);
            row.GetCell(0).SetCellValue(12);
            row.GetCell(1).SetCellValue("Tr12x3");
            row.GetCell(2).SetCellValue("Tr12x3");
            row.GetCell(4).SetCellValue(3);
            using (var stream = File.Create(Path.Combine(inventor, "thread.xls"))) threads.Write(stream);
            string metricTemplate = Path.Combine(target, "Metric.xlsx");
            IWorkbook template = Open(Path.Combine(Samples, "ISO Metric.xlsx"));
            ISheet threaded = template.GetSheetAt(3);
            for (int r = threaded.LastRowNum; r > 0; r--) threaded.RemoveRow(threaded.GetRow(r));
            using (var stream = File.Create(metricTemplate)) template.Write(stream);
            string output = Path.Combine(target, "out");
            Directory.CreateDirectory(output);

            string log = Run(inventor, output, Path.Combine(Samples, "ANSI Inch.xlsx"), metricTemplate);

            Assert.Contains("Hole Data is successfully Migrated", log);
            IWorkbook metric = Open(Path.Combine(output, "INV_ISO Metric.xlsx"));
            Assert.StartsWith("Thread Type", metric.GetSheetAt(3).GetRow(0).GetCell(0).StringCellValue);
            Assert.Equal(new[] { "Mx1", "Mx1.25", "Trx2_Class7H", "Trx3_Class7H", "G", "Rcx0.907" }, Rows(metric, 4, 3).Select(r => r[2]));
        }
        finally
        {
            Directory.Delete(target, true);
        }
    }

    [Fact]
    public void AClearanceSheetNamedAsAThreadSheetIsMigratedToo()
    {
        string target = NewFolder();
        try
        {
            // The clearance sheet "ANSI Inch" is named "ANSI Unified Screw Threads", as a sheet of thread.xls is.
            string inventor = Path.Combine(target, "Inventor");
            Directory.CreateDirectory(inventor);
            File.Copy(Path.Combine(Samples, "Inventor", "thread.xls"), Path.Combine(inventor, "thread.xls"));
            IWorkbook clearance = Open(Path.Combine(Samples, "Inventor", "clearance.xls"));
            clearance.SetSheetName(clearance.GetSheetIndex("ANSI Inch"), "ANSI Unified Screw Threads");
            using (var stream = File.Create(Path.Combine(inventor, "clearance.xls"))) clearance.Write(stream);
            string output = Path.Combine(target, "out");
            Directory.CreateDirectory(output);

            string log = Run(inventor, output, Path.Combine(Samples, "ANSI Inch.xlsx"), Path.Combine(Samples, "ISO Metric.xlsx"));

            Assert.Contains("Hole Data is successfully Migrated", log);
            Assert.Equal(6, Rows(Open(Path.Combine(output, "INV_ANSI Inch.xlsx")), 3, 1).Length);
            Assert.Equal(6, Rows(Open(Path.Combine(output, "INV_ISO Metric.xlsx")), 3, 1).Length);
        }
        finally
        {
            Directory.Delete(target, true);
        }
    }
}
