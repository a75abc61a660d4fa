/*
 * Defines the ForEach loop-start action. ExecuteAction evaluates the expression as a list and, in
 * "structure" mode, turns a list of lists into records of a generated structure type. An empty
 * list sets the loop-skip flags on the run context and pushes nothing. Otherwise it pushes a
 * LoopContext with LoopIndex 1 onto runContext.LoopStack and binds the first item to the loop
 * variable. CodeLoopNextAction later advances that same LoopContext. Loop options are stored in
 * action.Parameters under the Param_ keys and are edited through FormCodeLoop.
 */
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.Managers;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Actions
{
	public class CodeLoopAction : BaseAction, IRuleAction
	{
		/// <summary>
		/// These are keys into action.Parameters. ItemType selects "structure" mode, and ItemFields
		/// holds the serialized field definitions used to build each record.
		/// </summary>
		public static readonly string Param_Values = "Values";
		public static readonly string Param_ItemType = "ItemType";
		public static readonly string Param_ItemFields = "ItemFields";
		public static readonly string Param_FormState = "FormState";

		public CodeLoopAction(MyEdgeBarControl main) : base(main) { }

		public ModelAction.EActionType ActionEnumType { get { return ModelAction.EActionType.codeloop; } }
		public ModelAction.EActionCat ActionCategory { get { return ModelAction.EActionCat.CatWorkflow; } }
		public string ActionVersion { get { return string.Empty; } }
		public string ShortName { get { return LanguageManager.LNG("action_codeloop", "FOREACH"); } }
		public string MenuName { get { return LanguageManager.LNG("action_codeloop_name", "ForEach Loop"); } }
		public string IconKey { get { return "CODE-LOOP"; } }
		public string HelpID { get { return "2064"; } }
		public bool HasCustomExprEditor { get { return true; } }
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
			// A new loop starts with the loop variable named "Item" and an empty list expression.
			action.RefEntity = "Item";
			return true;
		}

		public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
		{ 
			return null;
		}


		public string RefEntityAspectGetter(ModelAction action)
		{
			string entTxt = action.RefEntity;
			// A blank variable name is shown as the missing-variable placeholder instead of an
			// empty cell.
			if (string.IsNullOrWhiteSpace(entTxt))
			{
				return CommonStrings.Missing_Variable_PlaceHolder;
			}

			return entTxt;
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
			// Edited names go through RuleUtil.Variabilize, the same conversion ExecuteAction
			// applies when it sets ItemLoopVarName.
			entityText = RuleUtil.Variabilize(entityText);
			return true;
		}


		public bool ExpressionCanBeEmpty(ModelAction action)
		{
			return false;
		}

		public string ExpressionAspectGetter(ModelAction action)
		{
			if (string.IsNullOrWhiteSpace(action.Expression))
				return CommonStrings.Missing_Expression_PlaceHolder;
			else
				return action.Expression;
		}

		public Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText)
		{
			// The box is read-only, and ExpressionAfterCellEdit returns false. The loop expression
			// can therefore only be changed through the dialog opened by the button.
			var textBox = new TextBoxWithButton() { Text = action.Expression, ButtonImage = Main.ImageList.Images[IconKey], ReadOnly = true };
			return textBox;
		}

		public bool ExpressionButtonClickEvent(Control control, ModelInfo model, ModelAction action)
		{
			// Reports a change only when the loop-parameters dialog is confirmed with OK.
			var result = FormCodeLoop.EditCodeLoopParameters(control, Main.Settings.UserSettings, this.Main, model, action, this);

			return (result == DialogResult.OK);
		}

		public bool ExpressionAfterCellEdit(Control control, ModelAction action, ref string exprNewText)
		{
			return false;
		}

		public string ExpressionTooltip(ModelAction action, bool debug)
		{
			if (!debug)
				return action.Expression;

			else
				return MakeParamsTooltip(action, PreviewActionParams(action));
		}


		private Dictionary<string, string> PreviewActionParams(ModelAction action)
		{
			var paramsDictionary = new Dictionary<string, string>();

			try
			{
				// The Counts entry is the length of the evaluated list after unwrapping. Any
				// failure just omits it.
				var iterList = Main.Compiler.Runtime.EvalExpression(action.Expression, "list", out var errLst);
				if (iterList != null)
                {
					iterList = iterList.UnwrapVariant();
					int len = iterList.List.Count;
					paramsDictionary.Add("Counts", len.ToString());
				}
			}
			catch { }

			try
            {
				// Iteration details are shown only when the innermost loop's variable name equals
				// this action's RefEntity. Any exception here is swallowed.
				var loopCtx = Main.RunnerContext?.LoopStack.Peek();
				if (loopCtx != null && loopCtx.ItemLoopVarName == action.RefEntity)
                {
					// LoopIndex is 1-based, so the current item is at LoopIndex - 1. For example,
					// LoopIndex 3 shows List[2] as "3 of N".
					var iterItem = loopCtx.LoopValueList.List[loopCtx.LoopIndex - 1];
					iterItem = iterItem.UnwrapVariant();
					paramsDictionary.Add("Iteration", $"{loopCtx.LoopIndex} of {loopCtx.LoopCount}");
					paramsDictionary.Add(action.RefEntity, iterItem.ToUIString(1024, ""));
				}
			
			}
			catch { }

			return paramsDictionary;
		}


		public CompilerResult CheckAction(ModelInfo model, ModelAction action)
		{
			// A missing loop variable fails before any compilation is attempted.
			if (string.IsNullOrEmpty(action.RefEntity))
				return CompilerResult.Fail("", LanguageManager.LNG("compiler_loop_var_missing", "Missing item loop variable."), action.LinkID(model));

			// The loop item type check must pass first, and its failure is returned unchanged.
			var chkLoop = Main.Compiler.AddLoopItemsType(model, false);
			if (chkLoop.Failed)
				return chkLoop;

			return Main.Compiler.CheckExpression(action.Expression, "list", true);
		}

		public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
		{
			outWarnings = string.Empty;

			string msg = ShortName.ToUpper() + " " + action.RefEntity + " IN " + action.Expression;
			log.Add(msg);
			UpdateLog(msg);

			// --- evaluate loop list
			var iterList = Main.Compiler.Runtime.EvalExpression(action.Expression, "list", out var errLst);

			// Failures are checked in this order: evaluation error text, then a null value, then a
			// value that is not a list. Each one carries the action's link ID.
			if (!string.IsNullOrEmpty(errLst))
				return CompilerResult.Fail("Loop Expression", errLst, action.LinkID(model));

			if (iterList == null)
				return CompilerResult.Fail("Loop Expression", LanguageManager.LNG("complier_loop_novalues", "No values are produced."), action.LinkID(model));

			if (iterList.IsListType == false)
				return CompilerResult.Fail("Loop Expression", LanguageManager.LNG("compiler_loop_exp_notlist", "Must evaluate to a list type."), action.LinkID(model));

			// --- ensure default record type if needed

			var itemTypeMode = GetParamValue(action, CodeLoopAction.Param_ItemType);

			// The mode comparison ignores case. A list of scalars skips this block and is iterated
			// as-is.
			if (itemTypeMode.ToLower() == "structure" && iterList.List.IsListOfLists())
			{ 
				// if the expression is a list of lists, then we may convert to list of record items built using the param item fields.
				// otherwish the list is list of scalars and can be converted to an iterable list of single field records.
				 
				string iterTypeName = $"{action.RefEntity}_Type";

				// A structure loop with no field definitions throws ArgumentException rather than
				// returning a Fail result.
				var fields = action.Parameters[CodeLoopAction.Param_ItemFields].DeserializeStructureFields();
				if (fields == null || fields.Count() == 0)
					throw new ArgumentException("Structure for loop item appear to not have any field defined.");

				// Names and types are sorted by the same Position key, so they stay parallel
				// arrays. For a RefEntity of "Row", each record has type "Row_Type" and the list
				// has type "Row_Type[]".
				var fieldNames = fields.OrderBy(f => f.Position).Select(f => f.Name).ToList();
				var fieldTypes = fields.OrderBy(f => f.Position).Select(f => f.DataType.ToString()).ToList();

				var iterValues = FMValue.EmptyListValue($"{iterTypeName}[]", iterTypeName);

				foreach (var itrVal in iterList.List.AllValues)
				{ 
					var iterVal = itrVal.UnwrapVariant();
					// Each inner list's values are taken as strings and become the field values of
					// one new record.
					var paramVal = iterVal.List.GetStringArray();
					iterValues.List.Add(FMValue.NewStructure(iterTypeName, fieldNames.ToArray(), fieldTypes.ToArray(), paramVal));
				}

				iterList = iterValues;
			}


			// No LoopContext is pushed for an empty list. Only LoopSkipPending and the loop's
			// indent are recorded.
			if (iterList.List.Count == 0) // nothing to iterate
			{
				runContext.LoopSkipPending = true;
				runContext.LoopSkipScopeLevel = action.Indent;

				string msgSkip = LanguageManager.LNG("runner_log_codeloop_skipped", "Loop skipped, no items enumerated.");
				log.Add(msgSkip);
				UpdateLog(msgSkip);
				return CompilerResult.Ok();
			}

			// --- set state and assign first iteration item

			var loop = new LoopContext();
			// The same Variabilize conversion used at edit time is applied here.
			// LoopActionStartIdx records this action's position in the run.
			loop.ItemLoopVarName = RuleUtil.Variabilize(action.RefEntity);
			loop.LoopActionStartIdx = runContext.CurrentActionIndex;
			// Index 1 means the first item is already assigned. CodeLoopNextAction reads
			// List[LoopIndex] to get the following one.
			loop.LoopIndex = 1;
			loop.LoopValueList = iterList;

			runContext.LoopStack.Push(loop);

			// assign item to loop variable

			var item = iterList.List[0];
			item = item.UnwrapVariant();

			msg = $"Iteration {loop.LoopIndex} of {loop.LoopCount} --> {loop.ItemLoopVarName}={ItemToString(item)}";
			log.Add(msg);
			UpdateLog(msg);

			// The loop variable is registered with the item's own type name, so in structure mode
			// it is the generated record type.
			Main.Compiler.Runtime.AddVar(loop.ItemLoopVarName, item.TypeName, item, "Loop item variable", "Loop");

			return CompilerResult.Ok();
		}

		/// <summary>
		/// Structures that are model types print as Model&lt;Name&gt;, using their Name field.
		/// Everything else uses its inline string form.
		/// </summary>
		private string ItemToString(GardeFen.Configurator.RDFoundationModel.FMValue item)
        {
			if (GardeFen.DesignConfigAddin.Engine.ExpressCompiler.IsModelTypeStructure(item))
			{
				return "Model<" + item.Structure.get_FieldValueAsString("Name") + ">";
			}

			return item.ToInlineString();
		}
	}
}
