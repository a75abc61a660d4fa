/*
 * A rule action that writes a property value: the reference names a property, optionally prefixed
 * by a property class, and the expression gives the value. The property can be picked in a
 * selector dialog listing document and occurrence properties. Checking looks the property up so
 * the expression is compiled against its type, and execution evaluates the expression and writes
 * the result through the model's occurrence. Internal components are excluded, while every license
 * tier may use the action.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Linq;
using System.IO;
using SolidEdge.Geometry;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Actions
{
  public class PropertySetAction : BaseAction, IRuleAction
  {
    public PropertySetAction(MyEdgeBarControl main) : base(main) { }

    public ModelAction.EActionType ActionEnumType { get => ModelAction.EActionType.propertyset; }
    public ModelAction.EActionCat ActionCategory { get => ModelAction.EActionCat.CatParameters; }
    public string ActionVersion { get => string.Empty; }
    public string ShortName { get => LanguageManager.LNG("action_propertyset", "SET"); }
    public string MenuName { get => LanguageManager.LNG("action_propertyset_name", "Set Property"); }
    public string IconKey { get => "CADPROP"; }
    public string HelpID { get => "2060"; }
    public bool HasCustomExprEditor { get => false; }
    public bool CanBeDeferred { get => true; }

    public bool CanBeConditioned { get => true; }

    public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
    {
      return MakeShortDescription(MenuName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
    }
    public bool IsActionLicensed(int tierLevel0Based)
    {
      return true;
    }
    public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
    {
      if (!IsActionLicensed(tierLevel0Based))
        return false;

      // Licensing never blocks, because IsActionLicensed always returns true; only internal
      // components are excluded.
      if (model.IsInternalComponent())
        return false;

      return true;
    }
    public bool BeforeNewRuleAction(ModelAction action)
    {
      return true;
    }
    public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
    {
      List<ActionInfoUtil.TagDescriptor> tagDescriptors = new List<ActionInfoUtil.TagDescriptor>();
      return tagDescriptors;
    }

    public string RefEntityAspectGetter(ModelAction action)
    {
      // When the text contains the class separator, only the part to its right is shown, which
      // hides the class prefix. A blank value shows the missing-property placeholder.
      string value = action.UserOrRefEntity;
      if (string.IsNullOrWhiteSpace(value))
      {
        return CommonStrings.Missing_Property_PlaceHolder;
      }
      else 
      { 
        if (!string.IsNullOrEmpty(value) && value.SafeContains(SolidEdgeActions.PropSplitClasses)) value = value.SafeRight(SolidEdgeActions.PropSplitClasses, false);
      }

      return value;
    }

    #region refEntity
    public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
    {
      // Shows the entityText passed in rather than action.RefEntity, with this action's own icon
      // on the button.
      Control inputControl = new TextBoxWithButton()
      {
        Text = entityText,
        ButtonImage = Main.ImageList.Images[ActionInfoUtil.GetActionIconKey(Main.ImageList, Main.Actions, action.Type, false)]
      };

      return inputControl;
    }
    public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
    {
      return true;
    }
    public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
    {
      // Called with write intent, so the selector uses the exclusion list for writable properties.
      return SelectProp(control, model, false);
    }

    private bool SelectProp(Control sender, ModelInfo model, bool ReadIntent)
    {

      bool rc = false;
      try
      {
        if (model == null)
        {
          return false;
        }
        // ReadIntent chooses which exclusion list filters the offered properties; this class only
        // calls it with false.
        string[] exProperties = ReadIntent ? Const.Def_ExcludedPropProperties_Read : Const.Def_ExcludedPropProperties_Write;
        List<PropertyItem> properties = null;
        // Drawings are read from their file through the application. Other models resolve the live
        // document or occurrence from the reference key and also add occurrence-level properties.
        if (model.IsDrawingModel())
        {
          string fileName = model.File;
          properties = SolidEdgeUtil.GetProperties(Main.SEApp, fileName, Const.Def_ExcludedPropCategories, exProperties, false, true);
        }
        else
        {
          object root = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
          properties = SolidEdgeUtil.GetProperties(root, Const.Def_ExcludedPropCategories, exProperties, false, true);

          properties.AddRange(SolidEdgeUtil.GetOccurrenceProperties(root));
        }
        // An empty list warns the user, leaves the field text unchanged and returns false.
        if (properties == null || properties.Count() == 0)
        {
          string msg = LanguageManager.LNG("pnlPropertyRule_noProperties", "No properties defined for model [{0}].");
          UIUtil.ShowWarningDialog(Main, string.Format(msg, model.Name));
          return false;
        }

        // The current field text is cleaned before it is passed as the preselected property.
        string currentPropName = RuleUtil.CleanReferenceName(sender.Text);
        List<PropertyItem> SelectedProperty = new List<PropertyItem>();

        DialogResult result = FormPropertySelector.ShowPropertySelector(Main.Window, Main.Settings?.UserSettings, model.Name, false, properties, currentPropName, ref SelectedProperty);
        // Only the first selected property is used. Its fully qualified name, including the class,
        // replaces the field text, and true is returned.
        if (result == DialogResult.OK && SelectedProperty.Any())
        {
          rc = true;
          PropertyItem selProp = SelectedProperty.FirstOrDefault();
          sender.Text = selProp.FullyQualifiedPropName();
        }
      }
      catch (FileNotFoundException ex)
      {
        UIUtil.ShowWarningDialog(Main, ex.Message);
      }
      catch (Exception ex)
      {
        UIUtil.ShowExceptionDialog(Main, ex);
      }
      return rc;
    }
    #endregion

    public bool ExpressionCanBeEmpty(ModelAction action)
    {
      // A property must always be given a value.
      return false;
    }
    public string ExpressionTooltip(ModelAction action, bool debug)
    {
      if (!debug)
        return action.Expression;

      return MakeParamsTooltip(action, PreviewActionParams(action));
    }
    private Dictionary<string, string> PreviewActionParams(ModelAction action)
    {
      Dictionary<string, string> paramsDict = new Dictionary<string, string>();

      try
      {
        string parResult, parError;
        parResult = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out parError);
        // The evaluated value is previewed under the key Value; evaluation errors and exceptions
        // are ignored.
        paramsDict.Add("Value", parResult);
      }
      catch { }

      return paramsDict;
    }
    public CompilerResult CheckAction(ModelInfo model, ModelAction action)
    {
      // A missing property or expression fails before any document lookup, using the placeholder
      // texts as messages.
      if (String.IsNullOrEmpty(action.RefEntity))
      {
        return CompilerResult.Fail("PropSet", CommonStrings.Missing_Property_PlaceHolder);
      }
      if (String.IsNullOrEmpty(action.Expression))
      {
        return CompilerResult.Fail("PropSet", CommonStrings.Missing_Expression_PlaceHolder);
      }

      string propType = "string";
      SolidEdgeDocument doc = null;
      Occurrence occ = null;
      // Resolves both the document and the occurrence from the reference key; either may come back
      // null.
      doc = SolidEdgeUtil.GetDocumentAndOccFromBase64Key(Main.KeyContext, model.Refkey, out occ);
      // With a model override the lookup is skipped, and the expression is checked against the
      // default string type.
      if (!action.UseModelOverride)                // Property Selection
      {
        string set = "";
        string propName = action.RefEntity;
        // set starts empty and is filled only with the class prefix found by SplitPropClass;
        // propName is narrowed to the bare name.
        SolidEdgeActions.SplitPropClass(propName, ref set, ref propName);
        PropertyItem found = null;
        List<PropertyItem> properties;

        // A set starting with "occ" (any case) reads occurrence properties when an occurrence
        // exists. Otherwise document properties are searched, read from the file for a drawing
        // with no resolved document.
        if (set.StartsWith("occ", StringComparison.OrdinalIgnoreCase) && occ != null)
        {
          properties = SolidEdgeUtil.GetOccurrenceProperties(occ);
        }
        else
        {
          if (model.IsDrawingModel() && doc == null)
            properties = SolidEdgeUtil.GetProperties(Main.SEApp, model.File, null, null, false, true);
          else
            properties = SolidEdgeUtil.GetProperties(doc, null, null, false, true);
        }
        if (properties != null)
        {
          // Case-insensitive name match; the first hit wins.
          found = properties.FirstOrDefault(p => String.Compare(p.Name, propName, true) == 0);
        }
        if (found == null)
        {
          // An unknown property in the custom set, or with no set, is not an error: the expression
          // is checked with an empty type string. Any other class fails with the not-found
          // message.
          if (set.ToLower() == "custom" || set == "")
          {
            return Main.Compiler.CheckExpression(action.Expression, "", true);
          }
          return CompilerResult.Fail("PropSet", String.Format(CommonStrings.NotFound_Prop, action.RefEntity));
        }
        // The type of the found property becomes the expected type for the compile check.
        propType = found.GetRDType;
      }

      return Main.Compiler.CheckExpression(action.Expression, propType, true, true);
    }
    public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
    {
      outWarnings = "";

      string actionLogSource = @"PropertySet[{0}]/PROP={1}";
      string actionLogName = "SET Property";

      actionLogSource = LanguageManager.LNG("runner_log_propset_source", actionLogSource);
      actionLogName = LanguageManager.LNG("runner_log_propset", actionLogName);


      CompilerResult rc = CompilerResult.Ok();

      string sourceDesc = string.Format(actionLogSource, model.Name, action.RefEntity);

      string propName = action.RefEntity;

      string parResult, parError;
      // Evaluation errors stop the action before any property is written.
      parResult = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out parError);
      if (!string.IsNullOrEmpty(parError))
        rc = CompilerResult.Fail(sourceDesc, parError);

      if (rc.Failed)
        return rc;

      UpdateLog(parResult);

      // The occurrence is resolved at run time from the key context; without it, the action fails
      // and reports the model's link id.
      ModelOccurrence occ = model.GetModelOccurrence(Main.KeyContext);
      if (occ == null)
        return CompilerResult.Fail(sourceDesc, CommonStrings.NotFound_Document, model.LinkID());

      // propName is the full RefEntity, including any class prefix, and SetPropertyValue receives
      // it unsplit.
      bool ret = SolidEdgeActions.SetPropertyValue(occ, propName, parResult, out parError);
      if (!ret)
      {
        rc = CompilerResult.Fail(sourceDesc, parError);
      }

      if (rc.Failed)
        return rc;

      // Logged only after a successful write.
      log.Add(model.Name, actionLogName, propName, parResult, false);

      return rc;
    }
  }
}
