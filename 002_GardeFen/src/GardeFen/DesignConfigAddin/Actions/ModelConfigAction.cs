/*
 * Applies a named configuration to an assembly model. The name is either picked from the
 * assembly's existing configurations and gated by a boolean expression, or, when the reference
 * entity is BY_EXP, produced by a string expression. CREATECFG creates or updates the
 * configuration, while SWITCHON and SWITCHOFF switch that single configuration while keeping the
 * others. CheckAction and ExecuteAction both reject SWITCHON together with SWITCHOFF, and either
 * of them together with CREATECFG. In the editor, a drop-down lists the assembly's configuration
 * members with BY_EXP first. A successful run passes the tag options to the configuration helper
 * and logs the result, asking for a recalc only when creating.
 */
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.Managers;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Actions
{
	using ActionRow = ModelAction;

	public class ModelConfigAction : BaseAction, IRuleAction
	{
		public ModelConfigAction(MyEdgeBarControl main) : base(main) {
		}

		/// <summary>
		/// The three tag strings are looked up among the action's extra tags by GetActionExtraTags,
		/// CheckAction and ExecuteAction.
		/// </summary>
		public static readonly string Tag_CREATECFG = "(CREATECFG)";
		public static readonly string Tag_SWITCHON = "(SWITCHON)";
		public static readonly string Tag_SWITCHOFF = "(SWITCHOFF)";

		/// <summary>
		/// Serves as the failure source for tag-conflict and missing-expression errors.
		/// </summary>
		public static readonly string DEBUG_ACTION_NAME = "ModelConfig";

		#region Action Interface Properties

		public ModelAction.EActionType ActionEnumType => ModelAction.EActionType.modelconfig;
		public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatModeling;
		public string ActionVersion => String.Empty;
		public string ShortName => LanguageManager.LNG("action_modelconfig", "CONFIG");
		public string MenuName => LanguageManager.LNG("action_modelconfig_name", "Model Config");
		public string IconKey => "COMP-CONFIG";
		public string HelpID => "2068";
		public bool HasCustomExprEditor => false;
		/// <summary>
		/// The action must run in place; it cannot be deferred.
		/// </summary>
		public bool CanBeDeferred => false;
		public bool CanBeConditioned => true;

		public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride) {
			return MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
		}
		public bool IsActionLicensed(int tierLevel0Based) {
			bool ok1 = tierLevel0Based >= 1;
			return ok1;
		}

		public bool IsActionEnabled(ModelInfo model, int tierLevel0Based) {
			if (!IsActionLicensed(tierLevel0Based))
				return false;
			// Once licensed, the action is enabled only for assembly models for which
			// IsInternalComponent is false.
			if (!model.IsAssemblyModel())
				return false;
			if (model.IsInternalComponent())
				return false;
			return true;
		}


		public bool BeforeNewRuleAction(ModelAction action) {
			return true;
		}

		#endregion
		#region Action Extra Tags

		public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based) {
			var rv = new List<ActionInfoUtil.TagDescriptor>();
			bool standard = tierLevel0Based >= 1;
			rv.Add(ActionInfoUtil.TagDescriptor.Create(Tag_CREATECFG, LanguageManager.LNG("tag_modelconfig_createcfg", "Update or create a new configuration by name if missing"), standard));
			rv.Add(ActionInfoUtil.TagDescriptor.Create(Tag_SWITCHON, LanguageManager.LNG("tag_modelconfig_switchon", "Switch on the single configuration maintaining the others"), standard));
			rv.Add(ActionInfoUtil.TagDescriptor.Create(Tag_SWITCHOFF, LanguageManager.LNG("tag_modelconfig_switchoff", "Switch off the single configuration maintaining the others"), standard));
			return rv;
		}

		#endregion
		#region Action UI Edit

		public string RefEntityAspectGetter(ModelAction action) {
			// A non-blank UserEntity is shown in preference to RefEntity, and the placeholder is
			// shown when both are blank.
			var entName = !String.IsNullOrWhiteSpace(action.UserEntity) ? action.UserEntity : action.RefEntity;
			if (String.IsNullOrWhiteSpace(entName))
				return CommonStrings.Missing_Data_PlaceHolder;
			return entName;
		}

		public Control RefEntityCreateControl(ModelInfo model, ActionRow action, string entityText) {
			var cboConfig = new ComboBox();
			UIUtil.FixWindow11Combo(cboConfig);
			cboConfig.DropDownStyle = ComboBoxStyle.DropDownList;
			FillComboWithConfigMembers(cboConfig, model);
			if (!String.IsNullOrWhiteSpace(action.RefEntity) && cboConfig.Items.Count > 0) {
				UIUtil.SelectComboValue(cboConfig, action.RefEntity);
            }
			return cboConfig;
		}

		public bool RefEntityButtonClickEvent(Control control, ModelInfo model) {
			// not needed
			return false;
		}

		public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText) {
			var cboClass = (ComboBox)control;
			var selObj = cboClass.SelectedItem;
			if (selObj != null) {
				entityText = (string)selObj;
			}
			return true; // true = accept new text
		}

		private void FillComboWithConfigMembers(ComboBox combo, ModelInfo model) {
			try {
                combo.Items.Clear();

                if (combo == null || model == null)
                    return;

                List<string> names;
				// Resolves the model's document from its key in Main's key context, treats it as
				// an assembly and reads its configuration member names. A null name list leaves
				// only BY_EXP.
				SolidEdgeDocument seDoc = SolidEdgeUtil.GetDocumentFromBase64Key(Main.KeyContext, model.Refkey, "");
                AssemblyDocument asmDoc = seDoc.AsAssemblyDocument();
                names = SolidEdgeUtil.GetConfigMembers(asmDoc);
				if (names != null) {
					UIUtil.FillComboWithStrings(combo, names);
				}
				// BY_EXP is inserted after filling, at index 0, so it is always the first entry,
				// even when the assembly has no configurations.
				combo.Items.Insert(0, "BY_EXP");
			} catch (Exception ex) {
				UIUtil.ShowExceptionDialog(Main, ex);
			}
		}

		public bool ExpressionCanBeEmpty(ModelAction action) {
			return false;
		}

		public string ExpressionTooltip(ModelAction action, bool debug) {
			if (!debug)
				return action.Expression;
			return MakeParamsTooltip(action, PreviewActionParams(action));
		}

		private Dictionary<string, string> PreviewActionParams(ModelAction action) {
			var testParams = new Dictionary<string, string>();
			try {
				string val, msg;
				val = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out msg);
				// BY_EXP previews the evaluated name as "Config". A named configuration previews
				// its evaluated condition under "Config <name>".
				if (action.RefEntity == "BY_EXP") {
					testParams.Add("Config", val);
				} else {
					testParams.Add("Config " + action.RefEntity, val);
				}
			} catch (Exception) {
				//ignore
			}
			return testParams;
		}
		#endregion

		#region Run Action
		public CompilerResult CheckAction(ModelInfo model, ModelAction action) {

			bool createIfNotExists = ActionInfoUtil.HasExtraTag(action, Tag_CREATECFG);
			bool indiSwitchOn = ActionInfoUtil.HasExtraTag(action, Tag_SWITCHON);
			bool indiSwitchOff = ActionInfoUtil.HasExtraTag(action, Tag_SWITCHOFF);
			// The tags are mutually restricted: SWITCHON with SWITCHOFF fails, and CREATECFG with
			// either switch fails.
			if (indiSwitchOn && indiSwitchOff)
				return CompilerResult.Fail(DEBUG_ACTION_NAME, LanguageManager.LNG("action_modelconfig_err_switch", "Cannot specify SwitchOn and SwitchOff config tags at the same time."));
			else if (createIfNotExists && (indiSwitchOn || indiSwitchOff))
				return CompilerResult.Fail(DEBUG_ACTION_NAME, "Cannot specify SwitchOn or SwitchOff when Create/Update a configuration.");
			// In BY_EXP mode the expression yields the configuration name and must be a non-empty
			// string expression. For a named configuration it must be a non-empty boolean
			// condition.
			if (action.RefEntity == "BY_EXP") {
				if (String.IsNullOrEmpty(action.Expression))
					return CompilerResult.Fail(DEBUG_ACTION_NAME, CommonStrings.Missing_Expression, action.LinkID(model));
				return Main.Compiler.CheckExpression(action.Expression, "string", true);
			} else {
				SolidEdgeDocument doc = null;
				doc = SolidEdgeUtil.GetDocumentAndOccFromBase64Key(Main.KeyContext, model.Refkey, out Occurrence _);
				if (String.IsNullOrEmpty(action.Expression))
					return CompilerResult.Fail(DEBUG_ACTION_NAME, CommonStrings.Missing_Expression);
				return Main.Compiler.CheckExpression(action.Expression, "boolean");
			}
		}

		public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings) {

			outWarnings = "";
			// The format gets the model name as {0} and the reference entity as {1} when evExpLog
			// is built below; the localized text replaces the default.
			string ActionSource = "ModelConfig[{0}]/CFG={1}";
			string ActionLogName = "Model Config";
			ActionSource = LanguageManager.LNG("runner_log_modelconfig_source", ActionSource);
            ActionLogName = LanguageManager.LNG("runner_log_modelconfig", ActionLogName);
			string config = action.RefEntity;
			bool evRes;
			string evMsg;
			string configEx = null;
            bool createIfNotExists = ActionInfoUtil.HasExtraTag(action, Tag_CREATECFG);
            bool indiSwitchOn = ActionInfoUtil.HasExtraTag(action, Tag_SWITCHON);
            bool indiSwitchOff = ActionInfoUtil.HasExtraTag(action, Tag_SWITCHOFF);

            // The same tag conflicts are checked again, so an invalid combination fails before any
            // expression is evaluated or the assembly is changed.
            if (indiSwitchOn && indiSwitchOff)
                return CompilerResult.Fail(DEBUG_ACTION_NAME, LanguageManager.LNG("action_modelconfig_err_switch", "Cannot specify SwitchOn and SwitchOff config tags at the same time."));
            else if (createIfNotExists && (indiSwitchOn || indiSwitchOff))
                return CompilerResult.Fail(DEBUG_ACTION_NAME, "Cannot specify SwitchOn or SwitchOff when Create/Update a configuration.");
			var rv = CompilerResult.Ok();
			string evExpLog = String.Format(ActionSource, model.Name, action.RefEntity);

			// evalutate expression if in text mode
			if (config == "BY_EXP") {
				// The configuration name comes from the expression. An empty name returns success
				// without applying anything, and a non-empty name replaces BY_EXP in config.
				configEx = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out evMsg);
				if (!String.IsNullOrEmpty(evMsg)) {
					rv = CompilerResult.Fail(evExpLog, evMsg);
				}
				if (rv.Failed) return rv; // exit on failure
				if (String.IsNullOrEmpty(configEx)) return rv; // exit without error and do nothing when nothing
				config = configEx;
			} else {
				// For a named configuration the expression is a condition; false skips the action
				// with the Ok result.
				evRes = Main.Compiler.Runtime.EvalAsBool(action.Expression, out evMsg);
				if (!String.IsNullOrEmpty(evMsg)) {
					rv = CompilerResult.Fail(evExpLog, evMsg);
				}
				if (rv.Failed) return rv; // exit on failure
				if (!evRes) return rv; // exit when action false
			}

			// The progress text is CommonStrings.True plus a marker for each tag, for example True
			// followed by " [CREATE/UPDATE]" when CREATECFG is set.
			var val = CommonStrings.True;
			if (createIfNotExists) val += " [CREATE/UPDATE]";
			if (indiSwitchOn) val += " [ON]";
			if (indiSwitchOff) val += " [OFF]";
            UpdateLog(val);
			string mkey = model.Refkey;
			bool ok;

			SolidEdgeDocument doc = null;
			doc = SolidEdgeUtil.GetDocumentAndOccFromBase64Key(Main.KeyContext, model.Refkey, out Occurrence _);
			var opts = SolidEdgeActions.SetConfigMembersOptions.Default;
			opts.CreateOrSave = createIfNotExists;
			// SwitchValue follows SWITCHON, so SWITCHOFF gives IndividualSwitch true with
			// SwitchValue false. Without either tag, the default switching mode is kept.
			if (indiSwitchOn || indiSwitchOff) {
				opts.IndividualSwitch = true;
				opts.SwitchValue = indiSwitchOn;
			}
			ok = SolidEdgeActions.SetConfigMembers(doc.AsAssemblyDocument(), config, opts);
			// An empty evMsg is guaranteed here, because any evaluation message already returned
			// above; a message now comes only from a failed helper call.
			if (!ok) {
				evMsg = LanguageManager.LNG("action_modelconfig_err_config", "Cannot apply configuration") + " '" + config + "'";
			}
			if (!String.IsNullOrEmpty(evMsg)) {
				rv = CompilerResult.Fail(evExpLog, evMsg);
			}
			if (rv.Failed) return rv;
			// The log entry is named Config, Config_ON or Config_OFF, and a recalc is requested
			// only when the configuration was created or updated.
			string LogName = "Config";
			if (indiSwitchOn) LogName += "_ON";
			if (indiSwitchOff) LogName += "_OFF";
			log.Add(model.Name, ActionLogName, LogName, config, recalc: createIfNotExists);
			return rv;
		}
		#endregion
	}
}
