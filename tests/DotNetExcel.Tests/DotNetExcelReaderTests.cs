/*
 * Builds a small one-sheet .xlsx with the Open XML SDK and reads it back through
 * DotNetExcelReader, used through its ExcelReader type. The tests check the sheet count, the
 * number of data rows when rows without a key are skipped, the string, double and flag arrays that
 * GetExcelData fills by [row, column], and that an unknown sheet index gives a return code of 1
 * where success gives 0.
 */
using System.IO;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using DotNetExcel;
using Xunit;

public class DotNetExcelReaderTests
{
    // Writes a one-sheet workbook: header row, then rows of (name, value); an empty name leaves the key cell blank, a null one leaves it out.
    static string MakeWorkbook(params (string name, double value)[] rows)
    {
        var path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xlsx");
        using (var doc = SpreadsheetDocument.Create(path, SpreadsheetDocumentType.Workbook))
        {
            var wb = doc.AddWorkbookPart();
            wb.Workbook = new Workbook();
            var strings = wb.AddNewPart<SharedStringTablePart>();
            strings.SharedStringTable = new SharedStringTable();
            // Appends the string to the shared string table and returns its index, which the cell
            // stores as its value: "Name" gets 0, "Value" 1, and the row names follow from 2.
            int Shared(string s) { strings.SharedStringTable.AppendChild(new SharedStringItem(new Text(s))); return strings.SharedStringTable.ChildElements.Count - 1; }
            Cell Text(string r, string s) => new Cell { CellReference = r, DataType = CellValues.SharedString, CellValue = new CellValue(Shared(s).ToString()) };
            var data = new SheetData();
            data.AppendChild(new Row(Text("A1", "Name"), Text("B1", "Value")) { RowIndex = 1 });
            // Data starts in Excel row 2, below the header row.
            uint i = 2;
            foreach (var (name, value) in rows)
            {
                var row = new Row { RowIndex = i };
                // A null name writes no A cell at all, while an empty name still writes a
                // shared-string cell holding "".
                if (name != null) row.AppendChild(Text("A" + i, name));
                // Value cells carry no DataType, so they are plain numbers; the invariant culture
                // writes 1.25 as "1.25" whatever the machine's locale.
                row.AppendChild(new Cell { CellReference = "B" + i, CellValue = new CellValue(value.ToString(System.Globalization.CultureInfo.InvariantCulture)) });
                data.AppendChild(row); i++;
            }
            var ws = wb.AddNewPart<WorksheetPart>();
            ws.Worksheet = new Worksheet(data);
            // The workbook's only sheet, named "Data", with SheetId 1.
            wb.Workbook.AppendChild(new Sheets(new Sheet { Id = wb.GetIdOfPart(ws), SheetId = 1, Name = "Data" }));
        }
        return path;
    }

    [Fact]
    public void ReadsBackRowsSkippingBlankKeys()
    {
        // Four data rows, two with a blank key (one an empty cell, one no cell), so two keyed rows
        // are expected.
        var file = MakeWorkbook(("M6", 1.0), ("", 9.0), (null, 5.0), ("M8", 1.25));
        ExcelReader reader = new DotNetExcelReader();

        Assert.Equal(0, reader.GetExcelSheetCount(file, out var sheets));
        Assert.Equal(1, sheets);
        // With column 0 as the key, only the rows named M6 and M8 are counted.
        Assert.Equal(0, reader.GetExcelDataRows(file, 0, 1, true, 1, new[] { 0 }, out var rows));
        Assert.Equal(2, rows);

        // Each output array gets one row per counted data row and one column per requested column.
        var s = new string[rows, 2]; var d = new double[rows, 2]; var inDb = new bool[rows, 2]; var refs = new string[rows, 2];
        // After the call, row 1 of the arrays is the M8 row, whose 1.25 must arrive in the double
        // array and be flagged in inDb.
        Assert.Equal(0, reader.GetExcelData(file, 0, 1, 2, new[] { 1, 0 }, true, 1, new[] { 0 }, ref s, ref d, ref inDb, ref refs));
        Assert.Equal("M6", s[0, 0]);
        Assert.Equal("M8", s[1, 0]);
        Assert.Equal(1.25, d[1, 1]);
        Assert.True(inDb[1, 1]);
    }

    [Fact]
    public void ARowWithoutKeyCellIsReadIntoFewerColumnsThanTheSheetHas()
    {
        // The second data row has a value but no A cell.
        var file = MakeWorkbook(("M6", 1.0), (null, 9.0));
        ExcelReader reader = new DotNetExcelReader();
        var s = new string[2, 1]; var d = new double[2, 1]; var inDb = new bool[2, 1]; var refs = new string[2, 1];
        // Reading without skipping must still succeed, and the row that lacks the A cell is left
        // unflagged in inDb.
        Assert.Equal(0, reader.GetExcelData(file, 0, 1, 1, new[] { 1 }, false, 0, new int[0], ref s, ref d, ref inDb, ref refs));
        Assert.Equal("M6", s[0, 0]);
        Assert.False(inDb[1, 0]);
    }

    [Fact]
    public void UnknownSheetIndexReturnsOne()
    {
        var file = MakeWorkbook(("M6", 1.0));
        ExcelReader reader = new DotNetExcelReader();
        // The workbook has one sheet, so index 3 is out of range.
        Assert.Equal(1, reader.GetExcelDataRows(file, 3, 1, false, 0, new int[0], out _));
    }
}
