/*
 * Collects log lines in memory. Each line is stamped with the time elapsed since construction or
 * the last ResetTimer, and tagged with the model, rule reference and indent in effect when it was
 * added. SetScope or the scoped Add overload change that current scope, and plain Add calls
 * inherit it until it is changed or cleared. Headers, errors and warnings store reserved tag
 * values in the model field, which the timestamped rendering uses to pick their prefix; the plain
 * rendering emits entry text only.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin;

namespace GardeFen.Managers
{
    public class LogManager
    {
        private const string Header_Tag = "HEADER";
        private const string Error_Tag = "ERROR";
        private const string Warning_Tag = "WARNING";
        /// <summary>
        /// TimeSpan format showing minutes and seconds to hundredths; hours are not shown, so
        /// 1:02:03.5 renders as 02:03.50.
        /// </summary>
        private const string TS_Def = "mm\\:ss\\.ff";

        private List<LogItem> LogEntries;

        private string _CurrModel;
        private string _CurrRuleref;
        private int _CurrIndent;
        private DateTime _Start = DateTime.Now;

        public LogManager()
        {
            Clear();
        }

        /// <summary>
        /// Entries are classed only by their model field. Header lines get no timestamp, errors get
        /// a &gt;&gt; marker and warnings a -- marker; all other lines use the indented form from
        /// ToStringTS. Tagged lines are not indented.
        /// </summary>
        private string[] Lines(bool includeTimeStamps)
        {
            if (includeTimeStamps)
            {
                return LogEntries.Select(li =>
                {
                    if (li.model == Header_Tag)
                        return li.entry;
                    else if (li.model == Error_Tag)
                        return li.ts.ToString(TS_Def) + ": >> " + li.entry;
                    else if (li.model == Warning_Tag)
                        return li.ts.ToString(TS_Def) + ": -- " + li.entry;
                    else
                        return li.ToStringTS();
                }).ToArray();
            }
            else
            {
                return LogEntries.Select(li => li.entry).ToArray();
            }
        }

        /// <summary>
        /// Replaces the list and resets the scope but keeps the timer start, so timestamps after
        /// Clear continue from the old start unless ResetTimer is called.
        /// </summary>
        public void Clear()
        {
            LogEntries = new List<LogItem>();
            _CurrModel = "";
            _CurrRuleref = "";
            _CurrIndent = 0;
        }

        public void SetScope(string model, string ruleref, int indent)
        {
            _CurrModel = model;
            _CurrRuleref = ruleref;
            _CurrIndent = indent;
        }
        public void ResetTimer()
        {
            _Start = DateTime.Now;
        }

        public void AddHeader(string entry)
        {
            LogEntries.Add(new LogItem() { model = Header_Tag, ruleref = "", entry = entry, indent = _CurrIndent, ts = CurrentTS() });
        }

        public void AddError(string entry)
        {
            LogEntries.Add(new LogItem() { model = Error_Tag, ruleref = "", entry = entry, indent = _CurrIndent, ts = CurrentTS() });
        }

        public void AddWarning(string entry)
        {
            LogEntries.Add(new LogItem() { model = Warning_Tag, ruleref = "", entry = entry, indent = _CurrIndent, ts = CurrentTS() });
        }

        public void Add(string entry)
        {
            LogEntries.Add(new LogItem() { model = _CurrModel, ruleref = _CurrRuleref, entry = entry, indent = _CurrIndent, ts = CurrentTS() });
        }

        /// <summary>
        /// Builds a fixed-format line; e.g. model M, verb Set, reference A1 and value 5 give Model
        /// [M] - Set - [A1] --&gt; [5], with &lt;-- when rightArrow is false. The line goes through
        /// Add(entry), so it is stored under the current scope, not under the model argument.
        /// </summary>
        public void Add(string model, string actionverb, string reference, string value, bool rightArrow = true, bool recalc = false)
        {
            string arrow = rightArrow ? "-->" : "<--";

            string entry = "Model [" + model + "] - " + actionverb + " - [" + reference + "] " + arrow + " [" + value + "]";

            Add(entry);
            // recalc: the action asks for the model to be recomputed; the entry says so.
            if (recalc) LogEntries[LogEntries.Count - 1].recalc = true;
        }

        /// <summary>
        /// A null model or ruleref keeps the current one, and a negative indent keeps the current
        /// indent. The default indent of 0 resets indentation, and the new scope stays in force for
        /// later Add calls.
        /// </summary>
        public void Add(string entry, string model, string ruleref, int indent = 0)
        {
            if (model != null)
                _CurrModel = model;

            if (ruleref != null)
                _CurrRuleref = ruleref;
            
            if (indent >= 0)
                _CurrIndent = indent;

            Add(entry);
        }

        /// <summary>
        /// Writes the timestamped rendering and overwrites any existing file.
        /// </summary>
        public void SaveAs(string file)
        {
            File.WriteAllText(file, this.ToStringWithTimestamps(), Encoding.UTF8);
        }

        public override string ToString()
        {
            return string.Join(Environment.NewLine, Lines(false));
        }

        public string ToStringWithTimestamps()
        {
            return string.Join(Environment.NewLine, Lines(true));
        }

        public TimeSpan CurrentTS()
        {
            return DateTime.Now - _Start;
        }
    }

    public class LogItem
    {
        public string model;
        public string ruleref;
        public string entry;
        public int indent;
        public TimeSpan ts;
        /// <summary>The logged action asked for a recompute of the model.</summary>
        public bool recalc;

        public override string ToString()
        {
            return entry;
        }

        /// <summary>
        /// Indents four spaces per level; e.g. indent 2 puts eight spaces between the timestamp and
        /// the entry.
        /// </summary>
        public string ToStringTS()
        {
            string preIndent = string.Empty;

            if (indent > 0)
                preIndent = new string(' ', ((indent)*4));

            return ts.ToString("mm\\:ss\\.ff") + ": " + preIndent + entry;
        }
    }
}
