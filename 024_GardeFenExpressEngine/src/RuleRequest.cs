/*
 * Event argument types for requests and notifications: a named rule with an input value and
 * options, a named function call with arguments, a variable's new value, and a visibility flag.
 * Only the result fields have setters, so a handler can write its answer back into the same
 * object.
 */
using GardeFen.Configurator.RDFoundationModel;
using System;

namespace GardeFen.ExpressEngine
{
    public class RuleRequestEventArgs : EventArgs
    {
        public string RuleName { get; }
        public FMValue InValue { get; }
        public FMValue OutValue { get; set; }
        public string Options { get; }
        public string OutErrors { get; set; }

        /// <summary>
        /// outValue and outErrors are only starting values; a handler may replace both.
        /// </summary>
        public RuleRequestEventArgs(string rule, FMValue inValue, FMValue outValue, string options, string outErrors)
        {
            RuleName = rule;
            InValue = inValue;
            OutValue = outValue;
            Options = options;
            OutErrors = outErrors;
        }
    }

    public class FuncRequestEventArgs : EventArgs
    {
        public string FuncName { get; }
        public object[] Args { get; }
        /// <summary>
        /// Null after construction until a handler assigns it.
        /// </summary>
        public object ReturnValue { get; set; }

        public FuncRequestEventArgs(string func, object[] args)
        {
            FuncName = func;
            Args = args;
        }
    }

    public class ValueChangedEventArgs : EventArgs
    {
        public string VarName { get; }
        public string VarValue { get; }

        public ValueChangedEventArgs(string varname, string varvalue)
        {
            VarName = varname;
            VarValue = varvalue;
        }
    }

    public class VisibleChangedEventArgs : EventArgs
    {
        public bool Visible { get; }

        public VisibleChangedEventArgs(bool visible)
        {
            Visible = visible;
        }
    }
}
