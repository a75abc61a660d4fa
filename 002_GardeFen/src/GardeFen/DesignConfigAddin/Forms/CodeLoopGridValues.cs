/*
 * Holds a header and a table of row values for a code loop, and hands the rows back as numbers, as
 * strings or as the first column. FromJson reads either JSON or semicolon-separated text, choosing
 * by whether the text starts with "{". Both paths return a non-null instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json;
using GardeFen.VisualBasic.Utility;
namespace GardeFen.DesignConfigAddin.Forms
{
    [Serializable]
    public class CodeLoopGridValues
    {
        public string[] Header = new string[0];
        public object[][] Table = new object[0][];
        public T[] FirstColumn<T>()
        {
            // An empty table gives an empty array. Otherwise every row must have at least one
            // cell, and Convert.ChangeType throws if a cell cannot become T.
            if (Table.Length == 0) return new T[0];
            return Table.Select(row => (T)Convert.ChangeType(row[0], typeof(T))).ToArray();
        }
        public List<double[]> AsVectorList()
        {
            // Every cell is converted to double, so one non-numeric cell makes the whole call
            // throw rather than skipping that row.
            return ListUtil.ToList(Table).ConvertAll(x => x.Select(item=>(double)Convert.ChangeType(item, typeof(double))).ToArray()).ToList();
        }
        public List<string[]> AsTableRowList()
        {
            return ListUtil.ToList(Table).ConvertAll(x => x.Select(item=>(string)Convert.ChangeType(item, typeof(string))).ToArray()).ToList();
        }

        public List<object[]> Rows
        {
            get
            {
                return ListUtil.ToList(Table);
            }
        }


        public static CodeLoopGridValues FromJson(string jsonData)
        {
            CodeLoopGridValues codeLoopEx = new CodeLoopGridValues();
            if (string.IsNullOrEmpty(jsonData))
                return codeLoopEx;
            // Anything not starting with "{" is read as lines of ';'-separated cells, for example
            // "1;2\n3;4".
            if(!jsonData.StartsWith("{"))
            {
                // try to convert from csv text
                string[] lines = jsonData.Split(Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                if(lines.Length == 0) return codeLoopEx;
                string firstLine = lines[0];
                // A first line that begins with ';' is a header. For example ";a;b|c" yields a, b
                // and c, and that line is removed before the rows are parsed.
                if(firstLine.StartsWith(";"))
                {
                    codeLoopEx.Header = firstLine.Split(";|".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    var newLines = ListUtil.ToList(lines);
                    newLines.RemoveAt(0);
                    lines = newLines.ToArray();
                }
                List<string[]> rows = new List<string[]>(lines.Length);
                foreach(string line in lines)
                {
                    string s = line.Trim();
                    // An optional pair of outer parentheses is stripped: "(1; 2)" becomes cells
                    // "1" and "2". Splitting keeps empty entries, so "1;;3" still gives three
                    // cells.
                    if(s.StartsWith("(") && s.EndsWith(")"))
                    {
                        s = s.Substring(1, s.Length - 2);
                    }
                    var val = s.Split(";".ToCharArray(), StringSplitOptions.None);
                    val = val.Select(v => v.Trim()).ToArray();
                    rows.Add(val);
                }
                codeLoopEx.Table = rows.ToArray();
                return codeLoopEx;
            }
            try
            {
                // JSON errors are swallowed; a failed or null result is replaced by an empty
                // instance below.
                codeLoopEx = JsonConvert.DeserializeObject<CodeLoopGridValues>(jsonData);
            }
            catch { }
            if (codeLoopEx == null)
                codeLoopEx = new CodeLoopGridValues();
            return codeLoopEx;
        }
        public string ToJson()
        {
            return JsonConvert.SerializeObject(this, Formatting.None);
        }
    }
}
