/*
 * Defines the rule action that closes a code group. It has no entity editor, its check always
 * passes, and running it does nothing. Its main logic is in IsActionEnabled, which offers the
 * action only while the model has more group starts than group ends, counted over all actions
 * regardless of where they sit. A new instance starts with an empty entity and expression.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Engine;
using static GardeFen.DesignConfigAddin.ModelAction;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Actions
{
    public class CodeGroupEndAction : BaseAction, IRuleAction
    {
        public CodeGroupEndAction(MyEdgeBarControl main) : base(main) { }

        /// <summary>
        /// Implemented as a public property here, unlike CodeCommandAction, which implements
        /// ActionEnumType explicitly.
        /// </summary>
        public ModelAction.EActionType ActionEnumType => ModelAction.EActionType.codegroupend;

        public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatWorkflow;

        public string ActionVersion => string.Empty;

        public string ShortName => LanguageManager.LNG("action_codegroupend", "ENDGROUP");

        public string MenuName => LanguageManager.LNG("action_codegroupend_name", "Group End");

        public string IconKey => "CODE-GROUPEND";

        public string HelpID => "2063";

        public bool HasCustomExprEditor => true;

        public bool CanBeDeferred => false;

        /// <summary>
        /// A group end cannot sit behind a condition.
        /// </summary>
        public bool CanBeConditioned => false;

        public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
        {
            // Plain concatenation that ignores both overrides. With the entity and expression
            // empty, the result is "ENDGROUP - " plus a trailing space.
            return ShortName + " - " + action.RefEntity + " " + action.Expression;
        }

        public bool IsActionLicensed(int tierLevel0Based)
        {
            return true;
        }

        /// <summary>
        /// Counts across the whole model, not relative to any position. For example, 3 group starts
        /// and 2 ends returns true, while 2 and 2 returns false.
        /// </summary>
        public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
        {
            int beginnigPoints;
            int endPoints;

            beginnigPoints = model.OrderedActions().Count(act => act.Type == EActionType.codegroup);
            endPoints = model.OrderedActions().Count(act => act.Type == EActionType.codegroupend);
            return beginnigPoints > endPoints;
        }

        /// <summary>
        /// Clears both fields so every new group end starts blank.
        /// </summary>
        public bool BeforeNewRuleAction(ModelAction action)
        {
            action.Expression = "";
            action.RefEntity = "";

            return true;
        }

        public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            // Returns null, not an empty list.
            return null;
        }

        #region REFENTITY

        public string RefEntityAspectGetter(ModelAction action)
        {
            return "";
        }

        /// <summary>
        /// No editing control is created for the entity.
        /// </summary>
        public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
        {
            return null;
        }

        public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
        {
            return false;
        }

        public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
        {
            return true;
        }

        #endregion

        #region EXPRESSION

        public bool ExpressionCanBeEmpty(ModelAction action)
        {
            return false;
        }

        public string ExpressionAspectGetter(ModelAction action)
        {
            return action.Expression;
        }

        public Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText)
        {
            return null;
        }

        public bool ExpressionButtonClickEvent(Control control, ModelInfo model, ModelAction action)
        {
            return true;
        }

        public bool ExpressionAfterCellEdit(Control control, ModelAction action, ref string exprNewText)
        {
            return true;
        }

        public string ExpressionTooltip(ModelAction action, bool debug)
        {
            return action.Expression;
        }

        #endregion

        #region CHECK AND EXECUTE

        /// <summary>
        /// The check always passes, because there is nothing to validate.
        /// </summary>
        public CompilerResult CheckAction(ModelInfo model, ModelAction action)
        {
            return CompilerResult.Ok();
        }

        /// <summary>
        /// Running the action has no effect and produces no warnings.
        /// </summary>
        public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
        {
            outWarnings = string.Empty;
            return CompilerResult.Ok();
        }

        #endregion
    }
}
