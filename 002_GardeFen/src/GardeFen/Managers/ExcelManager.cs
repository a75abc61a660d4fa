using MiniExcelLibs;
using GardeFen.DesignConfigAddin;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Dynamic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace GardeFen.Managers {

    /// <summary>
    /// Data goes in as rows of strings and comes back into the same list, replaced, only when the
    /// edit succeeds.
    /// </summary>
    public static class ExcelManager {

        public enum ExcelFormat { ExcelFile, CsvFile }

        /// <summary>
        /// Sends data list to Excel for edit then returns the edited data.
        /// Supports both Excel XLSX and plain CSV formats.
        /// Some people have weird setting in regional language that require the CSV to be comma or semicolon'ed.
        /// </summary>
        public static bool EditWithExcel(string file, List<string[]> data, ExcelOptions options) {
            switch ( options.format ) {
                case ExcelFormat.ExcelFile:
                    // Switching this on also changes the caller's options object, which stays
                    // switched on for later calls.
                    options.VerifyExcelNotRunning = true; // always verify it's not running if it's an Excel file
                    return EditUsingExcelFormat(file, data, options);
                case ExcelFormat.CsvFile:
                    return EditUsingCsvFormat(file, data, options);
                default:
                    throw new ArgumentException("Unknown excel format");
            }
        }

        private static bool EditUsingExcelFormat(string xlsFile, List<string[]> data, ExcelOptions options) {
            if ( options.VerifyExcelNotRunning ) {
                // Process names are given without the .exe extension.
                Process[] pname = Process.GetProcessesByName("EXCEL");
                if ( pname != null && pname.Count() > 0 )
                    throw new ApplicationException("Excel is already running, please close it.");
            }

            List<Dictionary<string, dynamic>> datarows = new List<Dictionary<string, dynamic>>();

            if ( data.Count == 0 )
                return false;

            int cols = data[0].Length;
            string[] header;
            if ( options.FirstRowIsHeader ) {
                header = data[0];
                // This removes the header from the caller's list; it is put back if the edit
                // fails or the read-back is empty.
                data.RemoveAt(0);
            }
            else {
                // Without a header, cells are keyed by column letter, so only up to 26 columns can
                // be mapped; a wider first row leaves null keys after the resize and the
                // dictionary add throws.
                header = new[] { "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z" };
                Array.Resize(ref header, cols);
            }

            data.ForEach(row => {
                var dict = new Dictionary<string, dynamic>();
                for ( int i = 0; i < row.Length; i++ ) {
                    // Each row is keyed by the header width taken from the first row, so a row
                    // longer than that throws and a shorter one leaves trailing columns out.
                    dict.Add(header[i], row[i]);
                }
                datarows.Add(dict);
            });
            MiniExcel.SaveAs(xlsFile, datarows);
            bool rc = SystemUtil.EditWithExcel(xlsFile);
            if ( !rc ) {
                if ( options.FirstRowIsHeader )
                    data.Insert(0, header);
                return false;
            }

            // Everything, header included, is read back from the saved file, so after the round
            // trip the header row sits in data again as the first row. An empty sheet is taken as
            // a failed edit and data keeps its rows.
            var edited = MiniExcel.Query(xlsFile).ToList();
            if ( edited.Count == 0 ) {
                if ( options.FirstRowIsHeader )
                    data.Insert(0, header);
                return false;
            }

            data.Clear();
            edited.ForEach(row => {
                List<string> array = new List<string>();
                if ( row is ExpandoObject ) {
                    var dict = row as IDictionary<string, object>;
                    foreach ( var col in dict.Keys ) {
                        array.Add(SafeUtil.CSafeStr(dict[col]));
                    }
                }
                else {
                    // Reading A..Z in order stops at the first letter the row lacks, since the
                    // catch swallows it, so a three-column row yields three values.
                    try {
                        array.Add(SafeUtil.CSafeStr(row.A));
                        array.Add(SafeUtil.CSafeStr(row.B));
                        array.Add(SafeUtil.CSafeStr(row.C));
                        array.Add(SafeUtil.CSafeStr(row.D));
                        array.Add(SafeUtil.CSafeStr(row.E));
                        array.Add(SafeUtil.CSafeStr(row.F));
                        array.Add(SafeUtil.CSafeStr(row.G));
                        array.Add(SafeUtil.CSafeStr(row.H));
                        array.Add(SafeUtil.CSafeStr(row.I));
                        array.Add(SafeUtil.CSafeStr(row.J));
                        array.Add(SafeUtil.CSafeStr(row.K));
                        array.Add(SafeUtil.CSafeStr(row.L));
                        array.Add(SafeUtil.CSafeStr(row.M));
                        array.Add(SafeUtil.CSafeStr(row.N));
                        array.Add(SafeUtil.CSafeStr(row.O));
                        array.Add(SafeUtil.CSafeStr(row.P));
                        array.Add(SafeUtil.CSafeStr(row.Q));
                        array.Add(SafeUtil.CSafeStr(row.R));
                        array.Add(SafeUtil.CSafeStr(row.S));
                        array.Add(SafeUtil.CSafeStr(row.T));
                        array.Add(SafeUtil.CSafeStr(row.U));
                        array.Add(SafeUtil.CSafeStr(row.V));
                        array.Add(SafeUtil.CSafeStr(row.W));
                        array.Add(SafeUtil.CSafeStr(row.X));
                        array.Add(SafeUtil.CSafeStr(row.Y));
                        array.Add(SafeUtil.CSafeStr(row.Z));
                    }
                    catch {
                    }
                }
                data.Add(array.ToArray());
            });

            return true;
        }

        private static bool EditUsingCsvFormat(string csvFile, List<string[]> data, ExcelOptions options) {
            List<string> lines = new List<string>();
            data.ForEach(cells => {
                lines.Add(GetCsvRow(cells, options));
            });

            // The SEP= line tells the spreadsheet which separator to use whatever the regional
            // list separator is; it is skipped again when read back.
            var sepHeader = "SEP=" + options.CsvSeparator;
            var csv = string.Join(Environment.NewLine, lines);
            if ( options.CsvSepHeader )
                csv = sepHeader + Environment.NewLine + csv;

            var bytes = Encoding.UTF8.GetBytes(csv);

            // Create BOM
            var bytesOut = Encoding.UTF8.GetPreamble().Concat(bytes).ToArray();
            File.WriteAllBytes(csvFile, bytesOut);

            bool rc = SystemUtil.EditWithExcel(csvFile);
            if ( !rc )
                return false;

            csv = File.ReadAllText(csvFile);
            // Splitting on both CR and LF outside quoted cells accepts either line ending and keeps
            // a quoted cell's line breaks; the empty pieces are skipped below.
            var buffer = SplitOutsideQuotes(csv, Environment.NewLine, Environment.NewLine + "\t;" + options.CsvSeparator); // could be CRLF or LF
            data.Clear();
            foreach ( var item in buffer ) {
                if ( string.IsNullOrWhiteSpace(item) )
                    continue;
                if ( item.StartsWith(sepHeader) )
                    continue; // remove SEP header

                string[] items = new string[0];
                // A tab beats the configured separator, so a row holding both is split on tabs
                // alone. A separator inside a quoted cell does not split it.
                if ( item.Contains("\t") ) {
                    items = SplitOutsideQuotes(item, "\t", "\t");  // tab character was inserted?
                }
                else {
                    if ( item.Contains(options.CsvSeparator) ) {
                        items = SplitOutsideQuotes(item, options.CsvSeparator, options.CsvSeparator);
                    }
                    else {
                        // A line with neither tab nor separator falls back to semicolon; a
                        // single-cell line still becomes one item.
                        items = SplitOutsideQuotes(item, ";", ";"); // check for old standard (for Western European customers)
                    }
                }

                data.Add(items.Select(cell => cell.Length > 1 ? SafeUtil.RemoveQuoteEx(cell) : cell).ToArray()); // a quoted cell without its quotes
            }

            return true;
        }

        private static string GetCsvRow(string[] cells, ExcelOptions options) {
            // A cell holding the separator, a quote or a line break is written in quotes with its
            // quotes doubled, so that it reads back as one cell.
            return string.Join(options.CsvSeparator, cells.Select(cell => cell != null && (cell.Contains(options.CsvSeparator) || cell.IndexOfAny("\"\r\n".ToCharArray()) >= 0) ? "\"" + cell.Replace("\"", "\"\"") + "\"" : cell));
        }

        /// <summary>
        /// Splits text at each of the separator characters that is not inside a quoted cell. A cell
        /// is quoted when it starts with a quote (at the start of the text or after one of the
        /// field separators); a doubled quote inside it stands for one. The quotes stay in the parts.
        /// </summary>
        private static string[] SplitOutsideQuotes(string text, string separators, string fieldSeparators) {
            var parts = new List<string>();
            int start = 0, closedAt = -2;
            bool quoted = false;
            for ( int i = 0; i < text.Length; i++ ) {
                if ( text[i] == '"' ) {
                    if ( quoted ) { quoted = false; closedAt = i; }
                    else if ( i == 0 || closedAt == i - 1 || fieldSeparators.IndexOf(text[i - 1]) >= 0 ) quoted = true;
                }
                else if ( !quoted && separators.IndexOf(text[i]) >= 0 ) {
                    parts.Add(text.Substring(start, i - start));
                    start = i + 1;
                }
            }
            parts.Add(text.Substring(start));
            return parts.ToArray();
        }
    }
}
