// Stand-in for the modeller's automation server (ProgId "CoCreate.OsdmServer"), a CAD system that
// can't be had here. It runs no Lisp: SendCommand answers the forms the hole-table export (032) sends:
//   (oli:sd-module-active-p "PART_LIBRARY")   -> whether the part library module is active (not at start)
//   (STARTUP::ACTIVATE-PART-LIBRARY)          -> activates it: true
//   (LISP::LOAD "CadCamAdapter")              -> loads the machining module: true
//   (load "<file>")                           -> true when the file exists (its text is not run)
//   (ExportThreadTables::ExportTable "<std>") -> the rows of <std>.txt in the tables folder (CREO_STANDIN_TABLES,
//                                                default CreoStandIn/ThreadTables beside the program), or null
//                                                (nil) when there is no such table
// A table file holds one row per line, fields separated by ';' (family; size; major diameter; minor
// diameter; pitch[; threads per inch]); the lines StartTapered and EndTapered are passed on as marker
// strings around the tapered threads; empty lines and lines starting with '#' are skipped.
namespace CreoStandIn
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Text.RegularExpressions;

    [ComVisible(true)]
    [ProgId("CoCreate.OsdmServer")]
    public class OsdmServer
    {
        private readonly HashSet<string> activeModules = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The folder of the thread-table files: CREO_STANDIN_TABLES, else CreoStandIn/ThreadTables beside the program.</summary>
        public static string TablesFolder { get; set; } =
            Environment.GetEnvironmentVariable("CREO_STANDIN_TABLES") is string folder && folder.Length > 0
                ? folder
                : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CreoStandIn", "ThreadTables");

        public object SendCommand(string command)
        {
            string form = command.Trim();
            Match m;
            if ((m = Regex.Match(form, @"^\(oli:sd-module-active-p\s+""([^""]+)""\)$", RegexOptions.IgnoreCase)).Success)
                return activeModules.Contains(m.Groups[1].Value);
            if (Regex.IsMatch(form, @"^\(STARTUP::ACTIVATE-PART-LIBRARY\)$", RegexOptions.IgnoreCase))
                return activeModules.Add("PART_LIBRARY") || true;
            if ((m = Regex.Match(form, @"^\((?:LISP::)?LOAD\s+""([^""]+)""\)$", RegexOptions.IgnoreCase)).Success)
            {
                string name = m.Groups[1].Value;
                if (name.Equals("CadCamAdapter", StringComparison.OrdinalIgnoreCase))
                    return activeModules.Add("CadCamAdapter") || true;
                return File.Exists(name);
            }
            if ((m = Regex.Match(form, @"^\(ExportThreadTables::ExportTable\s+""([^""]+)""\)$", RegexOptions.IgnoreCase)).Success)
                return ExportTable(m.Groups[1].Value);
            throw new COMException("The stand-in does not know the form " + form, unchecked((int)0x80004005));
        }

        private static object[] ExportTable(string standard)
        {
            string file = Path.Combine(TablesFolder, standard.ToLowerInvariant() + ".txt");
            if (!File.Exists(file)) return null;
            return File.ReadAllLines(file)
                .Select(line => line.Trim())
                .Where(line => line.Length > 0 && !line.StartsWith("#"))
                .Select(line => line.Equals("StartTapered", StringComparison.OrdinalIgnoreCase) || line.Equals("EndTapered", StringComparison.OrdinalIgnoreCase)
                    ? (object)line
                    : line.Split(';').Select(field => (object)field.Trim()).ToArray())
                .ToArray();
        }
    }
}
