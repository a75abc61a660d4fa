using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;

using System.Text.RegularExpressions;
using System.Globalization;


namespace DotNetExcel
{
    public interface ExcelReader
    {
        int GetExcelSheetCount(string Filename, out int nSheets);

        int GetExcelDataRows(string Filename, int iSheet, int iRow, bool bNoBlankValue, int nBlankValueColumns,
            int[] BlankValueColumns, out int nRows);

        int GetExcelData(string Filename, int iSheet, int iRow, int nColumns, int[] datatype, bool bNoBlankValue,
            int nBlankValueColumns, int[] BlankValueColumns, ref string[,] stringCells, ref double[,] doubleCells,
            ref bool[,] valuesInDB, ref string[,] cellNumbers);
    }

    [ComVisible(true)]
    [Guid("D4F6E02E-B02E-4F5F-BE97-E1356DABA65E")]
    public class DotNetExcelReader : ExcelReader
    {
        int ExcelReader.GetExcelSheetCount(string Filename, out int nSheets)
        {
            var result = 0;

            using (Stream fileStream = new FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                using (var doc = SpreadsheetDocument.Open(fileStream, false))
                {
                    var sheets = doc.WorkbookPart.Workbook.Descendants<Sheet>();
                    nSheets = sheets.Count();
                    return result;
                }
            }
        }

        int ExcelReader.GetExcelDataRows(string Filename, int iSheet, int iRow, bool bNoBlankValue, int nBlankValueColumns,
            int[] BlankValueColumns, out int nRows)
        {
            var result = 0;
            var hasRows = false;

            // Only 0 and 1 are accepted for iRow and any other value becomes 1. Rows are later
            // kept when their RowIndex is greater than iRow, so 1 skips a header in row 1 and 0
            // keeps row 1 as data.
            if ((iRow != 0) && (iRow != 1))
                iRow = 1;


            nRows = 0;

            // Used as a set of zero-based column positions that must be non-blank for a row to
            // count. Keys are positions taken from the row-1 header map, not spreadsheet column
            // letters.
            var blankValueColumnsDic = new Dictionary<int, bool>();

            if (bNoBlankValue == true)
            {
                var counter = 0;
                // At most nBlankValueColumns entries are taken. The limit is checked after each
                // add, so a value of 0 or less still adds the first entry. Duplicate positions
                // collapse, so the dictionary's Count can be smaller than nBlankValueColumns.
                foreach (var column in BlankValueColumns)
                {
                    blankValueColumnsDic[column] = true;
                    counter++;
                    if (counter >= nBlankValueColumns)
                        break;
                }
            }

            using (Stream fileStream = new FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                using (var doc = SpreadsheetDocument.Open(fileStream, false))
                {
                    var sheets = doc.WorkbookPart.Workbook.Descendants<Sheet>();
                    // A workbook without a shared string part returns 5 before any sheet is looked
                    // up, even when the requested sheet exists.
                    if (doc.WorkbookPart.SharedStringTablePart == null)
                    {
                        return 5;
                    }

                    var sharedStringTable = doc.WorkbookPart.SharedStringTablePart.SharedStringTable;
                    // iSheetMS counts sheets in workbook order, so iSheet is a zero-based position
                    // and not the sheet's own Id or name.
                    var iSheetMS = 0;
                    foreach (var sheet in sheets)
                    {
                        if (iSheetMS == iSheet)
                        {
                            // sheet.Id holds a relationship id, which the workbook part resolves
                            // to the worksheet part holding the sheet's cells.
                            var worksheetPart = (WorksheetPart)(doc.WorkbookPart.GetPartById(sheet.Id));
                            var worksheet = worksheetPart.Worksheet;


                            // The header map always comes from row 1, whatever iRow is. Each
                            // column letter maps to the cell's ordinal among the cells present in
                            // row 1. Example: header cells A1, B1 and D1 give A->0, B->1, D->2, so
                            // a gap in the header shifts later positions down.
                            var headerRows = worksheet.Descendants<Row>().Where(row => row.RowIndex == 1);
                            var columnToIndex = new Dictionary<string, int>();
                            foreach (var row in headerRows)
                            {
                                var cells = row.Descendants<Cell>().Select(cell => cell);

                                var j = 0;
                                foreach (var cell in cells)
                                {
                                    if (cell == null)
                                        continue;

                                    columnToIndex[GetColumnName(cell.CellReference.Value)] = j;
                                    j++;
                                }
                            }

                            // Rows are compared with the clamped iRow. With iRow 1 this starts at
                            // spreadsheet row 2.
                            var rows = worksheet.Descendants<Row>().Where(row => row.RowIndex > iRow);

                            // hasRows only records that a sheet at position iSheet was found. It
                            // does not mean any rows exist; an empty sheet is reported through
                            // nRows instead.
                            hasRows = true;

                            if (bNoBlankValue == true)
                            {
                                var i = 0;
                                nRows = 0;

                                foreach (var row in rows)
                                {
                                    var cells = row.Descendants<Cell>().Select(cell => cell);
                                    var isBlank = false;
                                    var keysSeen = new HashSet<int>();
                                    var j = 0;
                                    foreach (var cell in cells)
                                    {
                                        var iColumn = -1;
                                        // When the cell's letters are in the header map, j jumps
                                        // to that header position. Otherwise j keeps the running
                                        // count from the previous cell. Example: with header
                                        // A,B,D, cell D5 gets j=2; an unmapped E5 after it gets
                                        // j=3.
                                        if (columnToIndex.TryGetValue(GetColumnName(cell.CellReference.Value), out iColumn)
                                            && (iColumn != j))
                                            j = iColumn;

                                        var blankColumn = false;
                                        // Cells in columns outside the required set are not
                                        // checked for blankness; only j advances.
                                        if (!blankValueColumnsDic.TryGetValue(j, out blankColumn))
                                        {
                                            j++;
                                            continue;
                                        }
                                        // Records which required columns actually have a cell
                                        // element in this row. A missing cell is caught after the
                                        // loop.
                                        keysSeen.Add(j);

                                        if (cell != null)
                                        {
                                            var cellValue = cell.InnerText;

                                            if (cell.DataType != null)
                                            {
                                                var dataType = cell.DataType.Value;
                                                // Shared-string cells hold an index into the table,
                                                // so the text is looked up before its length is
                                                // tested. Cells of other declared types, such as
                                                // numbers or booleans, are never treated as blank
                                                // here.
                                                if ((dataType == CellValues.SharedString) && (sharedStringTable != null))
                                                {
                                                    cellValue = sharedStringTable.ElementAt(int.Parse(cellValue)).InnerText;
                                                    if (cellValue.Length == 0)
                                                        isBlank = true;
                                                }
                                            }
                                            else
                                            {
                                                // With no DataType, the cell's own inner text is
                                                // tested directly, so a cell element with no value
                                                // counts as blank.
                                                if (cellValue.Length == 0)
                                                    isBlank = true;
                                            }
                                        }

                                        j++;
                                        // The first blank required cell settles the row, so the
                                        // remaining cells are not examined.
                                        if (isBlank == true)
                                            break;
                                    }

                                    // Row elements with no cells are blank. cells is a lazy query,
                                    // so Count() enumerates the row's cells again.
                                    if (cells.Count() == 0)
                                        isBlank = true;
                                    // A required column whose cell is absent from the row makes it
                                    // blank. Example: required {0,2} and a row holding only A and
                                    // B cells gives keysSeen {0}, and 1 < 2 marks it blank.
                                    if (keysSeen.Count < blankValueColumnsDic.Count)
                                        isBlank = true;

                                    if (isBlank == false)
                                        nRows++;

                                    i++;
                                }
                            }
                            else
                            {
                                // Without the filter, every row after iRow is counted, including
                                // row elements that hold no cells.
                                nRows = 0;

                                foreach (var row in rows)
                                {
                                    nRows++;
                                }
                            }

                            // Only the requested sheet is read; the loop stops after it.
                            break;
                        }

                        iSheetMS++;
                    }

                    // 1 means iSheet matched no sheet, which happens when it is negative or not
                    // less than the sheet count.
                    if (hasRows == false)
                        return 1;
                    // 2 means the sheet was found but no row passed the filter. A nonzero nRows
                    // with a found sheet returns 0.
                    if (nRows == 0)
                        return 2;

                    return result;
                }
            }
        }

        /// <summary>
        /// Returns the first run of letters in a cell reference, e.g. "AB12" gives "AB". The result
        /// is the key type of the header map.
        /// </summary>
        private static string GetColumnName(string cellName)
        {
            var regex = new Regex("[A-Za-z]+");
            var match = regex.Match(cellName);

            return match.Value;
        }

        /// <summary>
        /// Copies kept rows into caller-allocated arrays indexed [output row, header position]. The
        /// row filter matches GetExcelDataRows, so calling that first with the same arguments gives
        /// the row count to size the arrays. datatype[j] selects the target: 0 stores a double in
        /// doubleCells, 1 stores text in stringCells, and any other value stores nothing. Returns
        /// 0, 1, 2 and 5 as GetExcelDataRows does, plus 3 or 4 from individual cells.
        /// </summary>
        int ExcelReader.GetExcelData(string Filename, int iSheet, int iRow, int nColumns, int[] datatype, bool bNoBlankValue,
            int nBlankValueColumns, int[] BlankValueColumns, ref string[,] stringCells, ref double[,] doubleCells,
            ref bool[,] valuesInDB, ref string[,] cellNumbers)
        {
            var result = 0;
            var hasRows = false;

            // Same clamp as in GetExcelDataRows, so both methods skip the same rows.
            if ((iRow != 0) && (iRow != 1))
                iRow = 1;

            var nRows = 0;

            var blankValueColumnsDic = new Dictionary<int, bool>();

            if (bNoBlankValue == true)
            {
                var counter = 0;
                foreach (var column in BlankValueColumns)
                {
                    blankValueColumnsDic[column] = true;
                    counter++;
                    if (counter >= nBlankValueColumns)
                        break;
                }
            }

            using (Stream fileStream = new FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                using (var doc = SpreadsheetDocument.Open(fileStream, false))
                {
                    var sheets = doc.WorkbookPart.Workbook.Descendants<Sheet>();
                    // The same shared-string requirement as GetExcelDataRows applies. A workbook
                    // rejected with 5 here is also rejected there.
                    if (doc.WorkbookPart.SharedStringTablePart == null)
                    {
                        return 5;
                    }

                    var sharedStringTable = doc.WorkbookPart.SharedStringTablePart.SharedStringTable;
                    var iSheetMS = 0;
                    foreach (var sheet in sheets)
                    {
                        if (iSheetMS == iSheet)
                        {
                            var worksheetPart = (WorksheetPart)(doc.WorkbookPart.GetPartById(sheet.Id));
                            var worksheet = worksheetPart.Worksheet;

                            // The header map is built exactly as in GetExcelDataRows, so column
                            // positions agree between the two calls.
                            var headerRows = worksheet.Descendants<Row>().Where(row => row.RowIndex == 1);
                            var columnToIndex = new Dictionary<string, int>();
                            foreach (var row in headerRows)
                            {
                                var cells = row.Descendants<Cell>().Select(cell => cell);

                                var j = 0;
                                foreach (var cell in cells)
                                {
                                    if (cell == null)
                                        continue;

                                    columnToIndex[GetColumnName(cell.CellReference.Value)] = j;
                                    j++;
                                }
                            }

                            var rows = worksheet.Descendants<Row>().Where(row => row.RowIndex > iRow);

                            hasRows = true;
                            nRows = 0;
                            var i = 0;
                            // j2 is the output row index. It advances only for rows that pass the
                            // blank filter, so kept rows land in consecutive array rows with no
                            // gaps.
                            var j2 = 0;

                            foreach (var row in rows)
                            {
                                var cells = row.Descendants<Cell>().Select(cell => cell);
                                var j = 0;
                                i++;

                                // This blank test repeats GetExcelDataRows step for step. The
                                // count from that method and the rows written here therefore agree
                                // for the same arguments.
                                if (bNoBlankValue == true)
                                {
                                    var isBlank = false;
                                    var keysSeen = new HashSet<int>();
                                    j = 0;

                                    foreach (var cell in cells)
                                    {
                                        var iColumn = -1;
                                        if (columnToIndex.TryGetValue(GetColumnName(cell.CellReference.Value), out iColumn)
                                            && (iColumn != j))
                                            j = iColumn;

                                        var blankColumn = false;
                                        if (!blankValueColumnsDic.TryGetValue(j, out blankColumn))
                                        {
                                            j++;
                                            continue;
                                        }
                                        keysSeen.Add(j);

                                        if (cell != null)
                                        {
                                            var cellValue = cell.InnerText;

                                            if (cell.DataType != null)
                                            {
                                                var dataType = cell.DataType.Value;
                                                if ((dataType == CellValues.SharedString) && (sharedStringTable != null))
                                                {
                                                    cellValue = sharedStringTable.ElementAt(int.Parse(cellValue)).InnerText;
                                                    if (cellValue.Length == 0)
                                                        isBlank = true;
                                                }
                                            }
                                            else
                                            {
                                                if (cellValue.Length == 0)
                                                    isBlank = true;
                                            }
                                        }

                                        j++;
                                        if (isBlank == true)
                                            break;
                                    }

                                    if (cells.Count() == 0)
                                        isBlank = true;
                                    if (keysSeen.Count < blankValueColumnsDic.Count)
                                        isBlank = true;

                                    // A skipped row consumes no output row, since j2 is not
                                    // advanced.
                                    if (isBlank == true)
                                        continue;
                                }

                                // The second pass starts j again at 0 and writes values. It uses
                                // the same header mapping as the blank test.
                                j = 0;
                                foreach (var cell in cells)
                                {
                                    var iColumn = -1;
                                    if (columnToIndex.TryGetValue(GetColumnName(cell.CellReference.Value), out iColumn)
                                        && (iColumn != j))
                                        j = iColumn;

                                    // Positions at or beyond nColumns have no array slot. The row
                                    // stops at the first such cell, even if a later unmapped cell
                                    // would fall back below nColumns.
                                    if (j >= nColumns)
                                        break;

                                    // The flag is cleared for every cell visited and set true only
                                    // when a value is stored. Slots for cells missing from the row
                                    // are not touched and keep whatever the caller put there.
                                    valuesInDB[j2, j] = false;
                                    if (cell != null)
                                    {
                                        // Stores the cell reference text, e.g. "C7", so the caller
                                        // can trace each value back to its source cell.
                                        cellNumbers[j2, j] = cell.CellReference;
                                        var cellValue = cell.InnerText;

                                        if (cell.DataType != null)
                                        {
                                            var dataType = cell.DataType.Value;
                                            // Only Number and SharedString types are converted.
                                            // Any other declared type, such as Boolean, inline
                                            // string or error, sets result to 4 and leaves the
                                            // slot unflagged. The last failing cell decides
                                            // whether 3 or 4 is returned, unless no rows were
                                            // kept.
                                            if (dataType == CellValues.Number)
                                            {
                                                if (datatype[j] == 0)
                                                {
                                                    var value = 0.0;
                                                    // Parsing uses the invariant culture with exponents
                                                    // allowed, so "1.5E3" gives 1500. A failed parse
                                                    // stores 0 and still sets valuesInDB true.
                                                    double.TryParse(cellValue, NumberStyles.Number | NumberStyles.AllowExponent, CultureInfo.InvariantCulture,
                                                        out value);
                                                    doubleCells[j2, j] = value;
                                                    valuesInDB[j2, j] = true;
                                                }
                                                else if (datatype[j] == 1)
                                                {
                                                    // A string column receives the raw stored text of a
                                                    // numeric cell, without reformatting.
                                                    stringCells[j2, j] = cellValue;
                                                    valuesInDB[j2, j] = true;
                                                }
                                            }
                                            else if (dataType == CellValues.SharedString)
                                            {
                                                if (sharedStringTable != null)
                                                {
                                                    // The index in the cell is replaced by the shared
                                                    // text. A numeric column parses that text, so "abc"
                                                    // becomes 0.0 and is still flagged as present.
                                                    cellValue = sharedStringTable.ElementAt(int.Parse(cellValue)).InnerText;

                                                    if (datatype[j] == 0)
                                                    {
                                                        var value = 0.0;
                                                        double.TryParse(cellValue, NumberStyles.Number | NumberStyles.AllowExponent, CultureInfo.InvariantCulture,
                                                            out value);
                                                        doubleCells[j2, j] = value;
                                                        valuesInDB[j2, j] = true;
                                                    }
                                                    else if (datatype[j] == 1)
                                                    {
                                                        stringCells[j2, j] = cellValue;
                                                        valuesInDB[j2, j] = true;
                                                    }
                                                }
                                                else
                                                {
                                                    // 3 is recorded when the part exists but its table
                                                    // element is null. The cell is not converted.
                                                    result = 3;
                                                }
                                            }
                                            else
                                                result = 4;
                                        }
                                        else
                                        {
                                            // For a formula cell, the cell's inner text would join
                                            // the formula and its cached result. Only the cached
                                            // CellValue is used.
                                            if (cell.CellFormula != null)
                                                cellValue = cell.CellValue.InnerText;

                                            // A cell with no DataType is read as a number by
                                            // default, using the same invariant parse as declared
                                            // Number cells.
                                            if (datatype[j] == 0)
                                            {
                                                var value = 0.0;
                                                double.TryParse(cellValue, NumberStyles.Number | NumberStyles.AllowExponent, CultureInfo.InvariantCulture,
                                                    out value);
                                                doubleCells[j2, j] = value;
                                                valuesInDB[j2, j] = true;
                                            }
                                            else if (datatype[j] == 1)
                                            {
                                                var value = 0.0;
                                                // In a string column, text that parses as a number
                                                // is rewritten with value.ToString(), which uses the
                                                // current culture. For example, "1E3" becomes
                                                // "1000", and "0.5" becomes "0,5" under a
                                                // comma-decimal culture. Text that does not parse,
                                                // including empty text, is stored unchanged.
                                                if (double.TryParse(cellValue, NumberStyles.Number | NumberStyles.AllowExponent, CultureInfo.InvariantCulture,
                                                    out value))
                                                {
                                                    stringCells[j2, j] = value.ToString();
                                                    valuesInDB[j2, j] = true;
                                                }
                                                else
                                                {
                                                    stringCells[j2, j] = cellValue;
                                                    valuesInDB[j2, j] = true;
                                                }
                                            }
                                        }
                                    }

                                    // j advances so the next cell with no header mapping takes the
                                    // next position. The bound check stops the row once the last
                                    // array column has been filled.
                                    j++;
                                    if (j >= nColumns)
                                        break;
                                }

                                j2++;
                            }

                            // nRows is the number of rows written. Zero leads to return code 2
                            // below, even if result was set to 3 or 4.
                            nRows = j2;
                            break;
                        }

                        iSheetMS++;
                    }

                    // 1 is returned when no sheet sits at position iSheet, and in that case
                    // nothing is written to the arrays.
                    if (hasRows == false)
                        return 1;
                    if (nRows == 0)
                        return 2;

                    return result;
                }
            }
        }
    }
}
