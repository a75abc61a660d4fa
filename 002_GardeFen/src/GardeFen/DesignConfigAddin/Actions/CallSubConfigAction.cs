/*
 * Runs the configurator's rules on a sub-assembly of the current assembly model, passing it input
 * values computed from expressions. The target and its inputs are stored on the ModelAction:
 * RefEntity holds "BY_EXP", "SELF" or a sub-assembly name, Expression holds the target-name
 * expression for "BY_EXP", and the CallFields parameter holds a serialized field list. Editing
 * goes through a combo box for the target and a read-only text box whose button opens
 * FormCallSubConfig. CheckAction compiles the expressions without running them. ExecuteAction
 * evaluates them, builds a worker MyEdgeBarControl on the located occurrence, starts its rules,
 * polls them until they leave the running state, and always disposes the worker.
 */
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.Managers;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SolidEdge.Framework.Interop;
using SolidEdge.Assembly.Interop;
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.Actions.Interfaces;

namespace GardeFen.DesignConfigAddin.Actions
{
	public class CallSubConfigAction : BaseAction, IRuleAction
	{
		/// <summary>
		/// When an action carries this tag, ExecuteAction passes it to StartExecuteRulesEx as the
		/// extra argument string.
		/// </summary>
		public static readonly string Tag_IGNORESICKMODELS = "(IGNORESICKMODELS)";
		/// <summary>
		/// Name of the action parameter that holds the serialized field list; every reader goes
		/// through GetParamValue and DeserializeStructureFields.
		/// </summary>
		public static readonly string Param_CallFields = "CallFields";

		public CallSubConfigAction(MyEdgeBarControl main) : base(main) { }
		ModelAction.EActionType IRuleAction.ActionEnumType { get { return ModelAction.EActionType.callsubconfig; } }
		public ModelAction.EActionCat ActionCategory { get { return ModelAction.EActionCat.CatWorkflow; } }
		public string ActionVersion { get { return string.Empty; } }
		public string ShortName { get { return LanguageManager.LNG("action_callsubconfig", "SUBCONFIG"); } }
		public string MenuName { get { return LanguageManager.LNG("action_callsubconfig_name", "Sub Configure"); } }
		public string IconKey { get { return "CALL-CONFIG"; } }
		public string HelpID { get { return "2067"; } }

		public bool HasCustomExprEditor { get { return true; } }
		public bool CanBeDeferred { get { return false; } }
		public bool CanBeConditioned { get { return true; } }
		public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
		{
			if (string.IsNullOrEmpty(exprOverride))
			{
				exprOverride = ExpressionAspectGetter(action);
			}

			return MakeShortDescription(ShortName + " [{0}] --> {1}", action, refEntityOverride, exprOverride);
		}

		/// <summary>
		/// Tier 0 is unlicensed; every tier from 1 up is licensed.
		/// </summary>
		public bool IsActionLicensed(int tierLevel0Based)
		{
			return (tierLevel0Based >= 1);
		}
		/// <summary>
		/// Checks run in order: license, internal component, drawing, and only then the assembly
		/// test, so an enabled model is always a licensed, non-internal assembly.
		/// </summary>
		public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
		{
			if (!IsActionLicensed(tierLevel0Based))
				return false;
			else if (model.IsInternalComponent())
				return false;
			else if (model.IsDrawingModel())
				return false;
			else
				return model.IsAssemblyModel();
		}

		public bool BeforeNewRuleAction(ModelAction mdlAction)
		{
			// A new action starts with no target expression, which ExpressionAspectGetter shows as
			// a missing placeholder.
			mdlAction.Expression = string.Empty;
			return true;// go on
		}

		/// <summary>
		/// Offers the single IGNORESICKMODELS tag, whatever the tier.
		/// </summary>
		public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
		{
			List<ActionInfoUtil.TagDescriptor> availableTags = new List<ActionInfoUtil.TagDescriptor>();
			bool tierOk = (tierLevel0Based >= 1);
			string desIgnoreSickModels = LanguageManager.LNG("tag_callsubconfig_ignoresickmodels", "Ignore sick models check before subconfigure");
			availableTags.Add(ActionInfoUtil.TagDescriptor.Create(Tag_IGNORESICKMODELS, desIgnoreSickModels));
			return availableTags;
		}

		public string RefEntityAspectGetter(ModelAction action)
		{
			string refEntity = action.UserOrRefEntity;

			if (string.IsNullOrWhiteSpace(refEntity))
				return CommonStrings.Missing_Model_PlaceHolder;
			else
				return refEntity;
		}

		/// <summary>
		/// The drop-down list style allows only listed names, and the stored RefEntity is
		/// reselected when it is set and the combo has items.
		/// </summary>
		public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
		{
			Control cont;
			cont = new ComboBox();

			ComboBox combo = (ComboBox)cont;
			UIUtil.FixWindow11Combo(combo);
			combo.DropDownStyle = ComboBoxStyle.DropDownList;

			//Fill with all submodels
			FillComboWithSubModels(combo, model);
			if (!string.IsNullOrWhiteSpace(action.RefEntity) && combo.Items.Count > 0)
			{
				UIUtil.SelectComboValue<string>(combo, action.RefEntity);
			}
			return cont;
		}

		public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
		{
			return false;
		}

		public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
		{
			// If nothing is selected, entityText keeps its previous value; the edit is still
			// reported as accepted.
			ComboBox combo = (ComboBox)control;
			object obj = combo.SelectedItem;
			if (obj != null)
			{
				entityText = (string)obj;
			}

			return true;
		}

		/// <summary>
		/// The resulting order is "BY_EXP", then "SELF", then the names of the sub-assemblies that
		/// carry the Const.Prop_SEDC property. "SELF" is offered only when the model is not the
		/// main assembly and its own document carries that property. Any exception is shown in a
		/// dialog, and the combo keeps whatever items were added before it.
		/// </summary>
		private void FillComboWithSubModels(ComboBox combo, ModelInfo model)
		{
			try
			{
				combo.Items.Clear();

				if (combo == null || model == null) return;

				List<OccurrenceInfo> subModels;
				SolidEdgeDocument seDoc = SolidEdgeUtil.GetDocumentFromBase64Key(Main.KeyContext, model.Refkey, "");
				subModels = SolidEdgeUtil.GetSubAssemblies(seDoc as AssemblyDocument, Const.Prop_SEDC);

				List<string> cleanNames = subModels.Select(sm => sm.Name).ToList();

				if (subModels != null)
				{
					UIUtil.FillComboWithStrings(combo, cleanNames);
				}

				if (!model.IsMainAssemblyRefKey())
				{
					if (SolidEdgeUtil.HasCustomProperty(seDoc, Const.Prop_SEDC))
					{
						combo.Items.Insert(0, "SELF");
					}
				}

				combo.Items.Insert(0, "BY_EXP");

				//Select
				UIUtil.SelectComboValue<string>(combo, "BY_EXP");
				if (combo.SelectedIndex < 0)
					combo.SelectedIndex = 0;
			}
			catch (System.Exception ex)
			{
				UIUtil.ShowExceptionDialog(Main, ex);
			}
		}


		///////////////////////////////////////////////////////////////////
		//EXPRESSION
		public bool ExpressionCanBeEmpty(ModelAction action) { return false; }

		/// <summary>
		/// Example: RefEntity "BY_EXP", Expression "X", fields A with expression "1" and B with an
		/// empty expression give "X ==&gt; A=1". Fields with empty expressions are skipped, and if
		/// none remain the parameter placeholder is returned.
		/// </summary>
		public string ExpressionAspectGetter(ModelAction action)
		{
			string expr = string.Empty;

			if (action.RefEntity == "BY_EXP")
			{
				if (string.IsNullOrEmpty(action.Expression))
					return CommonStrings.Missing_Model_PlaceHolder;

				//Prepend
				expr += action.Expression + " ==> ";
			}

			string subConfigArgs = GetParamValue(action, Param_CallFields);

			List<FieldType> fieldList = subConfigArgs.DeserializeStructureFields();

			if (fieldList == null || fieldList.Count == 0)
				return CommonStrings.Missing_Parameter_PlaceHolder;

			string[] names = fieldList.Where(cf => !string.IsNullOrEmpty(cf.Expression))
				.Select(cf => cf.Name + "=" + cf.Expression).ToArray();

			if (names == null || names.Length == 0)
				return CommonStrings.Missing_Parameter_PlaceHolder;


			expr += string.Join(", ", names);

			return expr;
		}

		/// <summary>
		/// Read-only, so values can change only through the button, which calls
		/// ExpressionButtonClickEvent.
		/// </summary>
		public Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText)
		{
			TextBoxWithButton tbwb = new TextBoxWithButton()
			{
				Text = ExpressionAspectGetter(action),
				ButtonImage = Main.ImageList.Images[this.IconKey],
				ReadOnly = true
			};

			return tbwb;
		}

		public bool ExpressionButtonClickEvent(Control control, ModelInfo model, ModelAction action)
		{
			// Returns true only when the dialog is closed with OK, which tells the grid the action
			// was changed.
			DialogResult res = FormCallSubConfig.EditCallSubConfigParameters(control, Main.Settings.UserSettings, Main, model, action, this);
			return (res == DialogResult.OK);
		}

		public bool ExpressionAfterCellEdit(Control control, ModelAction action, ref string exprNewText)
		{
			return false;
		}

		/// <summary>
		/// Outside debug mode the tooltip is the raw target expression; in debug mode it lists
		/// values evaluated by PreviewActionParams.
		/// </summary>
		public string ExpressionTooltip(ModelAction action, bool debug)
		{
			if (!debug) 
				return action.Expression;
			else                
            {				
				return MakeParamsTooltip(action, PreviewActionParams(action));
			}
		}

		/// <summary>
		/// Best-effort preview. Every evaluation failure is swallowed, so the tooltip shows only
		/// what could be evaluated. The "Call" entry holds the target name. If a field name
		/// repeats, or a field is named "Call", Add throws inside the inner catch and the first
		/// value is kept.
		/// </summary>
		private Dictionary<string, string> PreviewActionParams(ModelAction action)
		{
			Dictionary<string, string> dict = new Dictionary<string, string>();

			//some execution
			string callingEntity, callErrors;
			try
			{
				if (action.RefEntity == "BY_EXP")
				{
					callingEntity = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out callErrors);
					dict.Add("Call", callingEntity);
				}
				else
				{
					dict.Add("Call", action.RefEntity);
				}
			}
			catch { }


			string subConfigArgs;
			List<FieldType> fieldList;

			try
			{
				subConfigArgs = GetParamValue(action, Param_CallFields);

				fieldList = subConfigArgs.DeserializeStructureFields();
				//Inputs
				fieldList.ForEach(cf =>
				{
					string name = cf.Name;
					InputField.EFieldDataType dt = cf.DataType;
					string expression = cf.Expression;

					try
					{
						string errors;
						string resultValue = Main.Compiler.Runtime.EvalAsString(expression, false, out errors);
						dict.Add(name, resultValue);
					}
					catch { }
				});
			}
			catch { }

			return dict;
		}

		///////////////////////////////////////////////////////////////////
		//RUN
		///////////////////////////////////////////////////////////////////
		public CompilerResult CheckAction(ModelInfo model, ModelAction action)
		{
			// Validation order: a target must be set, a "BY_EXP" expression must compile as a
			// string, the field list must not be empty, and then every field is checked.
			string unableToLocateMod = LanguageManager.LNG("actions_assy_unspecified", "Reference assy must be specified.");
			string emptyInputs = LanguageManager.LNG("actions_no_subconfig_params", "No parameters defined for subconfig.");
			//Model must be assigned
			if (string.IsNullOrEmpty(action.RefEntity))
			{
				return CompilerResult.Fail(ShortName, unableToLocateMod);
			}

			CompilerResult cRes = CompilerResult.Ok();

			if (action.RefEntity == "BY_EXP")
			{
				cRes = Main.Compiler.CheckExpression(action.Expression, "string", true);
				if (cRes.Failed)
					return cRes;
			}

			string subConfigArgs;
			List<FieldType> fieldList;

			subConfigArgs = GetParamValue(action, Param_CallFields);

			fieldList = subConfigArgs.DeserializeStructureFields();
			if (fieldList == null || fieldList.Count == 0)
				return CompilerResult.Fail(ShortName, emptyInputs);

			//Inputs
			fieldList.ForEach(cf =>
			{
				string name = cf.Name;
				InputField.EFieldDataType dt = cf.DataType;
				string expression = cf.Expression;

				// Each field is compiled against the type mapped from its data type, honouring its
				// Required flag. Errors are collected into cRes rather than stopping, so all bad
				// fields are reported together.
				CompilerResult cResX = Main.Compiler.CheckExpression(expression, RuleUtil.GetRDType(dt), cf.Required);
				if (cResX.Failed)
					cRes.ImportErrors(cResX, CommonStrings.Field + " '" + name + "' " + CommonStrings.Expression);
			});

			return cRes;
		}

		/// <summary>
		/// Returns a failure as soon as the target, occurrence, worker, mandatory inputs or sub-run
		/// fail. Stopping the run is reported through outWarnings, not as a failure.
		/// </summary>
		public CompilerResult ExecuteAction(ModelInfo model, ModelAction action,
				ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
		{
			outWarnings = "";

			string calling = LanguageManager.LNG("runner_log_callsubconfig_source", "SubConfig[{0}]/SOURCE={1}");
			string cantLocateAssembly = LanguageManager.LNG("runner_log_cant_locate_assy", "Cannot locate assy entity: {0}");
			string mandatoryFieldsEmpty = LanguageManager.LNG("runner_log_mandatory_fields_empty", "Mandatory fields without values: {0}");

			Occurrence occ = null;
			MyEdgeBarControl subMain = null;

			string callingEntity = action.RefEntity; ;

			CompilerResult cRes = CompilerResult.Ok();
			// The source label is built first with the raw RefEntity, so early failures still name
			// something, and it is rebuilt once a "BY_EXP" target has been evaluated.
			string source = string.Format(calling, model.Name, callingEntity);

			try
			{
				string errors;
				//callingEntity, can be a variable
				//eval the expr and get a concrete sub-model
				if (callingEntity == "BY_EXP")
				{
					string expr = action.Expression;
					// The target name is resolved at run time, and any evaluation error text
					// aborts the call before inputs are evaluated.
					callingEntity = Main.Compiler.Runtime.EvalAsString(expr, false, out errors);
					if (!string.IsNullOrEmpty(errors))
					{
						cRes = CompilerResult.Fail(source, errors);
					}

					if (cRes.Failed)
						return cRes;
				}
				source = string.Format(calling, model.Name, callingEntity);

				string subConfigArgs = GetParamValue(action, Param_CallFields);

				List<FieldType> fieldList = subConfigArgs.DeserializeStructureFields();
				//Inputs
                Hashtable Inputs = new Hashtable(StringComparer.InvariantCultureIgnoreCase);

				// A field that fails evaluation is recorded in cRes and left out of Inputs, and
				// execution continues. Because Inputs ignores case, two fields differing only in
				// case make Add throw, and the outer catch turns this into a failure.
				fieldList.ForEach(cf =>
				{
					string name = cf.Name;
					InputField.EFieldDataType dt = cf.DataType;
					string expression = cf.Expression;

					CompilerResult cResX = CompilerResult.Ok();
					FMValue val = Main.Compiler.Runtime.EvalExpression(expression, RuleUtil.GetRDType(dt), out errors);
					if (!string.IsNullOrEmpty(errors))
					{
						cResX = CompilerResult.Fail(source, errors);
					}

					if (cResX.Failed)
						cRes.ImportErrors(cResX, CommonStrings.Field + " '" + name + "' " + CommonStrings.Expression);
					else
						Inputs.Add(name, val.Base.UntypedGet());
				});

				//Locate
				if (callingEntity == "SELF")
				{
					// "SELF" resolves to the occurrence of the current model itself rather than a
					// child looked up by name.
					occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, model.Refkey);
				}
				else
				{
					SubOccurrence subOcc;
					SolidEdgeUtil.LocateOccurrence(Main.AsmDoc, callingEntity, true, out occ, out subOcc);
				}
				if (occ == null)
				{
					return CompilerResult.Fail(source, string.Format(cantLocateAssembly, callingEntity));
				}

				UpdateLog(occ.Name);

				AssemblyDocument refAsm = SolidEdgeUtil.AsAssemblyDocument(occ.OccurrenceDocument);

				subMain = new MyEdgeBarControl();
				// The worker is loaded on the located assembly occurrence under the same master
				// base path as the caller.
				if (!subMain.InitAsWorker(Main.MasterBasePath, refAsm, occ, out errors))
				{
					return CompilerResult.Fail(source, errors);
				}

				//Check mandatory fields
				string[] reqFields = subMain.GetInputFields(true);
				// Example: if the sub-model requires "Width" and "Depth" and only "width" was
				// supplied, the case-insensitive lookup finds it and "Depth" alone is reported.
				// Inputs whose evaluation failed count as absent here.
				string[] notFound = reqFields.Where(reqField => !Inputs.ContainsKey(reqField)).ToArray();
				if (notFound.Length != 0)
				{
					string badOnes = string.Join(",", notFound);
					string badText = string.Format(mandatoryFieldsEmpty, badOnes);
					return CompilerResult.Fail(source, badText);
				}

				RunnerState state = new RunnerState();
				state.File = subMain.AsmDoc.Name;


				string moreArgs = "";
				//IGNORESICKMODELS
				if (ActionInfoUtil.HasExtraTag(action, Tag_IGNORESICKMODELS))
				{
					moreArgs = Tag_IGNORESICKMODELS;
				}

				// When the start fails, the error text is read back from state.LastError.
				bool startResult = DesignConfigAddin.StartExecuteRulesEx(subMain, state, Inputs, moreArgs);
				if (!startResult)
				{
					return CompilerResult.Fail(source, state.LastError);
				}

				bool done = false;
				DateTime start = DateTime.Now;

				// Polls roughly every 500 ms, reporting progress through UpdateLog. DoEvents keeps
				// the UI responsive so a stop request can be raised while waiting. The loop ends
				// only when the sub-run leaves the running state.
				while (!done)
				{
					// The percentage is floored before display, so 42.7 shows as "42% - " followed
					// by the caption.
					string perc = Convert.ToInt32(Math.Floor(state.Progress.Percentage)).ToString();
					string caption = state.Progress.Caption;
					string text = perc + "% - " + caption;

					UpdateLog(text);

					TimeSpan elapsed = DateTime.Now - start;

					System.Windows.Forms.Application.DoEvents();
					if (runContext.StopRequestPending)
					{   //Order a stop on subconfig engine
						// The STOP command is resent on every pass while the stop request stays
						// pending, until the sub-run stops running.
						state.Runner.SetCommand("STOP");
						//giusto un attimo per dare modo di arrivare
						System.Threading.Thread.Sleep(500);
					}

					done = (state.State != RunnerState.ERunnerState.running);
					if (!done)
						System.Threading.Thread.Sleep(500);
				}

				// The sub-run's log, with timestamps, is appended to the caller's log whatever the
				// outcome.
				log.Add(state.ActiveLog.ToStringWithTimestamps());

				// A pending stop takes precedence, so a stopped run is reported as aborted even if
				// its state is failed.
				if (runContext.StopRequestPending)
				{
					outWarnings = ShortName + " --> " + CommonStrings.Aborted + ".";
				}
				else
				{
					if (state.State == RunnerState.ERunnerState.failed)
					{
						return CompilerResult.Fail(source, state.LastError);
					}

					outWarnings = ShortName + " --> " + CommonStrings.Completed + ".";
				}
			}
			catch (System.Exception ex)
			{
				return CompilerResult.Fail(source, ex);
			}
			finally
			{
				// Runs on every exit after the worker was created, including early returns and
				// exceptions. The forced collection and finalizer wait follow disposal of the
				// worker.
				if (subMain != null)
				{
					subMain.Dispose();
					subMain = null;
					GC.Collect();
					GC.WaitForPendingFinalizers();
				}
			}

			// After a completed sub-run this can still carry field evaluation errors collected
			// before the call.
			return cRes;
		}


	}
}
