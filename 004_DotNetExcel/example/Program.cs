// README example of 004: writes a small sheet (a header row, then bolt sizes and pitches, one
// row without a key) and reads it back through DotNetExcelReader as its callers do.
using System;
using System.Globalization;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using DotNetExcel;

static class Program
{
    static int Main(string[] args)
    {
        string file = args.Length > 0 ? args[0] : "threads.xlsx";
        // Row 0 is the header; the third row leaves column A empty, so it has a pitch but no size.
        string[,] rows = { { "Size", "Pitch" }, { "M6", "1" }, { "", "0.9" }, { "M8", "1.25" }, { "M10", "1.5" } };
        using (var doc = SpreadsheetDocument.Create(file, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook))
        {
            var wb = doc.AddWorkbookPart();
            wb.Workbook = new Workbook();
            var strings = wb.AddNewPart<SharedStringTablePart>();
            strings.SharedStringTable = new SharedStringTable();
            var data = new SheetData();
            for (int r = 0; r < rows.GetLength(0); r++)
            {
                var row = new Row { RowIndex = (uint)(r + 1) };
                for (int c = 0; c < 2; c++)
                {
                    // Builds the A1-style reference from the column letter and the 1-based row: c
                    // = 1 and r = 3 give "B4".
                    string reference = (char)('A' + c) + (r + 1).ToString(CultureInfo.InvariantCulture);
                    // Pitches below the header are stored as plain numeric cell values. Every
                    // other cell, including the header and the empty size, is stored as text in
                    // the shared string table and holds that entry's index.
                    if (r > 0 && c == 1)
                    {
                        row.AppendChild(new Cell { CellReference = reference, CellValue = new CellValue(rows[r, c]) });
                        continue;
                    }
                    strings.SharedStringTable.AppendChild(new SharedStringItem(new Text(rows[r, c])));
                    // The new item is the last child, so its index is Count - 1: the first string
                    // gets 0 and "M6" gets 3.
                    int index = strings.SharedStringTable.ChildElements.Count - 1;
                    row.AppendChild(new Cell { CellReference = reference, DataType = CellValues.SharedString, CellValue = new CellValue(index.ToString(CultureInfo.InvariantCulture)) });
                }
                data.AppendChild(row);
            }
            var ws = wb.AddNewPart<WorksheetPart>();
            ws.Worksheet = new Worksheet(data);
            // The sheet entry points to the worksheet part through its relationship id. Leaving
            // the using block disposes the document, which saves the file before it is read back.
            wb.Workbook.AppendChild(new Sheets(new Sheet { Id = wb.GetIdOfPart(ws), SheetId = 1, Name = "Threads" }));
        }
        Console.WriteLine("wrote {0}", file);

        ExcelReader reader = new DotNetExcelReader();
        int[] keyColumns = { 0 };
        int nRows;
        int code = reader.GetExcelDataRows(file, 0, 1, true, 1, keyColumns, out nRows);
        Console.WriteLine("GetExcelDataRows: code {0}, {1} rows with a size", code, nRows);
        // A failed row count stops before any arrays are sized from nRows.
        if (code != 0)
        {
            return 1;
        }
        // Each array has one slot per kept row and column.
        var texts = new string[nRows, 2];
        var numbers = new double[nRows, 2];
        var present = new bool[nRows, 2];
        var cells = new string[nRows, 2];
        code = reader.GetExcelData(file, 0, 1, 2, new[] { 1, 0 }, true, 1, keyColumns, ref texts, ref numbers, ref present, ref cells);
        Console.WriteLine("GetExcelData: code {0}", code);
        for (int r = 0; r < nRows; r++)
        {
            // The invariant culture prints a pitch of 1.25 with a dot in every locale.
            Console.WriteLine("  {0,-4} pitch {1} ({2}, {3})", texts[r, 0], numbers[r, 1].ToString(CultureInfo.InvariantCulture), cells[r, 0], cells[r, 1]);
        }
        return code;
    }
}
