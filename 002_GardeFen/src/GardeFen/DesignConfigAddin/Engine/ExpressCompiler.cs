/*
 * Builds the type and variable environment of an XRuntime expression engine from the configurator
 * data. That covers input fields, global rules, the selected assembly models, loop and eval action
 * variables, and a Me variable. It then checks expressions against that environment, runs the six
 * rule kinds and drives the input form's visibility, initial, implied and validation passes. The
 * runtime calls back through events: RuleRequest runs ExecuteRule for a named rule, FuncRequest
 * answers model-query functions through SolidEdge helpers, and ValueChanged recomputes every
 * global rule. A compile such as CompileDataModelAndCurrentModel or CompileDataModelForInput has
 * to run before expressions can resolve these names. The form passes write field values into the
 * Input structure, rebind Me with UpdateMeVar and clear cached rules after each write, under a
 * lock on this instance.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using GardeFen.Configurator.RDAppContext;
using GlobalsRD = GardeFen.Configurator.RDAppContext.GlobalsRD;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Actions;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.ExpressEngine;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;

namespace GardeFen.DesignConfigAddin.Engine
{
    public partial class ExpressCompiler : IDisposable
    {
        /// <summary>
        /// Owning control, and the source of Data, Settings, the application window, KeyContext and
        /// the assembly document. It is assigned at the end of the constructor and set to null in
        /// Dispose, and most members dereference it without a check, so the compiler must not be
        /// used after disposal.
        /// </summary>
        private MyEdgeBarControl Main;
        /// <summary>
        /// Runtime created in the constructor, with its six events wired to the private handlers
        /// below. Every type, variable and rule registered by this class lives in it, and Dispose
        /// releases it and sets it to null.
        /// </summary>
        private XRuntime _XR;
        public Dictionary<string, string> LastCommittedValues;

        /// <summary>
        /// Message texts: English defaults are assigned in the constructor and Translate may
        /// replace them. Several of them are format strings with {0} or {1} placeholders filled by
        /// string.Format, such as a field, rule or variable name.
        /// </summary>
        private string lng_rule_warning;
        private string lng_input_fields;
        private string lng_global_rules;
        private string lng_input_missingtype;
        private string lng_input_emptyname;
        private string lng_input_exttype;
        private string lng_globalrule_missingtype;
        private string lng_missing_rule;
        private string lng_unknown_rule_err;
        private string lng_unknown_rule_type;
        private string lng_truthtable_no_output;
        private string lng_init_field_val;
        private string lng_impl_field_val;
        private string lng_cant_find_me;
        private string lng_me_not_struct;
        private string lng_visflag_field;
        private string lng_visflag_field_val;
        private string lng_selFlag_field_val;
        private string lng_input_validation;
        private string lng_missing_reference;
        private string lng_var_undefined;
        private string lng_var_cant_create;
        private string lng_var_not_struct;
        private string lng_varwatcher_lic;
        private string lng_loop_var_missing;
        private string lng_loop_exp_missing;
        private string lng_loop_exp_invalid;
        private string lng_loop_exp_notlist;
        private string lng_loop_struct_undef;
        private string lng_loop_item_unktype;
        private string lng_eval_missing_name;
        private string lng_eval_missing_expr;
        private string lng_eval_err_rettype;
        private string lng_expr_src_invalid;
        private string lng_expr_src_notlist;

        /// <summary>
        /// These names are the identifiers expressions use. For example, a model's value is reached
        /// as "Assembly." plus its FieldRef, and the rename rule reads "Me.File" and "Me.Item".
        /// Changing a value here changes what existing expressions must say.
        /// </summary>
        public const string Type_Assembly = "AssemblyType";
        public const string Var_Assembly = "Assembly";
        public const string Var_AssemblyPath = "AssemblyPath";
        public const string Var_AssemblyPath_Desc = "Main Assembly Path";

        /// <summary>
        /// Fields of the ModelType structure that CreateValueForModel fills. All six are registered
        /// as strings in AddAssemblyStructuredType, and the document number field is named "Item",
        /// which is why ExecuteRenameRule reads "Me.Item".
        /// </summary>
        public const string Type_Model = "ModelType";
        public const string Model_Field_Name = "Name";
        public const string Model_Field_Name_Desc = "Model Occurrence name";
        public const string Model_Field_File = "File";
        public const string Model_Field_File_Desc = "Model Full Filename";
        public const string Model_Field_Key = "Key";
        public const string Model_Field_Key_Desc = "Model Occurrence key";
        public const string Model_Field_DocNum = "Item";
        public const string Model_Field_DocNum_Desc = "Model Document Number";
        public const string Model_Field_DocRev = "Rev";
        public const string Model_Field_DocRev_Desc = "Model Document Revision";
        public const string Model_Field_DocPrj = "Prj";
        public const string Model_Field_DocPrj_Desc = "Model Document Project";

        /// <summary>
        /// Structure type and variable that hold the current input field values.
        /// AddInputStructuredType declares them, and AddStructuredVar and UpdateStructuredVar write
        /// into them.
        /// </summary>
        public const string Type_Input = "InputType";
        public const string Var_Input = "Input";

        /// <summary>
        /// Group names passed as the group argument when variables are registered. The runtime's
        /// variable lists show each variable under one of these.
        /// </summary>
        public const string Group_Assembly = "Master Assembly";
        public const string Group_Input = "Master Data";
        public const string Group_GlobalRules = "Global Rules";
        public const string Group_TruthTableRows = "Truth Table Rows";

        /// <summary>
        /// Name and description of the optional View variable that CompileAndEditExpression and
        /// AddViewVarType register.
        /// </summary>
        public const string Group_Views = "Current View";
        public const string Var_View = "View";
        public const string Var_View_Desc = "Current View";

        /// <summary>
        /// Fields of ViewType. AddViewVarType pairs these names with its type and description
        /// arrays by position, so all three lists must keep the same order.
        /// </summary>
        public const string Type_View = "ViewType";
        public const string View_Field_Name = "Name";
        public const string View_Field_Name_Desc = "View name";
        public const string View_Field_ModelLink = "ModelLink";
        public const string View_Field_ModelLink_Desc = "View model";
        public const string View_Field_OrigX = "OrigX";
        public const string View_Field_OrigX_Desc = "View Origin X";
        public const string View_Field_OrigY = "OrigY";
        public const string View_Field_OrigY_Desc = "View Origin Y";
        public const string View_Field_CropLeft = "CropLeft";
        public const string View_Field_CropLeft_Desc = "View Crop Left";
        public const string View_Field_CropRight = "CropRight";
        public const string View_Field_CropRight_Desc = "View Crop Right";
        public const string View_Field_CropTop = "CropTop";
        public const string View_Field_CropTop_Desc = "View Crop Top";
        public const string View_Field_CropBottom = "CropBottom";
        public const string View_Field_CropBottom_Desc = "View Crop Bottom";
        public const string View_Field_Scale = "Scale";
        public const string View_Field_Scale_Desc = "View Scale";

        /// <summary>
        /// Localizes the messages in two steps. First, each lng_ field is replaced by
        /// LanguageManager.LNG with its current text passed as the fallback, so a missing key keeps
        /// the English default and repeated calls are harmless. Second, a table of UI strings for
        /// the expression editor, constants form and connection-string wizard is built and passed
        /// to the runtime. Call it after construction, once the language is known.
        /// </summary>
        public void Translate()
        {
            this.lng_rule_warning = LanguageManager.LNG("runner_rule_warning", this.lng_rule_warning);
            this.lng_input_fields = LanguageManager.LNG("compiler_input_fields", this.lng_input_fields);
            this.lng_global_rules = LanguageManager.LNG("compiler_global_rules", this.lng_global_rules);
            this.lng_input_missingtype = LanguageManager.LNG("compiler_input_missingtype", this.lng_input_missingtype);
            this.lng_input_emptyname = LanguageManager.LNG("compiler_input_emptyname", this.lng_input_emptyname);
            this.lng_input_exttype = LanguageManager.LNG("compiler_input_exttype", this.lng_input_exttype);
            this.lng_globalrule_missingtype = LanguageManager.LNG("compiler_globalrule_missingtype", this.lng_globalrule_missingtype);
            this.lng_missing_rule = LanguageManager.LNG("compiler_missing_rule", this.lng_missing_rule);
            this.lng_unknown_rule_err = LanguageManager.LNG("compiler_unknown_rule_err", this.lng_unknown_rule_err);
            this.lng_unknown_rule_type = LanguageManager.LNG("compiler_unknown_rule_type", this.lng_unknown_rule_type);
            this.lng_truthtable_no_output = LanguageManager.LNG("compiler_truthtable_no_output", this.lng_truthtable_no_output);
            this.lng_init_field_val = LanguageManager.LNG("compiler_init_field_val", this.lng_init_field_val);
            this.lng_cant_find_me = LanguageManager.LNG("compiler_cant_find_me", this.lng_cant_find_me);
            this.lng_me_not_struct = LanguageManager.LNG("compiler_me_not_struct", this.lng_me_not_struct);
            this.lng_visflag_field = LanguageManager.LNG("compiler_visflag_field", this.lng_visflag_field);
            this.lng_visflag_field_val = LanguageManager.LNG("compiler_visflag_field_val", this.lng_visflag_field_val);
            this.lng_input_validation = LanguageManager.LNG("compiler_input_validation", this.lng_input_validation);
            this.lng_missing_reference = LanguageManager.LNG("compiler_missing_reference", this.lng_missing_reference);
            this.lng_var_undefined = LanguageManager.LNG("compiler_var_undefined", this.lng_var_undefined);
            this.lng_var_cant_create = LanguageManager.LNG("compiler_var_cant_create", this.lng_var_cant_create);
            this.lng_var_not_struct = LanguageManager.LNG("compiler_var_not_struct", this.lng_var_not_struct);
            this.lng_varwatcher_lic = LanguageManager.LNG("compiler_varwatcher_lic", this.lng_varwatcher_lic);
            this.lng_loop_var_missing = LanguageManager.LNG("compiler_loop_var_missing", this.lng_loop_var_missing);
            this.lng_loop_exp_missing = LanguageManager.LNG("compiler_loop_exp_missing", this.lng_loop_exp_missing);
            this.lng_loop_exp_invalid = LanguageManager.LNG("compiler_loop_exp_invalid", this.lng_loop_exp_invalid);
            this.lng_loop_exp_notlist = LanguageManager.LNG("compiler_loop_exp_notlist", this.lng_loop_exp_notlist);
            this.lng_loop_struct_undef = LanguageManager.LNG("compiler_loop_struct_undef", this.lng_loop_struct_undef);
            this.lng_loop_item_unktype = LanguageManager.LNG("compiler_loop_item_unktype", this.lng_loop_item_unktype);
            this.lng_eval_missing_name = LanguageManager.LNG("compiler_eval_missing_name", this.lng_eval_missing_name);
            this.lng_eval_missing_expr = LanguageManager.LNG("compiler_eval_missing_expr", this.lng_eval_missing_expr);
            this.lng_eval_err_rettype = LanguageManager.LNG("compiler_eval_err_rettype", this.lng_eval_err_rettype);
            this.lng_expr_src_invalid = LanguageManager.LNG("compiler_expr_src_invalid", this.lng_expr_src_invalid);
            this.lng_expr_src_notlist = LanguageManager.LNG("compiler_expr_src_notlist", this.lng_expr_src_notlist);
            // Keys are resource identifiers handed unchanged to InitLanguageResources. The cmn_
            // entries take CommonStrings directly, and the others go through LNG with an English
            // fallback.
            Hashtable lngRes = new Hashtable() {
                { "cmn_ok",                         CommonStrings.OK },
                { "cmn_cancel",                     CommonStrings.Cancel },
                { "cmn_validate",                   CommonStrings.Validate },
                { "cmn_variables",                  CommonStrings.Variables },
                { "cmn_functions",                  CommonStrings.Functions },
                { "cmn_tags",                       CommonStrings.Tags },
                { "cmn_name",                       CommonStrings.Name },
                { "cmn_value",                      CommonStrings.Value },
                { "cmn_type",                       CommonStrings.Type },
                { "cmn_description",                CommonStrings.Description },

                { "ucExprEditor_text",              LanguageManager.LNG("ucExprEditor_text",            "Expression Editor")},
                { "ucExprEditor_btnFindNext",       LanguageManager.LNG("ucExprEditor_btnFindNext",     "Find Next")},
                { "ucExprEditor_tipFindNext",       LanguageManager.LNG("ucExprEditor_tipFindNext",     "Find next matching variable/function/tag name")},
                { "ucExprEditor_tipCollapse",       LanguageManager.LNG("ucExprEditor_tipCollapse",     "Collapse")},
                { "ucExprEditor_tipExpand",         LanguageManager.LNG("ucExprEditor_tipExpand",       "Expand")},
                { "ucExprEditor_tipConstants",      LanguageManager.LNG("ucExprEditor_tipConstants",    "Constants")},
                { "ucExprEditor_tipFolder",         LanguageManager.LNG("ucExprEditor_tipFolder",       "Folder")},
                { "ucExprEditor_tipFile",           LanguageManager.LNG("ucExprEditor_tipFile",         Model_Field_File) },
                { "ucExprEditor_tipDate",           LanguageManager.LNG("ucExprEditor_tipDate",         "Date") },
                { "ucExprEditor_tipBoolean",        LanguageManager.LNG("ucExprEditor_tipBoolean",      "Boolean") },
                { "ucExprEditor_tipColors",         LanguageManager.LNG("ucExprEditor_tipColors",       "Colors") },
                { "ucExprEditor_tipEvalConst",      LanguageManager.LNG("ucExprEditor_tipEvalConst",    "Evaluate as constant") },
                { "ucExprEditor_tipEvalFunc",       LanguageManager.LNG("ucExprEditor_tipEvalFunc",     "Evaluate as function") },
                { "ucExprEditor_tipEvalVar",        LanguageManager.LNG("ucExprEditor_tipEvalVar",      "Evaluate as variable reference") },
                { "ucExprEditor_tipEvalTagged",     LanguageManager.LNG("ucExprEditor_tipEvalTagged",   "Evaluate as tagged string --> ${expr}") },
                { "ucExprEditor_tipEvalProtected",  LanguageManager.LNG("ucExprEditor_tipEvalProtected","Evaluate as error protected") },
                { "ucExprEditor_tipAddComments",    LanguageManager.LNG("ucExprEditor_tipAddComments",  "add comments") },

                { "formConstants_text",             LanguageManager.LNG("formConstants_text",           "Constants")},
                { "formConstants_lblPreview",       LanguageManager.LNG("formConstants_lblPreview",     "Format preview")},
                { "formConstants_optNumList",       LanguageManager.LNG("formConstants_optNumList",     "List of numbers")},
                { "formConstants_optStrList",       LanguageManager.LNG("formConstants_optStrList",     "List of strings")},
                { "formConstants_opt3DVec",         LanguageManager.LNG("formConstants_opt3DVec",       "3D Vector")},
                { "formConstants_opt4Mx",           LanguageManager.LNG("formConstants_opt4Mx",         "4x4 Matrix")},
                { "formConstants_optNumTab",        LanguageManager.LNG("formConstants_optNumTab",      "Table of numbers")},
                { "formConstants_optStrTab",        LanguageManager.LNG("formConstants_optStrTab",      "Table of strings")},
                { "formConstants_optEmpty",         LanguageManager.LNG("formConstants_optEmpty",       "Clear list / structure")},
                { "formConstants_optStructure",     LanguageManager.LNG("formConstants_optStructure",   "Initialized Structure")},
                
                { "formConnStringWizard_text",              LanguageManager.LNG("formConnStringWizard_text",            "ConnectionString Wizard")},
                { "formConnStringWizard_chkReadOnly",       LanguageManager.LNG("formConnStringWizard_chkReadOnly",     "Read Only") },
                { "formConnStringWizard_lblPassword",       LanguageManager.LNG("formConnStringWizard_lblPassword",     "Password") },
                { "formConnStringWizard_lblUserId",         LanguageManager.LNG("formConnStringWizard_lblUserId",       "User Id") },
                { "formConnStringWizard_lblInitialCatalog", LanguageManager.LNG("formConnStringWizard_lblInitialCatalog","Initial Catalog") },
                { "formConnStringWizard_lblDataSource",     LanguageManager.LNG("formConnStringWizard_lblDataSource",   "Data Source") },
                { "formConnStringWizard_rbAccess",          LanguageManager.LNG("formConnStringWizard_rbAccess",        "MS Acces") },
                { "formConnStringWizard_rbMySQL",           LanguageManager.LNG("formConnStringWizard_rbMySQL",         "MySQL") },
                { "formConnStringWizard_rbOracle",          LanguageManager.LNG("formConnStringWizard_rbOracle",        "Oracle") },
                { "formConnStringWizard_rbSQLServer",       LanguageManager.LNG("formConnStringWizard_rbSQLServer",     "SQL Server") },
            };

            // Hands the whole table to the runtime at once. Entries not listed here are left as
            // they were in the runtime.
            _XR.InitLanguageResources(lngRes);
        }

        /// <summary>
        /// Sets the English message defaults first, because Translate later uses them as fallbacks.
        /// It then creates the runtime, subscribes the handlers that answer rule and function
        /// requests, value changes, watcher visibility and help, and copies the high-DPI flag from
        /// the owner.
        /// </summary>
        public ExpressCompiler(MyEdgeBarControl main)
        {
            this.lng_rule_warning = "Rule recompute warning";
            this.lng_input_fields = "Input fields";
            this.lng_global_rules = "Global rules";
            this.lng_input_missingtype = "Input field [{0}] has unknown or missing type.";
            this.lng_input_emptyname = "One or more input field have missing name.";
            this.lng_input_exttype = "Cannot create enum extended type for field [{0}].";
            this.lng_globalrule_missingtype = "Global rule [{0}] has unknown or missing type.";
            this.lng_missing_rule = "Cannot find rule: {0}";
            this.lng_unknown_rule_err = "Unknown error for rule: {0}";
            this.lng_unknown_rule_type = "Unknown rule type: {0}";
            this.lng_truthtable_no_output = "TruthTable rule [{0}] has no output row defined";
            this.lng_init_field_val = "Initial value for field {0}";
            this.lng_impl_field_val = "Implied value for field {0}";
            this.lng_cant_find_me = "Cannot locate Me variable";
            this.lng_me_not_struct = "Me variable must be a structure";
            this.lng_visflag_field = "Visibility flag for field {0}";
            this.lng_visflag_field_val = "Visibility flag for value {0} of field {1}";
            this.lng_selFlag_field_val = "Selected flag for value {0} of field {1}";
            this.lng_input_validation = "Input Validation";
            this.lng_missing_reference = "File reference invalid or missing: {0}";
            this.lng_var_undefined = "Variable {0} is undefined";
            this.lng_var_cant_create = "Variable {0} cannot be created";
            this.lng_var_not_struct = "Variable {0} is not of structure type";
            this.lng_varwatcher_lic = "Variable watcher is not available with Basic license.";
            this.lng_loop_var_missing = "Missing item variable name in loop.";
            this.lng_loop_exp_missing = "Missing expression in loop.";
            this.lng_loop_exp_invalid = "Loop expression returned invalid type.";
            this.lng_loop_exp_notlist = "Loop expression must return a list type.";
            this.lng_loop_struct_undef = "Loop Structure type is not defined.";
            this.lng_loop_item_unktype = "Item of ForEach loop has unknown type.";
            this.lng_eval_missing_name = "Missing variable name in eval.";
            this.lng_eval_missing_expr = "Missing expression in eval.";
            this.lng_eval_err_rettype = "Cannot detect expression result type.";
            this.lng_expr_src_invalid = "Expression for values source returned invalid data.";
            this.lng_expr_src_notlist = "Expression for values source must return a list.";

            // Each compiler owns a separate runtime, so two instances never share types, variables
            // or cached rule values.
            this._XR = new XRuntime();
            this._XR.RuleRequest += _XR_RuleRequest;
            this._XR.FuncRequest += _XR_FuncRequest;
            this._XR.ValueChanged += _XR_ValueChanged;
            this._XR.VarWatcherVisibleChanged += _XR_VarWatcherVisibleChanged;
            this._XR.ExprEditorHelpRequest += _XR_ExprEditorHelpRequest;
            this._XR.VarWatcherHelpRequest += _XR_VarWatcherHelpRequest;
            this._XR.IsHighDPIMode = main.IsHighDPIMode;

            // Main is set last, and the subscribed handlers all read it, so none of them may be
            // raised before this assignment.
            this.Main = main;
        }

        /// <summary>
        /// Exposes the same runtime that this class compiles into. UpdateInputValues_Expression
        /// reaches a runtime through Main.Compiler.Runtime rather than through _XR.
        /// </summary>
        public XRuntime Runtime
        {
            get { return _XR; }
        }

        /// <summary>
        /// Builds the expression editor's window options from the saved size, location and splitter
        /// position, with manual placement. Holding Ctrl while the editor opens switches it to
        /// CenterParent and keeps the saved size.
        /// </summary>
        public XRuntime.EditExpressionFormOptions CreateEditExpressionFormOption(IWin32Window owner)
        {
            var ret = XRuntime.EditExpressionFormOptions.Default();
            ret.owner = owner;
            ret.startpos = FormStartPosition.Manual;
            ret.size = Main.Settings.UserSettings.ExpEditor_Size;
            ret.location = Main.Settings.UserSettings.ExpEditor_Location;
            ret.splitterpos = Main.Settings.UserSettings.ExpEditor_Splitter;
            if (WinUtility.IsCtrlPressed())
            {
                ret.startpos = FormStartPosition.CenterParent;
            }
            return ret;
        }

        /// <summary>
        /// Builds variable watcher options. Unlike the other two builders, it tolerates a missing
        /// Main or Settings and keeps the runtime defaults for size and location in that case.
        /// </summary>
        public XRuntime.VarWatcherFormOptions CreateVarWatcherFormOption(IWin32Window owner)
        {
            var ret = XRuntime.VarWatcherFormOptions.Default();
            ret.owner = owner;
            ret.startpos = FormStartPosition.Manual;
            if (Main?.Settings != null)
            {
                ret.size = Main.Settings.UserSettings.FormVar_Size;
                ret.location = Main.Settings.UserSettings.FormVar_Location;
            }

            if (WinUtility.IsCtrlPressed())
            {
                ret.startpos = FormStartPosition.CenterParent;
            }
            return ret;
        }

        /// <summary>
        /// Connection-string editor options, including the saved maximized state. The Ctrl override
        /// works the same way as for the expression editor.
        /// </summary>
        public XRuntime.EditConnectionStringFormOptions CreateEditConnectionStringFormOption(IWin32Window owner)
        {
            var ret = XRuntime.EditConnectionStringFormOptions.Default();
            ret.owner = owner;
            ret.startpos = FormStartPosition.Manual;
            ret.size = Main.Settings.UserSettings.ConnStrEditor_Size;
            ret.location = Main.Settings.UserSettings.ConnStrEditor_Location;
            ret.maximized = Main.Settings.UserSettings.ConnStrEditor_Max;

            if (WinUtility.IsCtrlPressed())
            {
                ret.startpos = FormStartPosition.CenterParent;
            }
            return ret;
        }

        /// <summary>
        /// Opens the expression editor on the control's text in ExpressionOnly mode at the owner's
        /// tier level. It returns true and writes the edited text back only when the runtime
        /// reports acceptance. An "F$" prefix is removed before editing and is not added back, so
        /// "F$Input.Width*2" is edited as "Input.Width*2", and an accepted edit leaves the control
        /// without the prefix.
        /// </summary>
        public bool EditExpression(Control ctl, IWin32Window owner)
        {
            string exp = ctl.Text;
            int tierLevel = Main.TierLevel1Based;

            // skip the F$ leader for easier manipulation
            if (exp.StartsWith("F$"))
            {
                exp = exp.Substring(2);
            }

            // With no owner given, the control itself becomes the dialog owner.
            var options = CreateEditExpressionFormOption(owner ?? ctl);
            string newExpression = null;
            bool ret = _XR.EditExpression(GlobalsRD.Enumerate.E_EXP_TYPE.ExpressionOnly, tierLevel, 
                exp, ref newExpression, ref options);

            // Geometry is written back before the result is checked, so the window's size,
            // location, maximized state and splitter position are kept even when the user cancels.
            Main.Settings.UserSettings.ExpEditor_Size = options.size;
            Main.Settings.UserSettings.ExpEditor_Location = options.location;
            Main.Settings.UserSettings.ExpEditor_Max = options.maximized;
            Main.Settings.UserSettings.ExpEditor_Splitter = options.splitterpos;

            if (!ret) return false;
            ctl.Text = newExpression;
            return true; // expression modified
        }

        /// <summary>
        /// Same flow as EditExpression, but in ConstantOnly mode and with no prefix handling. The
        /// text is passed to the editor exactly as it is.
        /// </summary>
        public bool EditConstant(Control ctl, IWin32Window owner)
        {
            string cst = ctl.Text;
            int tierLevel = Main.TierLevel1Based;

            var options = CreateEditExpressionFormOption(owner ?? ctl);
            string newConstant = null;
            bool ret = _XR.EditExpression(GlobalsRD.Enumerate.E_EXP_TYPE.ConstantOnly, tierLevel,
                cst, ref newConstant, ref options);

            Main.Settings.UserSettings.ExpEditor_Size = options.size;
            Main.Settings.UserSettings.ExpEditor_Location = options.location;
            Main.Settings.UserSettings.ExpEditor_Max = options.maximized;
            Main.Settings.UserSettings.ExpEditor_Splitter = options.splitterpos;

            if (!ret) return false;
            ctl.Text = newConstant;
            return true; // expression modified
        }

        /// <summary>
        /// Compiles the full data model plus the given model's loop and eval variables, then opens
        /// the editor. Passing true as ignoreErrors makes broken loop or eval actions be skipped
        /// instead of blocking the editor. Failures from the input, global rule and assembly steps
        /// are still shown and make the method return false.
        /// </summary>
        public bool CompileAndEditExpression(Control ctl, ModelInfo thisModel, string meType, string meDesc, bool AddViewVarFlag = false)
        {
            var result = CompileDataModelAndCurrentModel(thisModel, meType, meDesc, true);
            if (result.Failed)
            {
                UIUtil.ShowCompilerResult(Main, result);
                return false;
            }

            // Registers ViewType without a value, because AddViewVarType is passed null and only
            // defines the type. The View variable is then added with a null value, so expressions
            // can reference View fields while editing.
            if (AddViewVarFlag)
            {
                AddViewVarType(null);
                _XR.AddSpecialVar(Var_View, Type_View, null, Group_Views, "Current View");
            }

            // Control.FromHandle returns null when the application window is not a .NET control.
            // The owner is then null, and EditExpression falls back to the control itself.
            IWin32Window owner = Control.FromHandle((IntPtr)Main.SEApp.hWnd);
            return EditExpression(ctl, owner);
        }

        /// <summary>
        /// Both help handlers open the same help file with different topic identifiers, one for the
        /// expression editor and one for the variable watcher.
        /// </summary>
        private void _XR_ExprEditorHelpRequest(object sender, EventArgs e)
        {
            HelpManager.ShowHelp(Main, "Help\\sedc_help.chm", "2022");
        }

        /// <summary>
        /// Raised whenever the runtime reports that the variable watcher was shown or hidden. The
        /// runtime's own event arguments are replaced with an empty EventArgs.
        /// </summary>
        public event EventHandler<EventArgs> VarWatcherVisibleChanged;

        protected virtual void OnVarWatcherVisibleChanged(EventArgs e)
        {
            EventHandler<EventArgs> handler = VarWatcherVisibleChanged;
            handler?.Invoke(this, e);
        }
        
        /// <summary>
        /// The watcher is only offered with a standard or higher license; lower levels get a
        /// warning dialog instead. The call is marshalled to Main's thread through
        /// InvokeIfRequired.
        /// </summary>
        public void ShowVarWatcher(IWin32Window owner)
        {
            if (Main.LicenseGreaterOrEqualTo(GardeFen.Managers.AILicenseManager.ELicenseType.standard))
            {
                SystemUtil.InvokeIfRequired(Main, () => _XR.ShowVarWatcher(owner) );
            }
            else
            {
                UIUtil.ShowWarningDialog(owner, this.lng_varwatcher_lic);
            }
        }

        /// <summary>
        /// Hide and Update go through InvokeIfRequired like Show, so background callers can use
        /// them.
        /// </summary>
        public void HideVarWatcher()
        {
            SystemUtil.InvokeIfRequired(Main, () => _XR.HideVarWatcher() );
        }

        public void UpdateVarWatcher()
        {
            SystemUtil.InvokeIfRequired(Main, () => _XR.UpdateVarWatcher() );
        }

        /// <summary>
        /// Direct pass-through to the runtime, with no thread marshalling.
        /// </summary>
        public bool IsVarWatcherActive()
        {
            return _XR.IsVarWatcherActive();
        }

        public XRuntime.VarWatcherFormOptions GetVarWatcherOptions()
        {
            return _XR.VarWatcherOptions;
        }

        /// <summary>
        /// Applies freshly built options, taken from saved settings and the Ctrl override, to the
        /// runtime's watcher.
        /// </summary>
        public void SetVarWatcherOptions(IWin32Window owner)
        {
            _XR.SetVarWatcherOptions(CreateVarWatcherFormOption(owner));
        }

        /// <summary>
        /// Copies the watcher's current size, location and maximized state from the runtime into
        /// user settings. It does nothing once Dispose has set _XR to null.
        /// </summary>
        public void SaveVarWatcherOptions()
        {
            if (_XR != null)
            {
                Main.Settings.UserSettings.FormVar_Size = _XR.VarWatcherOptions.size;
                Main.Settings.UserSettings.FormVar_Location = _XR.VarWatcherOptions.location;
                Main.Settings.UserSettings.FormVar_Max = _XR.VarWatcherOptions.maximized;
            }
        }

        private void _XR_VarWatcherVisibleChanged(object sender, VisibleChangedEventArgs e)
        {
            OnVarWatcherVisibleChanged(new EventArgs());
        }

        private void _XR_VarWatcherHelpRequest(object sender, EventArgs e)
        {
            HelpManager.ShowHelp(Main, "Help\\sedc_help.chm", "2023");
        }

        /// <summary>
        /// Opens the connection-string editor on the ref string. The string is changed only when
        /// the user accepts, and window size and location are saved only in that case, unlike the
        /// expression editor, which saves them on cancel too.
        /// </summary>
        public bool EditConnectionString(IWin32Window owner, ref string ConnectionString)
        {
            var options = CreateEditConnectionStringFormOption(owner);
            bool ret = _XR.EditConnectionString(ref ConnectionString, ref options);
            if (!ret) return false;

            Main.Settings.UserSettings.ConnStrEditor_Size = options.size;
            Main.Settings.UserSettings.ConnStrEditor_Location = options.location;
            return true;
        }

        /// <summary>
        /// Prepares the environment the input form evaluates against. It compiles with no model and
        /// no Me, so loops, evals and Me are skipped. It then refreshes value lists that come from
        /// expressions or external sources, and finally binds an empty InputType value as Me. The
        /// value lists are refreshed after the compile because expression sources are evaluated in
        /// the environment it builds.
        /// </summary>
        public CompilerResult CompileDataModelForInput()
        {
            CompilerResult ret = CompilerResult.Ok();

            ret = CompileDataModelAndCurrentModel(null, null, null, false);
            if (ret.Failed) return ret;
            // Value-source failures are gathered for all fields before this check, so one bad
            // source stops Me from being bound but still reports every failing field.
            ret = UpdateInputValues();
            if (ret.Failed) return ret;

            // Me starts as an empty Input value. Later, UpdateInputValuesAsString copies form
            // values into it, and UpdateMeVar rebinds it to the Input variable.
            FMValue meValue = _XR.SemEnv.GetEmptyFMValue(Type_Input);
            _XR.AddMeVar(Type_Input, meValue, Group_Input, "");

            return ret;
        }

        /// <summary>
        /// Rebuilds the environment in an order the later steps rely on. Input types come first,
        /// then global rule variables, then ModelType and Assembly, which the model loop item type
        /// needs. Loop and eval variables follow, because their expressions are type-checked
        /// against everything before them, and Me comes last. The first failing step's result is
        /// returned. A null thisModel skips loops and evals, and a null or empty meType skips Me.
        /// </summary>
        public CompilerResult CompileDataModelAndCurrentModel(ModelInfo thisModel, string meType, string meDesc, bool ignoreErrors)
        {
            CompilerResult ret = new CompilerResult();
            try
            {
                // Everything after Reset is registered again on each call.
                _XR.Reset();

                // AddInputStructuredType adds errors but keeps going for most bad fields. This
                // Failed check is where those collected errors stop the compile.
                ret = AddInputStructuredType();
                if (ret.Failed) return ret;

                ret = AddGlobalRules();
                if (ret.Failed) return ret;

                ret = AddAssemblyStructuredType();
                if (ret.Failed) return ret;

                ret = AddLoopItemsType(thisModel, ignoreErrors);
                if (ret.Failed) return ret;

                ret = AddEvalVarsType(thisModel, ignoreErrors);
                if (ret.Failed) return ret;

                // Me is declared with the requested type but no value. Callers bind a value later,
                // as CompileForCurrentModel and CompileDataModelForInput do.
                ret = AddMeVar(meType, meDesc);
                if (ret.Failed) return ret;
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                // Runs in finally, so a result returned early by any step is still linked to
                // thisModel.
                if (thisModel != null) ret.SetLink(thisModel.LinkID(), false);
            }
            return ret;
        }

        /// <summary>
        /// Layers a model context onto an environment that is already compiled; thisModel must not
        /// be null, since its link is read in finally. Loop and eval variables are added strictly,
        /// with no error skipping. Me is declared as ModelType, and the model's value is then
        /// fetched by evaluating "Assembly." plus its FieldRef; for a FieldRef of "Bracket_1" that
        /// is "Assembly.Bracket_1". Finally Me is rebound to that value.
        /// </summary>
        public CompilerResult CompileForCurrentModel(ModelInfo thisModel)
        {
            CompilerResult ret = new CompilerResult();
            try
            {
                ret = AddLoopItemsType(thisModel, false);
                if (ret.Failed) return ret;

                ret = AddEvalVarsType(thisModel, false);
                if (ret.Failed) return ret;

                ret = AddMeVar(Type_Model, "");
                if (ret.Failed) return ret;

                // FieldRef was filled in by AddAssemblyStructuredType when it was empty, so this
                // reference matches a field of the Assembly structure only for models that compile
                // registered.
                string varref = "Assembly." + thisModel.FieldRef;
                string outErrors;
                FMValue mdlValue = this._XR.EvalExpression(varref, Type_Model, out outErrors);
                if (!string.IsNullOrEmpty(outErrors))
                {
                    return CompilerResult.Fail("CompileForCurrentModel", outErrors, thisModel.LinkID());
                }

                // Clears cached rule values before Me changes, so rules that read Me are computed
                // again for this model.
                _XR.ClearCachedRules();
                this._XR.AddMeVar(Type_Model, mdlValue, "", Group_Assembly);
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                ret.SetLink(thisModel.LinkID(), false);
            }
            return ret;
        }

        /// <summary>
        /// Binds Me directly to a value built from ovrModel, without looking it up in the Assembly
        /// structure. This lets a model that is not among the selected models act as Me. The result
        /// is Ok unless an exception escapes.
        /// </summary>
        public CompilerResult CompileForModelOverride(ModelInfo ovrModel)
        {
            CompilerResult ret = new CompilerResult();
            try
            {
                FMValue mdlValue = this.CreateValueForModel(ovrModel);
                this._XR.AddMeVar(Type_Model, mdlValue, "Override Model", Group_Assembly);
            }
            catch (Exception e)
            {
                throw e;
            }
            return ret;
        }

        /// <summary>
        /// Declares one variable for each code loop action of the model. The name comes from
        /// Variabilize(RefEntity). The loop expression must type-check and return a list or
        /// variant. The item type is taken from an explicit ItemType parameter, or else from the
        /// list's item type, or else defaults to "string". The item type must resolve through
        /// LookupType, and the variable is registered in the "Loop" group. With IgnoreErrors true,
        /// a failing loop is skipped and the rest are still declared; otherwise the first failure
        /// is returned.
        /// </summary>
        public CompilerResult AddLoopItemsType(ModelInfo thisModel, bool IgnoreErrors)
        {
            if (thisModel == null) return CompilerResult.Ok();

            try
            {
                // Only code loop actions are considered, and they are visited in the ModelActions
                // order.
                List<ModelAction> loops = thisModel.ModelActions.Where(act => act.Type == ModelAction.EActionType.codeloop).ToList();
                foreach (ModelAction loop in loops)
                {
                    string itemVariable = RuleUtil.Variabilize(loop.RefEntity);
                    if (string.IsNullOrEmpty(itemVariable))
                    {
                        if (IgnoreErrors) continue;
                        return CompilerResult.Fail("AddLoopItemsType", this.lng_loop_var_missing, loop.LinkID(thisModel));
                    }

                    if (string.IsNullOrEmpty(loop.Expression))
                    {
                        if (IgnoreErrors) continue;
                        return CompilerResult.Fail("AddLoopItemsType", this.lng_loop_exp_missing, loop.LinkID(thisModel));
                    }

                    string outErr;
                    // The expression is type-checked only, not run, so it may reference any name
                    // registered earlier in the compile.
                    FMType useType = _XR.CheckExpression(loop.Expression, out outErr);
                    if (!string.IsNullOrEmpty(outErr))
                    {
                        if (IgnoreErrors) continue;
                        return CompilerResult.Fail("AddLoopItemsType", outErr, loop.LinkID(thisModel));
                    }

                    if (useType == null)
                    {
                        if (IgnoreErrors) continue;
                        return CompilerResult.Fail("AddLoopItemsType", this.lng_loop_exp_invalid, loop.LinkID(thisModel));
                    }

                    // A variant result is accepted here because its element type cannot be known
                    // at compile time. In that case the item type stays "string" unless the
                    // ItemType parameter overrides it.
                    if (!useType.isListOrVariant)
                    {
                        if (IgnoreErrors) continue;
                        return CompilerResult.Fail("AddLoopItemsType", this.lng_loop_exp_notlist, loop.LinkID(thisModel));
                    }

                    string useItemType = "string";
                    string item_type = useType.ItemListTypeName;
                    // A list's own item type wins over the default unless it is a variant. For
                    // example, a double list gives "double", while a variant list keeps "string".
                    if (!string.IsNullOrEmpty(item_type) && item_type.ToLower() != "variant") useItemType = item_type;

                    if (loop.Parameters != null && loop.Parameters.ContainsKey(CodeLoopAction.Param_ItemType))
                    {
                        // Lower-cased so "Vector" and "VECTOR" both match. Names not listed in the
                        // switch pass through lower-cased and must then match a type already
                        // registered.
                        useItemType = loop.Parameters[CodeLoopAction.Param_ItemType].ToLowerInvariant();
                        switch (useItemType)
                        {
                            case "":
                                useItemType = "string"; break;
                            case "vector":
                                useItemType = "double[]"; break;
                            case "table":
                            case "tablerow":
                                useItemType = "string[]"; break;
                            // A structure item gets its own type, named after the variable plus
                            // "_Type". Its fields come from the ItemFields parameter.
                            case "structure":
                                {
                                    string structTypeName = itemVariable + "_Type";
                                    if (!loop.Parameters.ContainsKey(CodeLoopAction.Param_ItemFields))
                                    {
                                        // This failure is returned even when IgnoreErrors is true.
                                        return CompilerResult.Fail("AddLoopItemsType", this.lng_loop_struct_undef, loop.LinkID(thisModel));
                                    }
                                    List<FieldType> allFields = DataModelExt.DeserializeStructureFields(loop.Parameters[CodeLoopAction.Param_ItemFields]);
                                    List<string> FieldNames = new List<string>(allFields.Count);
                                    List<string> FieldTypes = new List<string>(allFields.Count);
                                    List<string> FieldDescs = new List<string>(allFields.Count);
                                    // Fields are sorted by Position so the structure's field order
                                    // follows the loop definition rather than the stored order.
                                    // The three lists are filled together so that names, types and
                                    // descriptions line up by index.
                                    allFields.OrderBy(f => f.Position).ToList().ForEach(f =>
                                    {
                                        FieldNames.Add(f.Name);
                                        FieldTypes.Add(f.DataType.ToString());
                                        FieldDescs.Add(f.Description);
                                    });
                                    _XR.AddStructType(structTypeName, FieldNames.ToArray(), FieldTypes.ToArray(), FieldDescs.ToArray());
                                    useItemType = structTypeName;
                                }
                                break;
                            // Both spellings map to ModelType. That type exists only because
                            // AddAssemblyStructuredType ran earlier in the same compile.
                            case "model":
                            case "modeltype":
                                useItemType = Type_Model;
                                break;
                        }
                    }

                    // Every item type is checked against the registered types before the variable
                    // is declared, so a misspelled ItemType fails here rather than at run time.
                    if (!string.IsNullOrEmpty(useItemType))
                    {
                        FMType useItemFMType = _XR.SemEnv.LookupType(useItemType);
                        if (useItemFMType == null)
                        {
                            if (IgnoreErrors) continue;
                            return CompilerResult.Fail("AddLoopItemsType", this.lng_loop_item_unktype, loop.LinkID(thisModel));
                        }
                    }

                    // The variable is declared with no value. GETLOOPVALUES and the loop runner
                    // supply its items later.
                    _XR.AddVar(itemVariable, useItemType, null, "Loop item variable", "Loop");
                }
            }
            catch (Exception e)
            {
                throw e;
            }
            return CompilerResult.Ok();
        }

        /// <summary>
        /// Declares one variable for each code eval action. The name comes from
        /// Variabilize(RefEntity) and the type is whatever the type-checked expression returns, so
        /// an expression typed as double declares a double variable. The error handling mirrors
        /// AddLoopItemsType: IgnoreErrors skips bad actions, and otherwise the first failure is
        /// returned.
        /// </summary>
        public CompilerResult AddEvalVarsType(ModelInfo thisModel, bool IgnoreErrors)
        {
            if (thisModel == null) return CompilerResult.Ok();

            try
            {
                List<ModelAction> evals = thisModel.ModelActions.Where(act => act.Type == ModelAction.EActionType.codeeval).ToList();
                foreach (ModelAction eval in evals)
                {
                    // An empty variable name is reported as a missing name even when RefEntity is
                    // set, because it is Variabilize's result that is checked.
                    string evalVar = RuleUtil.Variabilize(eval.RefEntity);
                    if (string.IsNullOrEmpty(evalVar))
                    {
                        if (IgnoreErrors) continue;
                        return CompilerResult.Fail("Eval Expression", this.lng_eval_missing_name, eval.LinkID(thisModel));
                    }

                    string evalExp = eval.Expression;
                    if (string.IsNullOrEmpty(evalExp))
                    {
                        if (IgnoreErrors) continue;
                        return CompilerResult.Fail("Eval Expression", this.lng_eval_missing_expr, eval.LinkID(thisModel));
                    }

                    string outErr;
                    FMType useType = _XR.CheckExpression(evalExp, out outErr);
                    if (!string.IsNullOrEmpty(outErr))
                    {
                        if (IgnoreErrors) continue;
                        return CompilerResult.Fail("Eval Expression", outErr, eval.LinkID(thisModel));
                    }

                    if (useType == null)
                    {
                        if (IgnoreErrors) continue;
                        return CompilerResult.Fail("Eval Expression", this.lng_eval_err_rettype, eval.LinkID(thisModel));
                    }

                    // The variable is registered under the result type's Name, so it accepts
                    // whatever type the expression yields, including variant.
                    _XR.AddVar(evalVar, useType.Name, null, CommonStrings.Variable, "Eval");
                }
            }
            catch (Exception e)
            {
                throw e;
            }
            return CompilerResult.Ok();
        }

        /// <summary>
        /// Registers ViewType with nine fields: two strings, Name and ModelLink, then seven doubles
        /// for origin, crop and scale. When values holds entries, a View value is created and each
        /// entry is set as a field. For example, {"Scale": 0.5, "Name": "Front"} gives a View with
        /// those two fields set. A null or empty table registers only the type.
        /// </summary>
        public CompilerResult AddViewVarType(Hashtable values)
        {
            string[] Names = new string[] {
                View_Field_Name,
                View_Field_ModelLink,
                View_Field_OrigX,
                View_Field_OrigY,
                View_Field_CropLeft,
                View_Field_CropRight,
                View_Field_CropTop,
                View_Field_CropBottom,
                View_Field_Scale
            };
            string[] Types = new string[] {
                "string",
                "string",
                "double",
                "double",
                "double",
                "double",
                "double",
                "double",
                "double"
            };
            string[] Descs = new string[] {
                View_Field_Name_Desc,
                View_Field_ModelLink_Desc,
                View_Field_OrigX_Desc,
                View_Field_OrigY_Desc,
                View_Field_CropLeft_Desc,
                View_Field_CropRight_Desc,
                View_Field_CropTop_Desc,
                View_Field_CropBottom_Desc,
                View_Field_Scale_Desc
            };

            // The three arrays are matched by index, so View_Field_OrigX gets "double" and the
            // description "View Origin X".
            _XR.AddStructType(Type_View, Names, Types, Descs);

            // Keys are passed to SetField as they are, so each key is expected to be one of the
            // View_Field_ names.
            if (values != null && values.Keys.Count > 0)
            {
                FMValue fmv = _XR.CreateEmptyValue(Type_View);
                foreach (string key in values.Keys)
                {
                    fmv.Structure.SetField(key, FMValue.FromDotNetObject(values[key]));
                }
                _XR.AddSpecialVar(Var_View, Type_View, fmv, Group_Views, "Current View");
            }
            return CompilerResult.Ok();
        }

        /// <summary>
        /// Runs a rule once and returns its value as text. A null value gives an empty string, and
        /// any error text comes back through error.
        /// </summary>
        public string PreviewRule(RuleItem rule, out string error)
        {
            var val = this.ExecuteRule(rule, out error);
            return val?.ToString() ?? string.Empty;
        }

        /// <summary>
        /// Adds two options on top of the basic check. With ignoreCastToString, an expected type of
        /// "string" in any letter case is dropped, so every result type passes the type test. With
        /// failIfMissing, an empty expression fails instead of passing as it does in the
        /// two-argument overload.
        /// </summary>
        public CompilerResult CheckExpression(string exp, string expectedType, bool failIfMissing, bool ignoreCastToString)
        {
            if (ignoreCastToString && expectedType?.ToLower() == "string")
            {
                expectedType = "";
            }

            if (failIfMissing && string.IsNullOrEmpty(exp))
            {
                return CompilerResult.Fail(
                    CommonStrings.Expression, 
                    CommonStrings.Missing_Expression,
                    null);
            }

            return CheckExpression(exp, expectedType);
        }

        /// <summary>
        /// Accepts an expression that fits either of two types. The first success is returned; if
        /// the first check fails, only the second check's result, and its error, is returned.
        /// </summary>
        public CompilerResult CheckExpressionDualType(string exp, string expectedType1, string expectedType2, bool failIfMissing)
        {
            if (failIfMissing && string.IsNullOrEmpty(exp))
            {
                return CompilerResult.Fail(
                    CommonStrings.Expression,
                    CommonStrings.Missing_Expression,
                    null);
            }

            var res1 = CheckExpression(exp, expectedType1);
            if (!res1.Failed) return res1;

            // The first check's error text is discarded.
            return CheckExpression(exp, expectedType2);
        }

        public CompilerResult CheckExpression(string exp, string expectedType, bool failIfMissing)
        {
            return CheckExpression(exp, expectedType, failIfMissing, false);
        }

        /// <summary>
        /// Core check. An empty expression passes. A type-check error fails with the expression in
        /// the title. "list" requires a list or variant result. "structure" requires a structure or
        /// variant result and skips the name comparison. Any other non-empty expected type must be
        /// reachable through CanConvertTypes from the result's UI type name. With a null or empty
        /// expected type, only the syntax and names are checked.
        /// </summary>
        public CompilerResult CheckExpression(string exp, string expectedType)
        {
            // An empty expression passes before the runtime is consulted at all.
            if (string.IsNullOrEmpty(exp)) return CompilerResult.Ok();

            string actualType = string.Empty;

            string outErr;
            FMType fmTypeResult = _XR.CheckExpression(exp, out outErr);
            if (!string.IsNullOrEmpty(outErr))
            {
                return CompilerResult.Fail(
                    CommonStrings.Expression + ": " + exp, 
                    outErr, 
                    null);
            }

            if (fmTypeResult != null)
            {
                actualType = fmTypeResult.FormattedUITypeName;
            }

            // "list" goes through this test and also through CanConvertTypes below. A result
            // named, for example, "double[]" passes both, because the name ends in "[]".
            if (expectedType != null && expectedType == "list")
            {
                if (fmTypeResult == null || !fmTypeResult.isListOrVariant)
                {
                    outErr = "Expression must return a list type instead of '" + actualType + "'";
                    return CompilerResult.Fail(
                        CommonStrings.Expression + ": " + exp, 
                        outErr, 
                        null);
                }
            }

            // Both null and an empty result type fail the structure test, because fmTypeResult is
            // null in those cases.
            if (expectedType != null && expectedType == "structure")
            {
                if (fmTypeResult == null || (!fmTypeResult.isStructure && !fmTypeResult.isVariant))
                {
                    outErr = "Expression must return a structure type instead of '" + actualType + "'";
                    return CompilerResult.Fail(
                        CommonStrings.Expression + ": " + exp,
                        outErr,
                        null);
                }
            }

            // When the runtime returned no type, actualType stays empty, so any expected type
            // other than "structure" or "" fails here. For example, the message would read
            // "Expected type 'double', resulted ''".
            if (!string.IsNullOrEmpty(expectedType) && expectedType != "structure")
            {
                if (!CanConvertTypes(actualType, expectedType))
                {
                    outErr = "Expected type '" + expectedType + "', resulted '" + actualType + "'";
                    return CompilerResult.Fail(
                        CommonStrings.Expression + ": " + exp, 
                        outErr, 
                        null);
                }
            }
            return CompilerResult.Ok();
        }

        /// <summary>
        /// Reports the runtime's internal Name for the result, not the formatted UI name that
        /// CheckExpression compares. resultType is filled whenever a type came back, even when
        /// errors are also returned.
        /// </summary>
        public CompilerResult GetResultTypeName(string exp, out string resultType)
        {
            resultType = string.Empty;
            string outErr;
            FMType fmTypeResult = _XR.CheckExpression(exp, out outErr);
            // The type is read before the error check, so a partly typed expression still reports
            // a name.
            if (fmTypeResult != null) resultType = fmTypeResult.Name;
            if (!string.IsNullOrEmpty(outErr)) return CompilerResult.Fail(
                CommonStrings.Expression + ": " + exp,
                outErr, 
                null);
            return CompilerResult.Ok();
        }

        /// <summary>
        /// Compares type names case-insensitively, treating null as "". Identical names pass, as do
        /// the widenings integer to double and integer to boolean. Any "[]" type passes to "list",
        /// and a variant passes to anything. For example, "Integer" to "double" passes, while
        /// "double" to "integer" and "string" to "double" do not.
        /// </summary>
        private bool CanConvertTypes(string typeFrom, string typeTo)
        {
            typeFrom = typeFrom?.ToLowerInvariant() ?? string.Empty;
            typeTo = typeTo?.ToLowerInvariant() ?? string.Empty;

            if (typeFrom == typeTo) return true;
            if (typeFrom == "integer" && typeTo == "double") return true;
            if (typeFrom == "integer" && typeTo == "boolean") return true;
            // This accepts any array name, such as "string[]" or "ModelType[]", without looking at
            // the element type.
            if (typeFrom.EndsWith("[]") && typeTo == "list") return true;
            if (typeFrom == "variant") return true;
            return false;
        }

        /// <summary>
        /// An empty reference passes. Otherwise the name must match a resource file registered in
        /// Main.Data; only that registration is looked up, not the disk.
        /// </summary>
        public CompilerResult CheckImageReference(string refImg)
        {
            if (string.IsNullOrEmpty(refImg)) return CompilerResult.Ok();
            FileResourceItem resFile = Main.Data.FindResourceFile(refImg);
            if (resFile == null)
            {
                return CompilerResult.Fail("CheckImageReference", string.Format(lng_missing_reference, refImg), null);
            }

            return CompilerResult.Ok();
        }

        /// <summary>
        /// Replaces references to oldVarName, compared with SafeUtil.IsSameString, using the
        /// positions the runtime reports instead of a text search. This means "Width" inside
        /// "WidthMax" or inside a string literal is not touched. Any exception returns the input
        /// unchanged.
        /// </summary>
        public string VariableRename(string expression, string oldVarName, string newVarName)
        {
            try
            {
                // Each entry pairs a variable name with its position. The position is treated as
                // 1-based, which is why it is decremented below.
                var variables = _XR.GetReferencedVariables(expression);

                if (variables == null || variables.Count == 0)
                    return expression;

                var result = new StringBuilder(expression);

                // Walking the list backwards means each replacement only shifts text after
                // positions still to be processed, provided the runtime lists them in ascending
                // order. For example, in "A+Width*Width", the second Width is replaced before the
                // first.
                variables.Reverse();
                foreach (var variable in variables)
                {
                    var varName = variable.Item1;
                    if (SafeUtil.IsSameString(oldVarName, varName))
                    {
                        var varOffset = variable.Item2;
                        // Converts the 1-based position to a StringBuilder index. In "A+Width",
                        // Width is reported at 3 and its index is 2, so renaming it to "W2" gives
                        // "A+W2".
                        varOffset--;
                        result.Remove(varOffset, varName.Length);
                        result.Insert(varOffset, newVarName);
                    }
                }
                return result.ToString();
            }
            catch
            {
                return expression;
            }
        }

        /// <summary>
        /// Defines ModelType, with six string fields, and its list type "ModelType[]". It then
        /// defines AssemblyType with one ModelType field per selected model and creates the
        /// Assembly variable holding each model's value. It also adds AssemblyPath as a string
        /// holding the qualified assembly path.
        /// </summary>
        private CompilerResult AddAssemblyStructuredType()
        {
            CompilerResult ret = CompilerResult.Ok();
            var data = Main.Data;

            var fieldNames = new List<string>();
            var fieldTypes = new List<string>();
            var fieldDescs = new List<string>();
            var fieldValues = new List<FMValue>();
            // Field names, types and descriptions are appended in matching order. The lists are
            // cleared and reused below for the assembly fields.
            fieldNames.Add(Model_Field_Name);
            fieldTypes.Add(RuleUtil.GetRDType(InputField.EFieldDataType.@string));
            fieldDescs.Add(Model_Field_Name_Desc);
            fieldNames.Add(Model_Field_File);
            fieldTypes.Add(RuleUtil.GetRDType(InputField.EFieldDataType.@string));
            fieldDescs.Add(Model_Field_File_Desc);
            fieldNames.Add(Model_Field_Key);
            fieldTypes.Add(RuleUtil.GetRDType(InputField.EFieldDataType.@string));
            fieldDescs.Add(Model_Field_Key_Desc);
            fieldNames.Add(Model_Field_DocNum);
            fieldTypes.Add(RuleUtil.GetRDType(InputField.EFieldDataType.@string));
            fieldDescs.Add(Model_Field_DocNum_Desc);
            fieldNames.Add(Model_Field_DocRev);
            fieldTypes.Add(RuleUtil.GetRDType(InputField.EFieldDataType.@string));
            fieldDescs.Add(Model_Field_DocRev_Desc);
            fieldNames.Add(Model_Field_DocPrj);
            fieldTypes.Add(RuleUtil.GetRDType(InputField.EFieldDataType.@string));
            fieldDescs.Add(Model_Field_DocPrj_Desc);

            _XR.AddStructType(Type_Model, fieldNames.ToArray(), fieldTypes.ToArray(), fieldDescs.ToArray());
            // GETSELECTEDMODELS, GETMODELS, GETCHILDMODELS and GETLOOPVALUES all build their lists
            // using this list type name.
            _XR.AddListType("ModelType[]", Type_Model);

            var models = data.SelectedModels();

            fieldNames.Clear();
            fieldTypes.Clear();
            fieldDescs.Clear();
            fieldValues.Clear();
            // Each selected model becomes one Assembly field. Its value is built from the model's
            // name, file, ref key and document data at compile time.
            models.ForEach(mdl =>
            {
                // Writes the generated name back into the ModelInfo. CompileForCurrentModel and
                // later compiles then use the same FieldRef: a model named "Bracket 1" keeps
                // whatever Variabilize produced for it.
                if (string.IsNullOrEmpty(mdl.FieldRef)) mdl.FieldRef = RuleUtil.Variabilize(mdl.Name);
                fieldNames.Add(mdl.FieldRef);
                fieldTypes.Add(Type_Model);
                fieldDescs.Add(mdl.Notes);
                fieldValues.Add(CreateValueForModel(mdl));
            });

            // AssemblyType is registered first, and then the variable is created with the names
            // and values collected in the same order.
            _XR.AddStructType(Type_Assembly, fieldNames.ToArray(), fieldTypes.ToArray(), fieldDescs.ToArray());
            _XR.AddStructTypeAndVar(Var_Assembly, Type_Assembly, fieldNames, fieldValues, Group_Assembly);
            // The path is stored as a value at compile time, so it does not follow later changes
            // to Main.AsmPath until the next compile.
            _XR.AddVar(Var_AssemblyPath, RuleUtil.GetRDType(InputField.EFieldDataType.@string), PathUtil.QualifyPath(Main.AsmPath), Var_AssemblyPath_Desc, Group_Assembly);

            return ret;
        }

        /// <summary>
        /// Builds InputType from the visible input fields in InputsOrdered order, leaving out
        /// suppressed fields. A field with an unknown data type is reported and skipped. A field
        /// whose name variabilizes to empty is reported and stops the build before the type is
        /// registered. Fields with fixed values get an enum-like extended type. The description is
        /// the label plus the unit, for example "Width [mm]" when Main.UOML is "mm".
        /// </summary>
        private CompilerResult AddInputStructuredType()
        {
            CompilerResult ret = CompilerResult.Ok();
            var data = Main.Data;

            var fieldNames = new List<string>();
            var fieldTypes = new List<string>();
            var fieldDescs = new List<string>();
            var fieldValues = new List<string>();

            foreach (InputField fld in data.InputsOrdered())
            {
                // Suppressed fields are left out of the structure entirely, so expressions cannot
                // reference them.
                if (fld.Suppressed) continue;

                string RDType = RuleUtil.GetRDType(fld.DataType);
                if (string.IsNullOrEmpty(RDType))
                {
                    // The error is recorded and the loop continues, so every bad field is reported
                    // in one pass.
                    ret.AddError(this.lng_input_fields, string.Format(this.lng_input_missingtype, fld.Name), fld.LinkID());
                    continue;
                }

                string VarName = RuleUtil.Variabilize(fld.Name);
                if (string.IsNullOrEmpty(VarName))
                {
                    // Returns at once with the error, so InputType and the Input variable are not
                    // registered at all in this case.
                    ret.AddError(this.lng_input_fields, this.lng_input_emptyname, fld.LinkID());
                    return ret;
                }

                string TypeName = RDType;
                // A field with a value list gets its own type, named after its variable plus
                // "Type", for example "ColorType". Its allowed values, prompts and tags come from
                // the field.
                if (fld.Values.Count > 0)
                {
                    string ExtTypeName = VarName + "Type";
                    // The extended type is built on the field's base type, so its values are still
                    // compared as that base type.
                    FMType ExtType = _XR.AddExtendedTypeForEnum(ExtTypeName, RDType);
                    if (ExtType == null)
                    {
                        ret.AddError(this.lng_input_fields, string.Format(this.lng_input_exttype, fld.Name), fld.LinkID());
                        continue;
                    }
                    // Each value, prompt and tag set is stored as a constant expression in the
                    // order of fld.Values.
                    FMTypeValues TypeValues = new FMTypeValues();
                    foreach (FieldValue FldValue in fld.Values)
                    {
                        TypeValues.AddValue(SFMExp.NewConstant(FldValue.Value.ToString()), SFMExp.NewConstant(FldValue.Prompt.ToString()), SFMExp.NewConstant(FldValue.Tags));
                    }
                    ExtType.SetTypeValues(TypeValues);
                    TypeName = ExtTypeName;
                }

                // Only length and angle fields get a unit suffix; all other unit types keep the
                // plain label.
                string FieldName = fld.Label;
                switch (fld.UomType)
                {
                    case InputField.EFieldUomType.length:
                        FieldName += " [" + Main.UOML + "]";
                        break;
                    case InputField.EFieldUomType.angle:
                        FieldName += " [" + Main.UOMA + "]";
                        break;
                }

                // Every field starts with a null value. Form values are written in later by the
                // compute methods and SetCommittedInputValues.
                string fieldValue = null;

                fieldNames.Add(VarName);
                fieldTypes.Add(TypeName);
                fieldDescs.Add(FieldName);
                fieldValues.Add(fieldValue);
            }

            // The names, types, descriptions and values arrays are parallel, one entry per field
            // that was kept.
            _XR.AddStructTypeAndVar(Var_Input, Type_Input, fieldNames.ToArray(), fieldTypes.ToArray(), fieldDescs.ToArray(), fieldValues.ToArray(), Group_Input, true);
            return ret;
        }

        /// <summary>
        /// Refreshes the value list of every field that is not suppressed from its configured
        /// source. Each failing field adds its errors under a title such as "Input fields (Color)"
        /// and the loop goes on. The result fails when any field failed.
        /// </summary>
        private CompilerResult UpdateInputValues()
        {
            CompilerResult ret = CompilerResult.Ok();
            var data = Main.Data;

            // This walks data.Inputs rather than InputsOrdered, so value sources are refreshed in
            // the stored order.
            foreach (InputField fld in data.Inputs)
            {
                if (fld.Suppressed) continue;

                var cRes = UpdateInputValues(fld);
                if (cRes.Failed) ret.AddErrors(
                    this.lng_input_fields + " (" + fld.Name + ")",
                    cRes.Errors,
                    fld.LinkID(), true);
            }
            return ret;
        }

        /// <summary>
        /// Declares each global rule as a rule variable named by Variabilize(rule.Name) and typed
        /// by the rule's data type, in the Global Rules group. Its value is produced on request
        /// through RuleRequest. A rule with an unknown data type is reported and skipped. Truth
        /// tables also declare one boolean variable per input row.
        /// </summary>
        private CompilerResult AddGlobalRules()
        {
            CompilerResult ret = CompilerResult.Ok();
            var data = Main.Data;

            foreach (RuleItem rule in data.Rules)
            {
                // A rule name variabilizes to the variable name that expressions use, while
                // GetRuleByName in _XR_RuleRequest looks rules up by the name the runtime
                // requests.
                string typedName = RuleUtil.Variabilize(rule.Name);
                string RDTypeName = RuleUtil.GetRDType(rule.DataType);
                if (string.IsNullOrEmpty(RDTypeName))
                {
                    ret.AddError(this.lng_global_rules, string.Format(this.lng_globalrule_missingtype, rule.Name), rule.LinkID());
                    continue;
                }

                string desc = data.GlobalRuleAutoDescription(rule.Name);

                // The six known rule kinds are all declared the same way; only the truth table
                // adds more variables.
                switch (rule.RuleType)
                {
                    case RuleItem.ERuleType.varbinding:
                        _XR.AddRuleVar(typedName, RDTypeName, desc, Group_GlobalRules);
                        break;
                    case RuleItem.ERuleType.propbinding:
                        _XR.AddRuleVar(typedName, RDTypeName, desc, Group_GlobalRules);
                        break;
                    case RuleItem.ERuleType.expression:
                        _XR.AddRuleVar(typedName, RDTypeName, desc, Group_GlobalRules);
                        break;
                    case RuleItem.ERuleType.condtable:
                        _XR.AddRuleVar(typedName, RDTypeName, desc, Group_GlobalRules);
                        break;
                    // Input row variables take the row's own Name, not a variabilized one.
                    // ExecuteTruthtableRule sets them to each row's result so other expressions
                    // can read them.
                    case RuleItem.ERuleType.truthtable:
                        _XR.AddRuleVar(typedName, RDTypeName, desc, Group_GlobalRules);
                        foreach (ConditionRow cnd in rule.ConditionsByType(ConditionRow.ECondRowType.inrow))
                        {
                            _XR.AddVar(cnd.Name, RuleUtil.GetRDType(InputField.EFieldDataType.boolean), null, cnd.Description(), Group_TruthTableRows);
                        }
                        break;
                    case RuleItem.ERuleType.renamerule:
                        _XR.AddRuleVar(typedName, RDTypeName, desc, Group_GlobalRules);
                        break;
                    // A rule kind not listed here is not declared, so expressions cannot reference
                    // it, and no error is reported.
                    default:
                        break;
                }
            }
            return ret;
        }

        /// <summary>
        /// Declares Me with the given type and no value. A null or empty type does nothing and
        /// returns Ok.
        /// </summary>
        private CompilerResult AddMeVar(string meType, string meDesc)
        {
            CompilerResult ret = CompilerResult.Ok();
            if (string.IsNullOrEmpty(meType)) return ret;

            _XR.AddMeVar(meType, null, meDesc, "");
            return ret;
        }

        /// <summary>
        /// Rebinds Me to the named runtime variable. An exception becomes an error result. The form
        /// passes call this after every direct write to Input so that Me reflects the new values.
        /// </summary>
        private CompilerResult UpdateMeVar(string VarName)
        {
            CompilerResult ret = CompilerResult.Ok();
            try
            {
                this._XR.SetMeVar(VarName);
            }
            catch (Exception e)
            {
                ret.AddError("UpdateMeVar", e.Message, null);
            }
            return ret;
        }

        /// <summary>
        /// Dispatches on where a field's allowed values come from. Tabular values are stored with
        /// the field and need no refresh. Expression and external sources are loaded again. Any
        /// other source kind fails, and an exception is turned into a failed result linked to the
        /// field.
        /// </summary>
        private CompilerResult UpdateInputValues(InputField input)
        {
            try
            {
                switch (input.SourceType)
                {
                    // Tabular values are edited directly in the field, so nothing is recomputed.
                    case InputField.EValueSourceType.tabular:
                        return CompilerResult.Ok();

                    case InputField.EValueSourceType.expression:
                        return UpdateInputValues_Expression(input);

                    case InputField.EValueSourceType.external:
                        return UpdateInputValues_External(input);
                }
                // Reached only when no case returned, that is, for a source kind not listed.
                return CompilerResult.Fail("UpdateInputValue", "Unknown value source type " + input.SourceType.ToString(), input.LinkID());
            }
            catch (Exception e)
            {
                return CompilerResult.Fail("UpdateInputValue", e, input.LinkID());
            }
        }

        /// <summary>
        /// Evaluates the field's values expression with no expected type and replaces the field's
        /// value list with the result. An empty expression leaves the current values alone. An
        /// empty list clears them. A list of simple values is imported as strings, so [1, 2, 3]
        /// becomes "1", "2", "3". Errors, a null result, a non-list, or a list of structures or
        /// other complex values fail.
        /// </summary>
        private CompilerResult UpdateInputValues_Expression(InputField input)
        {
            // No expression means the existing list is kept as it is, not cleared.
            if (string.IsNullOrEmpty(input.ExpressionValues))
            {
                return CompilerResult.Ok();
            }

            string outErrors;
            var outSVal = Main.Compiler.Runtime.EvalExpression(input.ExpressionValues, null, out outErrors);

            if (!string.IsNullOrEmpty(outErrors)) return CompilerResult.Fail("UpdateInputValue", outErrors, input.LinkID());
            if (outSVal == null) return CompilerResult.Fail("UpdateInputValue", this.lng_expr_src_invalid, input.LinkID());
            if (!outSVal.IsListType) return CompilerResult.Fail("UpdateInputValue", this.lng_expr_src_notlist, input.LinkID());

            // The empty check runs before the element check, so an empty list always clears the
            // values.
            if (outSVal.IsEmpty)
            {
                input.Values.Clear();
                return CompilerResult.Ok();
            }

            // Only lists of base values are imported; structures and nested lists fall through to
            // the failure below.
            if (outSVal.List.IsListOfBases())
            {
                input.ValuesImportFromList(outSVal.List.ToStringArray);
                return CompilerResult.Ok();
            }

            return CompilerResult.Fail("UpdateInputValue", "Values not of simple array type are unsupported yet.", input.LinkID());
        }

        /// <summary>
        /// Loads a field's values from a database query, an Excel range or a delimited data file,
        /// and imports the table into the field. Excel and data files are resolved through
        /// Main.ResolveFile and fail with the configured name when they cannot be resolved. For the
        /// database, the table is imported with the header flag false; the other two use the
        /// field's own header setting.
        /// </summary>
        private CompilerResult UpdateInputValues_External(InputField input)
        {
            switch (input.ExternalSource)
            {
                case InputField.EExternalSourceType.database:
                    {
                        // The stored connection string goes through CryptUtility.SmartAutoDecrypt
                        // before use, so either its stored form or its plain form is accepted as
                        // the code expects.
                        var RealConnStr = CryptUtility.SmartAutoDecrypt(input.ExternalDbConnString);
                        var RealQuery = input.ExternalDbQuery;
                        var content = Main.Compiler.Runtime.GetDatabaseTable(RealConnStr, RealQuery);

                        // Passing false means the first row of the query result is imported as
                        // data, not as a header.
                        input.ValuesImportFromTable(content, false);
                        return CompilerResult.Ok();
                    }
                case InputField.EExternalSourceType.excel:
                    {
                        // A relative or resource name is resolved first; a null result means the
                        // file could not be found.
                        string Xls = Main.ResolveFile(input.ExternalExcelFile);
                        if (Xls == null)
                        {
                            return CompilerResult.Fail("UpdateInputValue", "External Excel file not found: " + input.ExternalExcelFile, input.LinkID());
                        }
                        var rangeExp = input.ExternalExcelRange;
                        var img = input.ExternalExcelHasHeader;
                        var content = Main.Compiler.Runtime.GetExcelTable(Xls, rangeExp);

                        input.ValuesImportFromTable(content, img);
                        return CompilerResult.Ok();
                    }
                case InputField.EExternalSourceType.datafile:
                    {
                        string Dat = Main.ResolveFile(input.ExternalDataFile);
                        if (Dat == null)
                        {
                            return CompilerResult.Fail("UpdateInputValue", "External Datafile not found: " + input.ExternalDataFile, input.LinkID());
                        }
                        // The configured separator setting is turned into the actual separator
                        // character before the file is read.
                        var sepChar = DataModelExt.GetDatafileSeparator(input.ExternalDataFileSep);
                        var img = input.ExternalDataFileHasHeader;
                        var content = Main.Compiler.Runtime.GetDatafileTable(Dat, sepChar);

                        input.ValuesImportFromTable(content, img);
                        return CompilerResult.Ok();
                    }
            }
            return CompilerResult.Fail("UpdateInputValue", "Unknown value external source type " + input.ExternalSource.ToString(), input.LinkID());
        }

        /// <summary>
        /// Writes values into an existing structure variable in the run environment. When the
        /// variable has no value yet, an empty value of its declared type is created and added. The
        /// variable must be a structure. Only the structure's own fields are visited, so hashtable
        /// keys that do not match a field name are ignored. Each match is copied in with conversion
        /// through SemEnv, and the key comparison follows the hashtable's own comparer.
        /// </summary>
        private CompilerResult AddStructuredVar(string varName, Hashtable fieldValues)
        {
            // The run-time value is tried first; the declaration is consulted only when no value
            // exists yet.
            FMValue structValue = _XR.RunEnv.GetVar(varName);
            if (structValue == null)
            {
                FMVar fmVar = _XR.SemEnv.LookupVar(varName);
                if (fmVar == null) return CompilerResult.Fail("AddStructuredVar", string.Format(this.lng_var_undefined, varName), null);

                // The new value is created from the type name of the declared variable, so its
                // fields are those of, for example, InputType.
                structValue = _XR.SemEnv.GetEmptyFMValue(fmVar.TypeName());
                if (fmVar == null) return CompilerResult.Fail("AddStructuredVar", string.Format(this.lng_var_cant_create, varName), null);
                _XR.RunEnv.AddVar(varName, structValue);
            }

            // A variable declared with a non-structure type is refused here, after a value may
            // already have been added to the run environment.
            if (!structValue.IsStructureType) return CompilerResult.Fail("AddStructuredVar", string.Format(this.lng_var_not_struct, varName), null);

            // Visiting the structure's field list rather than the hashtable means extra keys never
            // add fields.
            foreach (string fieldName in structValue.Structure.FieldNameList)
            {
                if (fieldValues.ContainsKey(fieldName))
                {
                    object fieldValue = fieldValues[fieldName];
                    if (structValue.Structure.get_Contains(fieldName))
                    {
                        ResultItem RI = ResultItem.Ok();
                        structValue.Structure[fieldName].CopyFrom(FMValue.FromDotNetObject(fieldValue), _XR.SemEnv, ref RI);
                    }
                    else
                    {
                        structValue.Structure.SetField(fieldName, FMValue.FromDotNetObject(fieldValue));
                    }
                }
            }
            return CompilerResult.Ok();
        }

        /// <summary>
        /// Single-field version of AddStructuredVar used by the form passes. It creates the value
        /// when needed, requires a structure, and converts the string into the field's type through
        /// CopyFrom, or sets a new field when the name is not present. Its error titles say
        /// "AddStructuredVar".
        /// </summary>
        private CompilerResult UpdateStructuredVar(string varName, string field, string valObj)
        {
            FMValue structValue = _XR.RunEnv.GetVar(varName);
            if (structValue == null)
            {
                FMVar fmVar = _XR.SemEnv.LookupVar(varName);
                if (fmVar == null) return CompilerResult.Fail("AddStructuredVar", string.Format(this.lng_var_undefined, varName), null);

                structValue = _XR.SemEnv.GetEmptyFMValue(fmVar.TypeName());
                if (fmVar == null) return CompilerResult.Fail("AddStructuredVar", string.Format(this.lng_var_cant_create, varName), null);
                _XR.RunEnv.AddVar(varName, structValue);
            }

            if (!structValue.IsStructureType) return CompilerResult.Fail("AddStructuredVar", string.Format(this.lng_var_not_struct, varName), null);

            if (structValue.Structure.get_Contains(field))
            {
                ResultItem RI = ResultItem.Ok();
                structValue.Structure[field].CopyFrom(FMValue.FromDotNetObject(valObj), _XR.SemEnv, ref RI);
            }
            else
            {
                structValue.Structure.SetField(field, FMValue.FromDotNetObject(valObj));
            }
            return CompilerResult.Ok();
        }

        /// <summary>
        /// Builds a ModelType value from the ModelInfo's name, file, ref key and document fields.
        /// </summary>
        private FMValue CreateValueForModel(ModelInfo mdl)
        {
            return CreateValueForModel(
                 mdl.Name,
                 mdl.File,
                 mdl.Refkey,
                 mdl.DocNum,
                 mdl.DocRev,
                 mdl.DocPrj);
        }

        /// <summary>
        /// Creates an empty ModelType and sets all six fields as strings. A null argument is passed
        /// on to FMValue.NewString as it is.
        /// </summary>
        private FMValue CreateValueForModel(string name, string file, string refkey, string docNum, string docRev, string docPrj)
        {
            FMValue MdlValue = _XR.CreateEmptyValue(Type_Model);
            MdlValue.Structure.SetField(Model_Field_Name, FMValue.NewString(name));
            MdlValue.Structure.SetField(Model_Field_File, FMValue.NewString(file));
            MdlValue.Structure.SetField(Model_Field_Key, FMValue.NewString(refkey));
            MdlValue.Structure.SetField(Model_Field_DocNum, FMValue.NewString(docNum));
            MdlValue.Structure.SetField(Model_Field_DocRev, FMValue.NewString(docRev));
            MdlValue.Structure.SetField(Model_Field_DocPrj, FMValue.NewString(docPrj));
            return MdlValue;
        }

        /// <summary>
        /// Builds a ModelType value with every field set to an empty string and then calls Clear on
        /// it. GETLASTSELECTED, GETLASTPLACED and GETLOOPVALUES fall back to this when there is no
        /// model to return.
        /// </summary>
        private FMValue CreateEmptyValueForModel()
        {
            FMValue MdlValue = _XR.CreateEmptyValue(Type_Model);
            MdlValue.Structure.SetField(Model_Field_Name, FMValue.NewString(string.Empty));
            MdlValue.Structure.SetField(Model_Field_File, FMValue.NewString(string.Empty));
            MdlValue.Structure.SetField(Model_Field_Key, FMValue.NewString(string.Empty));
            MdlValue.Structure.SetField(Model_Field_DocNum, FMValue.EmptyString());
            MdlValue.Structure.SetField(Model_Field_DocRev, FMValue.EmptyString());
            MdlValue.Structure.SetField(Model_Field_DocPrj, FMValue.EmptyString());
            // Clear runs after the fields are set, so the returned value is what Clear leaves, not
            // six filled fields.
            MdlValue.Clear();
            return MdlValue;
        }

        /// <summary>
        /// Recognises a model value either by its type name or, for other structures, by the
        /// presence of a Key field. A structure of any type that has a Key field therefore counts
        /// as a model. Null and non-structure values return false.
        /// </summary>
        public static bool IsModelTypeStructure(FMValue value)
        {
            if (value == null) return false;
            if (!value.IsStructureType) return false;
            if (value.TypeName == Type_Model) return true;
            // This lets model values built under a different type name still be accepted by
            // GETPROP and the other model functions.
            if (value.Structure.HasFields(new string[] { Model_Field_Key })) return true;
            return false;
        }

        /// <summary>
        /// Null or empty, as reported by the value itself, both count as missing. GETLASTPLACED
        /// uses this to tell whether its optional argument was given.
        /// </summary>
        public static bool IsNullOrEmptyValue(FMValue value)
        {
            if (value == null) return true;
            if (value.IsEmpty) return true;
            return false;
        }

        /// <summary>
        /// Each getter returns an empty string for anything IsModelTypeStructure rejects, including
        /// null. Otherwise it returns that field as a string.
        /// </summary>
        public static string GetModelName(FMValue model)
        {
            if (!IsModelTypeStructure(model)) return string.Empty;
            return model.Structure.get_FieldValueAsString(Model_Field_Name);
        }

        public static string GetModelFile(FMValue model)
        {
            if (!IsModelTypeStructure(model)) return string.Empty;
            return model.Structure.get_FieldValueAsString(Model_Field_File);
        }

        public static string GetModelRefKey(FMValue model)
        {
            if (!IsModelTypeStructure(model)) return string.Empty;
            return model.Structure.get_FieldValueAsString(Model_Field_Key);
        }

        public static string GetModelDocNum(FMValue model)
        {
            if (!IsModelTypeStructure(model)) return string.Empty;
            return model.Structure.get_FieldValueAsString(Model_Field_DocNum);
        }

        public static string GetModelDocRev(FMValue model)
        {
            if (!IsModelTypeStructure(model)) return string.Empty;
            return model.Structure.get_FieldValueAsString(Model_Field_DocRev);
        }

        public static string GetModelDocPrj(FMValue model)
        {
            if (!IsModelTypeStructure(model)) return string.Empty;
            return model.Structure.get_FieldValueAsString(Model_Field_DocPrj);
        }

        /// <summary>
        /// Answers the runtime's request for a rule's value by finding the rule by name and running
        /// it through ExecuteRule. A missing rule, or a null value, is reported through OutErrors.
        /// When no error text came back, a generic "Unknown error" message naming the rule is used.
        /// </summary>
        private void _XR_RuleRequest(object sender, RuleRequestEventArgs e)
        {
            string ruleName = e.RuleName;
            RuleItem rule = Main.Data.GetRuleByName(ruleName);
            if (rule == null)
            {
                e.OutErrors = string.Format(this.lng_missing_rule, ruleName);
                return;
            }
            string errors;
            var value = ExecuteRule(rule, out errors);
            // A rule can return null with no error, for example a non-string truth table with no
            // matching column, so a generic message is supplied for that case.
            if (value == null)
            {
                if (string.IsNullOrEmpty(errors)) errors = string.Format(this.lng_unknown_rule_err, ruleName);
                e.OutErrors = errors;
                return;
            }
            e.OutValue = value;
        }

        /// <summary>
        /// Implements the model and context functions that expressions call. The name is matched
        /// case-insensitively. Arguments are read by position and cast directly, so a missing or
        /// mistyped argument throws. Failures are raised as exceptions rather than error strings.
        /// Model arguments are identified by their Key field, which the SolidEdge helpers receive
        /// as the model reference together with Main.KeyContext.
        /// </summary>
        private void _XR_FuncRequest(object sender, FuncRequestEventArgs e)
        {
            FMValue mdl;
            // Upper-casing makes "GetVar", "getvar" and "GETVAR" the same function.
            switch (e.FuncName.ToUpperInvariant())
            {
                case "GETVAR":
                    {
                        // Unlike the other model functions, GETVAR reads the Key field through the
                        // indexer without calling IsModelTypeStructure first.
                        mdl = (FMValue)e.Args[0];
                        string varName = (String)e.Args[1];
                        string refkey = mdl.Structure[Model_Field_Key].ToString();
                        string outErrors;
                        double val = SolidEdgeActions.GetVariableValue(Main.KeyContext, refkey, varName, out outErrors);
                        if (!string.IsNullOrEmpty(outErrors))
                        {
                            throw new ApplicationException(outErrors);
                        }
                        e.ReturnValue = val;
                    }
                    break;

                case "GETPROP":
                    {
                        mdl = (FMValue)e.Args[0];
                        string varName = (String)e.Args[1];
                        string refkey = GetModelRefKey(mdl);
                        string outErrors;
                        string val = SolidEdgeActions.GetPropertyValue(Main.KeyContext, refkey, varName, out outErrors);
                        if (!string.IsNullOrEmpty(outErrors))
                        {
                            throw new ApplicationException(outErrors);
                        }
                        e.ReturnValue = val;
                    }
                    break;

                // The measurement and material cases pass the helper's value through as it is;
                // their outErrors text is not turned into an exception the way GETVAR and GETPROP
                // do.
                case "GETMATERIAL":
                    {
                        mdl = (FMValue)e.Args[0];
                        string refkey = GetModelRefKey(mdl);
                        string outErrors;
                        string val = SolidEdgeActions.GetMaterialName(Main.KeyContext, refkey, out outErrors);
                        e.ReturnValue = val;
                    }
                    break;

                case "GETMASS":
                    {
                        mdl = (FMValue)e.Args[0];
                        string refkey = GetModelRefKey(mdl);
                        string outErrors;
                        double val = SolidEdgeActions.GetMass(Main.KeyContext, refkey, out outErrors);
                        e.ReturnValue = val;
                    }
                    break;

                case "GETVOLUME":
                    {
                        mdl = (FMValue)e.Args[0];
                        string refkey = GetModelRefKey(mdl);
                        string outErrors;
                        double val = SolidEdgeActions.GetVolume(Main.KeyContext, refkey, out outErrors);
                        e.ReturnValue = val;
                    }
                    break;

                case "GETAREA":
                    {
                        mdl = (FMValue)e.Args[0];
                        string refkey = GetModelRefKey(mdl);
                        string outErrors;
                        double val = SolidEdgeActions.GetArea(Main.KeyContext, refkey, out outErrors);
                        e.ReturnValue = val;
                    }
                    break;

                case "GETORIGIN":
                    {
                        mdl = (FMValue)e.Args[0];
                        string refkey = GetModelRefKey(mdl);
                        string outErrors;
                        double[] val = SolidEdgeActions.GetOrigin(Main.KeyContext, refkey, out outErrors);
                        e.ReturnValue = val;
                    }
                    break;

                case "GETBBOXSIZEX":
                    {
                        mdl = (FMValue)e.Args[0];
                        string refkey = GetModelRefKey(mdl);
                        string outErrors;
                        double val = SolidEdgeActions.GetBBoxSizeX(Main.KeyContext, refkey, out outErrors);
                        e.ReturnValue = val;
                    }
                    break;

                case "GETBBOXSIZEY":
                    {
                        mdl = (FMValue)e.Args[0];
                        string refkey = GetModelRefKey(mdl);
                        string outErrors;
                        double val = SolidEdgeActions.GetBBoxSizeY(Main.KeyContext, refkey, out outErrors);
                        e.ReturnValue = val;
                    }
                    break;

                case "GETBBOXSIZEZ":
                    {
                        mdl = (FMValue)e.Args[0];
                        string refkey = GetModelRefKey(mdl);
                        string outErrors;
                        double val = SolidEdgeActions.GetBBoxSizeZ(Main.KeyContext, refkey, out outErrors);
                        e.ReturnValue = val;
                    }
                    break;

                // Counts the models currently selected in the assembly document, not the models
                // chosen for the configurator.
                case "GETSELECTEDCOUNT":
                    {
                        int count = SolidEdgeUtil.GetBase64RefKeysFromSelectedModels(Main.AsmDoc).Count();
                        e.ReturnValue = count;
                    }
                    break;

                // Builds a "ModelType[]" list with one model value per selected occurrence, in the
                // order the selection keys are returned.
                case "GETSELECTEDMODELS":
                    {
                        var keys = SolidEdgeUtil.GetBase64RefKeysFromSelectedModels(Main.AsmDoc);
                        var list = FMValue.EmptyListValue("ModelType[]", Type_Model);
                        foreach (string base64key in keys)
                        {
                            var occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, base64key);
                            var modInfo = ModelInfoUtil.CreateModelInfoFromOccurrence(base64key, occ);
                            FMValue modval = CreateValueForModel(modInfo);
                            list.List.Add(modval);
                        }
                        e.ReturnValue = list;
                    }
                    break;

                // Returns the model of the last selection key, or the cleared empty model when
                // nothing is selected.
                case "GETLASTSELECTED":
                    {
                        var keys = SolidEdgeUtil.GetBase64RefKeysFromSelectedModels(Main.AsmDoc);
                        var val = CreateEmptyValueForModel();
                        if (keys.Count() > 0)
                        {
                            string base64key = keys.Last();
                            var occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, base64key);
                            var modInfo = ModelInfoUtil.CreateModelInfoFromOccurrence(base64key, occ);
                            val = CreateValueForModel(modInfo);
                        }

                        e.ReturnValue = val;
                    }
                    break;

                // Looks for a model in this order: the runner's last placed model key; otherwise
                // the model passed as the first argument, which must be a model structure;
                // otherwise the assembly's last child occurrence; and finally the cleared empty
                // model. The first argument is read in every case, so callers must always pass
                // one, even if it is empty.
                case "GETLASTPLACED":
                    {
                        var fmModel = (FMValue)e.Args[0];

                        var res = CreateEmptyValueForModel();
                        // A missing RunnerContext counts the same as having no last placed key.
                        string base64key = Main.RunnerContext?.LastPlacedModelKey;
                        if (string.IsNullOrEmpty(base64key))
                        {
                            if (!IsNullOrEmptyValue(fmModel)) // if alternative was provided
                            {
                                if (!IsModelTypeStructure(fmModel)) // then it must be of correct type
                                {
                                    throw new ArgumentException("GetLastPlaced: Optional parameter must be of ModelType structure.");
                                }
                                e.ReturnValue = fmModel; // return fallback
                                break;
                            }

                            // otherwise take the last child occurrence of the assembly
                            var occs = SolidEdgeUtil.GetChildrenOccList(Main.AsmDoc);
                            // An assembly with no children leaves res as the cleared empty model.
                            if (occs.Count > 0)
                            {
                                var modInfo = ModelInfoUtil.CreateModelInfoFromOccurrence(occs.Last(), null);
                                res = CreateValueForModel(modInfo);
                            }
                        }
                        else
                        {
                            var occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, base64key);
                            var modInfo = ModelInfoUtil.CreateModelInfoFromOccurrence(base64key, occ);
                            res = CreateValueForModel(modInfo);
                        }
                        e.ReturnValue = res;
                    }
                    break;

                // Lists the direct children of the top-level assembly, or of the assembly that an
                // optional model argument refers to. The argument's document must be an assembly,
                // otherwise an ArgumentException is thrown. A non-model first argument falls back
                // to the top-level assembly.
                case "GETCHILDMODELS":
                    {
                        var _mdl = (FMValue)e.Args[0];

                        var list = FMValue.EmptyListValue("ModelType[]", Type_Model);
                        var subDoc = Main.AsmDoc;
                        // Any value that passes IsModelTypeStructure selects a sub-assembly;
                        // anything else, including an empty value, keeps Main.AsmDoc.
                        if (IsModelTypeStructure(_mdl))
                        {
                            var doc = SolidEdgeUtil.GetDocumentFromBase64Key(Main.KeyContext, GetModelRefKey(_mdl), "");
                            if (!SolidEdgeUtil.IsAssemblyDocument(doc))
                            {
                                throw new ArgumentException("ChildModels: Optional argument must be an assembly ModelType.");
                            }
                            subDoc = SolidEdgeUtil.AsAssemblyDocument(doc);
                        }

                        var occs = SolidEdgeUtil.GetChildrenOccList(subDoc);
                        foreach (var occ in occs)
                        {
                            var curModInfo = ModelInfoUtil.CreateModelInfoFromOccurrence(occ, null);
                            FMValue val = CreateValueForModel(curModInfo);
                            list.List.Add(val);
                        }
                        e.ReturnValue = list;
                    }
                    break;

                // Locates one occurrence by path in the top-level assembly and returns its model,
                // or throws "Model not found" with the path. The located sub-occurrence, when any,
                // is passed along to CreateModelInfoFromOccurrence.
                case "GETMODEL":
                    {
                        string path = (String)e.Args[0];
                        string filter = (String)e.Args[1];

                        SolidEdge.Assembly.Interop.SubOccurrence Subocc;
                        var occ = SolidEdgeUtil.LocateOccurrence(Main.AsmDoc, path, true, out Subocc);
                        if (occ == null)
                        {
                            throw new ApplicationException("Model not found: " + path);
                        }

                        var modInfo = ModelInfoUtil.CreateModelInfoFromOccurrence(occ, Subocc);
                        FMValue val = CreateValueForModel(modInfo);
                        e.ReturnValue = val;
                    }
                    break;

                // Resolves one or more paths into a list of models. The path is split on commas
                // and newlines, with empty pieces dropped, so "Frame,Bolt*" is two lookups. A
                // plain path with no filter must match exactly one occurrence. Wildcard paths, or
                // any path when a filter is given, go through LocateOccurrencies and add every
                // match.
                case "GETMODELS":
                    {
                        string path = (String)e.Args[0];
                        string filter = (String)e.Args[1];

                        string msgExp = path;
                        if (!string.IsNullOrEmpty(filter))
                        {
                            msgExp = path + " FILTER --> " + filter;
                        }

                        var list = FMValue.EmptyListValue("ModelType[]", Type_Model);

                        // A trailing comma or a blank line gives an empty piece, which is dropped
                        // rather than looked up.
                        var Paths = path.Split(new char[] { ',', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                        foreach (var curPath in Paths)
                        {
                            // The exact branch throws when the model info cannot be built, while
                            // the wildcard branch below silently skips such occurrences.
                            if (!SafeUtil.HasWillcards(curPath) && string.IsNullOrEmpty(filter))
                            {
                                SolidEdge.Assembly.Interop.SubOccurrence Subocc;
                                var occ = SolidEdgeUtil.LocateOccurrence(Main.AsmDoc, curPath, true, out Subocc);
                                if (occ == null)
                                {
                                    throw new ApplicationException("Model not found: " + msgExp);
                                }

                                var modInfo = ModelInfoUtil.CreateModelInfoFromOccurrence(occ, Subocc);
                                if (modInfo == null)
                                {
                                    throw new ApplicationException("Model not available: " + msgExp);
                                }

                                FMValue val = CreateValueForModel(modInfo);
                                list.List.Add(val);
                            }
                            else
                            {
                                // Any piece with no match aborts the whole call. The message uses
                                // the full path text and filter, not the single piece that failed.
                                var occs = SolidEdgeUtil.LocateOccurrencies(Main.AsmDoc, curPath, true, filter);
                                if (occs == null || occs.Count == 0)
                                {
                                    throw new ApplicationException("Model not found: " + msgExp);
                                }

                                foreach (var occ in occs)
                                {
                                    var modInfo = ModelInfoUtil.CreateModelInfoFromOccurrence(occ);
                                    if (modInfo != null)
                                    {
                                        FMValue val = CreateValueForModel(modInfo);
                                        list.List.Add(val);
                                    }
                                }
                            }
                        }
                        e.ReturnValue = list;
                    }
                    break;

                // Turns the current loop action's stored grid values into a typed list. The type
                // name argument picks how the grid is read: first column as strings, integers or
                // doubles; rows as vectors or table rows; structures; or models. An unrecognised
                // name is read as strings. The current runner action must be a code loop that has
                // stored values, otherwise InvalidOperationException is thrown.
                case "GETLOOPVALUES":
                    {
                        string itemType = (String)e.Args[0];
                        FormCodeLoop.EItemValueDataType typeKind = FormCodeLoop.EItemValueDataType.String;
                        // Names are compared lower-cased, so "Double[]" and "double[]" both select
                        // the vector kind.
                        switch(itemType.ToLowerInvariant())
                        {
                            case "string": break;
                            case "integer": typeKind = FormCodeLoop.EItemValueDataType.Integer; break;
                            case "double": typeKind = FormCodeLoop.EItemValueDataType.Double; break;
                            case "double[]": typeKind = FormCodeLoop.EItemValueDataType.Vector; break;
                            case "string[]": typeKind = FormCodeLoop.EItemValueDataType.Tablerow; break;
                            case "structure": typeKind = FormCodeLoop.EItemValueDataType.Structure; break;
                            case "modeltype": typeKind = FormCodeLoop.EItemValueDataType.Model; break;
                        }

                        // The values come from whatever action the runner is executing, so this
                        // function only works while a loop action is running.
                        ModelAction loopAction = Main.RunnerContext.CurrentAction;
                        if (loopAction == null) throw new InvalidOperationException("GetLoopValues: Loop action not found in this context.");
                        if (loopAction.Type != ModelAction.EActionType.codeloop) throw new InvalidOperationException("GetLoopValues: Current action is not a Loop action.");
                        if (!loopAction.Parameters.ContainsKey(CodeLoopAction.Param_Values)) throw new InvalidOperationException("GetLoopValues: Loop action does not have values defined.");

                        // build an empty list structure
                        FMValue fmValues = _XR.CreateEmptyValue(itemType.ToLowerInvariant() + "[]");
                        // The list type is built from the lower-cased type name plus "[]", for
                        // example "double[]". A name the runtime cannot turn into a list type
                        // throws here.
                        if (!fmValues.IsListType)
                        {
                            throw new InvalidCastException("GetLoopValues: Loop data not in list format.");
                        }

                        // The grid is stored as JSON in the action's values parameter and parsed
                        // on every call.
                        string sValue = loopAction.Parameters[CodeLoopAction.Param_Values];
                        CodeLoopGridValues val = CodeLoopGridValues.FromJson(sValue);

                        // and populate it according to the current type
                        switch (typeKind)
                        {
                            // The scalar kinds take only the first column of each row, so extra
                            // columns are ignored.
                            case FormCodeLoop.EItemValueDataType.String:
                                {
                                    fmValues.List.SetStringArray(val.FirstColumn<string>());
                                }
                                break;
                            case FormCodeLoop.EItemValueDataType.Integer:
                                {
                                    fmValues.List.SetIntegerArray(val.FirstColumn<int>());
                                }
                                break;
                            case FormCodeLoop.EItemValueDataType.Double:
                                {
                                    fmValues.List.SetDoubleArray(val.FirstColumn<double>());
                                }
                                break;
                            case FormCodeLoop.EItemValueDataType.Vector:
                                {
                                    fmValues.List.SetVectorArray(val.AsVectorList());
                                }
                                break;
                            case FormCodeLoop.EItemValueDataType.Tablerow:
                                {
                                    fmValues.List.SetTableArray(val.AsTableRowList());
                                }
                                break;
                            // Structure items are rebuilt as a list of the loop's own structure
                            // type, one per grid row. Fields are taken from ItemFields sorted by
                            // Position, and the name is RefEntity plus "_Type" as stored. An item
                            // field list that is missing or empty throws.
                            case FormCodeLoop.EItemValueDataType.Structure:
                                {
                                    string structTypeName = loopAction.RefEntity + "_Type";
                                    List<FieldType> allFields = DataModelExt.DeserializeStructureFields(loopAction.Parameters[CodeLoopAction.Param_ItemFields]);
                                    if (allFields == null || allFields.Count() == 0) throw new ArgumentException("Structure for loop item appear to not have any field defined.");
                                    List<string> FieldNames = allFields.OrderBy(f => f.Position).Select(f => f.Name).ToList();
                                    List<string> FieldTypes = allFields.OrderBy(f => f.Position).Select(f => f.DataType.ToString()).ToList();
                                    fmValues = FMValue.EmptyListValue(structTypeName + "[]", structTypeName);
                                    val.Rows.ForEach(row =>
                                    {
                                        FMValue rowValue = FMValue.NewStructure(structTypeName, FieldNames.ToArray(), FieldTypes.ToArray(), row);
                                        fmValues.List.Add(rowValue);
                                    });
                                }
                                break;
                            // Model rows fill only Name, File and Key, each from a grid column in
                            // that order. The document fields are left out, and
                            // IsModelTypeStructure still accepts these values through their
                            // ModelType type name.
                            case FormCodeLoop.EItemValueDataType.Model:
                                {
                                    fmValues = FMValue.EmptyListValue(ExpressCompiler.Type_Model + "[]", ExpressCompiler.Type_Model);
                                    string[] fNames = new string[] { "Name", ExpressCompiler.Model_Field_File, ExpressCompiler.Model_Field_Key };
                                    string[] fTypes = new string[] { "string", "string", "string" };
                                    val.Rows.ForEach(row =>
                                    {
                                        FMValue rowValue = FMValue.NewStructure(ExpressCompiler.Type_Model, fNames, fTypes, row);
                                        fmValues.List.Add(rowValue);
                                    });
                                }
                                break;
                        }

                        e.ReturnValue = fmValues;
                    }
                    break;

                // Resolves a resource or file name to a full path through Main.ResolveFile, and
                // throws when it cannot be resolved.
                case "GETRESOURCEFILE":
                    {
                        string resName = (string)e.Args[0];
                        string resFile = Main.ResolveFile(resName);
                        if (resFile == null) throw new ApplicationException("Cannot resolve file: " + resName);
                        e.ReturnValue = resFile;
                    }
                    break;

                // Returns true when the owner runs in worker mode.
                case "ISSUBCONFIG":
                    {
                        e.ReturnValue = Main.IsWorkerMode;
                    }
                    break;

                // Any other function name throws NotImplementedException, which reaches the
                // runtime as an exception.
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Runs after the runtime reports a changed value. It recomputes all global rules, shows a
        /// warning naming the first rule that failed, and then refreshes the variable watcher. Any
        /// exception is shown in a dialog instead of reaching the runtime.
        /// </summary>
        private void _XR_ValueChanged(object sender, ValueChangedEventArgs e)
        {
            try
            {
                string outErrors;
                if (!UpdateAllRules(out outErrors))
                {
                    UIUtil.ShowWarningDialog(Main, outErrors, this.lng_rule_warning);
                }
                UpdateVarWatcher();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// Clears cached rule values and then runs each rule in Main.Data.Rules order, storing
        /// every successful value with SetVar under the rule's name. The first error stops the pass
        /// and returns false, with the message prefixed, for example "Rule [Height]: …". Rules
        /// after the failing one keep their previous values.
        /// </summary>
        public bool UpdateAllRules(out string outErrors)
        {
            outErrors = "";
            // Clearing first means every rule referenced during the pass is recomputed through
            // RuleRequest rather than served from an earlier cache.
            _XR.ClearCachedRules();
            foreach (RuleItem rule in Main.Data.Rules)
            {
                // A rule that returns null without an error is still stored with SetVar.
                FMValue ruleValue = ExecuteRule(rule, out outErrors);
                try
                {
                    if (string.IsNullOrEmpty(outErrors))
                    {
                        _XR.SetVar(rule.Name, ruleValue);
                    }
                }
                catch (Exception exc)
                {
                    outErrors = exc.Message;
                }
                // outErrors may come from ExecuteRule or from SetVar's exception; either one ends
                // the loop.
                if (!string.IsNullOrEmpty(outErrors))
                {
                    outErrors = "Rule [" + rule.Name + "]: " + outErrors;
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Runs one rule inside a fresh scope on both the semantic and run environments, and
        /// dispatches on the rule kind. The scopes are left in finally, so they stay balanced on
        /// early returns and exceptions. An unknown kind returns null with a formatted error.
        /// </summary>
        private FMValue ExecuteRule(RuleItem rule, out string outErrors)
        {
            outErrors = null;
            try
            {
                // The Me rebinding done by the binding rules happens between these scope calls.
                _XR.SemEnv.EnterScope();
                _XR.RunEnv.EnterScope();

                switch (rule.RuleType)
                {
                    case RuleItem.ERuleType.expression:
                        return ExecuteExpressionRule(rule, out outErrors);
                    case RuleItem.ERuleType.condtable:
                        return ExecuteCondtableRule(rule, out outErrors);
                    case RuleItem.ERuleType.truthtable:
                        return ExecuteTruthtableRule(rule, out outErrors);
                    case RuleItem.ERuleType.varbinding:
                        return ExecuteVarbindingRule(rule, out outErrors);
                    case RuleItem.ERuleType.propbinding:
                        return ExecutePropbindingRule(rule, out outErrors);
                    case RuleItem.ERuleType.renamerule:
                        return ExecuteRenameRule(rule, out outErrors);

                    // A rule kind not handled here returns null with an error rather than
                    // throwing.
                    default:
                        outErrors = string.Format(this.lng_unknown_rule_type, rule.RuleType.ToString());
                        return null;
                }
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                _XR.SemEnv.LeaveScope();
                _XR.RunEnv.LeaveScope();
            }
        }

        /// <summary>
        /// Evaluates the rule's simple expression with the rule's data type as the expected result
        /// type. Conversion errors come back through outErrors.
        /// </summary>
        private FMValue ExecuteExpressionRule(RuleItem rule, out string outErrors)
        {
            string retType = RuleUtil.GetRDType(rule.DataType);
            return _XR.EvalExpression(rule.SimpleExp, retType, out outErrors);
        }

        /// <summary>
        /// Condition rows (type boolean, as the condition table panel makes them) are evaluated in
        /// order with an early exit. The first true OR row returns true, and the first false row
        /// with any other operator returns false. If no exit happens,
        /// the result is true only when at least one non-OR row was seen. For example, A (AND,
        /// true) then B (OR, false) gives true, and only OR rows that are all false give false. A
        /// table with no condition rows returns false.
        /// </summary>
        private FMValue ExecuteCondtableRule(RuleItem rule, out string outErrors)
        {
            outErrors = null;
            bool HasAnd = false;
            foreach (ConditionRow cond in rule.Conditions)
            {
                // Only boolean rows take part; rows of other types are skipped and do not count as
                // non-OR rows.
                if (cond.RowType != ConditionRow.ECondRowType.boolean) continue;
                // The operator is compared case-sensitively, so "or" is treated like any non-OR
                // operator.
                bool HasOr = cond.Operator == "OR";
                if (!HasOr) HasAnd = true;
                // An evaluation error returns null at once, so rows after it are not evaluated.
                bool cr = _XR.EvalAsBool(cond.Expression, out outErrors);
                if (!string.IsNullOrEmpty(outErrors)) return null;
                if (cr && cond.Operator == "OR") return FMValue.NewBoolean(true);
                if (!cr && cond.Operator != "OR") return FMValue.NewBoolean(false);
            }
            if (HasAnd) return FMValue.NewBoolean(true);
            return FMValue.NewBoolean(false);
        }

        /// <summary>
        /// Evaluates every input row to a boolean, in order, and publishes each result under the
        /// row's name. A column matches when each non-blank cell equals its row's result; blank
        /// cells are ignored. For a matching column, the output row's cell is evaluated as a
        /// constant of the rule's type. Non-string rules return the first match, and string rules
        /// join every match with commas.
        /// </summary>
        private FMValue ExecuteTruthtableRule(RuleItem rule, out string outErrors)
        {
            outErrors = null;
            int rColumns = rule.Columns;
            var rowResults = new List<bool>();

            // Input rows are those of type inrow; their order here matches the cell order read
            // below.
            var rows = rule.ConditionsByType(ConditionRow.ECondRowType.inrow);
            int nConds = rows.Count;
            foreach (ConditionRow cond in rows)
            {
                bool cr = _XR.EvalAsBool(cond.Expression, out outErrors);
                if (!string.IsNullOrEmpty(outErrors)) return null;
                rowResults.Add(cr);

                // Publishing the row result lets other expressions read a row such as IsLarge by
                // name. AddGlobalRules declared these variables as booleans.
                _XR.SetVar(cond.Name, cr);
            }

            // Only the first output row is used; any further output rows are ignored.
            ConditionRow retRow = rule.ConditionsByType(ConditionRow.ECondRowType.outrow).FirstOrDefault();
            if (retRow == null)
            {
                outErrors = string.Format(this.lng_truthtable_no_output, rule.Name);
                return null;
            }

            // Only string rules collect several answers; for example, matches in columns 0 and 2
            // with outputs "S1" and "S3" give "S1,S3".
            bool multivalue = rule.DataType == InputField.EFieldDataType.@string;
            List<string> multiret = new List<string>();

            // The number of columns comes from rule.Columns, not from the rows, so rows shorter
            // than that are treated as blank in the missing cells.
            for (int col = 0; col < rColumns; col++)
            {
                // flag starts false and only a non-blank matching cell sets it, so a column whose
                // cells are all blank never matches. For example, with A true and B false, cells
                // "true"/"false" match, cells "true"/"true" fail on B, and cells ""/"" do not
                // match.
                bool flag = false;
                for (int i = 0; i < nConds; i++)
                {
                    bool curResult = rowResults[i];
                    string expResult = "";
                    try
                    {
                        // The bounds check, and the swallowed exception, turn a missing cell into
                        // a blank one.
                        if (col < rows[i].Columns.Count)
                        {
                            expResult = rows[i].Columns[col];
                        }
                    }
                    catch (Exception) { }

                    // The cell text is parsed with SafeUtil.ParseBool and compared with the row
                    // result. The first mismatch rejects the column.
                    if (!string.IsNullOrWhiteSpace(expResult))
                    {
                        if (curResult == SafeUtil.ParseBool(expResult))
                        {
                            flag = true;
                        }
                        else
                        {
                            flag = false;
                            break;
                        }
                    }
                    // otherwise, empty values will be ignored.
                }

                // A missing output cell counts as empty, so even a matching column is skipped when
                // it has no output.
                string retCol = string.Empty;
                try
                {
                    retCol = retRow.Columns[col];
                }
                catch (Exception) { }

                // The single & evaluates both sides. This makes no difference here, because
                // neither side has side effects.
                if (!string.IsNullOrEmpty(retCol) & flag)
                {
                    var retVal = _XR.EvalConstant(retCol, RuleUtil.GetRDType(rule.DataType), ref outErrors);
                    if (!string.IsNullOrEmpty(outErrors)) return null;

                    // For non-string rules the leftmost matching column decides the result.
                    if (!multivalue) return retVal;

                    multiret.Add(retVal.ToString());
                }
            }

            // A string rule with no matching column returns an empty string rather than null.
            if (multivalue)
            {
                string retCatenated = string.Join(",", multiret.ToArray());
                return FMValue.NewString(retCatenated);
            }

            // A non-string rule with no matching column returns null with no error, which
            // _XR_RuleRequest turns into its generic message.
            return null;
        }

        /// <summary>
        /// Reads a numeric variable from the model given by ModelRef, with the name in VarRef. When
        /// SimpleExp is set, Me is rebound to that number and the expression's double result is
        /// returned. For example, a read of 0.05 with SimpleExp "Me*1000" gives 50.
        /// </summary>
        private FMValue ExecuteVarbindingRule(RuleItem rule, out string outErrors)
        {
            // Read errors are checked only inside the SimpleExp branch. Without an expression, the
            // double is returned together with the error text, and callers such as UpdateAllRules
            // check that text.
            double cr = SolidEdgeActions.GetVariableValue(Main.KeyContext, rule.ModelRef, rule.VarRef, out outErrors);
            if (!string.IsNullOrEmpty(rule.SimpleExp))
            {
                if (!string.IsNullOrEmpty(outErrors)) return null;
                // Me is replaced with a double inside the scope ExecuteRule opened, so the
                // expression sees the raw value as Me.
                _XR.AddMeVar("double", FMValue.NewDouble(cr), "", "");
                cr = _XR.EvalAsDouble(rule.SimpleExp, out outErrors);
                if (!string.IsNullOrEmpty(outErrors)) return null;
            }
            return FMValue.NewDouble(cr);
        }

        /// <summary>
        /// String counterpart of the variable binding: it reads a property of the referenced model,
        /// optionally transforms it with SimpleExp against Me as a string, and returns the text. A
        /// read error returns null before any transform.
        /// </summary>
        private FMValue ExecutePropbindingRule(RuleItem rule, out string outErrors)
        {
            string cr = SolidEdgeActions.GetPropertyValue(Main.KeyContext, rule.ModelRef, rule.PropRef, out outErrors);
            if (!string.IsNullOrEmpty(outErrors)) return null;

            // The second EvalAsString argument is false here, as in the rename rule and the form
            // passes; only ComputeInitialValuesAsString passes true.
            if (!string.IsNullOrEmpty(rule.SimpleExp))
            {
                _XR.AddMeVar("string", FMValue.NewString(cr), "", "");
                cr = _XR.EvalAsString(rule.SimpleExp, false, out outErrors);
                if (!string.IsNullOrEmpty(outErrors)) return null;
            }
            return FMValue.NewString(cr);
        }

        /// <summary>
        /// Builds a file name by joining the rule's segments in order. Base adds the file name of
        /// Me.File without its extension; Text adds the literal; Data adds the value of "Input."
        /// plus the segment text; Item adds Me.Item; and any other kind adds the evaluated
        /// expression. For example, "Bracket.par", "_" and a Data value of "120" give
        /// "Bracket_120". Base and Item need Me to be a model.
        /// </summary>
        private FMValue ExecuteRenameRule(RuleItem rule, out string outErrors)
        {
            outErrors = "";
            string newFileName = "";

            foreach (ConditionRow cond in rule.Conditions)
            {
                // Each segment is read from a condition row, so the segment order is the order of
                // rule.Conditions.
                switch (cond.SegmentType)
                {
                    case ConditionRow.ESegmentType.Base:
                        {
                            // Path.GetFileNameWithoutExtension drops the folder and the last
                            // extension only.
                            var basefile = _XR.EvalAsString("Me.File", false, out outErrors);
                            if (!string.IsNullOrEmpty(outErrors)) return null;
                            newFileName += Path.GetFileNameWithoutExtension(basefile);
                        }
                        break;

                    // The Text segment is added verbatim, with no evaluation.
                    case ConditionRow.ESegmentType.Text:
                        newFileName += cond.Expression;
                        break;

                    // The segment text is treated as an input field's variable name, so "Length"
                    // reads Input.Length.
                    case ConditionRow.ESegmentType.Data:
                        {
                            var userInput = _XR.EvalAsString("Input." + cond.Expression, false, out outErrors);
                            if (!string.IsNullOrEmpty(outErrors)) return null;
                            newFileName += userInput;
                        }
                        break;

                    // "Item" is the ModelType field that holds the document number.
                    case ConditionRow.ESegmentType.Item:
                        {
                            var docNum = _XR.EvalAsString("Me.Item", false, out outErrors);
                            if (!string.IsNullOrEmpty(outErrors)) return null;
                            newFileName += docNum;
                        }
                        break;

                    // Any other segment kind is evaluated as a full expression.
                    default: // expression
                        var exp = _XR.EvalAsString(cond.Expression, false, out outErrors);
                        if (!string.IsNullOrEmpty(outErrors)) return null;
                        newFileName += exp;
                        break;
                }
            }
            // An empty rule yields an empty string, not null.
            return FMValue.NewString(newFileName);
        }

        /// <summary>
        /// Evaluates every input field's initial value expression to text, keyed by the field's
        /// variabilized name and in InputsOrdered order. Fields without an expression map to "".
        /// Errors are collected per field and the loop continues. Two fields with the same
        /// variabilized name make Dictionary.Add throw.
        /// </summary>
        public CompilerResult ComputeInitialValuesAsString(out Dictionary<string, string> outInitValues)
        {
            var ret = CompilerResult.Ok();
            outInitValues = new Dictionary<string, string>(16);

            foreach (InputField field in Main.Data.InputsOrdered())
            {
                string init = field.InitialValue;
                string sRes = "";
                if (!string.IsNullOrEmpty(init))
                {
                    string outErrors;
                    // This is the only caller that passes true as the second EvalAsString
                    // argument.
                    sRes = _XR.EvalAsString(init, true, out outErrors);
                    if (!string.IsNullOrEmpty(outErrors))
                    {
                        string err = string.Format(this.lng_init_field_val, field.Name);
                        ret.AddError(err, outErrors, field.LinkID());
                    }
                }

                // The key is the variabilized name, which is also what UpdateInputValuesAsString
                // looks up.
                outInitValues.Add(field.VariabilizedName(), sRes);
            }

            return ret;
        }

        /// <summary>
        /// Copies form text into the Me structure, field by field, converting each value through
        /// CopyFrom and SemEnv. Me must already be a structure, as CompileDataModelForInput leaves
        /// it. Fields missing from currentValues are left as they are. Conversion problems land in
        /// a local result that is not returned, so the method returns Ok once the Me checks pass.
        /// </summary>
        public CompilerResult UpdateInputValuesAsString(Dictionary<string, string> currentValues)
        {
            var ret = CompilerResult.Ok();
            // Me, not the Input variable, receives the values here; UpdateMeVar later rebinds Me
            // to Input.
            var me = _XR.RunEnv.GetMeVar();
            if (me == null) return CompilerResult.Fail("UpdateInputValues", this.lng_cant_find_me, null);
            if (!me.IsStructureType) return CompilerResult.Fail("UpdateInputValues", this.lng_me_not_struct, null);

            foreach (InputField field in Main.Data.InputsOrdered())
            {
                // Keys are variabilized names, so the dictionary must be keyed the way
                // RuleUtil.GetCurrentValuesAsString and ComputeInitialValuesAsString build it.
                if (currentValues.ContainsKey(field.VariabilizedName()))
                {
                    string newval = currentValues[field.VariabilizedName()];
                    ResultItem RI = ResultItem.Ok();
                    me.Structure[field.VariabilizedName()].CopyFrom(FMValue.NewString(newval), _XR.SemEnv, ref RI);
                }
            }
            return ret;
        }

        /// <summary>
        /// Recomputes which fields, and which values within them, are visible, from the form's
        /// current values. It locks this instance so the pass does not interleave with the other
        /// form computations on the same runtime. A field without a visibility rule is visible.
        /// Hidden fields keep their previous value flags. When an enable rule turns off a value the
        /// field currently holds, that value is removed and pushed into Input, and SomethingChanged
        /// is reported.
        /// </summary>
        public CompilerResult ComputeVisibilityFlags(Dictionary<string, WebFormFieldState> formState, out bool SomethingChanged)
        {
            SomethingChanged = false;
            bool ValueChanged = false;
            // The compute methods share Me, Input and the rule cache, and each one first
            // overwrites Me from the form, so the lock keeps one pass from seeing another's
            // values.
            lock (this)
            {
                CompilerResult cRes = CompilerResult.Ok();
                var currentVals = RuleUtil.GetCurrentValuesAsString(formState);
                // cRes is replaced by this result, so later errors are added on top of any errors
                // reported here.
                cRes = UpdateInputValuesAsString(currentVals);

                // The cache is cleared after the form values go in, so visibility rules read the
                // current inputs.
                _XR.ClearCachedRules();

                var fldStates = formState.Values.ToArray();
                for (int i = 0; i < fldStates.Length; i++)
                {
                    // Fields are visited in the dictionary's value order, and each field's changes
                    // become visible to the fields after it.
                    var fState = fldStates[i];
                    InputField field = fState.field;
                    string vrule = field.VisibleRule;
                    // When the rule errors, the error is recorded and the field takes whatever
                    // boolean EvalAsBool returned.
                    bool bIsVisible = true;
                    if (!string.IsNullOrEmpty(vrule))
                    {
                        string outErrors;
                        bIsVisible = _XR.EvalAsBool(vrule, out outErrors);
                        if (!string.IsNullOrEmpty(outErrors))
                        {
                            string err = string.Format(this.lng_visflag_field, field.Name);
                            cRes.AddError(err, outErrors, field.LinkID());
                        }
                    }
                    fState.FieldWillBeVisible = bIsVisible;

                    // Value flags are cleared and rebuilt only for visible fields.
                    if (fState.FieldWillBeVisible)
                    {
                        fState.NewValueVisibile.Clear();
                        // Only values that have an enable rule are visited; the others keep no
                        // entry after the Clear above.
                        field.ValuesWithVisibilityExp().ForEach(fv =>
                        {
                            string val = (string)fv.Value;
                            string rule = fv.EnableRule;
                            bool bFlag = true;
                            string outErrors;
                            bFlag = _XR.EvalAsBool(rule, out outErrors);
                            if (!string.IsNullOrEmpty(outErrors))
                            {
                                string err = string.Format(this.lng_visflag_field_val, val, field.Name);
                                cRes.AddError(err, outErrors, field.LinkID());
                            }
                            // The flag is recorded even when the rule failed, using the value
                            // EvalAsBool returned.
                            fState.SetNewValueVisible(val, bFlag);

                            // if a current value is disabled, it must be cleared and invalidated...
                            if (!bFlag && fState.CurrentFieldContainsThisValue(val))
                            {
                                // Input is updated with CurrentValue after the removal, so for a
                                // multi-value field the remaining selections are kept.
                                fState.SetNewValueUpdated(val, false, true);
                                UpdateStructuredVar(Var_Input, fState.field.VariabilizedName(), fState.CurrentValue);
                                UpdateMeVar(Var_Input);

                                _XR.ClearCachedRules();
                                ValueChanged = true;
                            }
                        });
                    }
                }
                // Only removals of selected values count as a change; visibility changes alone do
                // not set it.
                SomethingChanged = ValueChanged;
                return cRes;
            }
        }

        /// <summary>
        /// Fills empty fields from their initial value expressions, and then from values tagged
        /// PRESEL. It does nothing when no field has an initial value. The field just edited, named
        /// by ChangedField, and any field already holding a value are skipped. Each applied value
        /// goes into Input, Me is rebound and the cache cleared, so later fields in the same pass
        /// can depend on earlier results.
        /// </summary>
        public CompilerResult ComputeInitialValues(Dictionary<string, WebFormFieldState> formState, string ChangedField, out bool SomethingChanged)
        {
            SomethingChanged = false;
            bool ValueChanged = false;
            // Checked before the lock. When no field has an initial value, the PRESEL pass below
            // is skipped too.
            if (!Main.Data.InputHasInitialValues()) return CompilerResult.Ok();
            lock (this)
            {
                CompilerResult cRes = CompilerResult.Ok();
                var currentVals = RuleUtil.GetCurrentValuesAsString(formState);
                // Me is refreshed from the form first, so initial value expressions see what the
                // user has entered so far.
                cRes = UpdateInputValuesAsString(currentVals);

                _XR.ClearCachedRules();

                // Because each result is pushed into Input right away, a field's expression can
                // use fields processed earlier in this list but not later ones.
                Main.Data.FieldsWithInitalValueExp().ForEach(field =>
                {
                    // Fields are matched against ChangedField and the form dictionary by
                    // field.Name, not by variabilized name.
                    if (!string.IsNullOrEmpty(ChangedField) && field.Name == ChangedField) return; // do not initialize changed field.
                    WebFormFieldState fldState;
                    // Fields not present in the form state are skipped without error.
                    if (!formState.TryGetValue(field.Name, out fldState)) return;
                    if (!string.IsNullOrEmpty(fldState.CurrentValue)) return; // should not overwrite any users value.

                    if (!string.IsNullOrEmpty(field.InitialValue))
                    {
                        string outErrors;
                        string sInitRes = _XR.EvalAsString(field.InitialValue, false, out outErrors);
                        if (!string.IsNullOrEmpty(outErrors))
                        {
                            string err = string.Format(this.lng_init_field_val, field.Name);
                            cRes.AddError(err, outErrors, field.LinkID());
                        }
                        // Input and the cache are touched only when SetNewValueUpdated reports
                        // that the field actually changed.
                        if (fldState.SetNewValueUpdated(sInitRes, false, false))
                        {
                            UpdateStructuredVar(Var_Input, fldState.field.VariabilizedName(), sInitRes);
                            UpdateMeVar(Var_Input); // since values were updated directly, we need to refresh the input structure

                            _XR.ClearCachedRules();
                            ValueChanged = true;
                        }
                    }
                });

                // also scan current values for PRESEL tag...
                Main.Data.FieldsWithPreselTags().ForEach(field =>
                {
                    // Same skip rules as the initial value pass: the changed field, fields missing
                    // from the form, and fields with a value are left alone.
                    if (!string.IsNullOrEmpty(ChangedField) && field.Name == ChangedField) return; // do not initialize changed field.
                    WebFormFieldState fldState;
                    if (!formState.TryGetValue(field.Name, out fldState)) return;
                    if (!string.IsNullOrEmpty(fldState.CurrentValue)) return; // should not overwrite any users value.

                    // Each PRESEL-tagged value is applied in turn, and only when the field will be
                    // visible. That flag is set by ComputeVisibilityFlags, so that pass is
                    // expected to run before this one.
                    field.ValuesWithTags("PRESEL").ForEach(val =>
                    {
                        // A field that is hidden at this point gets no preselection.
                        if (fldState.FieldWillBeVisible)
                        {
                            string sSelRes = val.StringValue;
                            bool isMultiValue = fldState.field.IsMultivalueField;
                            // Multi-value fields pass true so the value is handled as one of
                            // several selections.
                            if (fldState.SetNewValueUpdated(sSelRes, isMultiValue, false))
                            {
                                UpdateStructuredVar(Var_Input, fldState.field.VariabilizedName(), sSelRes);
                                UpdateMeVar(Var_Input); // since values were updated directly, we need to refresh the input structure

                                _XR.ClearCachedRules();
                                ValueChanged = true;
                            }
                        }
                    });

                });
                SomethingChanged = ValueChanged;
                return cRes;
            }
        }

        /// <summary>
        /// Sets fields from their implied value expressions and then applies per-value select
        /// rules. It does nothing when no field has an implied value. Unlike initial values,
        /// implied values are applied whether or not the field already holds one; only ChangedField
        /// is skipped. Each change goes into Input, Me is rebound and the cache cleared before the
        /// next field.
        /// </summary>
        public CompilerResult ComputeImpliedValues(Dictionary<string, WebFormFieldState> formState, string ChangedField, out bool SomethingChanged)
        {
            SomethingChanged = false;
            bool ValueChanged = false;
            // Checked before the lock, like ComputeInitialValues.
            if (!Main.Data.InputHasImpliedValues()) return CompilerResult.Ok();
            lock (this)
            {
                CompilerResult cRes = CompilerResult.Ok();
                var currentVals = RuleUtil.GetCurrentValuesAsString(formState);
                cRes = UpdateInputValuesAsString(currentVals);

                _XR.ClearCachedRules();

                // Fields are processed in the order FieldsWithImpliedValueExp returns, and each
                // change is visible to the ones after.
                Main.Data.FieldsWithImpliedValueExp().ForEach(field =>
                {
                    if (!string.IsNullOrEmpty(ChangedField) && field.Name == ChangedField) return; // do not imply depending field.
                    WebFormFieldState fldState;
                    if (!formState.TryGetValue(field.Name, out fldState)) return;

                    // An evaluation error is recorded, and the returned text is still offered to
                    // the field below.
                    if (!string.IsNullOrEmpty(field.ImpliedValue))
                    {
                        string outErrors;
                        string sImplRes = _XR.EvalAsString(field.ImpliedValue, false, out outErrors);
                        if (!string.IsNullOrEmpty(outErrors))
                        {
                            string err = string.Format(this.lng_impl_field_val, field.Name);
                            cRes.AddError(err, outErrors, field.LinkID());
                        }

                        // SomethingChanged is driven by implied values that changed the field.
                        if (fldState.SetNewValueUpdated(sImplRes, false, false))
                        {
                            UpdateStructuredVar(Var_Input, fldState.field.VariabilizedName(), sImplRes);
                            UpdateMeVar(Var_Input);

                            _XR.ClearCachedRules();
                            ValueChanged = true;
                        }
                    }

                    // also check select rules
                    field.ValuesWithSelectExp().ForEach(val =>
                    {
                        // Only values with a non-empty select rule are evaluated; the rule's
                        // result chooses between setting and clearing that value.
                        if (!string.IsNullOrEmpty(val.SelectRule))
                        {
                            string sVal = SafeUtil.CSafeStr(val.Value);
                            bool bFlag;
                            string outErrors;
                            bFlag = _XR.EvalAsBool(val.SelectRule, out outErrors);
                            if (!string.IsNullOrEmpty(outErrors))
                            {
                                string err = string.Format(this.lng_selFlag_field_val, val.Value, field.Name);
                                cRes.AddError(err, outErrors, field.LinkID());
                            }

                            // selected flag behavior: once fired it can clear the current values
                            // and at each Rescan can keep setting as long as true, while when false,
                            // it will not clear current values, allowing manual modifications in between...
                            if (fldState.SetNewValueUpdated(sVal, bFlag, !bFlag))
                            {
                                // Input and Me are refreshed whenever the select rule changes the
                                // field, and the cache is cleared so later fields see it.
                                UpdateStructuredVar(Var_Input, fldState.field.VariabilizedName(), sVal);
                                UpdateMeVar(Var_Input);

                                _XR.ClearCachedRules();
                            }
                        }
                    });

                });
                SomethingChanged = ValueChanged;
                return cRes;
            }
        }

        /// <summary>
        /// Turns the form's text values into typed values and commits them into Input. Visible
        /// fields are converted; an ArgumentException marks that field as failed with its message,
        /// and any other exception ends in an error dialog. Every field's TypedValue, hidden ones
        /// included, goes into submittedValues under its variabilized name. Input is then filled
        /// from that table and Me rebound.
        /// </summary>
        public CompilerResult SetCommittedInputValues(Dictionary<string, WebFormFieldState> formState, out Hashtable submittedValues, out bool ValidationFailed)
        {
            submittedValues = new Hashtable();
            ValidationFailed = false;
            CompilerResult ret = CompilerResult.Ok();
            try
            {
                bool ValidationFailureFlag = false;

                // Conversion runs over a copy of the values so that the field states can be
                // updated inside the loop.
                formState.Values.ToList()
                    .ForEach(fld =>
                    {
                        // Hidden fields are not converted and keep the TypedValue they already
                        // had.
                        if (!fld.Visibile)
                            return;

                        try
                        {
                            // GetTypedValueFromCurrentFieldValue rethrows parser errors; only
                            // ArgumentException is treated as a validation failure.
                            fld.TypedValue = GetTypedValueFromCurrentFieldValue(fld.field, fld.CurrentValue);
                            fld.ValidationFailure = false;
                        }
                        catch (ArgumentException e)
                        {
                            // The local flag collects failures across the loop and is copied to
                            // the out parameter after it.
                            ValidationFailureFlag = true;
                            fld.ValidationFailure = true;
                            fld.ValidationMessage = e.Message;
                        }
                    });

                ValidationFailed = ValidationFailureFlag;

                foreach (WebFormFieldState fldState in formState.Values)
                {
                    // Hashtable.Add throws on a duplicate key, so two fields with the same
                    // variabilized name end in the outer catch.
                    submittedValues.Add(fldState.field.VariabilizedName(), fldState.TypedValue);
                }

                // Keys that are not fields of InputType are ignored by AddStructuredVar.
                ret = AddStructuredVar(Var_Input, submittedValues);
                if (ret.Failed) return ret;
                ret = UpdateMeVar(Var_Input);
            }
            catch (Exception e)
            {
                UIUtil.ShowExceptionDialog(Main, e);
            }
            return ret;
        }

        /// <summary>
        /// Sets each visible field's validation state. A ValidateRule takes precedence over
        /// Required: the rule's result decides, with the field's message or CommonStrings.Check as
        /// the fallback text. Without a rule, a required field fails when its current text is
        /// blank, with CommonStrings.Required as the fallback. Other fields pass. Rule errors are
        /// collected. ValidationFailed is true when any field's flag is set after the pass.
        /// </summary>
        public CompilerResult PerformValidation(Dictionary<string, WebFormFieldState> formState, out bool ValidationFailed)
        {
            CompilerResult cRes = new CompilerResult();
            ValidationFailed = false;
            formState.Values.ToList()
                .ForEach(fld =>
                {
                    // Hidden fields are not touched, so their flags and messages stay as they
                    // were.
                    if (!fld.Visibile)
                        return;

                    // A rule that errors still sets the flag from whatever EvalAsBool returned, in
                    // addition to recording the error.
                    if (!string.IsNullOrEmpty(fld.field.ValidateRule))
                    {
                        bool bIsValid;
                        string outErrors;
                        bIsValid = _XR.EvalAsBool(fld.field.ValidateRule, out outErrors);
                        if (!string.IsNullOrEmpty(outErrors))
                        {
                            cRes.AddError(this.lng_input_validation, outErrors, fld.field.LinkID());
                        }
                        fld.ValidationFailure = !bIsValid;
                        fld.ValidationMessage = fld.field.ValidateMsg ?? "";
                        if (!bIsValid && string.IsNullOrWhiteSpace(fld.ValidationMessage))
                        {
                            fld.ValidationMessage = CommonStrings.Check;
                        }
                    }
                    else if (fld.field.Required)
                    {
                        // A value of only spaces counts as empty.
                        bool bValid = !string.IsNullOrWhiteSpace(fld.CurrentValue);
                        fld.ValidationFailure = !bValid;
                        fld.ValidationMessage = fld.field.ValidateMsg ?? "";
                        if (!bValid && string.IsNullOrWhiteSpace(fld.ValidationMessage))
                        {
                            fld.ValidationMessage = CommonStrings.Required;
                        }
                    }
                    else
                    {
                        fld.ValidationFailure = false;
                        fld.ValidationMessage = fld.field.ValidateMsg ?? "";
                    }
                });
            // Every entry in formState is checked here, not only the visible ones.
            ValidationFailed = formState.Values.ToList()
                              .Any(fld => fld.ValidationFailure);
            return cRes;
        }

        /// <summary>
        /// Converts a field's text into a typed .NET value. Numeric fields with a length or angle
        /// unit are parsed through the assembly's units of measure on Main's thread, after letting
        /// the application idle. Other fields use RuleUtil.ConvertToDotNetType. Conversion
        /// exceptions pass through to the caller, and SetCommittedInputValues treats
        /// ArgumentException as invalid input.
        /// </summary>
        public object GetTypedValueFromCurrentFieldValue(InputField field, string CurrentValue)
        {
            object typedValue = null;
            SolidEdge.Framework.Interop.UnitsOfMeasure UOM = null;
            try
            {
                // Both a unit type and a numeric data type are required; a numeric field without
                // units is converted as plain text.
                if (field.UomType != InputField.EFieldUomType.none && field.IsNumericDataType())
                {
                    UOM = Main.AsmDoc.UnitsOfMeasure;
                    // Parsing runs on Main's thread through InvokeIfRequired, and DoIdle is called
                    // first.
                    SystemUtil.InvokeIfRequired(Main, () =>
                    {
                        Main.SEApp.DoIdle();
                        // The field's unit enum is cast by number to the SolidEdgeUtil unit enum,
                        // so both enums must keep matching values.
                        typedValue = SolidEdgeActions.ParseUnit(UOM, CurrentValue, (SolidEdgeUtil.E_UType)field.UomType);
                    });
                }
                else
                {
                    typedValue = RuleUtil.ConvertToDotNetType(CurrentValue, field.DataType);
                }
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                // The COM units object is released in finally even when parsing throws.
                if (UOM != null) Marshal.ReleaseComObject(UOM);
            }
            return typedValue;
        }

        /// <summary>
        /// Applies a table of values keyed by field name, for example {"Width": 120}, and validates
        /// them without a form. Unknown names stop the call with errors. Keys are rewritten to
        /// variabilized names, Input is filled and Me rebound, and then each supplied field is
        /// checked. Required fields must be non-empty unless their visibility rule hides them,
        /// values must be in the field's list when one exists, and the ValidateRule must pass. Any
        /// exception becomes a single failure.
        /// </summary>
        public CompilerResult SetInputValuesAndValidate(Hashtable Inputs, out bool ValidationFailed)
        {
            ValidationFailed = false;
            CompilerResult cRes = CompilerResult.Ok();
            try
            {
                // The key names are copied to a list before the loop, so Inputs can be changed
                // inside it.
                var keyNames = Inputs.Keys.Cast<string>().ToList();
                keyNames.ForEach(fname =>
                {
                    // GetFieldByName resolves the field from the name key as it was given.
                    InputField fld = Main.Data.GetFieldByName(fname);
                    if (fld == null)
                    {
                        cRes.AddError("Unknown field", fname, null);
                    }
                    else
                    {
                        // auto substitute field names with variables...
                        if (!Inputs.ContainsKey(fld.VariabilizedName()))
                        {
                            // The value moves to the variabilized key and the name key is removed.
                            // When both keys were supplied, the name key stays and the
                            // variabilized value is the one used.
                            Inputs.Add(fld.VariabilizedName(), Inputs[fname]);
                            Inputs.Remove(fname);
                        }
                    }
                });
                // Every unknown name is collected before this single check.
                if (cRes.Failed) return cRes;

                // Only the keys that match InputType fields are written; the rest are ignored.
                cRes = AddStructuredVar(Var_Input, Inputs);
                if (cRes.Failed) return cRes;
                cRes = UpdateMeVar(Var_Input);
                if (cRes.Failed) return cRes;

                // Validation walks the original names, so each field is checked once even after
                // its key was rewritten.
                keyNames.ForEach(fname =>
                {
                    string errTitle = this.lng_input_validation + " (" + fname + ")";
                    InputField fld = Main.Data.GetFieldByName(fname);

                    // The value is read under the variabilized key, which the loop above
                    // guaranteed exists.
                    object value = Inputs[fld.VariabilizedName()];
                    bool bValue = false;
                    string sValue = string.Empty;
                    if (value != null)
                    {
                        sValue = Convert.ToString(value);
                        if (!string.IsNullOrEmpty(sValue))
                            bValue = true;
                    }

                    // visibility rule, if set, then the element might not be covered by the current hashtable data, not present hence no validation string provided
                    bool bIsVisible = true;
                    // Visibility is evaluated only for required fields with no value, because that
                    // is the only case where hiding a field changes the outcome.
                    if (!bValue && fld.Required)
                    {
                        string visRule = fld.VisibleRule;
                        if (!string.IsNullOrEmpty(visRule))
                        {
                            string outErrors;
                            bIsVisible = _XR.EvalAsBool(visRule, out outErrors);
                            if (!string.IsNullOrEmpty(outErrors))
                            {
                                string err = string.Format(this.lng_visflag_field, fld.Name);
                                cRes.AddError(err, outErrors, fld.LinkID());
                                return;
                            }
                        }
                    }

                    // A hidden required field with no value passes, and its validation rule is
                    // skipped too.
                    if (fld.Required && !bValue && bIsVisible)
                    {
                        cRes.AddError(errTitle, !string.IsNullOrEmpty(fld.ValidateMsg) ? fld.ValidateMsg : CommonStrings.Required, fld.LinkID());
                        return; // skip validation rule...
                    }

                    // Allowed values are compared as text, ignoring case, so "red" matches a
                    // listed "Red".
                    if (fld.HasValues() && bValue)
                    {
                        // Convert.ToString is applied to each stored value so numbers and strings
                        // compare the same way.
                        bool bFoundValue = fld.Values.Any(fv => string.Compare(Convert.ToString(fv.Value), sValue, true) == 0);
                        if (!bFoundValue)
                        {
                            cRes.AddError(errTitle, "Value '" + sValue + "' is not available for this field.", fld.LinkID());
                            return; // skip validation rule...
                        }
                    }

                    // The rule runs against Me, which already holds all the supplied values, so it
                    // can compare fields with each other.
                    if (!string.IsNullOrEmpty(fld.ValidateRule))
                    {
                        bool bIsValid;
                        string outErrors;
                        bIsValid = _XR.EvalAsBool(fld.ValidateRule, out outErrors);
                        if (!string.IsNullOrEmpty(outErrors))
                        {
                            cRes.AddError(errTitle, outErrors, fld.LinkID());
                        }
                        else if (!bIsValid)
                        {
                            cRes.AddError(errTitle, !string.IsNullOrEmpty(fld.ValidateMsg) ? fld.ValidateMsg : CommonStrings.Check, fld.LinkID());
                        }
                    }
                });
            }
            catch (Exception e)
            {
                // A thrown exception replaces any errors collected so far with a single failure.
                return CompilerResult.Fail(this.lng_input_validation, e.Message, null);
            }
            return cRes;
        }

        /// <summary>
        /// Standard dispose pattern: on the first Dispose(true), the runtime is disposed and set to
        /// null and Main is released. Later calls do nothing. With disposing false, only the flag
        /// is set.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    if (_XR != null)
                    {
                        _XR.Dispose();
                        _XR = null;
                    }
                    Main = null;
                }

                disposedValue = true;
            }
        }

        /// <summary>
        /// Suppresses finalization after disposing, following the usual IDisposable pattern.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

		#region IDisposable Support
		/// <summary>
		/// Set once disposal has run, so a second Dispose call does not dispose the runtime again.
		/// </summary>
		private bool disposedValue = false;
        #endregion
    }
}
