// Stand-in for Excel's automation library (Microsoft.Office.Interop.Excel): Application, Workbooks,
// Workbook, Sheets, Worksheet, Range and the Xl enums that the hole-database migration (030) calls.
// Excel is not there: the workbooks are read and written with NPOI (.xls and .xlsx), in memory
// between Open and Save/SaveCopyAs/Close. Rows and columns are 1-based as in Excel.
namespace Microsoft.Office.Interop.Excel
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using NPOI.HSSF.UserModel;
    using NPOI.SS.UserModel;
    using NPOI.XSSF.UserModel;

    public enum XlFindLookIn { xlComments = -4144, xlFormulas = -4123, xlValues = -4163 }

    public enum XlLookAt { xlWhole = 1, xlPart = 2 }

    public enum XlSearchOrder { xlByRows = 1, xlByColumns = 2 }

    public enum XlSearchDirection { xlNext = 1, xlPrevious = 2 }

    /// <summary>The Excel application: its open workbooks.</summary>
    [ComVisible(true)]
    [ProgId("Excel.Application")]
    public class Application
    {
        public Application() { Workbooks = new Workbooks(this); }

        public Workbooks Workbooks { get; }

        public bool Visible { get; set; }

        public bool DisplayAlerts { get; set; } = true;

        /// <summary>Closes every open workbook without saving.</summary>
        public void Quit()
        {
            foreach (Workbook wb in Workbooks.ToList()) wb.Close(false);
        }
    }

    public class Workbooks : IEnumerable
    {
        private readonly List<Workbook> open = new List<Workbook>();

        internal Workbooks(Application application) { Application = application; }

        public Application Application { get; }

        public int Count => open.Count;

        public Workbook this[object index] => index is string name
            ? open.First(w => string.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase))
            : open[Convert.ToInt32(index) - 1];

        /// <summary>Opens an .xls or .xlsx file; throws COMException when it is missing or not a workbook.</summary>
        public Workbook Open(string Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null,
            object Password = null, object WriteResPassword = null, object IgnoreReadOnlyRecommended = null, object Origin = null,
            object Delimiter = null, object Editable = null, object Notify = null, object Converter = null, object AddToMru = null,
            object Local = null, object CorruptLoad = null)
        {
            string path = Path.GetFullPath(Filename);
            IWorkbook book;
            try
            {
                using (var stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    book = WorkbookFactory.Create(stream);
            }
            catch (Exception e)
            {
                throw new COMException("'" + Filename + "' could not be found or opened: " + e.Message, unchecked((int)0x800A03EC));
            }
            var workbook = new Workbook(this, book, path);
            open.Add(workbook);
            return workbook;
        }

        internal void Remove(Workbook workbook) => open.Remove(workbook);

        internal List<Workbook> ToList() => open.ToList();

        /// <summary>Enumerates a snapshot, so a workbook may be closed while the loop runs.</summary>
        public IEnumerator GetEnumerator() => open.ToList().GetEnumerator();
    }

    public class Workbook
    {
        private readonly Workbooks owner;
        private ICellStyle textStyle;

        internal Workbook(Workbooks owner, IWorkbook book, string path)
        {
            this.owner = owner;
            Book = book;
            FullName = path;
            Worksheets = new Sheets(this);
        }

        internal IWorkbook Book { get; }

        public string FullName { get; private set; }

        public string Name => Path.GetFileName(FullName);

        public Sheets Worksheets { get; }

        public Sheets Sheets => Worksheets;

        public Application Application => owner.Application;

        public void Save() => Write(FullName);

        /// <summary>Writes the workbook as it is now to another file; the workbook stays tied to its own.</summary>
        public void SaveCopyAs(object Filename) => Write(Path.GetFullPath((string)Filename));

        /// <summary>Closes the workbook; it is written first only when SaveChanges is true.</summary>
        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            if (SaveChanges is bool save && save)
            {
                if (Filename is string other) FullName = Path.GetFullPath(other);
                Save();
            }
            owner.Remove(this);
        }

        private void Write(string path)
        {
            using (var stream = new FileStream(path, FileMode.Create, FileAccess.Write))
                Book.Write(stream, true);
        }

        /// <summary>The one cell style of this workbook for the text number format "@".</summary>
        internal ICellStyle TextStyle
        {
            get
            {
                if (textStyle == null)
                {
                    textStyle = Book.CreateCellStyle();
                    textStyle.DataFormat = Book.CreateDataFormat().GetFormat("@");
                }
                return textStyle;
            }
        }
    }

    /// <summary>The worksheets of a workbook, by 1-based index or by name.</summary>
    public class Sheets : IEnumerable
    {
        private readonly Workbook workbook;

        internal Sheets(Workbook workbook) { this.workbook = workbook; }

        public int Count => workbook.Book.NumberOfSheets;

        public dynamic this[object Index] => GetSheet(Index);

        public Worksheet GetSheet(object Index)
        {
            ISheet sheet = Index is string name ? workbook.Book.GetSheet(name) : workbook.Book.GetSheetAt(Convert.ToInt32(Index) - 1);
            if (sheet == null) throw new COMException("Invalid index.", unchecked((int)0x8002000B));
            return new Worksheet(workbook, sheet);
        }

        public IEnumerator GetEnumerator()
        {
            for (int i = 1; i <= Count; i++) yield return GetSheet(i);
        }
    }

    public class Worksheet
    {
        internal Worksheet(Workbook workbook, ISheet sheet)
        {
            Parent = workbook;
            Sheet = sheet;
        }

        internal ISheet Sheet { get; }

        public Workbook Parent { get; }

        public string Name
        {
            get => Sheet.SheetName;
            set => Parent.Book.SetSheetName(Parent.Book.GetSheetIndex(Sheet), value);
        }

        /// <summary>Every cell of the sheet; Cells[row, column] is one cell.</summary>
        public Range Cells => new Range(this, 1, 1, Range.MaxRows(this), Range.MaxColumns);

        /// <summary>From the first to the last row and column that hold cells (A1 when the sheet is empty).</summary>
        public Range UsedRange
        {
            get
            {
                var rows = Sheet.Cast<IRow>().Where(r => r.LastCellNum > 0).ToList();
                if (rows.Count == 0) return new Range(this, 1, 1, 1, 1);
                int firstRow = rows.Min(r => r.RowNum) + 1, lastRow = rows.Max(r => r.RowNum) + 1;
                int firstCol = rows.Min(r => (int)r.FirstCellNum) + 1, lastCol = rows.Max(r => (int)r.LastCellNum);
                return new Range(this, firstRow, firstCol, lastRow, lastCol);
            }
        }

        /// <summary>A range by address: "A2:A40", "B3", or two corner cells (addresses or ranges).</summary>
        public Range get_Range(object Cell1, object Cell2 = null)
        {
            Range first = Cell1 as Range ?? Range.Parse(this, (string)Cell1);
            if (Cell2 == null) return first;
            Range second = Cell2 as Range ?? Range.Parse(this, (string)Cell2);
            return new Range(this, Math.Min(first.Row, second.Row), Math.Min(first.Column, second.Column),
                Math.Max(first.LastRow, second.LastRow), Math.Max(first.LastColumn, second.LastColumn));
        }
    }

    /// <summary>A rectangle of cells of one sheet.</summary>
    public class Range : IEnumerable
    {
        internal const int MaxColumns = 16384;

        internal static int MaxRows(Worksheet sheet) => sheet.Sheet is HSSFSheet ? 65536 : 1048576;

        private readonly Worksheet worksheet;

        /// <summary>What Count counts: cells, or (for Rows and Columns) rows or columns.</summary>
        internal enum Counting { Cells, Rows, Columns }

        private readonly Counting counting;

        internal Range(Worksheet worksheet, int row, int column, int lastRow, int lastColumn, Counting counting = Counting.Cells)
        {
            this.worksheet = worksheet;
            this.counting = counting;
            Row = row;
            Column = column;
            LastRow = lastRow;
            LastColumn = lastColumn;
        }

        public Worksheet Worksheet => worksheet;

        /// <summary>First row and column of the range (1-based).</summary>
        public int Row { get; }

        public int Column { get; }

        internal int LastRow { get; }

        internal int LastColumn { get; }

        public int Count => counting == Counting.Rows ? LastRow - Row + 1 : counting == Counting.Columns ? LastColumn - Column + 1 : (LastRow - Row + 1) * (LastColumn - Column + 1);

        /// <summary>The rows of the range; Rows.Count is their number.</summary>
        public Range Rows => new Range(worksheet, Row, Column, LastRow, LastColumn, Counting.Rows);

        /// <summary>The columns of the range; Columns.Count is their number.</summary>
        public Range Columns => new Range(worksheet, Row, Column, LastRow, LastColumn, Counting.Columns);

        public Range EntireRow => new Range(worksheet, Row, 1, LastRow, MaxColumns);

        public Range EntireColumn => new Range(worksheet, 1, Column, MaxRows(worksheet), LastColumn);

        /// <summary>The cell at (row, column) counted from the range's top-left cell. Assigning a Range copies its value.</summary>
        public dynamic this[object RowIndex, object ColumnIndex = null]
        {
            get => Cell(RowIndex, ColumnIndex);
            set => Cell(RowIndex, ColumnIndex).Value = value is Range other ? other.Value : value;
        }

        private Range Cell(object rowIndex, object columnIndex)
        {
            int r = Row + Convert.ToInt32(rowIndex) - 1;
            int c = Column + (columnIndex == null ? 0 : Convert.ToInt32(columnIndex) - 1);
            return new Range(worksheet, r, c, r, c);
        }

        /// <summary>
        /// The value of the top-left cell: double for numbers, string for text, bool, or null when empty.
        /// Setting it writes every cell of the range; a Range is taken by its value and an enum by its number.
        /// </summary>
        public dynamic Value
        {
            get => ReadCell(GetCell(Row, Column, false));
            set
            {
                object v = value is Range other ? other.Value : value;
                for (int r = Row; r <= LastRow; r++)
                    for (int c = Column; c <= LastColumn; c++)
                        WriteCell(r, c, v);
            }
        }

        public dynamic Value2
        {
            get => Value;
            set => Value = value;
        }

        public string Text => Convert.ToString(Value, CultureInfo.CurrentCulture) ?? "";

        /// <summary>The number format of the top-left cell; "@" (text) and "General" are kept per cell.</summary>
        public dynamic NumberFormat
        {
            get
            {
                ICell cell = GetCell(Row, Column, false);
                return cell == null ? "General" : cell.CellStyle.GetDataFormatString();
            }
            set
            {
                string format = Convert.ToString(value, CultureInfo.InvariantCulture);
                for (int r = Row; r <= LastRow; r++)
                    for (int c = Column; c <= LastColumn; c++)
                    {
                        ICell cell = GetCell(r, c, true);
                        if (format == "@") cell.CellStyle = worksheet.Parent.TextStyle;
                        else
                        {
                            ICellStyle style = worksheet.Parent.Book.CreateCellStyle();
                            style.DataFormat = worksheet.Parent.Book.CreateDataFormat().GetFormat(format);
                            cell.CellStyle = style;
                        }
                    }
            }
        }

        /// <summary>Empties the cells of the range and drops their formats (whole rows are removed).</summary>
        public void Clear()
        {
            ISheet sheet = worksheet.Sheet;
            int last = Math.Min(LastRow, sheet.LastRowNum + 1);
            for (int r = Row; r <= last; r++)
            {
                IRow row = sheet.GetRow(r - 1);
                if (row == null) continue;
                if (Column == 1 && LastColumn >= MaxColumns) { sheet.RemoveRow(row); continue; }
                for (int c = Column; c <= Math.Min(LastColumn, (int)row.LastCellNum); c++)
                {
                    ICell cell = row.GetCell(c - 1);
                    if (cell != null) row.RemoveCell(cell);
                }
            }
        }

        public void ClearContents()
        {
            for (int r = Row; r <= Math.Min(LastRow, worksheet.Sheet.LastRowNum + 1); r++)
                for (int c = Column; c <= LastColumn; c++)
                    if (GetCell(r, c, false) != null) WriteCell(r, c, null);
        }

        /// <summary>
        /// The first cell, after the cell After (default: the range's first cell) and wrapping round, whose
        /// value matches What ("*" matches any non-empty cell, "?" one character); xlPrevious searches
        /// backwards, so from the first cell it gives the last match. null when nothing matches.
        /// </summary>
        public Range Find(object What, object After = null, object LookIn = null, object LookAt = null, object SearchOrder = null,
            object SearchDirection = null, object MatchCase = null, object MatchByte = null, object SearchFormat = null)
        {
            string what = Convert.ToString(What, CultureInfo.InvariantCulture);
            bool whole = !(LookAt is XlLookAt look) || look == XlLookAt.xlWhole;
            bool byColumns = SearchOrder is XlSearchOrder order && order == XlSearchOrder.xlByColumns;
            bool backwards = SearchDirection is XlSearchDirection dir && dir == XlSearchDirection.xlPrevious;
            bool matchCase = MatchCase is bool mc && mc;
            var pattern = new System.Text.RegularExpressions.Regex(
                (whole ? "^" : "") + System.Text.RegularExpressions.Regex.Escape(what).Replace(@"\*", ".*").Replace(@"\?", ".") + (whole ? "$" : ""),
                (matchCase ? System.Text.RegularExpressions.RegexOptions.None : System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                | System.Text.RegularExpressions.RegexOptions.Singleline);

            var cells = new List<(int r, int c)>();
            int lastRow = Math.Min(LastRow, worksheet.Sheet.LastRowNum + 1);
            for (int r = Row; r <= lastRow; r++)
            {
                IRow row = worksheet.Sheet.GetRow(r - 1);
                if (row == null) continue;
                for (int c = Column; c <= Math.Min(LastColumn, (int)row.LastCellNum); c++)
                {
                    string text = Convert.ToString(ReadCell(row.GetCell(c - 1)), CultureInfo.CurrentCulture);
                    if (!string.IsNullOrEmpty(text) && pattern.IsMatch(text)) cells.Add((r, c));
                }
            }
            if (cells.Count == 0) return null;
            var ordered = byColumns ? cells.OrderBy(x => x.c).ThenBy(x => x.r).ToList() : cells;
            Range after = After as Range ?? new Range(worksheet, Row, Column, Row, Column);
            Func<(int r, int c), long> key = x => byColumns ? (long)x.c * 2000000 + x.r : (long)x.r * 20000 + x.c;
            long start = key((after.Row, after.Column));
            var hit = backwards
                ? ordered.LastOrDefault(x => key(x) < start) is var b && b != default ? b : ordered.Last()
                : ordered.FirstOrDefault(x => key(x) > start) is var f && f != default ? f : ordered.First();
            return new Range(worksheet, hit.r, hit.c, hit.r, hit.c);
        }

        public IEnumerator GetEnumerator()
        {
            for (int r = Row; r <= LastRow; r++)
                for (int c = Column; c <= LastColumn; c++)
                    yield return new Range(worksheet, r, c, r, c);
        }

        internal static Range Parse(Worksheet sheet, string address)
        {
            string[] parts = address.Replace("$", "").Split(':');
            (int r1, int c1) = ParseCell(parts[0]);
            (int r2, int c2) = parts.Length > 1 ? ParseCell(parts[1]) : (r1, c1);
            return new Range(sheet, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2));
        }

        private static (int row, int column) ParseCell(string cell)
        {
            int i = 0, column = 0;
            cell = cell.Trim().ToUpperInvariant();
            while (i < cell.Length && char.IsLetter(cell[i])) column = column * 26 + (cell[i++] - 'A' + 1);
            int row = int.Parse(cell.Substring(i), CultureInfo.InvariantCulture);
            return (row, column);
        }

        private ICell GetCell(int r, int c, bool create)
        {
            IRow row = worksheet.Sheet.GetRow(r - 1) ?? (create ? worksheet.Sheet.CreateRow(r - 1) : null);
            if (row == null) return null;
            return row.GetCell(c - 1) ?? (create ? row.CreateCell(c - 1) : null);
        }

        private static object ReadCell(ICell cell)
        {
            if (cell == null) return null;
            CellType type = cell.CellType == CellType.Formula ? cell.CachedFormulaResultType : cell.CellType;
            switch (type)
            {
                case CellType.Numeric: return cell.NumericCellValue;
                case CellType.String: return cell.StringCellValue;
                case CellType.Boolean: return cell.BooleanCellValue;
                default: return null;
            }
        }

        private void WriteCell(int r, int c, object value)
        {
            ICell cell = GetCell(r, c, value != null);
            if (cell == null) return;
            switch (value)
            {
                case null: cell.SetBlank(); break;
                case string s: cell.SetCellValue(s); break;
                case bool b: cell.SetCellValue(b); break;
                case DateTime d: cell.SetCellValue(d); break;
                case Enum e: cell.SetCellValue(Convert.ToDouble(e, CultureInfo.InvariantCulture)); break;
                case IConvertible n: cell.SetCellValue(Convert.ToDouble(n, CultureInfo.InvariantCulture)); break;
                default: cell.SetCellValue(Convert.ToString(value, CultureInfo.InvariantCulture)); break;
            }
        }
    }
}
