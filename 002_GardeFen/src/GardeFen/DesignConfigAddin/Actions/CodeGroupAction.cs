/*
 * Defines the rule action that opens a conditional group in a workflow. At run time it logs itself
 * and evaluates its expression as a boolean. When the result is false, it marks the run context to
 * skip the group and records the action's indent as the scope level. At design time CheckAction
 * compiles the expression against the boolean type, and the debug tooltip previews the evaluated
 * condition. The editor hooks give the reference entity a plain text box and provide no custom
 * expression control.
 */
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.Managers;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Actions
{
	public class CodeGroupAction : BaseAction, IRuleAction
	{
		public CodeGroupAction(MyEdgeBarControl main) : base(main) { }

		public ModelAction.EActionType ActionEnumType { get { return ModelAction.EActionType.codegroup; } }
		public ModelAction.EActionCat ActionCategory { get { return ModelAction.EActionCat.CatWorkflow; } }
		public string ActionVersion { get { return string.Empty; } }
		public string ShortName { get { return LanguageManager.LNG("action_codegroup", "GROUP"); } }
		public string MenuName { get { return LanguageManager.LNG("action_codegroup_name", "Group Start"); } }
		public string IconKey { get { return "CODE-GROUP"; } }
		
		public string HelpID { get { return "2063"; } }
		public bool HasCustomExprEditor { get { return false; } }
		public bool CanBeDeferred { get { return false; } }
		public bool CanBeConditioned { get { return false; } }

		public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
		{ 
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
			action.Expression = "";
			// A new group starts with an empty condition and the fixed label "CONDITION", which
			// ShortDescription then shows before the expression.
			action.RefEntity = "CONDITION";
			return true;
		}

		public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
		{ 
			return null;
		}


		public string RefEntityAspectGetter(ModelAction action)
		{
			return action.RefEntity;
		}

		/// <summary>
		/// A plain TextBox is seeded from the current RefEntity. RefEntityAfterCellEdit accepts the
		/// edited text as typed, without passing it through RuleUtil.Variabilize.
		/// </summary>
		public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
		{
			Control item;
			item = new TextBox();
			((TextBox)item).Text = action.RefEntity;
			return item;
		}

		public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
		{
			return false;
		}
		
		public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
		{
			return true;
		}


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
			if (!debug)
				return action.Expression;
			else
				return MakeParamsTooltip(action, PreviewActionParams(action));
		}

		/// <summary>
		/// Evaluates the condition against the current runtime state for the debug tooltip. Any
		/// exception is swallowed, so the tooltip just lacks the GroupCondition entry instead of
		/// failing.
		/// </summary>
		private Dictionary<string, string> PreviewActionParams(ModelAction action)
		{
			var paramsDictionary = new Dictionary<string, string>();

			try
			{
				var cond = Main.Compiler.Runtime.EvalAsBool(action.Expression, out var _);
				paramsDictionary.Add("GroupCondition", cond.ToString());
			}
			catch { }

			return paramsDictionary;
		}


		public CompilerResult CheckAction(ModelInfo model, ModelAction action)
		{
			// The design-time check only requires that the expression compile to a boolean result.
			return Main.Compiler.CheckExpression(action.Expression, "boolean");
		}

		public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
		{
			outWarnings = string.Empty;
			var res = CompilerResult.Ok();

			string msg = ShortName + " " + action.RefEntity + " : " + action.Expression;
			log.Add(msg);
			UpdateLog(msg);

			// Evaluation errors come back as text in errEval, not as an exception. A non-empty
			// error returns a Fail result before any skip state is touched.
			bool condition = Main.Compiler.Runtime.EvalAsBool(action.Expression, out var errEval);
			
			if (!string.IsNullOrEmpty(errEval)) 
			{ 
				res = CompilerResult.Fail("Group", errEval, null);
			}

			if (res.Failed)
				return res;

			// A true condition leaves the run context unchanged. A false one sets GroupSkipPending
			// and stores the group's indent; for example, a group at indent 2 records scope level
			// 2.
			if (!condition)
			{
				runContext.GroupSkipPending = true;
				runContext.GroupSkipScopeLevel = action.Indent;
				log.AddWarning("Group condition is false, skip grouped actions.");
			}

			return CompilerResult.Ok();
		}
	}
}
