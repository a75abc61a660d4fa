/*
 * Builds the REMOVE rule action, which acts on a sub-model of the current model: it removes it, or
 * hides or suppresses it when the (VISIBILITY) or (SUPPRESSION) tags are set. The editor combo
 * lists the model's sub-models after two special entries, SELF and BY_EXP. CheckAction sets the
 * expected expression type from that choice: a boolean condition for SELF or a named entry, and a
 * target path string for BY_EXP. ExecuteAction evaluates the expression and turns it into a flag
 * and an optional target path. It then builds RemoveModelOptions from the tags, resolves the
 * model's own occurrence and passes everything to SolidEdgeActions.RemoveModel, logging only on
 * success.
 */
using System;
using System.Collections.Generic;
using SolidEdge.Framework.Interop;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Engine;
using System.Linq;
using System.Windows.Forms;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Actions
{
    public class ModelRemoveAction : BaseAction, IRuleAction
    {
        public ModelRemoveAction(MyEdgeBarControl main) : base(main) { }

        #region RuleAction interface implementation

        public ModelAction.EActionType ActionEnumType => ModelAction.EActionType.modelremove;
        public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatModeling;
        public string ActionVersion => String.Empty;
        public string ShortName => LanguageManager.LNG("action_remove", "REMOVE");
        public string MenuName => LanguageManager.LNG("action_remove_name", "Remove Model");
        public string IconKey => "COMP-REMOVE";
        public string HelpID => "2056";
        public bool HasCustomExprEditor => false;
        public bool CanBeDeferred => true;
        public bool CanBeConditioned => true;

        public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
          => MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);

        public bool IsActionLicensed(int tierLevel0Based) => true;

        public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
        {
            if (!IsActionLicensed(tierLevel0Based)) return false; // Not licensed for this tier
            // IsActionLicensed always returns true, so only the component kind can disable this
            // action. Internal components and drawing models are rejected.
            if (model.IsInternalComponent()) return false; // This action only applies to sub-assemblies
            if (model.IsDrawingModel()) return false; // This action wont apply for draft model

            return true;
        }

        public bool BeforeNewRuleAction(ModelAction action)
          => true; // Noting to do, RefEntity should be selected from the list


        public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            List<ActionInfoUtil.TagDescriptor> tags = new List<ActionInfoUtil.TagDescriptor>();
            // The two mode tags are enabled only from tier index 1 upward, even though the action
            // itself is available at every tier.
            bool enabled = (tierLevel0Based >= 1);

            string tagVisibl = LanguageManager.LNG("tag_modelremove_visibility", "Set model visibility rather than removing");
            string tagSupres = LanguageManager.LNG("tag_modelremove_suppression", "Set model suppression rather than removing");

            // These tag literals must match the strings that ExecuteAction passes to HasExtraTag;
            // renaming one side alone silently turns the mode off.
            var visTag = ActionInfoUtil.TagDescriptor.Create("(VISIBILITY)", tagVisibl, enabled);
            var supTag = ActionInfoUtil.TagDescriptor.Create("(SUPPRESSION)", tagSupres, enabled);

            tags.Add(visTag);
            tags.Add(supTag);

            return tags;
        }

        public string RefEntityAspectGetter(ModelAction action)
        {
            // A non-blank UserEntity wins over RefEntity for display; when both are blank, the
            // missing-model placeholder is shown.
            string text = (!string.IsNullOrWhiteSpace(action.UserEntity)) ? action.UserEntity : action.RefEntity;
            if (string.IsNullOrWhiteSpace(text))
                return CommonStrings.Missing_Model_PlaceHolder;
            return text;
        }

        public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
        {
            Control editor = new ComboBox();
            var combo = (ComboBox)editor;
            UIUtil.FixWindow11Combo(combo);

            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            FillComboWithSubModels(combo, model);
            // The stored choice is reselected only when the list has items, which is the case
            // after a successful fill because the two special entries are always added.
            if (!String.IsNullOrWhiteSpace(action.RefEntity) && combo.Items.Count > 0)
            {
                UIUtil.SelectComboValue(combo, action.RefEntity);
            }
            return editor;
        }

        public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
        {
            return false; // Event not handled
        }

        public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
        {
            // The control is assumed to be the ComboBox built by RefEntityCreateControl; with no
            // selection, entityText keeps its previous value, yet the edit is still reported as
            // accepted.
            var combo = (ComboBox)control;
            object item = combo.SelectedItem;
            if (item != null)
            {
                entityText = (string)item;
            }
            return true;
        }

        private void FillComboWithSubModels(ComboBox combo, ModelInfo model)
        {
            try
            {
                combo.Items.Clear();
                if (combo == null || model == null) return;

                List<string> subModels;
                // Non-internal models read their sub-model names from the document resolved from
                // Refkey; internal components read them from the occurrence resolved from the same
                // key.
                if (!model.IsInternalComponent())
                {
                    // The parameter may be given also for the parent model or the occurrence directly
                    // the only way to find the base model is via the actual doc reference in the parent model
                    SolidEdgeDocument doc = SolidEdgeUtil.GetDocumentFromBase64Key(Main.KeyContext, model.Refkey, "");
                    subModels = doc.GetSubModels();
                }
                else
                {
                    // The reference should also work if we start from the occurrence.
                    SolidEdge.Assembly.Interop.Occurrence occur = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, model.Refkey);
                    subModels = occur.GetSubModels();
                }

                if (subModels != null)
                {
                    UIUtil.FillComboWithStrings(combo, subModels);
                }

                // Insert the By expression options
                combo.Items.Insert(0, "SELF");
                // Both entries are inserted at index 0, so they end up in reverse order:
                // sub-models [A, B] become [BY_EXP, SELF, A, B]. A count of 2 means that no
                // sub-models were found, and BY_EXP is then preselected.
                combo.Items.Insert(0, "BY_EXP");

                // Autoselect this one item if no other options
                if (combo.Items.Count == 2) 
                    combo.SelectedIndex = 0;

            }
            catch (Exception ex)
            {
                // Exceptions are shown to the user rather than rethrown, so the combo may be left
                // empty or partly filled.
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }
        #endregion
        #region Custom/Expression RuleAction interface methods

        /// <summary>
        /// The condition or target expression is always required.
        /// </summary>
        public bool ExpressionCanBeEmpty(ModelAction action) => false;

        public string ExpressionAspectGetter(ModelAction action)
        {
            return null;
        }

        public Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText)
        {
            return null;
        }

        public bool ExpressionButtonClickEvent(Control control, ModelInfo model, ModelAction action)
        {
            return false;
        }

        public bool ExpressionAfterCellEdit(Control control, ModelAction action, ref string exprNewText)
        {
            return false;
        }

        public string ExpressionTooltip(ModelAction action, bool debug)
        {
            // Outside debug mode, the raw expression text is shown; in debug mode, the evaluated
            // preview is shown.
            if (!debug)
                return action.Expression;
            else
                return MakeParamsTooltip(action, PreviewActionParams(action));
        }


        /// <summary>
        /// Parameter preview, to support "autofix" instructions for the user
        /// </summary>
        private Dictionary<string, string> PreviewActionParams(ModelAction action)
        {
            // The key depends on the mode: RefEntity "Bolt" gives "Remove Bolt", SELF gives
            // "RemoveSelf". The expression is evaluated as a string in every mode, and any
            // exception leaves the dictionary empty.
            Dictionary<string, string> paramList = new Dictionary<string, string>();

            try
            {
                // Calculate value of formatting
                string prmWhere = Main.Compiler.Runtime.EvalAsString(action.Expression, silent: false, out string errorWhere);
                // Set name or BY_EXP option
                if (action.RefEntity == "SELF")
                {
                    paramList.Add("RemoveSelf", prmWhere);
                }
                else if (action.RefEntity == "BY_EXP")
                {
                    paramList.Add("Remove", prmWhere);
                }
                else
                {
                    paramList.Add("Remove " + action.RefEntity, prmWhere);
                }
            }
            catch { }

            return paramList;
        }

        /// <summary>
        /// Performs semantic check on the current action configuration
        /// </summary>
        public CompilerResult CheckAction(ModelInfo model, ModelAction action)
        {
            // An empty RefEntity is rejected before any expression is checked; after that, only
            // BY_EXP expects a string expression.
            if (string.IsNullOrEmpty(action.RefEntity))
            {
                return CompilerResult.Fail("ModelRemove", "Reference entity is missing"); ;
            }

            if (action.RefEntity == "SELF")
            {
                // Select the current and evaluate the expression as boolean
                return Main.Compiler.CheckExpression(action.Expression, "boolean");
            }
            else if (action.RefEntity == "BY_EXP")
            {
                // Select by evaluating the expression as string type
                return Main.Compiler.CheckExpression(action.Expression, "string");
            }
            // Select the given model and evaluate the expression as boolean
            return Main.Compiler.CheckExpression(action.Expression, "boolean");
        }

        /// <summary>
        /// Executes the action on the model.
        /// </summary> 
        public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, GardeFen.Managers.LogManager log,
            Action<string> UpdateLog, out string outWarnings)
        {
            // Assigned first so that the out parameter is set on every early return below.
            outWarnings = "";

            // Format parameters
            string sourceFormat = "ModelRemove[{0}]/{1}";
            string logFormat = "Model Remove";
            sourceFormat = LanguageManager.LNG("runner_log_mdl_remove_source", sourceFormat);
            logFormat = LanguageManager.LNG("runner_log_mdl_remove", logFormat);

            CompilerResult res = CompilerResult.Ok();
            // This text identifies the action in every failure this method returns.
            string source = string.Format(sourceFormat, model.Name, action.RefEntity);

            // Get the parameters
            bool visibilityMode = action.HasExtraTag("(VISIBILITY)");
            // The tags are read once here to decide whether a false condition still acts and to
            // build the log text.
            bool suppressMode = action.HasExtraTag("(SUPPRESSION)");
            string userTargetExpr = null;
            bool flagValue = false;

            // In BY_EXP mode the expression yields the target path, and errors come back through
            // the error string rather than as exceptions.
            if (action.RefEntity == "BY_EXP")
            {
                // The target to be evaluated
                userTargetExpr = Main.Compiler.Runtime.EvalAsString(action.Expression, silent: false, out string errorTargetExpr);
                if (!string.IsNullOrEmpty(errorTargetExpr))
                {
                    res = CompilerResult.Fail(source, errorTargetExpr);
                }
                if (res.Failed)
                    return res;

                // An empty result skips the action entirely, without an UpdateLog call or a log
                // entry.
                if (string.IsNullOrEmpty(userTargetExpr))
                    return CompilerResult.Ok(); // No action

                // A leading "-" inverts the flag: "-Bolt*" gives the target "Bolt*" with flag
                // false, while "Bolt*" gives flag true.
                flagValue = true;
                if (userTargetExpr.StartsWith("-"))
                {
                    userTargetExpr = userTargetExpr.Substring(1);
                    flagValue = false;
                }
            }
            else
            {
                // Evaluate the expression
                flagValue = Main.Compiler.Runtime.EvalAsBool(action.Expression, out string errorCondparams);
                // A non-empty error string marks the evaluation as failed, whatever value was
                // returned.
                if (!string.IsNullOrEmpty(errorCondparams))
                {
                    res = CompilerResult.Fail(source, errorCondparams);
                }
                if (res.Failed)
                    return res;

                // When visibility or suppression modes are set, the expression is used as Boolean
                if (!(visibilityMode || suppressMode))
                {
                    // In plain remove mode, a false condition means nothing to do. With either
                    // mode tag, false still proceeds and means show or unsuppress.
                    if (!flagValue) 
                        return CompilerResult.Ok(); // No action
                }
            }

            // Log status
            string logValue = flagValue ? CommonStrings.True : CommonStrings.False;
            // With flag true and both tags, the log value is the True text followed by " *HIDE*
            // *SUPPRESS*"; the false flag gives " *SHOW* *UNSUPPRESS*".
            if (visibilityMode)
                logValue += flagValue ? " *HIDE*" : " *SHOW*";
            if (suppressMode)
                logValue += flagValue ? " *SUPPRESS*" : " *UNSUPPRESS*";
            UpdateLog(logValue);

            // The options start from Default; both modes can be active together and share the same
            // FlagValue.
            var options = SolidEdgeActions.RemoveModelOptions.Default;

            if (action.HasExtraTag("(VISIBILITY)"))
            {
                options.MakeInvisibleMode = true;
                options.FlagValue = flagValue;
            }

            if (action.HasExtraTag("(SUPPRESSION)"))
            {
                options.MakeSuppressedMode = true;
                options.FlagValue = flagValue;
                // For SELF and BY_EXP the current model's name is used as the original part name,
                // and otherwise the selected sub-model name is used.
                switch (action.RefEntity)
                {
                    case "SELF":
                        options.OriginalPartName = model.Name;
                        break; ;
                    case "BY_EXP":
                        options.OriginalPartName = model.Name;
                        break;
                    default:
                        options.OriginalPartName = action.RefEntity;
                        break;
                }
            }

            // The raw RefEntity (a name or SELF) is the target unless BY_EXP produced a non-empty
            // path, which also turns on wildcard matching.
            string targetPath = action.RefEntity;
            if (!string.IsNullOrEmpty(userTargetExpr))
            {
                targetPath = userTargetExpr;
                options.UseWillcards = true;
            }

            // The operation is applied from the model's own occurrence; if it cannot be resolved,
            // the action fails with a link to the model.
            ModelOccurrence me = model.GetModelOccurrence(Main.KeyContext);
            if (me == null)
                return CompilerResult.Fail(source, CommonStrings.NotFound_Document, model.LinkID());

            // Success is reported by the returned bool, and the reason comes back in actionError.
            bool success = SolidEdgeActions.RemoveModel(me, targetPath, options, out string actionError);

            // Evaluation
            if (!success)
            {
                res = CompilerResult.Fail(source, actionError);
            }
            if (res.Failed)
                return res;

            // Do the logging
            log.Add(model.Name, logFormat, model.ShortFileName(), logValue, false);
            // The log entry records the model's short file name and the mode-annotated flag text
            // built above.
            return res;
        }
        #endregion
    }
}
