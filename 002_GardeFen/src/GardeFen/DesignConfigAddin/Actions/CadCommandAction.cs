/*
 * Runs one of a fixed set of named CAD commands against the Solid Edge session as a rule action,
 * and holds the command names and per-model command lists that drive it. The command name is kept
 * in the action's reference entity and picked from a drop-down whose contents depend on whether
 * the model is the main assembly, another assembly or a part. CheckAction checks the expression's
 * type for that command. ExecuteAction evaluates the expression to the type the command needs,
 * skips view-only commands in worker mode, dispatches to SolidEdgeActions and writes a done or
 * fail entry to the log. Unknown command names fail in both checking and execution.
 */
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Actions
{
    /// <summary>
    /// Rule action whose reference entity names a CadCommands constant and whose expression
    /// supplies either that command's argument or the condition for running it.
    /// </summary>
    public class CadCommandAction : BaseAction, IRuleAction
    {
        public CadCommandAction(MyEdgeBarControl main) : base(main)
        {
        }

        #region IRuleAction members

        /// <summary>
        /// Implemented explicitly, so this property is reachable only through an IRuleAction
        /// reference, unlike the public ActionEnumType in MaterialSetAction.
        /// </summary>
        ModelAction.EActionType IRuleAction.ActionEnumType => ModelAction.EActionType.cadcommand;
        public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatModeling;
        public string ActionVersion => string.Empty;
        public string ShortName => LanguageManager.LNG("action_cadcommand", "SOLIDEDGE");
        public string MenuName => LanguageManager.LNG("action_cadcommand_name", "Cad Command");
        public string IconKey => "CAD-COMMAND";

        public string HelpID => "2051";
        public bool HasCustomExprEditor => false;
        public bool CanBeDeferred => true;
        public bool CanBeConditioned => true;

        public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
        {
            // The doubled braces survive interpolation as literal {0} and {1} placeholders. With
            // the default translation, the format handed on reads "SOLIDEDGE [{0}] <-- {1}".
            return MakeShortDescription($"{ShortName} [{{0}}] <-- {{1}}", action, refEntityOverride, exprOverride);
        }


        /// <summary>
        /// Licensed at every tier; the tier argument is not consulted.
        /// </summary>
        public bool IsActionLicensed(int tierLevel0Based)
        {
            return true;
        }

        /// <summary>
        /// Drawing models never get this action. The licence check comes first, but
        /// IsActionLicensed returns true for every tier.
        /// </summary>
        public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
        {
            if (!IsActionLicensed(tierLevel0Based))
                return false;
            if (model.IsDrawingModel())
                return false;

            return true;
        }

        /// <summary>
        ///  Return true to add action, false to avoid adding the action
        /// </summary>
        /// <param name="action"></param>
        /// <returns></returns>
        public bool BeforeNewRuleAction(ModelAction action)
        {
            return true;
        }

        /// <summary>
        /// Returns an empty list, so this action offers no extra tags.
        /// </summary>
        public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            List<ActionInfoUtil.TagDescriptor> tags = new List<ActionInfoUtil.TagDescriptor>();
            bool lic3 = tierLevel0Based >= 2;
            return tags;
        }

        /// <summary>
        /// Returns UserOrRefEntity as is, with no placeholder substitution when it is blank, unlike
        /// MaterialSetAction.
        /// </summary>
        public string RefEntityAspectGetter(ModelAction action)
        {
            // Default value:
            return action.UserOrRefEntity;
        }

        /// <summary>
        /// A DropDownList combo lets the user pick only listed command names, not type free text. A
        /// stored selection is restored only when the action already has a RefEntity and the list
        /// is not empty.
        /// </summary>
        public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
        {
            Control ctrl = new ComboBox();
            ComboBox combo = (ComboBox)ctrl;
            // Fix for Windows 11 disabling the selected item
            UIUtil.FixWindow11Combo(combo);
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            FillComboWithCadCommands(combo, model);
            if (!string.IsNullOrWhiteSpace(action.RefEntity) && combo.Items.Count > 0)
            {
                UIUtil.SelectComboValue(combo, action.RefEntity);
            }

            return ctrl;
        }

        public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
        {
            return false;
        }

        /// <summary>
        /// Copies the selected command name into entityText. It returns true even when nothing is
        /// selected, and then entityText keeps the value it came in with.
        /// </summary>
        public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
        {
            ComboBox combo = (ComboBox)control;
            object selected = combo.SelectedItem;
            if (selected != null)
            {
                entityText = (string)selected;
            }

            return true;
        }

        /// <summary>
        /// Chooses the command list from the model: asmMainCmds for the top-level key
        /// "$MAINASMKEY$", asmCommands for other assemblies, parCommands for everything else.
        /// Exceptions are shown in a dialog instead of being thrown to the grid.
        /// </summary>
        private void FillComboWithCadCommands(ComboBox combo, ModelInfo model)
        {
            try
            {
                combo.Items.Clear();
                if (combo == null || model == null)
                    return;

                List<string> l = new List<string>();
                // The main-assembly key is tested before IsAssemblyModel, so this key gets its own
                // list whatever the assembly test would say.
                if (model.Refkey == "$MAINASMKEY$")
                {
                    l.AddRange(CadCommands.asmMainCmds);
                }
                else if (model.IsAssemblyModel())
                {
                    l.AddRange(CadCommands.asmCommands);
                }
                else
                {
                    l.AddRange(CadCommands.parCommands);
                }

                UIUtil.FillComboWithStrings(combo, l);
            }
            catch (Exception err)
            {
                UIUtil.ShowExceptionDialog(Main, err);
            }
        }

        /// <summary>
        /// Commands listed here may have an empty expression; ExecuteAction then treats the
        /// expression as true. The match is on the exact RefEntity text, without the upper-casing
        /// that CheckAction and ExecuteAction apply.
        /// </summary>
        public bool ExpressionCanBeEmpty(ModelAction action)
        {
            switch (action.RefEntity)
            {
                case CadCommands.FULL_RECOMPUTE:
                case CadCommands.MODEL_UPDATE:
                case CadCommands.DRAFT_UPDATE:
                case CadCommands.DELAY_UPDATE:
                case CadCommands.DECLUTTER_VIEW:
                case CadCommands.ISO_VIEW:
                case CadCommands.ZOOM_FIT:
                    return true;
            }
            return false;
        }

        /// <summary>
        /// The normal tooltip shows the raw expression text; the debug tooltip shows its evaluated
        /// value through PreviewActionParams.
        /// </summary>
        public string ExpressionTooltip(ModelAction action, bool debug)
        {
            if (!debug)
                return action.Expression;
            else
                return MakeParamsTooltip(action, PreviewActionParams(action));
        }

        /// <summary>
        /// Evaluates the expression as a string and stores it under "Cad " plus the command name,
        /// e.g. "Cad RUN_MACRO". The evaluation error text is discarded, and any exception leaves
        /// the dictionary empty.
        /// </summary>
        private Dictionary<string, string> PreviewActionParams(ModelAction action)
        {
            Dictionary<string, string> dict = new Dictionary<string, string>();
            try
            {
                string preview = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out string error);
                dict.Add("Cad " + action.RefEntity, preview);
            }
            catch
            {
            }
            return dict;
        }

        /// <summary>
        /// The name is upper-cased, so "zoom_fit" is accepted, and a null RefEntity becomes "" and
        /// lands in the default unknown-command failure. Expected expression types are boolean for
        /// view and update switches, integer for START_CMD, structure or string for MODEL_SELECT,
        /// and string for ADD_ALTFAM, CLOSE_FILES and RUN_MACRO.
        /// </summary>
        public CompilerResult CheckAction(ModelInfo model, ModelAction action)
        {
            string strUnknown = LanguageManager.LNG("actions_unknown_command", "Unknown command: {0}");
            string cmd = (action.RefEntity ?? "").ToUpperInvariant();

            switch (cmd)
            {
                case CadCommands.ISO_VIEW:
                case CadCommands.ZOOM_FIT:
                case CadCommands.MODEL_UPDATE:
                case CadCommands.DRAFT_UPDATE:
                case CadCommands.FULL_RECOMPUTE:
                case CadCommands.DELAY_UPDATE:
                case CadCommands.DECLUTTER_VIEW:
                case CadCommands.DECLUTTER_ALIAS:
                    return Main.Compiler.CheckExpression(action.Expression, "boolean");
                case CadCommands.START_CMD:
                    return Main.Compiler.CheckExpression(action.Expression, "integer", true);
                case CadCommands.MODEL_SELECT:
                    return Main.Compiler.CheckExpressionDualType(action.Expression, "structure", "string", true);
                case CadCommands.ADD_ALTFAM:
                case CadCommands.CLOSE_FILES:
                case CadCommands.RUN_MACRO:
                    return Main.Compiler.CheckExpression(action.Expression, "string", true);
                default:
                    return CompilerResult.Fail(MenuName, string.Format(strUnknown, cmd));
            }
        }

        /// <summary>
        /// Evaluates first and returns early on evaluation errors or false conditions, then runs
        /// the command, then logs. Exceptions from the command are logged as failures and rethrown,
        /// so callers must handle them.
        /// </summary>
        public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, 
            LogManager log, Action<string> UpdateLog, out string outWarnings)
        {
            outWarnings = string.Empty;
            string strSourceCmd = LanguageManager.LNG("runner_log_secmd_source", "SolidEdge Command[{0}]/CMD={1}");
            string strUnknown = LanguageManager.LNG("actions_unknown_command", "Unknown command: {0}");
            string entityName = ShortName;
            string strDone = LanguageManager.LNG("runner_log_done", "-done-");
            string strFail = LanguageManager.LNG("runner_log_fail", "-FAIL-");

            CompilerResult result = CompilerResult.Ok();
            // With the default translation, model "Frame" and command "ZOOM_FIT" give the source
            // label "SolidEdge Command[Frame]/CMD=ZOOM_FIT", used in every failure result below.
            string src = string.Format(strSourceCmd, model.Name, action.RefEntity);
            string cmd = action.RefEntity;
            bool exprBool = false;
            string exprString = null;
            int exprInteger = 0;
            FMValue exprFMValue = null;
            string erreval = string.Empty;

            //Preevaluate expressions
            switch (cmd.ToUpperInvariant())
            {
                // For these commands the expression is only a condition. Empty means run. A false
                // value returns the Ok result before anything runs or is written to the log.
                case CadCommands.MODEL_UPDATE:
                case CadCommands.DRAFT_UPDATE:
                case CadCommands.FULL_RECOMPUTE:
                case CadCommands.ISO_VIEW:
                case CadCommands.ZOOM_FIT:
                    if (string.IsNullOrEmpty(action.Expression))
                    {
                        exprBool = true;
                    }
                    else
                    {
                        exprBool = Main.Compiler.Runtime.EvalAsBool(action.Expression, out erreval);
                        if (!string.IsNullOrEmpty(erreval))
                        {
                            result = CompilerResult.Fail(src, erreval);
                        }
                        if (result.Failed)
                            return result;
                        if (!exprBool)
                            return result;
                    }
                    break;
                // For these commands the boolean is the command's on/off argument, so false does
                // not stop execution and is passed to SetDelayUpdate or SetDeclutter.
                case CadCommands.DECLUTTER_VIEW:
                case CadCommands.DECLUTTER_ALIAS:
                case CadCommands.DELAY_UPDATE:
                    exprBool = Main.Compiler.Runtime.EvalAsBool(action.Expression, out erreval);
                    if (!string.IsNullOrEmpty(erreval))
                    {
                        result = CompilerResult.Fail(src, erreval);
                    }
                    if (result.Failed)
                        return result;
                    break;
                // The integer value is passed to StartCommand on the assembly document.
                case CadCommands.START_CMD:
                    exprInteger = Main.Compiler.Runtime.EvalAsInteger(action.Expression, out erreval);
                    if (!string.IsNullOrEmpty(erreval))
                    {
                        result = CompilerResult.Fail(src, erreval);
                    }
                    if (result.Failed)
                        return result;
                    break;
                // Errors from this evaluation are not checked here. Each later path that calls
                // SetSelection passes erreval as an out argument again, so the selection call's
                // own error text is what reaches the final check.
                case CadCommands.MODEL_SELECT:
                    exprFMValue = Main.Compiler.Runtime.EvalExpression(action.Expression, null, out erreval);
                    break;
                // ADD_ALTFAM, CLOSE_FILES and RUN_MACRO all take a string argument evaluated the
                // same way. A non-empty exprString is also what the log shows in place of "done".
                case CadCommands.ADD_ALTFAM:
                    exprString = Main.Compiler.Runtime.EvalAsString(action.Expression, true, out erreval);
                    if (!string.IsNullOrEmpty(erreval))
                    {
                        result = CompilerResult.Fail(src, erreval);
                    }
                    if (result.Failed)
                        return result;
                    break;

                case CadCommands.CLOSE_FILES:
                    exprString = Main.Compiler.Runtime.EvalAsString(action.Expression, true, out erreval);
                    if (!string.IsNullOrEmpty(erreval))
                    {
                        result = CompilerResult.Fail(src, erreval);
                    }
                    if (result.Failed)
                        return result;
                    break;

                case CadCommands.RUN_MACRO:
                    exprString = Main.Compiler.Runtime.EvalAsString(action.Expression, true, out erreval);
                    if (!string.IsNullOrEmpty(erreval))
                    {
                        result = CompilerResult.Fail(src, erreval);
                    }
                    if (result.Failed)
                        return result;
                    break;

            }

            // In worker mode the view and recompute commands are skipped. Execution then falls
            // through to the final logging, which records them as done with an Ok result.
            bool skipCommand = false;
            if (Main.IsWorkerMode)
            {
                switch (cmd.ToUpperInvariant())
                {
                    case CadCommands.DECLUTTER_VIEW:
                    case CadCommands.DECLUTTER_ALIAS:
                    case CadCommands.ISO_VIEW:
                    case CadCommands.ZOOM_FIT:
                    case CadCommands.FULL_RECOMPUTE:
                        UpdateLog(LanguageManager.LNG("runner_log_ignored_subconfigs", "Ignored for subconfigs"));
                        skipCommand = true; // Abort execute
                        break;
                }
            }

            if (!skipCommand)
            {
                // Re-applies the empty-means-true rule after pre-evaluation. This matters for
                // DELAY_UPDATE and the declutter commands, whose empty expression was still
                // evaluated above.
                if (string.IsNullOrEmpty(action.Expression))
                    exprBool = true;

                // Reports the fixed True marker before the command runs, whatever value the
                // expression produced.
                UpdateLog(CommonStrings.True);

                try
                {
                    switch (cmd.ToUpperInvariant())
                    {
                        case CadCommands.MODEL_UPDATE:
                        case CadCommands.DRAFT_UPDATE:
                            // MODEL_UPDATE and DRAFT_UPDATE both update this model's own key.
                            // ModelUpdated is set only when the update call reports success.
                            if (SolidEdgeActions.UpdateModel(Main.KeyContext, model.Refkey, out erreval))
                            {
                                model.ModelUpdated = true;
                            }
                            break;
                        case CadCommands.FULL_RECOMPUTE:
                            // Updates the main assembly key whatever model this action belongs to,
                            // yet marks the current model as updated.
                            if (SolidEdgeActions.UpdateModel(Main.KeyContext, "$MAINASMKEY$", out erreval))
                            {
                                model.ModelUpdated = true;
                            }
                            break;
                        case CadCommands.ISO_VIEW:
                            // A failure here only fills erreval, which the final check turns into
                            // a failed result.
                            SolidEdgeActions.SetIsoView(Main.SEApp, out erreval);
                            break;
                        case CadCommands.ZOOM_FIT:
                            // This call has no error output, so a failure can surface only as an
                            // exception caught below.
                            SolidEdgeUtil.FitToView(Main.SEApp);
                            break;
                        case CadCommands.DELAY_UPDATE:
                            SolidEdgeActions.SetDelayUpdate(Main.SEApp, exprBool);
                            break;
                        case CadCommands.DECLUTTER_VIEW:
                        case CadCommands.DECLUTTER_ALIAS:
                            SolidEdgeActions.SetDeclutter(Main.SEApp, Main.AsmDoc, exprBool, out erreval);
                            break;
                        case CadCommands.START_CMD:
                            SolidEdgeActions.StartCommand(Main.AsmDoc, exprInteger);
                            break;
                        case CadCommands.MODEL_SELECT:
                            // A null or empty value clears the selection by passing a null key.
                            if (exprFMValue == null || exprFMValue.IsEmpty)
                            {
                                SolidEdgeActions.SetSelection(Main.KeyContext, null, out erreval);
                            }
                            else
                            {
                                if (exprFMValue.IsStructureType)
                                {
                                    // Builds the selection key from the structure's Key field: a
                                    // Key of "abc" selects "KEY:abc". A structure without that
                                    // field throws, which the catch below logs as a failure before
                                    // rethrowing.
                                    if (exprFMValue.Structure.get_Contains("Key"))
                                    {
                                        string exprStrKey = exprFMValue.Structure.get_FieldValueAsString("Key");
                                        SolidEdgeActions.SetSelection(Main.KeyContext, $"KEY:{exprStrKey}", out erreval);
                                    }
                                    else
                                    { 
                                        throw new ArgumentException("MODEL_SELECT: The structured value must contain a field named 'Key'");
                                    }
                                }
                                else
                                {
                                    // Any non-structure value is used through its string form as
                                    // the selection key.
                                    SolidEdgeActions.SetSelection(Main.KeyContext, exprFMValue.ToString(), out erreval);
                                }
                                // Only reached for non-empty values; an error after clearing the
                                // selection is caught instead by the final erreval check.
                                if (!string.IsNullOrEmpty(erreval))
                                {
                                    result = CompilerResult.Fail(src, erreval);
                                }
                                if (result.Failed)
                                    return result;
                            }
                            break;
                        case CadCommands.ADD_ALTFAM:
                            // An empty name and a rejected add both throw, so both go through the
                            // failure logging in the catch block.
                            if (string.IsNullOrEmpty(exprString))
                            {
                                throw new ArgumentException("ADD_ALTFAM: Cannot add assembly configuration with empty name.");
                            }
                            if (!SolidEdgeActions.AddAlternateAssembly(Main.AsmDoc, exprString))
                            {
                                throw new ArgumentException($"ADD_ALTFAM: Cannot add assembly configuration: {exprString}");
                            }
                            break;
                        case CadCommands.CLOSE_FILES:
                            // A false return counts as a failure only when it comes with a
                            // message. Without one, the command is logged with its argument as if
                            // it succeeded.
                            if (!SolidEdgeActions.CloseFiles(Main.KeyContext, exprString, false, out erreval))
                            {
                                if (!string.IsNullOrEmpty(erreval))
                                {
                                    result = CompilerResult.Fail(src, erreval);
                                }
                            }
                            break;
                        case CadCommands.RUN_MACRO:
                            // The macro receives the compiler's last committed values. Its
                            // warnings go straight to outWarnings, and failure follows the same
                            // message rule as CLOSE_FILES.
                            if (!SolidEdgeActions.RunMacro(Main.KeyContext, model.Refkey, exprString, Main.Compiler.LastCommittedValues, out outWarnings, out erreval))
                            {
                                if (!string.IsNullOrEmpty(erreval))
                                {
                                    result = CompilerResult.Fail(src, erreval);
                                }
                            }
                            break;
                        default:
                            // Unknown names return a failure without writing a log entry.
                            return CompilerResult.Fail(src, string.Format(strUnknown, cmd));
                    }
                }
                catch
                {
                    // Logs a fail entry, prefixed by the string argument when there is one, e.g.
                    // "Paint -FAIL-". A bare throw then rethrows and keeps the original stack
                    // trace.
                    string opername2 = strFail;
                    if (!string.IsNullOrEmpty(exprString))
                    {
                        opername2 = $"{exprString} {strFail}";
                    }
                    log.Add(model.Name, entityName, cmd, opername2);
                    // The error happened: Raise
                    throw;
                }
            }

            // String-argument commands log their argument in place of "done", e.g. RUN_MACRO with
            // "Paint" logs "Paint".
            string opername = strDone;
            if (!string.IsNullOrEmpty(exprString))
            {
                opername = exprString;
            }

            // Any leftover error text, for example from UpdateModel, SetIsoView or SetDeclutter,
            // turns an otherwise finished command into a logged failure.
            if (!string.IsNullOrEmpty(erreval))
            {
                log.Add(model.Name, entityName, cmd, strFail);
                return CompilerResult.Fail(src, erreval);
            }
            else
            { 
                log.Add(model.Name, entityName, cmd, opername);
                return result;
            }
        }
        #endregion
    }

    /// <summary>
    /// Command names compared against the upper-cased RefEntity; DECLUTTER_ALIAS lets "DECLUTTER"
    /// act as a second spelling of DECLUTTER_VIEW.
    /// </summary>
    public static class CadCommands
    {
        public const string MODEL_UPDATE = "MODEL_UPDATE";
        public const string DRAFT_UPDATE = "DRAFT_UPDATE";
        public const string DELAY_UPDATE = "DELAY_UPDATE";
        public const string DECLUTTER_VIEW = "DECLUTTER_VIEW";
        public const string DECLUTTER_ALIAS = "DECLUTTER";
        public const string FULL_RECOMPUTE = "FULL_RECOMPUTE";
        public const string MODEL_SELECT = "MODEL_SELECT";
        public const string ISO_VIEW = "ISO_VIEW";
        public const string ZOOM_FIT = "ZOOM_FIT";
        public const string START_CMD = "START_CMD";
        public const string ADD_ALTFAM = "ADD_ALTFAM";
        public const string CLOSE_FILES = "CLOSE_FILES";
        public const string RUN_MACRO = "RUN_MACRO";

        /// <summary>
        /// Only the main-assembly list offers DECLUTTER_VIEW, ISO_VIEW, ZOOM_FIT, ADD_ALTFAM and
        /// CLOSE_FILES, and it leaves out FULL_RECOMPUTE.
        /// </summary>
        public static string[] asmMainCmds = { MODEL_UPDATE, DELAY_UPDATE, DECLUTTER_VIEW, ISO_VIEW, ZOOM_FIT, MODEL_SELECT, ADD_ALTFAM, START_CMD, RUN_MACRO, CLOSE_FILES };
        /// <summary>
        /// The assembly and part lists hold the same six commands.
        /// </summary>
        public static string[] asmCommands = { MODEL_UPDATE, DELAY_UPDATE, FULL_RECOMPUTE, MODEL_SELECT, START_CMD, RUN_MACRO };
        public static string[] parCommands = { MODEL_UPDATE, DELAY_UPDATE, FULL_RECOMPUTE, MODEL_SELECT, START_CMD, RUN_MACRO };
        /// <summary>
        /// The drawing list offers DRAFT_UPDATE in place of MODEL_UPDATE and leaves out
        /// MODEL_SELECT.
        /// </summary>
        public static string[] dftCommands = { DRAFT_UPDATE, DELAY_UPDATE, FULL_RECOMPUTE, START_CMD, RUN_MACRO };
    }
}
