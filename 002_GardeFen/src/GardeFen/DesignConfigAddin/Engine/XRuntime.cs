/*
 * Bundles one semantic environment (types and declared variables) and one runtime environment
 * (values) of the expression language behind a single object. Reset builds both and wires the
 * runtime's requests back into this class. Evaluation requests go to direct or checked evaluation,
 * rule reads go to a name-keyed cache or else out through RuleRequest, and function calls go out
 * through FuncRequest. Callers must declare types before the variables that use them, then check
 * or evaluate expressions, which report failures as null or default results plus a message instead
 * of exceptions. The editors and the variable watcher read the same environments, and their window
 * geometry travels in option structs that the calls write back into.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GardeFen.Configurator.RDAppContext;
using GardeFen.Configurator.RDBusinessLogic;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.ExpressEngine;
using GardeFen.ExpressEngine.Forms;
using GardeFen.ExpressionLanguage.ELLogic;
using GardeFen.ExpressionLanguage.ELRDBasicFunctions;
using GardeFen.ExpressionLanguage.ELUserInterface;
using GardeFen.Widgets.CSControls.ConnectionStringWizard;

namespace GardeFen.DesignConfigAddin.Engine
{
    /// <summary>
    /// The expression runtime of the rules engine: one semantic environment (types and variables)
    /// and one runtime environment (values) of the expression language, the events the engine
    /// answers (rule values, CAD functions, values edited in the variable watcher), the expression
    /// and connection-string editors and the external data readers.
    /// Rule variables are computed on first use through RuleRequest and kept until
    /// ClearCachedRules.
    /// </summary>
    public class XRuntime : IDisposable
    {
        /// <summary>
        /// Passed by ref to EditExpression, which reads the start position, size, location,
        /// splitter and maximized state and writes them back after the dialog closes. A default
        /// struct has an empty size, so the form keeps its own size. Default() centres on the owner
        /// at 640x480.
        /// </summary>
        public struct EditExpressionFormOptions
        {
            public IWin32Window owner;
            public FormStartPosition startpos;
            public Size size;
            public Point location;
            public int splitterpos;
            public bool maximized;

            public static EditExpressionFormOptions Default()
            {
                return new EditExpressionFormOptions { startpos = FormStartPosition.CenterParent, size = new Size(640, 480) };
            }
        }

        /// <summary>
        /// Held in _varWatcherOptions: read when the watcher window is built and refreshed from the
        /// window when it closes, so VarWatcherOptions hands the caller the last geometry to
        /// persist. Default() centres on the owner at 480x600.
        /// </summary>
        public struct VarWatcherFormOptions
        {
            public IWin32Window owner;
            public FormStartPosition startpos;
            public Size size;
            public Point location;
            public bool maximized;

            public static VarWatcherFormOptions Default()
            {
                return new VarWatcherFormOptions { startpos = FormStartPosition.CenterParent, size = new Size(480, 600) };
            }
        }

        /// <summary>
        /// Default() sets no size, so the wizard keeps its own size unless the caller passes one.
        /// </summary>
        public struct EditConnectionStringFormOptions
        {
            public IWin32Window owner;
            public FormStartPosition startpos;
            public Size size;
            public Point location;
            public bool maximized;

            public static EditConnectionStringFormOptions Default()
            {
                return new EditConnectionStringFormOptions { startpos = FormStartPosition.CenterParent };
            }
        }

        /// <summary>
        /// Raised only when the rule name is not yet cached; the handler fills OutValue and
        /// OutErrors on the event args.
        /// </summary>
        public event EventHandler<RuleRequestEventArgs> RuleRequest;
        /// <summary>
        /// Every language-level function call the runtime cannot resolve itself comes through here;
        /// the handler's ReturnValue is handed back and nothing is cached.
        /// </summary>
        public event EventHandler<FuncRequestEventArgs> FuncRequest;
        /// <summary>
        /// Raised when a value is edited in the variable watcher, with the variable's name and new
        /// value.
        /// </summary>
        public event EventHandler<ValueChangedEventArgs> ValueChanged;
        public event EventHandler<VisibleChangedEventArgs> VarWatcherVisibleChanged;
        public event EventHandler<EventArgs> ExprEditorHelpRequest;
        public event EventHandler<EventArgs> VarWatcherHelpRequest;

        public bool IsHighDPIMode { get; set; }

        private FMSemanticEnv _semEnv;
        private FMRuntimeEnv _runEnv;
        /// <summary>
        /// Rule values by rule name, case-insensitive, so "Width" and "WIDTH" share one entry. Only
        /// RunEnv_RuleRequest fills it; Reset, ClearCachedRules and Dispose empty it.
        /// </summary>
        private readonly Dictionary<string, FMValue> _cachedRules = new Dictionary<string, FMValue>(StringComparer.OrdinalIgnoreCase);
        /// <summary>
        /// Kept so the connection-string wizard can be translated each time it opens.
        /// </summary>
        private Hashtable _lngRes;
        private VarWatcherFormOptions _varWatcherOptions = VarWatcherFormOptions.Default();
        /// <summary>
        /// Built on demand by ShowVarWatcher and rebuilt whenever the previous window has been
        /// disposed.
        /// </summary>
        private Form _varWatcher;
        private ucVars _varWatcherVars;

        public XRuntime()
        {
            // The environments must exist before any other member is used, since nearly every
            // member dereferences them.
            Reset();
        }

        public FMSemanticEnv SemEnv => _semEnv;
        public FMRuntimeEnv RunEnv => _runEnv;
        public VarWatcherFormOptions VarWatcherOptions => _varWatcherOptions;

        /// <summary>
        /// Starts over with empty environments: every type, variable and cached rule is dropped.
        /// </summary>
        public void Reset()
        {
            _semEnv = new FMSemanticEnv();
            _runEnv = new FMRuntimeEnv();
            // The handler reads the _semEnv field each time it is asked, so the runtime checks
            // against the semantic environment this object currently holds. It is set before the
            // other handlers are attached.
            _runEnv.SemanticEnvRequest += (ref FMSemanticEnv env) => env = _semEnv;
            _runEnv.EvalRequest += RunEnv_EvalRequest;
            _runEnv.RuleRequest += RunEnv_RuleRequest;
            _runEnv.FuncRequest += RunEnv_FuncRequest;
            // Cached rule values were computed against the old environments, so they are dropped
            // along with them.
            _cachedRules.Clear();
        }

        /// <summary>
        /// Answers the runtime's evaluation requests. Direct mode uses EL.EvalDirect. Otherwise the
        /// script goes through the checked evaluator with no expected type, and a failed result
        /// copies its message into outErrors while outValue still receives whatever the evaluator
        /// returned. Exceptions become error text, so nothing is thrown back into the runtime.
        /// </summary>
        private void RunEnv_EvalRequest(string script, bool directMode, ref FMValue outValue, ref string outErrors)
        {
            try
            {
                if (directMode)
                {
                    outValue = EL.EvalDirect(script, _semEnv, _runEnv);
                }
                else
                {
                    var ri = ResultItem.Ok();
                    outValue = FBLExps.Eval(true, new SFMExp(script), null, _semEnv, _runEnv, ref ri);
                    if (ri.IsFail) outErrors = ri.Msg;
                }
            }
            catch (Exception ex)
            {
                outErrors = ex.Message;
            }
        }

        /// <summary>
        /// The cache key is the rule name only; inValue and options do not take part. Example: the
        /// first read of "Len" raises RuleRequest, the handler answers 12.5 with no errors, and
        /// 12.5 is stored. Later reads return 12.5 without raising the event, even after inputs
        /// change, until the cache is cleared. On a hit, outErrors is left as the caller passed it.
        /// </summary>
        private void RunEnv_RuleRequest(string func, FMValue inValue, ref FMValue outValue, string options, ref string outErrors)
        {
            if (_cachedRules.TryGetValue(func, out var cached))
            {
                outValue = cached;
                return;
            }
            var e = new RuleRequestEventArgs(func, inValue, null, options, "");
            RuleRequest?.Invoke(this, e);
            outValue = e.OutValue;
            outErrors = e.OutErrors;
            // A null value or any error text is not cached, so a failing rule is asked again on
            // its next read.
            if (outValue != null && string.IsNullOrEmpty(outErrors))
            {
                _cachedRules[func] = outValue;
            }
        }

        private void RunEnv_FuncRequest(string func, object[] args, ref object result)
        {
            var e = new FuncRequestEventArgs(func, args);
            FuncRequest?.Invoke(this, e);
            result = e.ReturnValue;
        }

        public void ClearCachedRules()
        {
            _cachedRules.Clear();
        }

        /// <summary>
        /// Both environments enter a scope together, so each call must be paired with LeaveScope to
        /// keep their scopes aligned.
        /// </summary>
        public void EnterScope()
        {
            _semEnv.EnterScope();
            _runEnv.EnterScope();
        }

        public void LeaveScope()
        {
            _semEnv.LeaveScope();
            _runEnv.LeaveScope();
        }

        #region Types and variables

        /// <summary>
        /// The type is created only when the name is unknown, and the fields are then added to it
        /// either way. fieldTypes is indexed alongside fieldNames and must be at least as long.
        /// fieldDescs may be null or shorter, which leaves the remaining fields without a
        /// description.
        /// </summary>
        public void AddStructType(string typeName, string[] fieldNames, string[] fieldTypes, string[] fieldDescs)
        {
            if (!_semEnv.ExistType(typeName))
            {
                _semEnv.AddType(FMType.NewStructureType(typeName));
            }
            for (int i = 0; i < fieldNames.Length; i++)
            {
                var field = new FMField(fieldNames[i], fieldTypes[i], false);
                if (fieldDescs != null && i < fieldDescs.Length) field.SetDesc(fieldDescs[i]);
                _semEnv.AddField(typeName, field, false);
            }
        }

        public void AddListType(string typeName, string itemTypeName)
        {
            // An existing name is left as it is, even when it was declared with another item type.
            if (_semEnv.ExistType(typeName)) return;
            _semEnv.AddType(FMType.NewListType(typeName, itemTypeName));
        }

        /// <summary>
        /// A type of the same base type as baseTypeName, under its own name, to which the caller
        /// gives the list of values. Nothing when baseTypeName is not a known type.
        /// </summary>
        public FMType AddExtendedTypeForEnum(string typeName, string baseTypeName)
        {
            FMType baseType = _semEnv.LookupType(baseTypeName);
            if (baseType == null) return null;
            // The new type takes baseType from the named type, so an enumeration over "double"
            // behaves as a double under its own name.
            FMType type = FMType.NewBaseType(typeName, baseType.baseType);
            // When typeName already exists, that existing type is returned and the one just built
            // is discarded.
            if (!_semEnv.ExistType(typeName)) _semEnv.AddType(type);
            return _semEnv.LookupType(typeName);
        }

        public FMValue CreateEmptyValue(string typeName)
        {
            return _semEnv.GetEmptyFMValue(typeName);
        }

        /// <summary>
        /// Declares the variable and gives it a value of its type: empty when value is null,
        /// otherwise converted from value (an FMValue or a .NET value).
        /// </summary>
        public void AddVar(string name, string typeName, object value, string description, string group)
        {
            // The declaration and the value are added separately: the semantic side gets an
            // ExpressionVariable-role declaration, and the runtime side gets the value converted
            // to typeName.
            _semEnv.AddVar(new FMVar(name, typeName, FMVar.E_VAR_ROLE.ExpressionVariable, group, description));
            _runEnv.AddVar(name, ToTypedValue(typeName, value));
        }

        public void AddSpecialVar(string name, string typeName, FMValue value, string group, string description)
        {
            // Only the order of description and group differs from AddVar.
            AddVar(name, typeName, value, description, group);
        }

        /// <summary>
        /// A rule variable: reading it in an expression asks RuleRequest for its value.
        /// </summary>
        public void AddRuleVar(string name, string typeName, string description, string group)
        {
            // The empty value is only a placeholder of the right type; the real value comes from
            // RuleRequest when the rule is read.
            _semEnv.AddVar(new FMVar(name, typeName, FMVar.E_VAR_ROLE.Rule, group, description));
            _runEnv.AddVar(name, _semEnv.GetEmptyFMValue(typeName));
        }

        public void AddStructTypeAndVar(string varName, string typeName, List<string> fieldNames, List<FMValue> fieldValues, string group)
        {
            // Field types come from the values themselves. A null entry becomes a "string" field
            // and is left empty in the value below.
            AddStructType(typeName, fieldNames.ToArray(), fieldValues.Select(v => v?.TypeName ?? "string").ToArray(), null);
            FMValue value = _semEnv.GetEmptyFMValue(typeName);
            for (int i = 0; i < fieldNames.Count; i++)
            {
                if (fieldValues[i] == null) continue;
                var ri = ResultItem.Ok();
                value.Structure[fieldNames[i]].CopyFrom(fieldValues[i], _semEnv, ref ri);
            }
            AddVar(varName, typeName, value, "", group);
        }

        /// <summary>
        /// The structure type is declared anew (replaceType) or kept when it already exists; each
        /// field value that is not null is read as a constant of the field's type.
        /// </summary>
        public void AddStructTypeAndVar(string varName, string typeName, string[] fieldNames, string[] fieldTypes, string[] fieldDescs, string[] fieldValues, string group, bool replaceType)
        {
            // With replaceType the fields are handed to AddStructType again even when the type
            // exists; otherwise an existing type is used as it is.
            if (replaceType || !_semEnv.ExistType(typeName))
            {
                AddStructType(typeName, fieldNames, fieldTypes, fieldDescs);
            }
            FMValue value = _semEnv.GetEmptyFMValue(typeName);
            for (int i = 0; i < fieldNames.Length; i++)
            {
                // fieldValues may be null or shorter than fieldNames; fields with no entry keep
                // their empty value.
                if (fieldValues == null || i >= fieldValues.Length || fieldValues[i] == null) continue;
                string err = null;
                // Each text is read as a constant of the field's type. One that does not convert
                // is skipped, and its error text is discarded.
                FMValue fv = EvalConstant(fieldValues[i], fieldTypes[i], ref err);
                if (fv == null) continue;
                var ri = ResultItem.Ok();
                value.Structure[fieldNames[i]].CopyFrom(fv, _semEnv, ref ri);
            }
            AddVar(varName, typeName, value, "", group);
        }

        /// <summary>
        /// Me is of type typeName, with value (or an empty value of the type).
        /// </summary>
        public void AddMeVar(string typeName, FMValue value, string description, string group)
        {
            FMType type = _semEnv.LookupType(typeName);
            // The type is looked up by name before registering Me; a null value below falls back
            // to an empty value of that type.
            _semEnv.AddMeVar(type, true, description);
            _runEnv.AddMeVar(value ?? _semEnv.GetEmptyFMValue(typeName), true);
        }

        /// <summary>
        /// Me becomes the variable varName (its type and its value).
        /// </summary>
        public void SetMeVar(string varName)
        {
            // An undeclared name changes nothing. Otherwise Me takes the variable's declared type,
            // its description and its current runtime value.
            FMVar var = _semEnv.LookupVar(varName);
            if (var == null) return;
            _semEnv.AddMeVar(_semEnv.LookupType(var.TypeName()), true, var.Description);
            _runEnv.AddMeVar(_runEnv.GetVar(varName), true);
        }

        /// <summary>
        /// Copies value into the variable's value; a variable not yet valued gets value itself.
        /// </summary>
        public void SetVar(string name, FMValue value)
        {
            FMValue current = _runEnv.GetVar(name);
            // With no current value, or a null new value, the runtime entry is simply set to value
            // through AddVar.
            if (current == null || value == null)
            {
                _runEnv.AddVar(name, value);
                return;
            }
            var ri = ResultItem.Ok();
            // An existing value is overwritten through CopyFrom, so the value is converted to the
            // variable's current type. A failed copy throws with the evaluator's message.
            current.CopyFrom(value, _semEnv, ref ri);
            if (ri.IsFail) throw new Exception(ri.Msg);
        }

        public void SetVar(string name, bool value)
        {
            SetVar(name, FMValue.NewBoolean(value));
        }

        public string GetVarValueAsConst(string name)
        {
            // An unknown variable yields "" rather than an error.
            FMValue value = _runEnv.GetVar(name);
            return value == null ? "" : value.ToString();
        }

        /// <summary>
        /// Builds a value of typeName from any input. Null gives the empty value of the type. An
        /// FMValue is used as given; anything else goes through FromDotNetObject. Example: typeName
        /// "double" and value 5 copy the converted 5 into an empty double. An unknown type name, or
        /// a failed copy, returns the unconverted source instead.
        /// </summary>
        private FMValue ToTypedValue(string typeName, object value)
        {
            FMValue typed = _semEnv.GetEmptyFMValue(typeName);
            if (value == null) return typed;
            FMValue source = value as FMValue ?? FMValue.FromDotNetObject(value);
            if (typed == null) return source;
            var ri = ResultItem.Ok();
            typed.CopyFrom(source, _semEnv, ref ri);
            return ri.IsFail ? source : typed;
        }

        #endregion

        #region Check and evaluation

        /// <summary>
        /// The type of the expression, or null with the message in outErrors.
        /// </summary>
        public FMType CheckExpression(string expression, out string outErrors)
        {
            outErrors = "";
            try
            {
                var ri = ResultItem.Ok();
                object ast = null;
                // The parsed tree comes back in ast but is not kept; only the type or the error
                // text is returned.
                FMType type = FBLExps.Check(ToExp(expression), _semEnv, false, ref ast, ref ri);
                if (ri.IsFail)
                {
                    outErrors = ri.Msg;
                    return null;
                }
                return type;
            }
            catch (Exception ex)
            {
                outErrors = ex.Message;
                return null;
            }
        }

        public List<Tuple<string, int>> GetReferencedVariables(string expression)
        {
            // A fresh EL instance is used each time, so the result depends on the text alone, not
            // on what is declared in this runtime.
            return new EL().GetReferencedVariables(expression).Select(v => Tuple.Create(v.Name, v.Idx)).ToList();
        }

        /// <summary>
        /// Evaluates expression (a "C$"/"F$"… prefix chooses constant or expression; without one
        /// it is an expression) and casts the result to typeName when given. Null on error, with
        /// the message in outErrors.
        /// </summary>
        public FMValue EvalExpression(string expression, string typeName, out string outErrors)
        {
            outErrors = "";
            return Eval(ToExp(expression), typeName, ref outErrors);
        }

        public FMValue EvalConstant(string constant, string typeName, ref string outErrors)
        {
            return Eval(SFMExp.NewConstant(constant), typeName, ref outErrors);
        }

        private FMValue Eval(SFMExp exp, string typeName, ref string outErrors)
        {
            try
            {
                // An empty typeName means no expected type. A non-empty name that is not declared
                // fails before any evaluation with "Unknown type: " plus the name.
                FMType expected = string.IsNullOrEmpty(typeName) ? null : _semEnv.LookupType(typeName);
                if (!string.IsNullOrEmpty(typeName) && expected == null)
                {
                    outErrors = "Unknown type: " + typeName;
                    return null;
                }
                var ri = ResultItem.Ok();
                FMValue value = FBLExps.Eval(true, exp, expected, _semEnv, _runEnv, ref ri);
                if (ri.IsFail)
                {
                    outErrors = ri.Msg;
                    return null;
                }
                return value;
            }
            catch (Exception ex)
            {
                outErrors = ex.Message;
                return null;
            }
        }

        private static SFMExp ToExp(string expression)
        {
            expression = expression ?? "";
            // A text whose second character is '$' and whose first character, in either case, is
            // one of C, F, V, T or E is passed whole to SFMExp, which reads the prefix. Example:
            // "c$5" keeps its prefix, while "x$y" is wrapped as an expression. Texts shorter than
            // two characters are always treated as expressions.
            if (expression.Length > 1 && expression[1] == '$' && "CFVTE".IndexOf(char.ToUpperInvariant(expression[0])) >= 0)
            {
                return new SFMExp(expression);
            }
            return SFMExp.NewExpression(expression);
        }

        private object EvalAs(string expression, string typeName, Type dotNetType, out string outErrors)
        {
            FMValue value = EvalExpression(expression, typeName, out outErrors);
            if (value == null)
            {
                // A null result without an error still gets a message, so callers can tell a
                // missing value from a real one.
                if (string.IsNullOrEmpty(outErrors)) outErrors = "Expression has no value: " + expression;
                return null;
            }
            return FMValue.ToDotNetObject(value, dotNetType);
        }

        /// <summary>
        /// The text of the value ("" on error). silent is for the caller's display only: the
        /// runtime shows no message itself.
        /// </summary>
        public string EvalAsString(string expression, bool silent, out string outErrors)
        {
            object o = EvalAs(expression, "string", typeof(string), out outErrors);
            // The silent flag is not consulted here; any failure returns "".
            return o == null ? "" : Convert.ToString(o);
        }

        /// <summary>
        /// Failures return 0.0, so only a non-empty outErrors tells an error apart from a real
        /// zero.
        /// </summary>
        public double EvalAsDouble(string expression, out string outErrors)
        {
            object o = EvalAs(expression, "double", typeof(double), out outErrors);
            return o == null ? 0.0 : Convert.ToDouble(o);
        }

        /// <summary>
        /// Failures return 0; check outErrors to tell them from a real zero.
        /// </summary>
        public int EvalAsInteger(string expression, out string outErrors)
        {
            object o = EvalAs(expression, "integer", typeof(int), out outErrors);
            return o == null ? 0 : Convert.ToInt32(o);
        }

        /// <summary>
        /// Failures return false; check outErrors to tell them from a real false.
        /// </summary>
        public bool EvalAsBool(string expression, out string outErrors)
        {
            object o = EvalAs(expression, "boolean", typeof(bool), out outErrors);
            return o != null && Convert.ToBoolean(o);
        }

        /// <summary>
        /// outErrors is replaced only when this evaluation reports an error, so an earlier message
        /// the caller passed in survives a success. A value that is not a list returns null with no
        /// message.
        /// </summary>
        public double[][] EvalAsMatrix(string expression, ref string outErrors)
        {
            FMValue value = EvalExpression(expression, null, out string err);
            if (!string.IsNullOrEmpty(err)) outErrors = err;
            if (value == null || !value.IsListType) return null;
            return value.List.GetDoubleMatrix();
        }

        public Dictionary<string, string> EvalAsStructure(string expression, bool silent, ref string outErrors)
        {
            FMValue value = EvalExpression(expression, null, out string err);
            if (!string.IsNullOrEmpty(err)) outErrors = err;
            if (value == null) return null;
            // A value that is not a structure comes back as one entry under the empty key, holding
            // the value's text.
            if (!value.IsStructureType)
            {
                return new Dictionary<string, string> { { "", value.ToString() } };
            }
            return value.Structure.ToStringDictionary();
        }

        #endregion

        #region External data

        /// <summary>
        /// The database readers work from the connection string and query alone. The Excel and
        /// data-file readers below also receive this runtime's environment.
        /// </summary>
        public string[][] GetDatabaseTable(string connectionString, string query)
        {
            return RDBasicFunctions.TableFromDBQuery(connectionString, query);
        }

        public string[][] GetDatabaseSchema(string connectionString, string query)
        {
            return RDBasicFunctions.SchemaDB(connectionString, query);
        }

        public string[][] GetExcelInfo(string file)
        {
            return RDBasicFunctions.ExcelInfo(file, "", _runEnv);
        }

        public string[][] GetExcelTable(string file, string range)
        {
            return RDBasicFunctions.ExcelRange(file, range, "", _runEnv);
        }

        public string[][] GetDatafileTable(string file, string separator)
        {
            return RDBasicFunctions.ReadTableFromFile(file, separator, _runEnv);
        }

        #endregion

        #region Editors and variable watcher

        public void InitLanguageResources(Hashtable resources)
        {
            // Stored for the connection-string wizard and given to LanguageContext, whose LNG
            // lookup supplies the variable watcher's title.
            _lngRes = resources;
            LanguageContext.InitLanguageResources(resources);
        }

        /// <summary>
        /// Opens the expression editor on the variables and types of the runtime. True when the
        /// user confirmed; options comes back with the editor's last geometry.
        /// </summary>
        public bool EditExpression(GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.E_EXP_TYPE mode, int tierLevel, string expression, ref string newExpression, ref EditExpressionFormOptions options)
        {
            // The options are applied before the dialog opens. Afterwards the maximized flag and
            // splitter position are written back whether or not the user confirmed. Size and
            // location are written back only when the form was not maximized, so the restored
            // geometry survives for next time. newExpression changes only on OK.
            using (var form = new frmEditExpression())
            {
                form.StartPosition = options.startpos;
                if (!options.size.IsEmpty) form.Size = options.size;
                form.Location = options.location;
                if (options.maximized) form.WindowState = FormWindowState.Maximized;
                form.SplitterPos = options.splitterpos;
                // The dialog's help button is relayed as ExprEditorHelpRequest.
                form.HelpButtonClick += (s, e) => ExprEditorHelpRequest?.Invoke(this, e);

                DialogResult res = form.EditExpression(options.owner, _semEnv, mode, tierLevel, expression, out string outExp);

                options.maximized = form.WindowState == FormWindowState.Maximized;
                if (!options.maximized)
                {
                    options.size = form.Size;
                    options.location = form.Location;
                }
                options.splitterpos = form.SplitterPos;

                if (res != DialogResult.OK) return false;
                newExpression = outExp;
                return true;
            }
        }

        public bool EditConnectionString(ref string connectionString, ref EditConnectionStringFormOptions options)
        {
            // Unlike EditExpression, the geometry is written back only when the user confirms, and
            // size and location are stored even when the form is maximized. A null connection
            // string is shown as empty.
            using (var form = new ConnectionStringWizard())
            {
                if (_lngRes != null) form.Translate(_lngRes);
                form.StartPosition = options.startpos;
                if (!options.size.IsEmpty) form.Size = options.size;
                form.Location = options.location;
                form.ConnectionString = connectionString ?? "";
                if (form.ShowDialog(options.owner) != DialogResult.OK) return false;
                options.size = form.Size;
                options.location = form.Location;
                options.maximized = form.WindowState == FormWindowState.Maximized;
                connectionString = form.ConnectionString;
                return true;
            }
        }

        public void SetVarWatcherOptions(VarWatcherFormOptions options)
        {
            _varWatcherOptions = options;
        }

        public bool IsVarWatcherActive()
        {
            // True only while a window exists, is not disposed and is shown.
            return _varWatcher != null && !_varWatcher.IsDisposed && _varWatcher.Visible;
        }

        /// <summary>
        /// A tool window with the variables and their current values; a value edited there is
        /// written into the runtime and reported through ValueChanged.
        /// </summary>
        public void ShowVarWatcher(IWin32Window owner)
        {
            // Closing a form opened with Show disposes it, so after the user closes the watcher or
            // HideVarWatcher runs, the next call builds a new window from the saved options.
            if (_varWatcher == null || _varWatcher.IsDisposed)
            {
                _varWatcher = new Form
                {
                    Text = LanguageContext.LNG("formVarWatcher_text", "Variables"),
                    StartPosition = _varWatcherOptions.startpos,
                    Size = _varWatcherOptions.size.IsEmpty ? new Size(480, 600) : _varWatcherOptions.size,
                    Location = _varWatcherOptions.location,
                    ShowInTaskbar = false,
                    HelpButton = true,
                };
                _varWatcherVars = new ucVars { Dock = DockStyle.Fill };
                _varWatcher.Controls.Add(_varWatcherVars);
                // Edits in the variable list are relayed as ValueChanged; this class does not
                // write the new value into the environments itself.
                _varWatcherVars.VarValueChanged += (name, value) => ValueChanged?.Invoke(this, new ValueChangedEventArgs(name, value));
                _varWatcher.HelpRequested += (s, e) => VarWatcherHelpRequest?.Invoke(this, EventArgs.Empty);
                _varWatcher.VisibleChanged += (s, e) => VarWatcherVisibleChanged?.Invoke(this, new VisibleChangedEventArgs(_varWatcher.Visible));
                // The geometry is captured on closing, so the next window built by ShowVarWatcher
                // opens where this one was.
                _varWatcher.FormClosing += (s, e) =>
                {
                    _varWatcherOptions.size = _varWatcher.Size;
                    _varWatcherOptions.location = _varWatcher.Location;
                    _varWatcherOptions.maximized = _varWatcher.WindowState == FormWindowState.Maximized;
                };
            }
            // The list is reloaded on every call, even for a window already shown, so it reflects
            // environments replaced by Reset or values changed since.
            _varWatcherVars.InitForVarWatcher(_semEnv, _runEnv);
            if (!_varWatcher.Visible) _varWatcher.Show(owner);
        }

        public void HideVarWatcher()
        {
            // Closing rather than hiding disposes the window; the geometry is stored by the
            // FormClosing handler.
            if (IsVarWatcherActive()) _varWatcher.Close();
        }

        public void UpdateVarWatcher()
        {
            // Does nothing while the window is hidden or gone; ShowVarWatcher reloads the list
            // when it is next opened.
            if (IsVarWatcherActive()) _varWatcherVars.InitForVarWatcher(_semEnv, _runEnv);
        }

        #endregion

        /// <summary>
        /// Releases the watcher window and the cached rule values. The environments are left to the
        /// garbage collector.
        /// </summary>
        public void Dispose()
        {
            if (_varWatcher != null && !_varWatcher.IsDisposed) _varWatcher.Dispose();
            _varWatcher = null;
            _cachedRules.Clear();
        }
    }
}
