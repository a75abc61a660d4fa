/*
 * Rule action that sets a driving variable of a model to the numeric value of an expression. Its
 * entity cell is a text box with a button that opens a variable selector listing the model's
 * driving variables, read from the drawing file for drawing models and from the document or
 * occurrence otherwise. CheckAction requires a variable name and an expression. It confirms that
 * the variable exists, unless a model override is in use, and compiles the expression as a double.
 * ExecuteAction evaluates the expression, finds the model occurrence, sets the variable and logs
 * it.
 */
namespace GardeFen.DesignConfigAddin.Actions
{
   using GardeFen.DesignConfigAddin.Actions.Interfaces;
   using GardeFen.DesignConfigAddin.Controls;
   using GardeFen.DesignConfigAddin.Engine;
   using GardeFen.DesignConfigAddin.Forms;
   using GardeFen.Managers;

   using System;
   using System.Collections.Generic;
   using System.IO;
   using System.Linq;
   using System.Windows.Forms;

   using static GardeFen.DesignConfigAddin.ActionInfoUtil;
   using static GardeFen.DesignConfigAddin.Forms.FormVariableSelector;

   public partial class VariableSetAction : BaseAction, IRuleAction
   {
      public VariableSetAction(MyEdgeBarControl main) : base(main)
      {
      }

      #region IAction

      /// <summary>
      /// The new modifier hides any inherited ActionEnumType; through IRuleAction this reports
      /// variableset.
      /// </summary>
      public new ModelAction.EActionType ActionEnumType => ModelAction.EActionType.variableset;
      public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatParameters;
      public string ActionVersion => string.Empty;
      public string ShortName => LanguageManager.LNG("action_variableset", "SET");
      public string MenuName => LanguageManager.LNG("action_variableset_name", "Set Variable");
      public string IconKey => "CADVAR";
      public string HelpID => "2061";
      public bool HasCustomExprEditor => false;
      public bool CanBeDeferred => true;
      public bool CanBeConditioned => true;

      public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
      {
         // The description uses MenuName, not ShortName, so it begins with the longer label.
         return MakeShortDescription(MenuName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
      }

      public bool IsActionLicensed(int tierLevel0Based)
      {
         return true;
      }

      /// <summary>
      /// Unlike feature suppression, drawing models are allowed; only internal components are
      /// excluded.
      /// </summary>
      public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
      {
         if (!IsActionLicensed(tierLevel0Based)) return false;
         if (model.IsInternalComponent()) return false;
         return true;
      }

      public bool BeforeNewRuleAction(ModelAction action)
      {
         return true;
      }

      public List<TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
      {
         List<TagDescriptor> _tags = new List<TagDescriptor>();
         return _tags;
      }

      public string RefEntityAspectGetter(ModelAction action)
      {
         var s = !string.IsNullOrWhiteSpace(action.UserEntity) ? action.UserEntity : action.RefEntity;
         if (string.IsNullOrWhiteSpace(s))
         {
            return CommonStrings.Missing_Variable_PlaceHolder;
         }
         return s;
      }

      public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
      {
         // The button image is looked up in the shared image list by the icon key resolved for
         // this action's type.
         var ctrl = new TextBoxWithButton
         {
            Text = entityText,
            ButtonImage = Main.ImageList.Images[ActionInfoUtil.GetActionIconKey(Main.ImageList, Main.Actions, action.Type, false)],
         };
         return ctrl;
      }

      /// <summary>
      /// Returns true without reading the control, so the typed text is kept as the entity.
      /// </summary>
      public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
      {
         return true;
      }

      public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
      {
         return SelectVar(control, model);
      }

      /// <summary>
      /// Returns true only when the user confirms the dialog with at least one variable. The chosen
      /// name goes into the control's Text, not into the action.
      /// </summary>
      private bool SelectVar(Control sender, ModelInfo model)
      {
         var changed = false;
         try
         {
            if (model == null)
            {
               return false;
            }

            List<VariableItem> variables = null;
            // Drawing models read variables straight from their file, loading it if it is not
            // open; other models use the document or occurrence found by ref key.
            if (model.IsDrawingModel())
            {
               var drawingFile = model.File;
               variables = SolidEdgeUtil.GetVariables(Main.SEApp, drawingFile, SolidEdgeUtil.E_VarSelectorType.DrivingOnly, SolidEdgeUtil.OpenModeEnum.LoadUnactivatedIfMissing);
            }
            else
            {
               var occ = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
               variables = SolidEdgeUtil.GetVariables(occ, SolidEdgeUtil.E_VarSelectorType.DrivingOnly);
            }

            // A null or empty list gives a warning and returns false, and the selector never
            // opens.
            if (variables == null || (variables.Count == 0))
            {
               var format = LanguageManager.LNG("pnlVariableRule_noDrivedVariables", "No drived variable(s) defined for model [{0}].");
               UIUtil.ShowWarningDialog(Main, string.Format(format, model.Name));
               return false;
            }

            // The current text, cleaned, is passed as the variable to preselect in the dialog.
            var varName = RuleUtil.CleanReferenceName(sender.Text);
            var sel = new List<VariableItem>();

            var style = Main.Settings?.UserSettings;
            // Settings may be null, in which case no style is passed; sel is filled by the dialog
            // through the ref argument.
            DialogResult res = FormVariableSelector.ShowVariableSelector(Main.Window, style, model.Name,
               false, false, FormVariableSelector.E_VarFilterType.DrivingOnly,
               true, variables, varName, null, ref sel);

            if (res == DialogResult.OK && sel.Count > 0)
            {
               changed = true;
               // Only the first selected variable is used.
               var v = sel.FirstOrDefault();
               sender.Text = v.Name;
            }
         }
         catch (Exception ex)
         {
            UIUtil.ShowExceptionDialog(Main, ex);
         }
         return changed;
      }

      public bool ExpressionCanBeEmpty(ModelAction action)
      {
         return false;
      }

      public string ExpressionTooltip(ModelAction action, bool debug)
      {
         if (!debug) return action.Expression;

         var argDict = PreviewActionParams(action);
         return MakeParamsTooltip(action, argDict);
      }

      private Dictionary<string, string> PreviewActionParams(ModelAction action)
      {
         var argDict = new Dictionary<string, string>();
         try
         {
            // Evaluated as a double, so an expression such as "10*2" previews as Value 20,
            // formatted in the current culture.
            var x = Main.Compiler.Runtime.EvalAsDouble(action.Expression, out var xError);
            argDict.Add("Value", x.ToString());
         }
         catch
         { }
         return argDict;
      }

      public CompilerResult CheckAction(ModelInfo model, ModelAction action)
      {
         // Missing name or expression is reported before any document lookup.
         if (string.IsNullOrEmpty(action.RefEntity))
         {
            return CompilerResult.Fail("VarSet", CommonStrings.Missing_Variable_PlaceHolder, null);
         }
         if (string.IsNullOrEmpty(action.Expression))
         {
            return CompilerResult.Fail("VarSet", CommonStrings.Missing_Expression_PlaceHolder, null);
         }

         SolidEdge.Framework.Interop.SolidEdgeDocument doc = null;
         SolidEdge.Assembly.Interop.Occurrence occ = null;
         doc = SolidEdgeUtil.GetDocumentAndOccFromBase64Key(Main.KeyContext, model.Refkey, out occ);

         var varName = action.RefEntity;
         var modelName = doc?.Name;
         // A drawing model with no resolved document passes at once, skipping both the variable
         // check and the expression check.
         if (model.IsDrawingModel() && doc == null) return CompilerResult.Ok();

         // With a model override the existence check is skipped, because the variable need not be
         // in this document.
         if (!action.UseModelOverride)
         {
            var variables = SolidEdgeUtil.GetVariables(doc, SolidEdgeUtil.E_VarSelectorType.DrivingOnly);
            // The match ignores case and accepts either the display or the system name, so
            // "length" matches a variable named "Length".
            if (variables == null || !variables.Any(v => string.Compare(v.Name, varName, true) == 0 || string.Compare(v.SystemName, varName, true) == 0))
            {
               return CompilerResult.Fail("VarSet",
                  string.Format(CommonStrings.NotFound_Var, varName, modelName), null);
            }
         }

         // Evaluate the expression (as double).
         return Main.Compiler.CheckExpression(action.Expression, "double", true);
      }

      public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
      {
         // This action never reports warnings.
         outWarnings = "";

         var source = "VariableSet[{0}]/VAR={1}";
         var operation = "SET Variable";
         source = LanguageManager.LNG("runner_log_varset_source", source);
         operation = LanguageManager.LNG("runner_log_varset", operation);

         var cr = CompilerResult.Ok();
         // With the default template, model "Base" and variable "Width" give
         // "VariableSet[Base]/VAR=Width".
         var errTag = string.Format(source, model.Name, action.RefEntity);
         var varName = action.RefEntity;

         // Evaluate the expression (as double)
         var x = Main.Compiler.Runtime.EvalAsDouble(action.Expression, out var xError);

         // An evaluation error stops the run before any occurrence is looked up.
         if (!string.IsNullOrEmpty(xError))
         {
            cr = CompilerResult.Fail(errTag, xError);
         }

         if (cr.Failed) return cr;

         // Update log
         UpdateLog.Invoke(x.ToString());

         // Get the model occurrence
         var occ = model.GetModelOccurrence(Main.KeyContext);
         // The occurrence is resolved only after a successful evaluation; if it is missing, the
         // failure carries the model's link ID.
         if (occ == null) return CompilerResult.Fail(errTag, CommonStrings.NotFound_Document, model.LinkID());

         // Set variable value.
         var b = SolidEdgeActions.SetVariableValue(occ, varName, x, out xError);

         // xError now holds the message from the set call, which becomes the failure text.
         if (!b)
         {
            cr = CompilerResult.Fail(errTag, xError);
         }
         if (cr.Failed) return cr;

         // Only successful sets are logged, with the variable name and the evaluated value.
         log.Add(model.Name, operation, varName, x.ToString());
         return cr;
      }

      #endregion IAction
   }
}
