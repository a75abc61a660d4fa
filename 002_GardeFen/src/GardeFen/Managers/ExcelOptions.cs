/*
 * Holds the import and export settings passed around for CSV or Excel files: two factory methods
 * give CSV and Excel defaults, and fluent extension methods change an instance in place and return
 * it for chaining.
 */
using System.Globalization;

namespace GardeFen.Managers
{
    public class ExcelOptions
    {
        /// <summary>
        /// CSV format, ";" separator, no header row, and no separator header line.
        /// </summary>
        public static ExcelOptions DefaultCsv()
        {
            var ret = new ExcelOptions();
            return ret;
        }
        /// <summary>
        /// Excel format with the first row treated as a header; the CSV fields keep their defaults.
        /// </summary>
        public static ExcelOptions DefaultXls()
        {
            var ret = new ExcelOptions();
            ret.format = ExcelManager.ExcelFormat.ExcelFile;
            ret.FirstRowIsHeader = true;
            return ret;
        }

        public ExcelManager.ExcelFormat format = ExcelManager.ExcelFormat.CsvFile;
        public string CsvSeparator = Def_CsvSeparator;
        public bool CsvSepHeader = false;
        public bool FirstRowIsHeader = false;
        public bool VerifyExcelNotRunning = false;

        /// <summary>
        /// Static readonly, so it is set before any instance field initializer reads it.
        /// </summary>
        private static readonly string Def_CsvSeparator = ";";
    }

    public static class ExcelOptionsExt
    {
        /// <summary>
        /// Changes the given instance and returns that same object, so calls chain, as in
        /// DefaultCsv().WithCsvSepHeader().
        /// </summary>
        public static ExcelOptions WithCsvSepHeader(this ExcelOptions opt)
        {
            opt.CsvSepHeader = true;
            return opt;
        }

        public static ExcelOptions WithCsvSeparator(this ExcelOptions opt, string sep)
        {
            // Only the empty string is replaced. The current culture's list separator is used
            // instead, for example "," under en-US. A null value is stored unchanged.
            if (sep == "")
            {
                sep = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
            }
            opt.CsvSeparator = sep;
            return opt;
        }
    }
}
