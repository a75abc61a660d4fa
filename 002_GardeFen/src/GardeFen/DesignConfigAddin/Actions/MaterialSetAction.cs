/*
 * Assigns a material or a gage to a part in the Solid Edge session as a rule action. The reference
 * entity is either a material name from the assembly document's list, applied when the boolean
 * expression is true, or one of the pseudo-entries BY_EXP and SET_GAGE, whose string expression
 * gives the material or gage name at run time. CheckAction validates each of these two forms.
 * ExecuteAction evaluates the expression, picks the target key, which is the model's own or the
 * last placed part when the LASTPLACED tag is set, and calls SetMaterialName.
 */
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.Managers;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Actions
{
    public class MaterialSetAction : BaseAction, IRuleAction
    {
        public MaterialSetAction(MyEdgeBarControl main) : base(main)
        {
        }

        #region IRuleAction members

        public ModelAction.EActionType ActionEnumType => ModelAction.EActionType.materialset;
        public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatParameters;
        public string ActionVersion => string.Empty;
        public string ShortName => LanguageManager.LNG("action_materialset", "MATERIAL");
        public string MenuName => LanguageManager.LNG("action_materialset_name", "Set Material");
        public string IconKey => "MATERIAL-SET";

        public string HelpID => "2055";
        public bool HasCustomExprEditor => false;
        public bool CanBeDeferred => true;
        public bool CanBeConditioned => true;

        public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
        {
            return MakeShortDescription($"{ShortName} [{{0}}] <-- {{1}}", action, refEntityOverride, exprOverride);
        }


        /// <summary>
        /// Needs tier index 1 or higher, so the lowest tier (index 0) cannot use this action.
        /// </summary>
        public bool IsActionLicensed(int tierLevel0Based)
        {
            bool lic = tierLevel0Based >= 1;
            return lic;
        }

        /// <summary>
        /// Besides licensing, internal components and drawing models are excluded.
        /// </summary>
        public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
        {
            if (!IsActionLicensed(tierLevel0Based))
                return false;
            if (model.IsInternalComponent())
                return false;
            if (model.IsDrawingModel())
                return false;

            return true;
        }

        /// <summary>
        ///  Return true to add action, false to avoid adding the action
        /// </summary>
        /// <param name="action"></param>
        /// <returns></returns>
        public bool BeforeNewRuleAction(ModelAction action)
        {
            return true;
        }

        /// <summary>
        /// Tag text stored on an action; ExecuteAction looks for it to redirect the material to the
        /// last placed part.
        /// </summary>
        public static readonly string Tag_LASTPLACED = "(LASTPLACED)";
        public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            List<ActionInfoUtil.TagDescriptor> tags = new List<ActionInfoUtil.TagDescriptor>();
            bool lic3 = tierLevel0Based >= 1;
            // The tag is available under the same tier test as licensing, index 1 or higher.
            tags.Add(ActionInfoUtil.TagDescriptor.Create(Tag_LASTPLACED, LanguageManager.LNG("tag_materialset_lastplaced", "Apply material to last placed part"), lic3));
            return tags;
        }

        /// <summary>
        /// Prefers the user-visible entity, falls back to RefEntity, and shows the missing-data
        /// placeholder when both are blank.
        /// </summary>
        public string RefEntityAspectGetter(ModelAction action)
        {
            // Default value:
            string refValue = !string.IsNullOrWhiteSpace(action.UserEntity) ? 
                action.UserEntity : action.RefEntity;
            if (string.IsNullOrWhiteSpace(refValue))
            {
                return CommonStrings.Missing_Data_PlaceHolder;
            }
            return refValue;
        }

        public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
        {
            Control ctrl = new ComboBox();
            ComboBox combo = (ComboBox)ctrl;
            // Fix for Windows 11 disabling the selected item
            UIUtil.FixWindow11Combo(combo);
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            FillComboWithMaterials(combo, model);
            if (!string.IsNullOrWhiteSpace(action.RefEntity) && combo.Items.Count > 0)
            {
                UIUtil.SelectComboValue(combo, action.RefEntity);
            }

            return ctrl;
        }

        public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
        {
            return false;
        }

        /// <summary>
        /// Unlike CadCommandAction, returns false when nothing is selected.
        /// </summary>
        public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
        {
            ComboBox combo = (ComboBox)control;
            object selected = combo.SelectedItem;
            if (selected != null)
            {
                entityText = (string)selected;
                return true;
            }
            return false;
        }

        private void FillComboWithMaterials(ComboBox combo, ModelInfo model)
        {
            try
            {
                combo.Items.Clear();
                if (combo == null || model == null)
                    return;

                // Material names come from the assembly document, whichever model the action
                // belongs to. A null list leaves only the two pseudo-entries.
                List<string> matlist = SolidEdgeUtil.GetMaterials(Main.AsmDoc as SolidEdgeDocument);
                if (matlist != null)
                {
                    UIUtil.FillComboWithStrings(combo, matlist);
                }

                //Options for expressions
                combo.Items.Insert(0,"SET_GAGE");
                // Both entries are inserted at index 0, so BY_EXP ends up first and SET_GAGE
                // second, above the material names.
                combo.Items.Insert(0,"BY_EXP");


            }
            catch (Exception err)
            {
                UIUtil.ShowExceptionDialog(Main, err);
            }
        }

        public bool ExpressionCanBeEmpty(ModelAction action)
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
        /// BY_EXP previews under the key "Material". Any other entity, SET_GAGE included, uses
        /// "Material " plus its name. Exceptions leave the dictionary empty.
        /// </summary>
        private Dictionary<string, string> PreviewActionParams(ModelAction action)
        {
            Dictionary<string, string> dict = new Dictionary<string, string>();
            try
            {
                string preview = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out string error);
                if (action.RefEntity == "BY_EXP")
                {
                    dict.Add("Material", preview);
                }
                else
                {
                    dict.Add("Material " + action.RefEntity, preview);
                }
            }
            catch
            {
            }
            return dict;
        }

        /// <summary>
        /// Pseudo-entries need a non-empty string expression. A named material must exist in the
        /// document found from this model's key, and its expression must be a non-empty boolean.
        /// </summary>
        public CompilerResult CheckAction(ModelInfo model, ModelAction action)
        {
            if (action.RefEntity == "BY_EXP" || action.RefEntity == "SET_GAGE")
            {
                if (string.IsNullOrEmpty(action.Expression))
                {
                    return CompilerResult.Fail("MaterialSet", CommonStrings.Missing_Expression);
                }
                else
                {
                    return Main.Compiler.CheckExpression(action.Expression, "string", true);
                }
            }
            else
            { 
                SolidEdgeDocument doc = null;
                Occurrence occ = null;
                doc = SolidEdgeUtil.GetDocumentAndOccFromBase64Key(Main.KeyContext, model.Refkey, out occ);
                if (doc == null)
                {
                    return CompilerResult.Fail("MaterialSet", CommonStrings.NotFound_Document);
                }

                bool matExist = SolidEdgeUtil.MaterialExist(doc, action.RefEntity);
                if (!matExist)
                {
                    return CompilerResult.Fail("MaterialSet", string.Format(CommonStrings.NotFound_Material, action.RefEntityUI()));
                }

                if (string.IsNullOrEmpty(action.Expression))
                {
                    return CompilerResult.Fail("MaterialSet", CommonStrings.Missing_Expression);
                }

                return Main.Compiler.CheckExpression(action.Expression, "boolean");
            }
        }

        public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, 
            ModelRunContext runContext, 
            LogManager log, Action<string> UpdateLog, out string outWarnings)
        {
            outWarnings = @"";
            string strSourceMat = @"MaterialSet[{0}]/MAT={1}";
            string strMatSet = @"SET Material";
            string strGageSet = @"SET Gage";

            // The literal defaults above are only fallbacks for the language lookup.
            strSourceMat = LanguageManager.LNG("runner_log_matset_source", strSourceMat);
            strMatSet = LanguageManager.LNG("runner_log_matset", strMatSet);
            strGageSet = LanguageManager.LNG("runner_log_gagset", strGageSet);

            CompilerResult result = CompilerResult.Ok();
            // With the default translation, model "Bracket" and material "Steel" give the source
            // label "MaterialSet[Bracket]/MAT=Steel".
            string src = string.Format(strSourceMat, model.Name, action.RefEntity);
            string material = action.RefEntity;
            bool exprBool;
            string exprString = null;
            string erreval;
            bool isGageSet = (material == "SET_GAGE");
            bool BYEXP = material == "BY_EXP";
            // An empty evaluated name returns the Ok result without changing anything or writing
            // to the log; otherwise the name replaces the pseudo-entry.
            if (BYEXP)
            {
                exprString = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out erreval);
                if (!string.IsNullOrEmpty(erreval))
                {
                    result = CompilerResult.Fail(src, erreval);
                }
                if (result.Failed)
                    return result;
                if (string.IsNullOrEmpty(exprString))
                    return result;
                //Replacing for further processing
                material = exprString;
            }
            else if (isGageSet)
            {
                exprString = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out erreval);
                if (!string.IsNullOrEmpty(erreval))
                {
                    result = CompilerResult.Fail(src, erreval);
                }
                if (result.Failed)
                    return result;
                if (string.IsNullOrEmpty(exprString))
                    return result;
                //Replacing for further processing
                material = exprString;
                isGageSet = true;
                // isGageSet is already true on this branch; the log label switches to the gage
                // wording.
                strMatSet = strGageSet;
            }
            else
            {
                // For a named material the expression is only a condition, and false returns
                // without applying anything.
                exprBool = Main.Compiler.Runtime.EvalAsBool(action.Expression, out erreval);
                if (!string.IsNullOrEmpty(erreval))
                {
                    result = CompilerResult.Fail(src, erreval);
                }
                if (result.Failed)
                    return result;
                if (!exprBool)
                    return result;
            }
            // Expression-driven cases report the resolved name; a named material reports the fixed
            // True marker.
            if (BYEXP || isGageSet)
            {
                UpdateLog(material);
            }
            else
            {
                UpdateLog(CommonStrings.True);
            }
                
            string prtKey = model.Refkey;
            // With the tag set, the target becomes the context's last placed model key, while the
            // log entry still names this model.
            if (ActionInfoUtil.HasExtraTag(action, Tag_LASTPLACED))
            {
                prtKey = runContext.LastPlacedModelKey;
            }
            // isGageSet tells SetMaterialName to treat the name as a gage instead of a material.
            SolidEdgeActions.SetMaterialName(Main.KeyContext, prtKey, material, isGageSet, out erreval);
            if (!string.IsNullOrEmpty(erreval))
            {
                result = CompilerResult.Fail(src, erreval);
            }
            if (result.Failed) return result;

            // Logged only after the material or gage was applied without error text.
            log.Add(model.Name, strMatSet, CommonStrings.Material, material);

            return result;
        }
        #endregion
    }
}
