using System;
using System.Collections.Generic;
using System.Linq;

namespace GardeFen.DesignConfigAddin.Engine
{
    /// <summary>
    /// Result of a compilation or matching pass.
    /// </summary>
    public class CompilerResult
    {
        /// <summary>
        /// Whether the result should be considered a failure despite possibly containing no errors.
        /// </summary>
        public bool Failed;

        /// <summary>
        /// Stores non-fatal information in the result.
        /// </summary>
        public void AddInfo(string source, string message, string linkid)
        {
            // Info items share the Errors list with errors; only the Failed flag, which is left
            // untouched here, tells them apart.
            Errors.Add(new ErrorItem() { Source = source, Message = message, LinkID = linkid });
        }

        /// <summary>
        /// Registers a compile/design error in the result.
        /// </summary>
        public void AddError(string source, string message, string linkid)
        {
            Failed = true;
            Errors.Add(new ErrorItem() { Source = source, Message = message, LinkID = linkid });
        }

        /// <summary>
        /// Registers multiple errors in the result, all with the same source.
        /// </summary>
        public void AddErrors(string source, IEnumerable<string> reasons, string linkid)
        {
            // Failed is set even when reasons is empty, giving a failed result with no entries.
            Failed = true;
            foreach (var s in reasons)
            {
                Errors.Add(new ErrorItem() { Source = source, Message = s, LinkID = linkid });
            }
        }

        /// <summary>
        /// Registers multiple errors in the result, overwriting source and link.
        /// </summary>
        public void AddErrors(string source, IEnumerable<ErrorItem> reasons, string linkid, bool overwrite)
        {
            // Failed is set even when reasons is empty.
            Failed = true;
            foreach (var s in reasons)
            {
                Errors.Add(s);
            }
            // Source and link are applied to every entry in this result, not only the newly added
            // ones, so existing errors are restamped when overwrite is true.
            if (!String.IsNullOrEmpty(source))
                SetSource(source, overwrite);
            if (!String.IsNullOrEmpty(linkid))
                SetLink(linkid, overwrite);
        }

        /// <summary>
        /// Sets source of errors to given source.
        /// </summary>
        public void SetSource(string source_ovr, bool overwrite)
        {
            // With overwrite false, only entries whose Source is null or empty are filled in.
            Errors.ForEach(er => { if (overwrite) er.Source = source_ovr; else if (String.IsNullOrEmpty(er.Source)) er.Source = source_ovr; });
        }

        /// <summary>
        /// Sets linkid of errors to given link.
        /// </summary>
        public void SetLink(string linkid_ovr, bool overwrite)
        {
            // With overwrite false, only entries whose LinkID is null or empty are filled in.
            Errors.ForEach(er => { if (overwrite) er.LinkID = linkid_ovr; else if (String.IsNullOrEmpty(er.LinkID)) er.LinkID = linkid_ovr; });
        }

        /// <summary>
        /// Imports/joins another result's errors into this one.
        /// </summary>
        public void ImportErrors(CompilerResult subresult, string source_ovr, string linkid_ovr = null)
        {
            if (subresult.Failed)
            {
                if (!string.IsNullOrEmpty(source_ovr))
                {
                    // Overwrites Source on the subresult's own ErrorItem objects, so the change is
                    // also visible to anyone still holding the subresult.
                    subresult.Errors.ForEach(er => er.Source = source_ovr);
                }
                if (!string.IsNullOrEmpty(linkid_ovr))
                {
                    subresult.Errors.ForEach(er => er.LinkID = linkid_ovr);
                }
                // Errors are imported only when the subresult failed; info messages from a
                // successful subresult are dropped.
                Errors.AddRange(subresult.Errors);
                Failed = true;
            }
        }

        /// <summary>
        /// Prepends given string to all error messages. Primitive weak localization.
        /// </summary>
        public CompilerResult WithPrefix(string prefix)
        {
            // Mutates the items in place and returns this, so calling it twice prefixes twice, for
            // example "A: B: msg".
            Errors.ForEach(ei => ei.Message = prefix + ": " + ei.Message);
            return this;
        }
        /// <summary>
        /// Public and mutable; entries added directly do not change Failed.
        /// </summary>
        public List<ErrorItem> Errors = new List<ErrorItem>();

        /// <summary>
        /// Returns new CompilerResult, failed=false.
        /// </summary>
        public static CompilerResult Ok()
        {
            var res = new CompilerResult() { Failed = false };
            return res;
        }

        /// <summary>
        /// Returns new CompilerResult, failed=false, with info message registered.
        /// </summary>
        public static CompilerResult Ok(string message)
        {
            var res = new CompilerResult() { Failed = false };
            res.AddInfo("", message, "");
            return res;
        }

        /// <summary>
        /// Returns new CompilerResult, failed=true, without error source.
        /// </summary>
        public static CompilerResult Fail(string message)
        {
            var res = new CompilerResult() { Failed = true };
            res.AddError("", message, "");
            return res;

        }

        /// <summary>
        /// Returns new CompilerResult, failed=true, with given error registered.
        /// </summary>
        public static CompilerResult Fail(string source, string message, string linkid = "")
        {
            var res = new CompilerResult() { Failed = true };
            res.AddError(source, message, linkid);
            return res;
        }

        /// <summary>
        /// Returns new CompilerResult, failed=true, with given errors registered.
        /// </summary>
        public static CompilerResult Fail(string source, IEnumerable<string> reasons, string linkid)
        {
            var res = new CompilerResult() { Failed = true };
            res.AddErrors(source, reasons, linkid);
            return res;
        }

        /// <summary>
        /// Returns new CompilerResult, failed=true, with exception messages registered.
        /// </summary>
        public static CompilerResult Fail(string source, Exception ex, string linkid = "")
        {
            var res = new CompilerResult() { Failed = true };
            // Walks the InnerException chain, adding one error per level with the same source and
            // link; an exception with two inner levels yields three entries.
            do
            {
                res.AddError(source, ex.Message, linkid);
                ex = ex.InnerException;
            }
            while (ex != null);
            return res;
        }

        public override string ToString()
        {
            // Each line reads "[source] message"; an empty source gives "[] message".
            return (Failed ? "FAIL: " : "OK: ") + String.Join("\n", Errors.Select(ei => "[" + ei.Source + "] " + ei.Message));
        }

        public string ToStringUI()
        {
            // Omits sources and the OK marker so only messages reach the user.
            return (Failed ? "FAIL: " : "") + String.Join("\n", Errors.Select(ei => ei.Message));
        }

        public string[] ToStringArray()
        {
            return Errors.Select(ei => "[" + ei.Source + "] " + ei.Message).ToArray();
        }
    }

    /// <summary>
    /// Error info in a CompilerResult
    /// </summary>
    public class ErrorItem
    {
        public string Source;
        public string Message;
        public string LinkID;
    }
}
