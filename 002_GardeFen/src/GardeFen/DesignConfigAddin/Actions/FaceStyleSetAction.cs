using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.Managers;
using GardeFen.DesignConfigAddin.Controls;
using SolidEdge.Framework.Interop;

namespace GardeFen.DesignConfigAddin.Actions
{
    /// <summary>
    /// FACESTYLESET instruction action
    /// RefEntity is the face style name
    /// Expression shoud be of boolean or string type
    /// If boolean, the condition is checked and the style name is set
    /// If string, the condition and style name is given by the string expression
    /// </summary>
    public class FaceStyleSetAction : BaseAction, IRuleAction
    {
        /// <summary>
        /// Each instance is bound to the edge bar control passed in, and every document lookup and
        /// expression evaluation below goes through that Main.
        /// </summary>
        public FaceStyleSetAction(MyEdgeBarControl main) : base(main) { }

        #region Custom tags for the action

        /// <summary>
        /// When this tag is present, ExecuteAction applies the style to
        /// runContext.LastPlacedModelKey instead of to the model the rule belongs to.
        /// </summary>
        public static readonly string Tag_LASTPLACED = "(LASTPLACED)";

        #endregion

        #region RuleAction interface implementation

        public ModelAction.EActionType ActionEnumType => ModelAction.EActionType.facestyleset;
        public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatParameters;
        public string ActionVersion => String.Empty;
        public string ShortName => LanguageManager.LNG("action_facestyleset", "FACESTYLE");
        public string MenuName => LanguageManager.LNG("action_facestyleset_name", "Set FaceStyle");
        public string IconKey => "FACESTYLE-SET";
        public string HelpID => "2053";
        public bool HasCustomExprEditor => false;
        public bool CanBeDeferred => true;
        public bool CanBeConditioned => true;

        public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
          => MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);

        /// <summary>
        /// Tier 0 is the lowest level and cannot use this action; tier 1 and above can.
        /// </summary>
        public bool IsActionLicensed(int tierLevel0Based) => (tierLevel0Based >= 1);

        public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
        {
            if (!IsActionLicensed(tierLevel0Based)) return false; // Not licensed for this tier
            // Face styles are applied to part or assembly documents, so the action is not offered
            // on a draft model.
            if (model.IsDrawingModel()) return false; // This action wont apply for draft model

            return true;
        }

        public bool BeforeNewRuleAction(ModelAction action)
          => true; // Noting to do, RefEntity should be selected from the list

        public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            List<ActionInfoUtil.TagDescriptor> tags = new List<ActionInfoUtil.TagDescriptor>();
            // The tag is still listed on lower tiers but shown disabled, so the user can see it
            // exists.
            bool enabled = (tierLevel0Based >= 1);

            var lasTag = ActionInfoUtil.TagDescriptor.Create(Tag_LASTPLACED,
                LanguageManager.LNG("tag_facestyleset_lastplaced", "Apply facestyle to last placed part"), enabled);
            tags.Add(lasTag);

            return tags;
        }

        public string RefEntityAspectGetter(ModelAction action)
        {
            string text = action.UserOrRefEntity;
            if (String.IsNullOrWhiteSpace(text))
                return CommonStrings.Missing_Data_PlaceHolder;
            return text;
        }

        public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
        {
            Control editor = new ComboBox();
            var combo = (ComboBox)editor;
            // This runs before the list is filled, so it applies to the empty combo.
            UIUtil.FixWindow11Combo(combo);

            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            FillComboWithFaceStyles(combo, model);
            // Selection is skipped when the list is empty or no style was saved yet, so a new
            // action starts with nothing selected.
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
            // Only the combo built in RefEntityCreateControl reaches this method, so the cast
            // holds.
            var combo = (ComboBox)control;
            object item = combo.SelectedItem;
            // With nothing selected, entityText keeps its old value and the edit is still
            // accepted.
            if (item != null)
            {
                entityText = (string)item;
            }
            return true;
        }

        private void FillComboWithFaceStyles(ComboBox combo, ModelInfo model)
        {
            try
            {
                // This line reads combo before the null check on the next line, so that check
                // never protects it.
                combo.Items.Clear();
                if (combo == null || model == null) return;

                List<string> styles;
                // An internal component has no file of its own, so the styles are read from the
                // assembly that is open.
                if (model.IsInternalComponent())
                {
                    // The active document should be the assembly
                    styles = ((SolidEdgeDocument)Main.AsmDoc).GetFaceStyles();
                }
                else
                {
                    // This works both for Part, SubAsm model
                    SolidEdgeDocument doc = (SolidEdgeDocument)SolidEdgeUtil.GetParentAsmFromBase64Key(Main.KeyContext, model.Refkey);
                    if (doc == null)
                    {
                        // When no parent assembly can be found for the key, the model's own
                        // document is used.
                        doc = SolidEdgeUtil.GetDocumentFromBase64Key(Main.KeyContext, model.Refkey, "");
                    }
                    styles = doc.GetFaceStyles();
                }

                if (styles != null)
                {
                    UIUtil.FillComboWithStrings(combo, styles);
                }

                // Insert the By expression options
                combo.Items.Insert(0, "BY_EXP");
            }
            catch (Exception ex)
            {
                // Errors are shown to the user and not thrown, so the editor still opens, perhaps
                // holding only BY_EXP.
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }
        #endregion
        #region Custom/Expression RuleAction interface methods

        /// <summary>
        /// The expression is either the style name or the condition, so it must never be empty.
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
            Dictionary<string, string> paramList = new Dictionary<string, string>();

            try
            {
                // Calculate value of formatting
                string prmStyle = Main.Compiler.Runtime.EvalAsString(action.Expression, silent: false, out string errorStyle);

                // Facestyle or BY_EXP option
                if (action.RefEntity == "BY_EXP")
                {
                    paramList.Add("FaceStyle", prmStyle);
                }
                else
                {
                    // The key holds the chosen style name, for example "FaceStyle Red", with the
                    // evaluated condition as its value.
                    paramList.Add("FaceStyle " + action.RefEntity, prmStyle);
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
            // In BY_EXP mode the expression must produce the style name as a string, so the style
            // cannot be checked before the rule runs.
            if (action.RefEntity == "BY_EXP")
            {
                // Select by evaluating the expression
                if (string.IsNullOrEmpty(action.Expression))
                {
                    return CompilerResult.Fail("FacestyleSet", CommonStrings.Missing_Expression, action.LinkID(model));
                }

                return Main.Compiler.CheckExpression(action.Expression, "string", true);
            }
            else
            {
                // Select the given face style and evaluate the expression as boolean

                // Find face style in the parent assembly data
                SolidEdgeDocument asmDoc = null;
                // The fixed style is looked up in the parent assembly, or in the model's own
                // document when there is no parent, as the editor list does.
                asmDoc = (SolidEdgeDocument)SolidEdgeUtil.GetParentAsmFromBase64Key(Main.KeyContext, model.Refkey);
                if (asmDoc == null)
                {
                    asmDoc = SolidEdgeUtil.GetDocumentFromBase64Key(Main.KeyContext, model.Refkey, "");
                }

                bool exists = asmDoc.FaceStyleExist(action.RefEntity);
                if (!exists)
                {
                    return CompilerResult.Fail("FacestyleSet",
                        string.Format(CommonStrings.NotFound_Facestyle, action.RefEntityUI()), null);
                }

                if (string.IsNullOrEmpty(action.Expression))
                {
                    return CompilerResult.Fail("FacestyleSet", CommonStrings.Missing_Expression, null);
                }

                // In fixed-style mode the expression is only the condition, so it must be boolean.
                return Main.Compiler.CheckExpression(action.Expression, "boolean");
            }
        }

        /// <summary>
        /// Executes the action on the model.
        /// </summary> 
        public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, GardeFen.Managers.LogManager log,
            Action<string> UpdateLog, out string outWarnings)
        {
            outWarnings = "";
            string sourceFormat = "FaceStyleSet[{0}]/STYLE={1}";
            string logFormat = "SET FaceStyle";
            sourceFormat = LanguageManager.LNG("runner_log_facestyleset_source", sourceFormat);
            logFormat = LanguageManager.LNG("runner_log_facestyleset", logFormat);

            CompilerResult res = CompilerResult.Ok();

            // In BY_EXP mode the source label shows "BY_EXP" and not the evaluated style name.
            string source = string.Format(sourceFormat, model.Name, action.RefEntity);

            // Get the face style
            string param = action.RefEntity;

            // It is selected by expression (BY_EXP)
            // Read the current Face style from expression value
            if (param == "BY_EXP")
            {
                // Evaluate the expression
                string styleExpr = Main.Compiler.Runtime.EvalAsString(action.Expression, silent: false, out string errorParamStyle);
                if (!string.IsNullOrEmpty(errorParamStyle))
                {
                    res = CompilerResult.Fail(source, errorParamStyle);
                }
                if (res.Failed)
                    return res;

                // An empty evaluated name means do nothing, and it counts as success.
                if (string.IsNullOrEmpty(styleExpr))
                    return res; // No action

                param = styleExpr; // Use the result as the style
            }
            // It is selected by option
            // Read the condition value
            else
            {
                // Evaluate the expression
                bool condValue = Main.Compiler.Runtime.EvalAsBool(action.Expression, out string errorCondParams);
                if (!string.IsNullOrEmpty(errorCondParams))
                {
                    res = CompilerResult.Fail(source, errorCondParams);
                }
                if (res.Failed)
                    return res;

                // No action, return OK
                if (!condValue)
                    return res;
            }

            // The log line is written only once the action is sure to run.
            UpdateLog(CommonStrings.True);

            // Do the action
            var key = model.Refkey;

            // If this is a config that will be placed
            if (ActionInfoUtil.HasExtraTag(action, Tag_LASTPLACED))
            {
                // This key comes from the run context, so it depends on a component having been
                // placed earlier in the same run.
                key = runContext.LastPlacedModelKey;
            }


            SolidEdgeActions.SetFaceStyle(Main.KeyContext, key, param, out string errorDo, out outWarnings);
            if (!string.IsNullOrEmpty(errorDo))
            {
                res = CompilerResult.Fail(source, errorDo);
            }
            if (res.Failed)
                return res;

            // Do the logging
            log.Add(model.Name, logFormat, CommonStrings.Style, param, false);
            return res;
        }
        #endregion
    }
}
