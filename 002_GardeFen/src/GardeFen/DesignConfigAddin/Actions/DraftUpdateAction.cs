/*
 * Runs a drawing-update rule action with three commands chosen by the reference entity: VIEWS
 * refreshes the drawing views, LAYERS changes layers, and SHEETBG sets the sheet background. In
 * the rule editor, a drop-down offers these commands only for drawing models, and a new rule
 * defaults to VIEWS with the expression True. CheckAction checks that the expression has the type
 * the command needs. ExecuteAction evaluates the expression and skips the update when it yields
 * false or an empty string; otherwise it calls the matching drawing helper with options built from
 * the action's tags. It restores the host's user-interaction state on every exit, and only a
 * successful update marks the model as updated and writes a log entry.
 */
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.Managers;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Actions
{
	using ActionRow = ModelAction;

	public class DraftUpdateAction : BaseAction, IRuleAction
	{
		public DraftUpdateAction(MyEdgeBarControl main) : base(main) {
		}

		#region Action Interface Properties

		public ModelAction.EActionType ActionEnumType => ModelAction.EActionType.draftupdate;
		public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatDrafting;
		public string ActionVersion => String.Empty;
		public string ShortName => LanguageManager.LNG("action_draftupdate", "DRAFTUPDATE");
		public string MenuName => LanguageManager.LNG("action_draftupdate_name", "Draft Update");
		public string IconKey => "DRAFT-UPDATE";
		public string HelpID => "2052";
		public bool HasCustomExprEditor => false;
		public bool CanBeDeferred => true;
		public bool CanBeConditioned => true;

		public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride) {
			return MakeShortDescription(this.ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
		}

		public bool IsActionLicensed(int tierLevel0Based) {
			// Licensing starts at tier index 1, so tier 0 never gets this action.
			bool ok = tierLevel0Based >= 1;
			return ok;
		}

		public bool IsActionEnabled(ModelInfo model, int tierLevel0Based) {
			if (!IsActionLicensed(tierLevel0Based))
				return false;
			// Once licensed, the action is offered only for drawing models.
			return model.IsDrawingModel();
		}

		public bool BeforeNewRuleAction(ModelAction action) {
			// A new rule starts as a VIEWS update with an always-true condition, so it refreshes
			// views on every run until the user edits it.
			action.Expression = "True";
			action.RefEntity = "VIEWS";
			return true;
		}

		#endregion
		#region Action Extra Tags

		public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based) {
			var rv = new List<ActionInfoUtil.TagDescriptor>();
			bool standard = tierLevel0Based >= 1;
			bool premium = tierLevel0Based >= 2;
			// Both tags are offered from tier index 1 upward, the same tier that licenses the
			// action.
			rv.Add(ActionInfoUtil.TagDescriptor.Create("(VIEWS=AUTOSCALE)", LanguageManager.LNG("tag_draftupdate_autoscale", "Approximate scale factor to best standard value D:N fitting contents"), standard));
			rv.Add(ActionInfoUtil.TagDescriptor.Create("(CLOSEWITHSAVE)", LanguageManager.LNG("tag_draftupdate_closewithsave", "Close and save to disk the file after updating views"), standard));
			return rv;
		}

		#endregion
		#region Action UI Edit

		public string RefEntityAspectGetter(ActionRow action) {
			return action.UserOrRefEntity;
		}

		public Control RefEntityCreateControl(ModelInfo model, ActionRow action, string entityText) {
			var cboCommand = new ComboBox();
			UIUtil.FixWindow11Combo(cboCommand);
			cboCommand.DropDownStyle = ComboBoxStyle.DropDownList;
			FillComboWithDraftCommands(cboCommand, model);
			// The stored command is preselected only when it is non-blank and the list has
			// entries; for a non-drawing model the list is empty.
			if (!String.IsNullOrWhiteSpace(action.RefEntity) && cboCommand.Items.Count > 0) {
				UIUtil.SelectComboValue(cboCommand, action.RefEntity);
			}
			return cboCommand;
		}

		public bool RefEntityButtonClickEvent(Control control, ModelInfo model) {
			return false;
		}

		public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText) {
			var cboCommand = (ComboBox)control;
			var selObj = cboCommand.SelectedItem;
			if (selObj != null) {
				// The combo holds only strings, so the cast holds. With no selection the previous
				// text is kept, but the edit is still accepted.
				entityText = (string)selObj;
			}
			return true;
		}

		private void FillComboWithDraftCommands(ComboBox combo, ModelInfo model) {
			try {
				combo.Items.Clear();

				if (combo == null || model == null) return;
				var items = new List<string>();
				// Commands are added only for drawing models; any other model gets an empty list.
				if (model.IsDrawingModel()) {
					items.Add("VIEWS");
					items.Add("LAYERS");
					items.Add("SHEETBG");
				}
				UIUtil.FillComboWithStrings(combo, items);
			} catch (Exception ex) {
				// A failure while filling the list is shown in a dialog instead of reaching the
				// grid editor.
				UIUtil.ShowExceptionDialog(Main, ex);
			}
		}

		public bool ExpressionCanBeEmpty(ModelAction action) {
			return false;
		}

		public string ExpressionTooltip(ModelAction action, bool debug) {
			// Outside debug mode the tooltip is the raw expression; in debug mode the expression
			// is evaluated and its result is shown as parameters.
			if (!debug)
				return action.Expression;
			return MakeParamsTooltip(action, PreviewActionParams(action));
		}

		/// <summary>
		/// Evaluates the expression as a string and files the result under the parameter name for
		/// the command. SHEETBG and unknown commands add nothing, and any exception, such as a null
		/// RefEntity, returns whatever was added so far.
		/// </summary>
		private Dictionary<string, string> PreviewActionParams(ModelAction action) {
			var testParams = new Dictionary<string, string>();
			try {
				string val, refEntUpr, msg;
				val = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out msg);
				refEntUpr = action.RefEntity.ToUpperInvariant();
				switch (refEntUpr) {
					case "VIEWS":
						testParams.Add("UpdateViews", val);
						break;
					case "LAYERS":
						testParams.Add("Layers", val);
						break;
				}
			} catch (Exception) {
				//ignore
			}
			return testParams;
		}
		#endregion

		#region Run Action

		public CompilerResult CheckAction(ModelInfo model, ModelAction action) {
			// A null command becomes empty, and upper-casing lets "views" match VIEWS.
			string command = (action.RefEntity ?? "").ToUpperInvariant();
			if (String.IsNullOrEmpty(command)) {
				return CompilerResult.Fail("DraftUpdate", "Command is mandatory", action.LinkID(model));
			}
			switch (command) {
				case "VIEWS":
					return Main.Compiler.CheckExpression(action.Expression, "boolean");
				case "LAYERS":
					// A LAYERS expression starting with + or - is taken as a literal and passes
					// without compiling; anything else must compile as a string expression.
					if (action.Expression.StartsWith("+") || action.Expression.StartsWith("-")) {
						return CompilerResult.Ok();
					}
					return Main.Compiler.CheckExpression(action.Expression, "string");
				case "SHEETBG":
					return Main.Compiler.CheckExpression(action.Expression, "string");
				default:
					return CompilerResult.Fail("DraftUpdate", LanguageManager.LNG1("actions_unknown_command", "Unknown command: {0}", command));
			}
		}

		public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings) {

			outWarnings = "";
			var rv = CompilerResult.Ok();
			bool evRes;
			string evStr, evMsg = "";
			bool ok;
			string LogSource = LanguageManager.LNG2("runner_log_draftupdate_source", "SolidEdge DraftUpdate[{0}]/CMD={1}", model.Name, action.RefEntity);
			var command = action.RefEntity;
			// Options start from the defaults and the tags are applied in order. If KEEPSIZE and
			// AUTOSCALE are both present, AUTOSCALE is set last and wins.
			var drOptions = SolidEdgeActions.DraftUpdateOptions.Default;
			// KEEPSIZE keeps the default view mode, where views are not rescaled; AUTOSCALE, when
			// also present, wins.
			if (TagsUtil.IsTagInString(action.Tag, "(VIEWS=KEEPSIZE)"))
				drOptions.ViewMode = SolidEdgeActions.DraftUpdateOptions.E_ViewMode.Default;
			if (TagsUtil.IsTagInString(action.Tag, "(VIEWS=AUTOSCALE)"))
				drOptions.ViewMode = SolidEdgeActions.DraftUpdateOptions.E_ViewMode.AutoScale;
			if (TagsUtil.IsTagInString(action.Tag, "(CLOSEWITHSAVE)"))
				drOptions.CloseWithSave = true;
			// If user interaction is off, it is switched on for the update, and the finally block
			// switches it off again on every return path.
			bool uidisabled = SolidEdgeUtil.IsUserInteractionDisabled(Main.SEApp);
			if (uidisabled)
				SolidEdgeUtil.EnableUserInteraction(Main.SEApp);
			try {
				switch (command.ToUpper()) {
					case "VIEWS":
						// A non-empty evaluation message is a failure. A false result returns the
						// Ok result before UpdateLog, so a skipped update leaves no log entry and
						// does not mark the model.
						evRes = Main.Compiler.Runtime.EvalAsBool(action.Expression, out evMsg);
						if (!String.IsNullOrEmpty(evMsg))
							rv = CompilerResult.Fail(LogSource, evMsg);
						if (rv.Failed) return rv; // exit on failure
						if (!evRes) return rv; // skip
						ok = SolidEdgeActions.DraftUpdate(Main.SEApp, model.File, drOptions, out evMsg);
						if (!ok) {
							rv = CompilerResult.Fail(LogSource, evMsg);
						}
						break;
					case "LAYERS":
						// A +/- literal goes to the helper unevaluated. evMsg keeps its empty
						// initial value, so the failure check below passes.
						if (action.Expression.StartsWith("+") || action.Expression.StartsWith("-")) {
							evStr = action.Expression;
						} else {
							evStr = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out evMsg);
						}
						if (!String.IsNullOrEmpty(evMsg))
							rv = CompilerResult.Fail(LogSource, evMsg);
						if (rv.Failed) return rv; // exit on failure
						// An empty layer string means nothing to do, and the action returns
						// success without touching the drawing.
						if (String.IsNullOrEmpty(evStr)) return rv; // skip
						ok = SolidEdgeActions.DraftLayers(Main.SEApp, model.File, evStr, drOptions, out evMsg);
						if (!ok) {
							rv = CompilerResult.Fail(LogSource, evMsg);
						}
						break;
					case "SHEETBG":
						evStr = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out evMsg);
						if (!String.IsNullOrEmpty(evMsg))
							rv = CompilerResult.Fail(LogSource, evMsg);
						if (rv.Failed) return rv; // exit on failure
						if (String.IsNullOrEmpty(evStr)) return rv; // skip
						ok = SolidEdgeActions.DraftSheetBackground(Main.SEApp, model.File, evStr, drOptions, out evMsg);
						if (!ok) {
							rv = CompilerResult.Fail(LogSource, evMsg);
						}
						break;
					default:
						return CompilerResult.Fail(LogSource, LanguageManager.LNG1("runner_log_draftupdate_unknown", "Unknown DraftUpdate Command: {0}", command));
				}
				// A helper failure returns here, before the model is marked and logged; the
				// finally block still restores user interaction.
				if (rv.Failed) return rv;

			} catch (Exception ex) {
				throw ex;
			} finally {
				if (uidisabled)
					SolidEdgeUtil.DisableUserInteraction(Main.SEApp);
			}
			// This point is reached only after a successful update. It reports True, flags the
			// model as updated and logs the run with recalc set.
			UpdateLog(CommonStrings.True);
			model.ModelUpdated = true; // mark for update
			log.Add(model.Name, ShortName.ToUpper(), "VIEWS", "True", recalc: true);
			return rv;
		}

		#endregion
	}
}
