/*
 * Implements a workflow rule action that evaluates an expression and stores its value in a runtime
 * variable named by the action's entity. The entity text is normalized with RuleUtil.Variabilize
 * when edited, when checked and when run, and an empty result fails each step. CheckAction
 * validates that name and then hands the expression to the compiler's checker. ExecuteAction
 * evaluates the expression through the compiler's runtime, sets the variable, and reports a
 * one-line note to the live log callback and the log manager. Expression editing uses BaseAction's
 * defaults.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Actions
{
    /// <summary>
    /// Code Eval: evaluates the
    /// expression and stores the result in the variable the entity names, so the actions after it
    /// can use it. The compiler declares that variable beforehand with the expression's type
    /// (ExpressCompiler.AddEvalVarsType).
    /// </summary>
    public class CodeEvalAction : BaseAction, IRuleAction
    {
        public CodeEvalAction(MyEdgeBarControl main) : base(main) { }

        public ModelAction.EActionType ActionEnumType => ModelAction.EActionType.codeeval;

        public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatWorkflow;

        public string ActionVersion => string.Empty;

        public string ShortName => LanguageManager.LNG("action_codeeval", "EVAL");

        public string MenuName => LanguageManager.LNG("action_codeeval_name", "Code Eval");

        public string IconKey => "CODE-EVAL";

        public string HelpID => "2066";

        public bool HasCustomExprEditor => false;

        public bool CanBeDeferred => false;

        public bool CanBeConditioned => true;

        public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
        {
            // Because this class is an IRuleAction, {0} comes from RefEntityAspectGetter; with
            // ShortName "EVAL", entity "total" and expression "a+b" the text is "EVAL [total] <--
            // a+b".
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

        public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            return null;
        }

        /// <summary>The entity is the name of the variable that receives the result.</summary>
        public string RefEntityAspectGetter(ModelAction action)
        {
            return action.RefEntity;
        }

        public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
        {
            return new TextBox { Text = action.RefEntity };
        }

        public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
        {
            return false;
        }

        public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
        {
            // The normalized name is handed back through the ref parameter, and the edit reports
            // false when normalization leaves nothing.
            entityText = RuleUtil.Variabilize(control.Text);
            return !string.IsNullOrEmpty(entityText);
        }

        public bool ExpressionCanBeEmpty(ModelAction action)
        {
            return false;
        }

        public string ExpressionTooltip(ModelAction action, bool debug)
        {
            return action.Expression;
        }

        public CompilerResult CheckAction(ModelInfo model, ModelAction action)
        {
            // The check uses the same normalization as ExecuteAction, so a name accepted here is
            // also accepted at run time.
            if (string.IsNullOrEmpty(RuleUtil.Variabilize(action.RefEntity)))
                return CompilerResult.Fail(MenuName, LanguageManager.LNG("actions_eval_missing_name", "The variable to evaluate into has no name."), action.LinkID(model));
            return Main.Compiler.CheckExpression(action.Expression, null, true);
        }

        public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
        {
            outWarnings = string.Empty;
            // The label for failures and logs uses the entity as typed, not its normalized form.
            string source = string.Format(LanguageManager.LNG("runner_log_codeeval_source", "CodeEval[{0}]/VAR={1}"), model.Name, action.RefEntity);
            string evalVar = RuleUtil.Variabilize(action.RefEntity);
            if (string.IsNullOrEmpty(evalVar))
                return CompilerResult.Fail(source, LanguageManager.LNG("actions_eval_missing_name", "The variable to evaluate into has no name."), action.LinkID(model));

            FMValue value = Main.Compiler.Runtime.EvalExpression(action.Expression, null, out string error);
            // On an error, nothing is stored, so the variable keeps whatever value it had before.
            if (!string.IsNullOrEmpty(error))
                return CompilerResult.Fail(source, error, action.LinkID(model));

            // The value is stored under the normalized name, the same one CheckAction tested.
            Main.Compiler.Runtime.SetVar(evalVar, value);
            string note = $"{ShortName}: {evalVar} = {value}";
            // Either sink may be null; the note goes to each one that is present.
            UpdateLog?.Invoke(note);
            log?.Add(note);
            return CompilerResult.Ok();
        }
    }
}
