/*
 * Runs the SEholeXML export as a separate process over a temporary tables folder, then checks both
 * its console log and the workbook it writes. Run starts the program and returns everything it
 * printed. Rows reopens the .xlsx with the Open XML SDK and turns one sheet into arrays of
 * strings. One test writes a thread table that has a tapered block and compares the Threaded and
 * Simple sheets cell by cell. The other passes an unknown standard and expects only the help text.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Xunit;

// The program runs as its own process (its statics keep the state of one conversion), against the
// modeller stand-in, whose tables folder (CREO_STANDIN_TABLES) holds the thread table the test writes.
public class ExportTests
{
    private static readonly string Out = AppDomain.CurrentDomain.BaseDirectory;

    private static string Run(string tables, params string[] args)
    {
        // The test run's own host executable is started with the program's path as its first
        // argument, and each argument is quoted so that a folder containing spaces stays one
        // argument.
        var start = new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName,
            "\"" + Path.Combine(Out, "SEholeXML.exe") + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
        {
            UseShellExecute = false,
            RedirectStandardOutput = true,
        };
        // MONO_IOMAP=all makes Mono's file access ignore case and accept backslashes in paths.
        start.EnvironmentVariables["MONO_IOMAP"] = "all";
        start.EnvironmentVariables["CREO_STANDIN_TABLES"] = tables;
        using (var p = Process.Start(start))
        {
            // Standard output is read to its end before waiting, so a full pipe cannot stall the
            // child while the test waits; the wait then allows two minutes.
            string output = p.StandardOutput.ReadToEnd();
            Assert.True(p.WaitForExit(120000), "the export did not end");
            return output;
        }
    }

    /// <summary>The cell texts of a sheet's rows below the header (shared strings resolved).</summary>
    private static string[][] Rows(string file, string sheetName, int columns)
    {
        using (var doc = SpreadsheetDocument.Open(file, false))
        {
            WorkbookPart wb = doc.WorkbookPart;
            var strings = wb.SharedStringTablePart?.SharedStringTable.Elements<SharedStringItem>().Select(i => i.InnerText).ToArray() ?? new string[0];
            Sheet sheet = wb.Workbook.Descendants<Sheet>().Single(s => s.Name == sheetName);
            // Row 1 is the header and is skipped.
            var rows = ((WorksheetPart)wb.GetPartById(sheet.Id)).Worksheet.Descendants<Row>().Where(r => r.RowIndex > 1);
            return rows.Select(r =>
            {
                var values = new string[columns];
                foreach (Cell c in r.Elements<Cell>())
                {
                    // The column letters give a zero-based index: V12 gives 22 - 1 = 21, and AB3
                    // gives (1 * 26 + 2) - 1 = 27. Cells at or past the column count are ignored.
                    string col = new string(c.CellReference.Value.TakeWhile(char.IsLetter).ToArray());
                    int index = col.Aggregate(0, (n, ch) => n * 26 + ch - 'A' + 1) - 1;
                    if (index >= columns) continue;
                    string v = c.CellValue?.Text ?? c.InnerText;
                    // A shared-string cell holds an index into the table read above, while other
                    // cells keep their own text; a cell that is absent comes back as an empty
                    // string.
                    values[index] = c.DataType != null && c.DataType.Value == CellValues.SharedString ? strings[int.Parse(v)] : v;
                }
                return values.Select(v => v ?? "").ToArray();
            }).ToArray();
        }
    }

    [Fact]
    public void TheRowsOfAStandardWithATaperedBlockBecomeTheThreadedSheet()
    {
        string dir = Path.Combine(Path.GetTempPath(), "creo_" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        try
        {
            File.WriteAllLines(Path.Combine(dir, "din.txt"), new[]
            {
                "Mxp;M6;6;4.917;1",
                "G;G 1/8;9.728;8.566;0.907",
                "StartTapered",
                "Rc;Rc 1/4;13.157;11.445;1.337",
                "EndTapered",
                "Tr;Tr 16x4;16;12.5;4",
            });

            string output = Path.Combine(dir, "out");
            Directory.CreateDirectory(output);
            // The output folder is passed with a trailing slash and the standard in upper case,
            // while the table file is named in lower case.
            string log = Run(dir, output + "/", "DIN");

            Assert.Contains("Completed Successfully", log);
            string file = Path.Combine(output, "DIN_CreoED.xlsx");
            // The log is the failure message, so a missing workbook shows what the program
            // printed.
            Assert.True(File.Exists(file), log);
            // A type, B sub type, C family ("xp" takes the pitch), D size, E nominal, G/H minor diameter,
            // N/O the size of a tapered thread, V pitch.
            Assert.Equal(new[]
            {
                "1|Standard Thread|Mx1|M6|6|4.917|4.917|||1",
                "2|Straight Pipe Thread|G|G 1/8|9.728|8.566|8.566|||0.907",
                "3|Tapered Pipe Thread|Rc|Rc 1/4|13.157|11.445|11.445|Rc 1/4|Rc 1/4|1.337",
                "1|Standard Thread|Tr|Tr 16x4|16|12.5|12.5|||4",
            }, Rows(file, "Threaded", 22).Select(r => string.Join("|", r[0], r[1], r[2], r[3], r[4], r[6], r[7], r[13], r[14], r[21])));
            // Column D of the Simple sheet holds the nominal diameter of every row, tapered or
            // not.
            Assert.Equal(new[] { "6", "9.728", "13.157", "16" }, Rows(file, "Simple", 4).Select(r => r[3]));
        }
        finally
        {
            Directory.Delete(dir, true);
        }
    }

    [Fact]
    public void AnUnknownStandardPrintsTheHelpAndWritesNothing()
    {
        string dir = Path.Combine(Path.GetTempPath(), "creo_" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        try
        {
            string log = Run(dir, dir + "/", "whitworth");

            Assert.Contains("Please enter correct standard", log);
            Assert.Contains("Usage: SEholeXML <output folder\\> <standard>", log);
            // Nothing may be written, even though the output folder exists.
            Assert.Empty(Directory.GetFiles(dir));
        }
        finally
        {
            Directory.Delete(dir, true);
        }
    }
}
