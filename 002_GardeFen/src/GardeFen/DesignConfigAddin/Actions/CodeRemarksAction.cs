/*
 * A rule action that only carries a note. Its two text fields are edited in plain text boxes,
 * checking always succeeds, and running it writes the note to the live log callback and to the log
 * manager without touching any model. It is offered at every license tier and for every model. It
 * can be conditioned but not deferred.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Actions
{
  public class CodeRemarksAction : BaseAction, IRuleAction
  {
    public CodeRemarksAction(MyEdgeBarControl main) : base(main) { }

    public ModelAction.EActionType ActionEnumType { get => ModelAction.EActionType.coderemarks; }
    public ModelAction.EActionCat ActionCategory { get => ModelAction.EActionCat.CatWorkflow; }
    public string ActionVersion { get => string.Empty; }
    public string ShortName { get => LanguageManager.LNG("action_remarks", "REMARKS"); }
    public string MenuName { get => LanguageManager.LNG("action_remarks_name", "Code Remarks"); }
    public string IconKey { get => "CODE-REMARKS"; }
    public string HelpID { get => "2062"; }
    public bool HasCustomExprEditor { get => true; }
    public bool CanBeDeferred { get => false; }
    public bool CanBeConditioned { get => true; }

    public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
    {
      // Both override arguments are ignored and the raw fields are joined. For example, short name
      // REMARKS, RefEntity "Step 1" and Expression "check holes" give "REMARKS - Step 1 check
      // holes".
      return ShortName + " - " + action.RefEntity + " " + action.Expression;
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
      // Seeds both fields with the same dash string before the new action is stored.
      action.Expression = "--------";
      action.RefEntity = "--------";
      return true;
    }
    public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
    {
      // Returns null rather than an empty list, so callers must handle a missing tag list.
      return null;
    }
    public string RefEntityAspectGetter(ModelAction action)
    {
      return action.RefEntity;
    }
    public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
    {
      // Prefilled from RefEntity; the entityText argument is not used.
      Control inputControl = new TextBox();
      inputControl.Text = action.RefEntity;
      return inputControl;
    }
    public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
    {
      // Returning false means the reference field has no button behaviour here.
      return false;
    }
    public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
    {
      return true;
    }
    public bool ExpressionCanBeEmpty(ModelAction action)
    {
      return true;
    }
    public string ExpressionAspectGetter(ModelAction action)
    {
      return action.Expression;
    }
    public Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText)
    {
      // Prefilled from Expression; exprText is not used.
      Control inputControl = new TextBox();
      inputControl.Text = action.Expression;
      return inputControl;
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
    public CompilerResult CheckAction(ModelInfo model, ModelAction action)
    {
      // No validation is done: the expression is free text and is never compiled.
      return CompilerResult.Ok();
    }
    public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
    {
      // The note is built from the raw fields without evaluating Expression, for example "REMARKS:
      // Step 1 check holes".
      string note = $"{ShortName}: {action.RefEntity} {action.Expression}";
      UpdateLog(note);
      // The model and run context are not used, so executing a remark has no effect on any
      // document.
      log.Add(note);
      outWarnings = string.Empty;
      return CompilerResult.Ok();
    }
  }
}
