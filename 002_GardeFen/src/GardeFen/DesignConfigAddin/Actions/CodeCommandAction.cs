/*
 * Defines a workflow rule action that runs one command picked from the fixed list in CodeCommands
 * and uses the action's expression as that command's argument. The editor fills a drop-down list
 * with the command names. CheckAction compiles the expression as a string or a boolean, depending
 * on the command. ExecuteAction works in two passes: the first switch evaluates the expression,
 * and EXIT_OK, EXIT_FAIL, EXIT_RESTART or a false condition end the call there. The second switch
 * then launches a file, shows a dialog, or sets pending flags on the shared ModelRunContext.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Engine;
using static GardeFen.DesignConfigAddin.ModelAction;
using GardeFen.VisualBasic.Utility;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Actions;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Actions
{
    public partial class CodeCommandAction : BaseAction, IRuleAction
    {
        public CodeCommandAction(MyEdgeBarControl main) : base(main) { }

        /// <summary>
        /// This is an explicit interface implementation, so ActionEnumType can only be reached
        /// through an IRuleAction reference, not through a CodeCommandAction variable.
        /// </summary>
        EActionType IRuleAction.ActionEnumType => ModelAction.EActionType.codecommand;

        public EActionCat ActionCategory => ModelAction.EActionCat.CatWorkflow;

        public string ActionVersion => string.Empty;

        public string ShortName => LanguageManager.LNG("action_codecommand", "COMMAND");

        public string MenuName => LanguageManager.LNG("action_codecommand_name", "Code Command");

        public string IconKey => "CODE-COMMAND";

        public string HelpID => "2065";

        public bool HasCustomExprEditor => false;

        public bool CanBeDeferred => false;

        /// <summary>
        /// Returning true lets a command sit behind a condition, unlike the group-end action, which
        /// returns false.
        /// </summary>
        public bool CanBeConditioned => true;

        public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
        {
            // The template has two placeholders and is handed to MakeShortDescription together
            // with the action and both override strings.
            return MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
        }

        public bool IsActionLicensed(int tierLevel0Based)
        {
            return true;
        }

        public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
        {
            return true;
        }

        public bool BeforeNewRuleAction(ModelAction action)
        {
            return true;
        }


        /// <summary>
        /// Returns an empty list rather than null, so this action adds no extra tags.
        /// </summary>
        public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            List<ActionInfoUtil.TagDescriptor> tags = new List<ActionInfoUtil.TagDescriptor>();

            return tags;
        }

        #region REFENTITY

        public string RefEntityAspectGetter(ModelAction action)
        {
            return action.UserOrRefEntity;
        }

        /// <summary>
        /// Builds a DropDownList combo holding every command name, so only listed names can be
        /// chosen. The stored RefEntity is preselected only when it is non-blank and the list
        /// actually has items. For example, a null model leaves the combo empty and nothing is
        /// selected.
        /// </summary>
        public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
        {
            Control control;
            ComboBox comboEntities;

            control = new ComboBox();
            comboEntities = (ComboBox)control;

            UIUtil.FixWindow11Combo(comboEntities);
            comboEntities.DropDownStyle = ComboBoxStyle.DropDownList;

            FillComboWithCodeCommands(comboEntities, model);

            if (!string.IsNullOrWhiteSpace(action.RefEntity))
                if (comboEntities.Items.Count > 0)
                    UIUtil.SelectComboValue(comboEntities, action.RefEntity);

            return control;
        }

        public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
        {
            return false;
        }

        /// <summary>
        /// Copies the chosen command name back through entityText and always accepts the edit.
        /// </summary>
        public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
        {
            ComboBox comboEntities;
            object resultName;

            comboEntities = (ComboBox)control;
            resultName = comboEntities.SelectedItem;
            // With no selection, entityText keeps the value it came in with.
            if (resultName != null)
                entityText = (string)resultName;

            return true;
        }

        /// <summary>
        /// Clears the combo and refills it with the command names. Any exception is shown in a
        /// dialog owned by Main instead of being passed up to RefEntityCreateControl.
        /// </summary>
        void FillComboWithCodeCommands(ComboBox combo, ModelInfo model)
        {
            try
            {
                combo.Items.Clear();
                if (combo == null)
                    return;

                // A null model returns after the clear, so the combo stays empty.
                if (model == null)
                    return;

                List<string> commands;
                // Copies the shared static array into a new list before handing it to the fill
                // helper.
                commands = new List<string>();
                commands.AddRange(CodeCommands.AllCommands);

                UIUtil.FillComboWithStrings(combo, commands);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        #endregion

        #region EXPRESSION

        /// <summary>
        /// An empty expression is allowed only for these three commands. The comparisons are
        /// case-sensitive, so "exit_loop" returns false here even though CheckAction accepts it
        /// after upper-casing.
        /// </summary>
        public bool ExpressionCanBeEmpty(ModelAction action)
        {
            if (action.RefEntity == "EXIT_RESTART")
                return true;
            if (action.RefEntity == "EXIT_LOOP")
                return true;
            if (action.RefEntity == "EXIT_MODEL")
                return true;

            return false;
        }

        /// <summary>
        /// Outside debug mode the tooltip is the raw expression. In debug mode the expression is
        /// evaluated and shown as a parameter list.
        /// </summary>
        public string ExpressionTooltip(ModelAction action, bool debug)
        {
            if (!debug)
                return action.Expression;

            return MakeParamsTooltip(action, PreviewActionParams(action));
        }

        /// <summary>
        /// Evaluates the expression as a string and stores it under the key "Command " + RefEntity.
        /// The error text from the evaluation is not checked, so the value is added whatever
        /// EvalAsString reports. An exception leaves the dictionary empty.
        /// </summary>
        Dictionary<string, string> PreviewActionParams(ModelAction action)
        {
            Dictionary<string, string> prms;
            prms = new Dictionary<string, string>();
            try
            {
                string eval;
                string error;
                eval = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out error);

                prms.Add("Command " + action.RefEntity, eval);
            }
            catch { } // on purpose ignore all errors (preview)
            return prms;
        }

        #endregion

        #region CHECK AND EXECUTE

        /// <summary>
        /// Validates by command name. A null RefEntity becomes "" and names are upper-cased first,
        /// so "exit_ok" is checked like "EXIT_OK". An empty or unlisted name fails, for example
        /// with "Unknown command: ".
        /// </summary>
        public CompilerResult CheckAction(ModelInfo model, ModelAction action)
        {
            string txtUnknown;
            string refEntity;

            txtUnknown = LanguageManager.LNG("actions_unknown_command", "Unknown command: {0}");

            refEntity = (action.RefEntity ?? "").ToUpperInvariant();
            switch (refEntity)
            {
                case "EXECUTE":
                case "MESSAGE":
                case "EXIT_OK":
                case "EXIT_FAIL":
                case "EXIT_RESTART":
                    // These five commands take text (a file plus arguments, a message, or an exit
                    // message), so the expression must compile to a string.
                    return Main.Compiler.CheckExpression(action.Expression, "string");
                case "EXIT_MODEL":
                case "EXIT_LOOP":
                    // These two commands act as conditions, so the expression must compile to a
                    // boolean.
                    return Main.Compiler.CheckExpression(action.Expression, "boolean");
                default:
                    return CompilerResult.Fail(MenuName, string.Format(txtUnknown, refEntity), null);
            }
        }

        /// <summary>
        /// Returns a failure as soon as evaluation reports an error. EXIT_OK, EXIT_FAIL and
        /// EXIT_RESTART never reach the second switch, and neither do EXIT_LOOP or EXIT_MODEL when
        /// their condition is false. Only EXECUTE and MESSAGE get to the final log entry at the
        /// end.
        /// </summary>
        public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
        {
            string txtCmd;
            string txtDone;
            string txtFail;
            string txtUnknown;
            string txtLoopStack;

            // Warnings are never produced by this action.
            outWarnings = string.Empty;

            txtCmd = LanguageManager.LNG("runner_log_codecmd_source", "CodeCommand[{0}]/CMD={1}");
            txtUnknown = LanguageManager.LNG("actions_unknown_command", "Unknown command: {0}");
            txtDone = LanguageManager.LNG("runner_log_done", "-done-");
            txtFail = LanguageManager.LNG("runner_log_fail", "-FAIL-");
            txtLoopStack = LanguageManager.LNG("runner_log_err_loopstack", "Unbalanced loop stack, please check syntax.");

            CompilerResult result;
            result = GardeFen.DesignConfigAddin.Engine.CompilerResult.Ok();

            string source;
            string message;
            string error;

            // source names the failing action in error results. For example, model "Main" with
            // RefEntity "MESSAGE" gives "CodeCommand[Main]/CMD=MESSAGE".
            source = string.Format(txtCmd, model.Name, action.RefEntity);
            message = null;
            error = string.Empty;

            // RefEntity must be non-null here, because it is upper-cased without the "" fallback
            // that CheckAction uses. An unlisted name matches no case, falls through with message
            // still null, and is rejected by the default branch of the second switch.
            switch (action.RefEntity.ToUpperInvariant())
            {
                case "EXECUTE":
                    {
                        message = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out error);

                        if (!string.IsNullOrEmpty(error))
                            result = CompilerResult.Fail(source, error);
                        if (result.Failed)
                            return result;
                        break;
                    }
                case "MESSAGE":
                    {
                        message = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out error);

                        if (!string.IsNullOrEmpty(error))
                            result = CompilerResult.Fail(source, error);
                        if (result.Failed)
                            return result;

                        break;
                    }
                case "EXIT_LOOP":
                    {
                        bool eval;

                        eval = Main.Compiler.Runtime.EvalAsBool(action.Expression, out error);

                        if (!string.IsNullOrEmpty(error))
                            result = CompilerResult.Fail(source, error);
                        if (result.Failed)
                            return result;

                        // A false condition ends the call with Ok. No flag is set and nothing is
                        // logged.
                        if (!eval)
                            return result;

                        break;
                    }
                case "EXIT_MODEL":
                    {
                        bool eval;

                        eval = Main.Compiler.Runtime.EvalAsBool(action.Expression, out error);

                        if (!string.IsNullOrEmpty(error))
                            result = CompilerResult.Fail(source, error);
                        if (result.Failed)
                            return result;

                        if (!eval)
                            return result;

                        break;
                    }
                case "EXIT_OK":
                    {
                        message = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out error);

                        if (!string.IsNullOrEmpty(error))
                            result = CompilerResult.Fail(source, error);
                        if (result.Failed)
                            return result;

                        // Only sets the pending flag and returns the evaluated text as the Ok
                        // message. Ending the process is left to whoever reads runContext.
                        runContext.ExitProcessPending = true;
                        return CompilerResult.Ok(message);
                    }
                case "EXIT_FAIL":
                    {
                        message = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out error);

                        if (!string.IsNullOrEmpty(error))
                            result = CompilerResult.Fail(source, error);
                        if (result.Failed)
                            return result;

                        // The evaluated text becomes the failure message, with an empty source. No
                        // run-context flag is set.
                        return CompilerResult.Fail("", message, "");
                    }
                case "EXIT_RESTART":
                    {
                        message = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out error);

                        if (!string.IsNullOrEmpty(error))
                            result = CompilerResult.Fail(source, error);
                        if (result.Failed)
                            return result;

                        // Like EXIT_OK, this only sets a pending flag and returns the evaluated
                        // message.
                        runContext.ExitRestartPending = true;
                        return CompilerResult.Ok(message);
                    }
            }

            // Reached only by EXECUTE, MESSAGE, EXIT_LOOP or EXIT_MODEL with a true condition, and
            // unknown names.
            UpdateLog(CommonStrings.True);

            switch (action.RefEntity.ToUpperInvariant())
            {
                case "EXECUTE":
                    {
                        string[] xx;

                        // The first token of the evaluated string is the file and the remaining
                        // tokens are its arguments. An empty split fails before any path checks.
                        xx = StringsUtil.SafeSplitArguments(message);
                        if (xx == null || xx.Length == 0)
                            return CompilerResult.Fail("Expression containing element to execute is empty");

                        string xfile;
                        xfile = StringsUtil.RemoveQuote(xx[0]);
                        // Absolute paths are rejected. The relative name is resolved through
                        // Main.ResolveFile, and the file must exist on disk.
                        if (PathUtil.IsFullPath(xfile))
                            return CompilerResult.Fail("Full path are not supported, use path relative to main assembly.");
                        string xpath;
                        xpath = Main.ResolveFile(xfile);
                        if (string.IsNullOrEmpty(xpath) || !System.IO.File.Exists(xpath))
                            return CompilerResult.Fail("File not found: " + xfile);

                        // The remaining tokens are re-joined with single spaces. For example, a
                        // split of ["tool.exe", "-x", "1"] gives the arguments "-x 1".
                        string xargs = string.Join(" ", xx.Skip(1).ToArray()).Trim();

                        try
                        {
                            // Strings passed to the callback that start with "!" are logged as
                            // warnings with the "!" removed, so "!disk low" becomes the warning
                            // "disk low". All other strings are logged as normal entries.
                            Action<string> flog = (s) => { if (s.StartsWith("!")) log.AddWarning(s.Substring(1)); else log.Add(s); };
                            ProcessUtils.ShellExecute(xpath, xargs, flog);
                        }
                        catch (Exception ex)
                        {
                            // The exception is not rethrown. Storing its message in error makes
                            // the final step log "-FAIL-" and return a failure.
                            error = ex.Message;
                        }
                        break;
                    }
                case "MESSAGE":
                    {
                        UIUtil.ShowInfoDialog(Main.Window, message);
                        break;
                    }
                case "EXIT_LOOP":
                    {
                        // Both skip flags are set before the stack check, so they stay set even
                        // when the check below fails.
                        runContext.LoopSkipPending = true;
                        runContext.LoopSkipScopeLevel = action.Indent;

                        if (runContext.LoopStack == null || runContext.LoopStack.Count == 0)
                            return CompilerResult.Fail("Exit Loop", txtLoopStack, action.LinkID(model));

                        LoopContext routine;
                        routine = runContext.LoopStack.Peek();
                        // Setting the index equal to the count puts the innermost loop at its end.
                        // For example, with a count of 5 the index becomes 5.
                        routine.LoopIndex = routine.LoopCount;

                        string msg;
                        msg = "Loop skipped, no items enumerated.";
                        log.Add(msg);
                        UpdateLog(msg);
                        return CompilerResult.Ok();
                    }
                case "EXIT_MODEL":
                    {
                        // Like the exit commands, this only records a pending flag on the run
                        // context.
                        runContext.ExitModelPending = true;
                        return CompilerResult.Ok();
                    }
                default:
                    {
                        return CompilerResult.Fail(source, string.Format(txtUnknown, action.RefEntity), null);
                    }
            }

            // Only EXECUTE and MESSAGE get here. When the evaluated message is empty, the log
            // shows "-done-".
            string finalMessage;

            finalMessage = txtDone;
            if (!string.IsNullOrEmpty(message))
                finalMessage = message;

            // error can be non-empty here only because of an EXECUTE exception, since evaluation
            // errors already returned earlier. The log gets "-FAIL-" while the exception text goes
            // into the returned result.
            if (!string.IsNullOrEmpty(error))
            {
                log.Add(model.Name, ShortName, action.RefEntity, txtFail, false);
                return CompilerResult.Fail(source, error, null);
            }
            else
            {
                log.Add(model.Name, ShortName, action.RefEntity, finalMessage, false);
                return result;
            }
        }

        #endregion
    }

    /// <summary>
    /// Holds the seven command names offered in the editor combo. Each name must match a case label
    /// in CheckAction and ExecuteAction, or it is reported as unknown.
    /// </summary>
    public static class CodeCommands
    {
        public static string[] AllCommands = new string[]
        {
            "EXECUTE",
            "MESSAGE",
            "EXIT_LOOP",
            "EXIT_OK",
            "EXIT_FAIL",
            "EXIT_MODEL",
            "EXIT_RESTART",
        };
    }
}
