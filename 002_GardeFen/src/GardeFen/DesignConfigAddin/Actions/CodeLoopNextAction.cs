/*
 * Defines the NEXT action that closes a ForEach loop. ExecuteAction peeks at the innermost
 * LoopContext pushed by CodeLoopAction. Once every item has been assigned, it pops that context.
 * Otherwise it binds the next item to the loop variable, advances LoopIndex and sets
 * LoopNextJumpPending on the run context. The action is offered in the editor only while the model
 * has more loop starts than NEXT actions. Its design check always succeeds.
 */
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.Managers;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Actions
{
	public class CodeLoopNextAction : BaseAction, IRuleAction
	{
		public CodeLoopNextAction(MyEdgeBarControl main) : base(main) { }

		public ModelAction.EActionType ActionEnumType { get { return ModelAction.EActionType.codeloopnext; } }
		public ModelAction.EActionCat ActionCategory { get { return ModelAction.EActionCat.CatWorkflow; } }
		public string ActionVersion { get { return string.Empty; } }
		public string ShortName { get { return LanguageManager.LNG("action_codeloopnext", "NEXT"); } }
		public string MenuName { get { return LanguageManager.LNG("action_codeloopnext_name", "Next Loop"); } }
		public string IconKey { get { return "CODE-LOOPNEXT"; } }
		
		public string HelpID { get { return "2064"; } }
		public bool HasCustomExprEditor { get { return true; } }
		public bool CanBeDeferred { get { return false; } }
		public bool CanBeConditioned { get { return false; } }


		public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
		{ 
			return ShortName + " - " + action.RefEntity;
		}


		public bool IsActionLicensed(int tierLevel0Based)
		{ 
			return true;
		}

		public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
		{
			// Counts cover the whole model without regard to order or nesting. For example, two
			// FOREACH actions and one NEXT enable it, while equal counts disable it.
			var loopCount = model.OrderedActions().Count(act => act.Type == ModelAction.EActionType.codeloop);
			var loopNext = model.OrderedActions().Count(act => act.Type == ModelAction.EActionType.codeloopnext);
			return loopCount > loopNext;
		}

		public bool BeforeNewRuleAction(ModelAction action)
		{
			action.Expression = "";
			action.RefEntity = "";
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
			entityText = RuleUtil.Variabilize(entityText);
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
			return action.Expression;
		}


		public CompilerResult CheckAction(ModelInfo model, ModelAction action)
		{
			return CompilerResult.Ok();
		}

		public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
		{
			outWarnings = string.Empty;

			// This message is logged only on the pop path. A continuing iteration logs its own
			// iteration message instead.
			string msg = ShortName.ToUpper() + " " + action.RefEntity;

			// A null or empty loop stack means there is no loop to advance, so the action fails
			// with the unbalanced-stack message.
			if (runContext.LoopStack == null || runContext.LoopStack.Count == 0)
			{
				return CompilerResult.Fail("Next Loop", LanguageManager.LNG("runner_log_err_loopstack", "Umbalanced loop stack, please check syntax."), action.LinkID(model));
			}

			var curLoop = runContext.LoopStack.Peek();

			// LoopIndex counts the items already assigned. With 3 items, FOREACH leaves index 1,
			// the first NEXT assigns List[1] and sets index 2, and the second assigns List[2] and
			// sets index 3. The third NEXT sees 3 >= 3 and pops.
			if (curLoop.LoopIndex >= curLoop.LoopCount) // no more loops, pop the stack
			{
				runContext.LoopStack.Pop();

				log.Add(msg);
				UpdateLog(msg);

				return CompilerResult.Ok();
			}

			var values = curLoop.LoopValueList;

			// unwrapped iteration item
			var loopItem = values.List[curLoop.LoopIndex];
			// Because LoopIndex is 1-based, reading List[LoopIndex] before incrementing yields the
			// next item.
			loopItem = loopItem.UnwrapVariant();

			curLoop.LoopIndex += 1;

			msg = $"Iteration {curLoop.LoopIndex} of {curLoop.LoopCount} --> {curLoop.ItemLoopVarName}={loopItem.ToUIString(1024, "")}";
			log.Add(msg);
			UpdateLog(msg);

			// The jump flag is set only when another iteration follows. The pop path leaves it
			// unset.
			runContext.LoopNextJumpPending = true;

			// AddVar rebinds the same loop variable name with the new item and its type.
			Main.Compiler.Runtime.AddVar(curLoop.ItemLoopVarName, loopItem.TypeName, loopItem, "Loop item variable", "Loop");

			return CompilerResult.Ok();
		}

	}
}
