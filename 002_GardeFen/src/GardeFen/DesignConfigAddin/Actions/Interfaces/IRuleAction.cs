/*
 * Contract that each rule action implements. Read-only properties give its identity, category,
 * labels, icon key and help ID, and say whether it can be deferred or conditioned. Gate methods
 * decide licensing and whether the action is enabled for a model. Two parallel sets of grid-cell
 * callbacks, one for the reference entity and one for the expression, supply display text, create
 * an editor control, handle its button and write back edits. CheckAction validates a configured
 * action, and ExecuteAction runs it against a model.
 */
namespace GardeFen.DesignConfigAddin.Actions.Interfaces
{
   using GardeFen.DesignConfigAddin.Engine;
   using GardeFen.Managers;

   using System;
   using System.Collections.Generic;
   using System.Windows.Forms;

   public interface IRuleAction
   {
      ModelAction.EActionType ActionEnumType { get; }
      ModelAction.EActionCat ActionCategory { get; }
      string ActionVersion { get; }
      string ShortName { get; }
      string MenuName { get; }
      string IconKey { get; }
      string HelpID { get; }
      bool HasCustomExprEditor { get; }
      bool CanBeDeferred { get; }
      bool CanBeConditioned { get; }

      string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride);
      bool IsActionLicensed(int tierLevel0Based);
      bool IsActionEnabled(ModelInfo model, int tierLevel0Based);
      bool BeforeNewRuleAction(ModelAction action);

      string RefEntityAspectGetter(ModelAction action);
      Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText);
      bool RefEntityButtonClickEvent(Control control, ModelInfo model);
      /// <summary>
      /// entityText is passed by ref so the implementation can replace the text the cell shows, for
      /// example with a display name.
      /// </summary>
      bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText);

      bool ExpressionCanBeEmpty(ModelAction action);
      string ExpressionAspectGetter(ModelAction action);
      string ExpressionTooltip(ModelAction action, bool debug);
      Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText);
      bool ExpressionButtonClickEvent(Control control, ModelInfo model, ModelAction action);
      bool ExpressionAfterCellEdit(Control control, ModelAction action, ref string exprNewText);

      List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based);
      CompilerResult CheckAction(ModelInfo model, ModelAction action);
      /// <summary>
      /// Implementations push progress text through UpdateLog, return any warnings through
      /// outWarnings and report failure in the CompilerResult.
      /// </summary>
      CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings);
   }
}
