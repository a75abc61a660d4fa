/*
 * Rule action that suppresses or restores one feature of a Solid Edge model according to a boolean
 * expression. For grid editing it offers a drop-down list of the model's features, read from its
 * document or occurrence, and turns the user's pick into RefEntity (the system name) and
 * UserEntity (the display name). CheckAction confirms that the feature exists, or is the
 * PATTERN_ITEM pseudo-entry, and that the expression compiles as a boolean. ExecuteAction
 * evaluates the expression, then sends the result either to the pattern-item path or to the plain
 * feature path of SolidEdgeActions, and logs the outcome only on success.
 */
namespace GardeFen.DesignConfigAddin.Actions
{
   using GardeFen.DesignConfigAddin.Actions.Interfaces;
   using GardeFen.DesignConfigAddin.Controls;
   using GardeFen.DesignConfigAddin.Engine;
   using GardeFen.Managers;

   using System;
   using System.Collections.Generic;
   using System.Linq;
   using System.Windows.Forms;

   using static GardeFen.DesignConfigAddin.ActionInfoUtil;

   public partial class FeatureSuppressAction : BaseAction, IRuleAction
   {
      public FeatureSuppressAction(MyEdgeBarControl main) : base(main)
      {
      }

      #region IAction

      /// <summary>
      /// The new modifier hides any inherited ActionEnumType, so callers that reach this object
      /// through IRuleAction get featuresuppress.
      /// </summary>
      public new ModelAction.EActionType ActionEnumType => ModelAction.EActionType.featuresuppress;
      public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatModeling;
      public string ActionVersion => string.Empty;
      public string ShortName => LanguageManager.LNG("action_suppress", "SUPPRESS");
      public string MenuName => LanguageManager.LNG("action_suppress_name", "Feature Suppress");
      public string IconKey => "FEATURE-SUPPRESS";
      public string HelpID => "2054";
      public bool HasCustomExprEditor => false;
      public bool CanBeDeferred => true;
      public bool CanBeConditioned => true;

      public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
      {
         // The template is built from ShortName, so it follows the current language;
         // MakeShortDescription fills its two placeholders from the action or from the given
         // overrides.
         return MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
      }

      public bool IsActionLicensed(int tierLevel0Based)
      {
         return true;
      }

      /// <summary>
      /// Licensing always passes here, so the tier never matters; only drawing models and internal
      /// components disable the action.
      /// </summary>
      public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
      {
         if (!IsActionLicensed(tierLevel0Based)) return false;
         if (model.IsDrawingModel()) return false;
         if (model.IsInternalComponent()) return false;
         return true;
      }

      public bool BeforeNewRuleAction(ModelAction action)
      {
         return true;
      }

      public List<TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
      {
         // A new empty list on each call means this action adds no extra tags.
         List<TagDescriptor> _tags = new List<TagDescriptor>();
         return _tags;
      }

      public string RefEntityAspectGetter(ModelAction action)
      {
         // The display name is shown when one is set, otherwise the system name; when both are
         // blank the grid shows the missing-feature placeholder.
         var s = !string.IsNullOrWhiteSpace(action.UserEntity) ? action.UserEntity : action.RefEntity;
         if (string.IsNullOrWhiteSpace(s))
         {
            return CommonStrings.Missing_Feature_PlaceHolder;
         }
         return s;
      }

      public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
      {
         var ctrl = new ComboBox();
         ComboBox combo = ctrl;
         UIUtil.FixWindow11Combo(combo);
         // DropDownList stops free typing, so the user can only pick a feature that was listed.
         combo.DropDownStyle = ComboBoxStyle.DropDownList;
         FillComboWithFeatures(combo, model);
         // The stored system name is reselected only when one exists and the list was filled.
         if (!string.IsNullOrWhiteSpace(action.RefEntity) && combo.Items.Count > 0)
         {
            UIUtil.SelectComboValueAsString<FeatureInfo>(combo, action.RefEntity);
         }
         return ctrl;
      }

      public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
      {
         return false;
      }

      /// <summary>
      /// Returns false once a feature is picked, after writing both names into the action and
      /// passing the display name back for the cell; returns true when nothing matched.
      /// </summary>
      public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
      {
         ComboBox combo = (ComboBox)control;
         var refEnt = UIUtil.GetComboSelectedValue<FeatureInfo>(combo);
         if (refEnt != null)
         {
            action.RefEntity = refEnt.SystemName;
            action.UserEntity = refEnt.DisplayName;
            entityText = action.UserEntity;
            return false;
         }
         else
         {
            // Without a selected FeatureInfo, the combo's own text is passed back and the action
            // is left unchanged.
            entityText = combo.SelectedText;
            return true;
         }
      }

      private void FillComboWithFeatures(ComboBox combo, ModelInfo model)
      {
         try
         {
            combo.Items.Clear();
            if (combo == null || model == null) return;

            // The model's Base64 ref key finds either the main document or an occurrence, and
            // features of every selector type are listed by DisplayName.
            var occ = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext,model.Refkey, model.Name);
            var features = SolidEdgeUtil.GetFeatures(occ, SolidEdgeUtil.E_FeatureSelectorType.All);
            if (features != null)
            {
               UIUtil.FillComboWithObjectList(combo, features, "DisplayName", false);
            }
            // For an occurrence whose data marks it as a pattern, a PATTERN_ITEM entry is placed
            // first; CheckAction and ExecuteAction treat that name specially, because it is not a
            // real feature.
            if (SolidEdgeUtil.IsOccurrence(occ))
            {
               var occData = SolidEdgeUtil.GetOccurrenceData(occ);
               if (occData.isPat)
               {
                  combo.Items.Insert(0, new UIUtil.ComboItem<FeatureInfo>("PATTERN_ITEM", new FeatureInfo("PATTERN_ITEM", "PATTERN_ITEM", false)));
               }
            }
         }
         catch (Exception ex)
         {
            // Errors are shown to the user and not rethrown, so the combo can stay empty or partly
            // filled.
            UIUtil.ShowExceptionDialog(Main, ex);
         }
      }

      public bool ExpressionCanBeEmpty(ModelAction action)
      {
         return false;
      }

      public string ExpressionTooltip(ModelAction action, bool debug)
      {
         // Outside debug mode the tooltip is just the raw expression text.
         if (!debug) return action.Expression;

         var argDict = PreviewActionParams(action);
         return MakeParamsTooltip(action, argDict);
      }

      private Dictionary<string, string> PreviewActionParams(ModelAction action)
      {
         var argDict = new Dictionary<string, string>();

         try
         {
            // Any error text in xError is ignored here, and exceptions are swallowed, so a failed
            // evaluation just leaves the tooltip without a Suppress entry.
            var x = Main.Compiler.Runtime.EvalAsBool(action.Expression, out var xError);
            argDict.Add("Suppress", x.ToString());
         }
         catch
         { }

         return argDict;
      }

      /// <summary>
      /// The checks run in a fixed order: feature lookup, then whether the expression is empty,
      /// then compiling the expression as a boolean. The first failure is returned.
      /// </summary>
      public CompilerResult CheckAction(ModelInfo model, ModelAction action)
      {
         SolidEdge.Framework.Interop.SolidEdgeDocument doc = null;
         SolidEdge.Assembly.Interop.Occurrence occ = null;
         doc = SolidEdgeUtil.GetDocumentAndOccFromBase64Key(Main.KeyContext, model.Refkey, out occ);

         var feature = SolidEdgeUtil.FindFeature(doc, action.RefEntity);
         // PATTERN_ITEM never matches a document feature, so it is exempt from the not-found
         // failure.
         if (feature == null && action.RefEntity != "PATTERN_ITEM")
         {
            return CompilerResult.Fail("SuppressFeature", LanguageManager.LNG1("cmn_notFound_feat", "Feature not found: {0}", action.RefEntityUI()));
         }
         if (string.IsNullOrEmpty(action.Expression))
         {
            return CompilerResult.Fail("SuppressFeature", CommonStrings.Missing_Expression);
         }

         // Evaluate the expression (as bool)
         return Main.Compiler.CheckExpression(action.Expression, "boolean");
      }

      public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
      {
         // This action never reports warnings.
         outWarnings = "";

         var source = "FeatureSupress[{0}]/FEAT={1}";
         var operation = "FEATURE Suppress";
         source = LanguageManager.LNG("runner_log_featsuppr_source", source);
         operation = LanguageManager.LNG("runner_log_featsuppr", operation);

         var cr = CompilerResult.Ok();
         // With the default template, model "Base" and feature "Hole 3" give the tag
         // "FeatureSupress[Base]/FEAT=Hole 3".
         var errTag = string.Format(source, model.Name, action.RefEntity);

         var feature = action.RefEntity;

         // Evaluate the expression (as bool)
         var x = Main.Compiler.Runtime.EvalAsBool(action.Expression, out var xError);

         // Any evaluation error ends the run before the model is touched.
         if (!string.IsNullOrEmpty(xError))
         {
            cr = CompilerResult.Fail(errTag, xError);
         }

         if (cr.Failed) return cr;

         // Log update
         UpdateLog.Invoke(x.ToString());

         // Set feature suppression. 
         var b = false;
         // The pattern-item path works on the whole occurrence, found by ref key and name, so no
         // feature name is passed to it.
         if (feature == "PATTERN_ITEM") // Special  'item' occurrence in a pattern.
         {
            b = SolidEdgeActions.PatternItemSuppress(Main.KeyContext, model.Refkey, model.Name, x, out xError);
         }
         else
         {
            b = SolidEdgeActions.FeatureSuppress(Main.KeyContext, model.Refkey, model.Name, feature, x, out xError);
         }
         // xError is reused, so the failure message is the one the suppress call returned.
         if (!b)
         {
            cr = CompilerResult.Fail(errTag, xError);
         }
         if (cr.Failed) return cr;

         // Only successful runs reach the log, with the feature and the evaluated value.
         log.Add(model.Name, operation, feature, x.ToString());
         return cr;
      }

      #endregion IAction
   }
}
