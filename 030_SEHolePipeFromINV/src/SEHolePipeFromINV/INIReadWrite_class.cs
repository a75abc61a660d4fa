/*
 * Keeps settings in one INI file whose path is fixed at construction. Read scans the file from the
 * top on every call and returns the value of the first matching key. Write loads all lines,
 * changes or inserts one line in memory, then rewrites the whole file. Section and key names are
 * trimmed and compared without regard to case. No file stays open between calls, so each call sees
 * what is on disk at that moment.
 */
namespace SEHolePipeFromINV
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Text;

    /// <summary>
    /// Reads and writes one INI file ([section] lines, key=value lines), as the hole mapping form
    /// keeps its [Hole Table mapping] in Inventor2SE.ini. Read gives "" for a missing file, section or
    /// key; Write creates what is missing and keeps the other lines as they are.
    /// </summary>
    class INIReadWrite_class
    {
        private readonly string path;

        public INIReadWrite_class(string iniPath)
        {
            path = iniPath;
        }

        public string Read(string section, string key)
        {
            if (!File.Exists(path)) return "";
            string current = null;
            foreach (string raw in File.ReadAllLines(path))
            {
                string line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    current = line.Substring(1, line.Length - 2).Trim();
                    continue;
                }
                int eq = line.IndexOf('=');
                // A line counts as an entry only if its '=' comes after the first character; e.g.
                // under [Hole Table mapping], the line " M6 = M6x1 " read with key "m6" gives
                // "M6x1".
                if (eq > 0 && string.Equals(current, section, StringComparison.OrdinalIgnoreCase)
                    && string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    return line.Substring(eq + 1).Trim();
            }
            return "";
        }

        public void Write(string section, string key, string value)
        {
            var lines = File.Exists(path) ? new List<string>(File.ReadAllLines(path)) : new List<string>();
            string current = null;
            int sectionEnd = -1;
            for (int i = 0; i < lines.Count; i++)
            {
                string line = lines[i].Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    // Reaching the next header after the target section ends the scan, so
                    // sectionEnd stays inside that section and later sections are not touched.
                    if (string.Equals(current, section, StringComparison.OrdinalIgnoreCase)) break;
                    current = line.Substring(1, line.Length - 2).Trim();
                    if (string.Equals(current, section, StringComparison.OrdinalIgnoreCase)) sectionEnd = i + 1;
                    continue;
                }
                if (!string.Equals(current, section, StringComparison.OrdinalIgnoreCase)) continue;
                // Only non-empty lines move sectionEnd. For [A], x=1, a blank line, [B], a new y=2
                // is inserted after x=1 and before the blank line.
                if (line.Length > 0) sectionEnd = i + 1;
                int eq = line.IndexOf('=');
                if (eq > 0 && string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                {
                    // The whole line is replaced, using the caller's spelling of the key and no
                    // spaces around '='.
                    lines[i] = key + "=" + value;
                    File.WriteAllLines(path, lines, Encoding.Default);
                    return;
                }
            }
            if (sectionEnd < 0)
            {
                lines.Add("[" + section + "]");
                sectionEnd = lines.Count;
            }
            lines.Insert(sectionEnd, key + "=" + value);
            string folder = Path.GetDirectoryName(path);
            // GetDirectoryName gives an empty string for a bare file name, and then no folder is
            // created.
            if (!string.IsNullOrEmpty(folder)) Directory.CreateDirectory(folder);
            File.WriteAllLines(path, lines, Encoding.Default);
        }
    }
}
