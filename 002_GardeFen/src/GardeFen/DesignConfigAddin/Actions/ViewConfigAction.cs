/*
 * Reconfigures one named view of a drawing model: its linked model, configuration, origin, crop
 * margins and scale, or deletes or uncrops it. Each parameter is stored on the action as an
 * expression under one of the Param_ keys and edited in a dialog, while the grid cell shows a
 * summary of which groups are set. At run time ExecuteAction enters a compiler runtime scope. It
 * then opens the draft and reads the view's data, and registers that data with the compiler before
 * any parameter expression is evaluated. Each non-empty parameter is evaluated into a
 * ViewConfigOptions value, and the configuration runs with user interaction temporarily enabled.
 * The scope is left in a finally block on every path after it was entered.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Actions
{
  public class ViewConfigAction : BaseAction, IRuleAction
  {
    #region Const

    /// <summary>
    /// Parameter keys read through GetParamValue. Each holds an expression text, and an empty value
    /// means the parameter is not set, so its Default option value is kept.
    /// </summary>
    public static readonly string Param_ModelLink = "ModelLink";
    public static readonly string Param_ModelConf = "ModelConf";
    public static readonly string Param_OrigX = "OrigX";
    public static readonly string Param_OrigY = "OrigY";
    public static readonly string Param_CropLeft = "CropLeft";
    public static readonly string Param_CropRight = "CropRight";
    public static readonly string Param_CropTop = "CropTop";
    public static readonly string Param_CropBottom = "CropBottom";
    public static readonly string Param_Scale = "Scale";
    /// <summary>
    /// Extra-tag keys. ExecuteAction turns each one into a boolean option, and
    /// ExpressionAspectGetter uses them in its summary.
    /// </summary>
    public static readonly string Tag_AUTOSCALE = "(AUTOSCALE)";
    public static readonly string Tag_DELETEVIEW = "(DELETEVIEW)";
    public static readonly string Tag_UNCROP = "(UNCROP)";

    #endregion // Const

    public ViewConfigAction(MyEdgeBarControl main) : base(main)
    { }

    public ModelAction.EActionType ActionEnumType { get => ModelAction.EActionType.viewconfig; }
    public ModelAction.EActionCat ActionCategory { get => ModelAction.EActionCat.CatDrafting; }
    public string ActionVersion { get => string.Empty; }
    public string ShortName { get => LanguageManager.LNG("action_viewconfig", "VIEWCONFIG"); }
    public string MenuName { get => LanguageManager.LNG("action_viewconfig_name", "View Config"); }
    public string IconKey { get => "VIEW-CONFIG"; }
    public string HelpID { get => "2070"; }
    public bool HasCustomExprEditor { get => true; }
    public bool CanBeDeferred { get => true; }
    public bool CanBeConditioned { get => true; }

    public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
    {
      return MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
    }

    public bool IsActionLicensed(int tierLevel0Based)
    {
      bool res = (tierLevel0Based >= 1);
      return res;
    }

    public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
    {
      if (!IsActionLicensed(tierLevel0Based)) return false;
      // Enabled only for drawing models at tier 1 or higher, the opposite model check to the
      // quick-sheet action.
      return model.IsDrawingModel();
    }

    public bool BeforeNewRuleAction(ModelAction action)
    {
      // Both fields start blank. The view is chosen in the combo and the parameters are filled in
      // through the dialog.
      action.Expression = "";
      action.RefEntity = "";
      return true;
    }

    public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
    {
      var res = new List<ActionInfoUtil.TagDescriptor>();
      bool isTier1 = (tierLevel0Based >= 1);
      bool isTier2 = (tierLevel0Based >= 2);

      res.Add(ActionInfoUtil.TagDescriptor.Create(Tag_AUTOSCALE, LanguageManager.LNG("tag_draftupdate_autoscale", "Approximate scale factor to best standard value D:N fitting contents"), isTier1));
      res.Add(ActionInfoUtil.TagDescriptor.Create(Tag_DELETEVIEW, "Delete the indicated view from draft document", isTier1));
      res.Add(ActionInfoUtil.TagDescriptor.Create(Tag_UNCROP, "Uncrop the indicated view from draft document", isTier1));
      return res;
    }

    public string RefEntityAspectGetter(ModelAction action)
    {
      string res = action.UserOrRefEntity;

      // Remove view name
      if (!string.IsNullOrEmpty(res) && res.Contains("/"))
      {
        // Combo entries can take the form Name/UIName. For display, the text is trimmed with
        // SafeRight on the slash, while the stored RefEntity keeps the full entry.
        res = res.SafeRight("/", false);
      }
      return res;
    }

    public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
    {
      var res = new ComboBox();
      var combo = (ComboBox)res;

      // Perform fix
      UIUtil.FixWindow11Combo(combo);

      // Init combo
      combo.DropDownStyle = ComboBoxStyle.DropDownList;
      FillComboWithDraftViews(combo, model);

      // The saved view is only selected when there is one and the combo is non-empty.
      if (!string.IsNullOrWhiteSpace(action.RefEntity) && combo.Items.Count > 0)
      {
        UIUtil.SelectComboValue(combo, action.RefEntity);
      }
      return res;
    }

    public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
    {
      // Used when present in property grid
      return false;
    }

    public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
    {
      // Force combo edit value transfer
      var combo = (ComboBox)control;
      object selitem = combo.SelectedItem;
      if (selitem != null)
      {
        // Copies the selected entry back into entityText. With nothing selected, entityText is
        // unchanged, and the result is true in both cases.
        entityText = (string)selitem;
      }
      return true;
    }

    /// <summary>
    /// Fill quick list
    /// </summary>
    private void FillComboWithDraftViews(ComboBox combo, ModelInfo model)
    {
      try
      {
        combo.Items.Clear();

        if (combo == null) return;
        if (model == null) return;

        // Both lists start empty, so a model with no sheets or views gives an empty combo.
        var sheets = new List<SheetInfo>();
        var views = new List<string>();

        // Get sheets
        sheets = SolidEdgeUtil.GetSheetInfoByFile(Main.SEApp, model.File, false);

        // Create list of "<sheet name>/<view name>"
        foreach (var sheet in sheets)
        {
          // Each view gives one entry: Name/UIName when it has a UI name, otherwise Name alone.
          // For example, a view named V1 with UI name Front gives "V1/Front". Entries follow the
          // sheet order, then the view order within each sheet.
          sheet.Views.ForEach(view =>
          {
            if (!string.IsNullOrEmpty(view.UIName))
            {
              views.Add(view.Name + "/" + view.UIName);
            }
            else
            {
              views.Add(view.Name);
            }
          });
        }
        // This text is what RefEntity stores and what ExecuteAction passes on as ViewName.
        UIUtil.FillComboWithStrings(combo, views);
      }
      catch (Exception ex)
      {
        // Errors are shown in a dialog and not propagated, so the combo may be left empty or
        // partly filled.
        UIUtil.ShowExceptionDialog(Main, ex);
      }
    }

    public bool ExpressionCanBeEmpty(ModelAction action)
    {
      return false;
    }

    public string ExpressionAspectGetter(ModelAction action)
    {
      string res = "View/Ctrl: ";
      string Param_ModelLink_Val = GetParamValue(action, Param_ModelLink);
      string Param_ModelConf_Val = GetParamValue(action, Param_ModelConf);
      string Param_OrigX_Val = GetParamValue(action, Param_OrigX);
      string Param_OrigY_Val = GetParamValue(action, Param_OrigY);
      string Param_CropLeft_Val = GetParamValue(action, Param_CropLeft);
      string Param_CropRight_Val = GetParamValue(action, Param_CropRight);
      string Param_CropTop_Val = GetParamValue(action, Param_CropTop);
      string Param_CropBottom_Val = GetParamValue(action, Param_CropBottom);
      string Param_Scale_Val = GetParamValue(action, Param_Scale);

      if (!string.IsNullOrEmpty(Param_ModelLink_Val)) res += "*LINK ";
      if (!string.IsNullOrEmpty(Param_ModelConf_Val)) res += "*CONFIG ";
      if (!string.IsNullOrEmpty(Param_OrigX_Val) || !string.IsNullOrEmpty(Param_OrigY_Val)) res += "*POS ";
      // True when any of the four crop parameters is non-empty.
      if (!(string.IsNullOrEmpty(Param_CropLeft_Val) && string.IsNullOrEmpty(Param_CropRight_Val)
        && string.IsNullOrEmpty(Param_CropTop_Val)) || !string.IsNullOrEmpty(Param_CropBottom_Val)) res += "*CROP ";
      if (!string.IsNullOrEmpty(Param_Scale_Val) || action.HasExtraTag(Tag_AUTOSCALE)) res += "*SCALE ";
      if (action.HasExtraTag(Tag_DELETEVIEW)) res += "*DELETE ";
      if (action.HasExtraTag(Tag_UNCROP)) res += "*UNCROP ";

      // This test works because the label text contains no asterisk. Trim then drops the trailing
      // space left by the last marker.
      if (!res.Contains("*")) res += "<none>";
      return res.Trim();
    }

    public Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText)
    {
      // The cell is read-only and shows the summary. All editing goes through the button, which
      // raises ExpressionButtonClickEvent.
      var res = new TextBoxWithButton()
      {
        Text = ExpressionAspectGetter(action),
        ButtonImage = Main.ImageList.Images[IconKey],
        ReadOnly = true
      };
      return res;
    }

    public bool ExpressionButtonClickEvent(Control control, ModelInfo model, ModelAction action)
    {
      // Edit parameters
      DialogResult rc = FormViewConfig.EditViewConfigParameters(control, Main.Settings.UserSettings, Main, model, action, this);
      // Returns true only when the dialog closes with OK.
      return (rc == DialogResult.OK);
    }

    public bool ExpressionAfterCellEdit(Control control, ModelAction action, ref string exprNewText)
    {
      // The text box is read-only, so no typed text needs to be transferred here.
      return false;
    }

    public string ExpressionTooltip(ModelAction action, bool debug)
    {
      if (!debug) return action.Expression;
      return MakeParamsTooltip(action, PreviewActionParams(action));
    }

    private Dictionary<string, string> PreviewActionParams(ModelAction action)
    {
      // Each group is evaluated only when it is set. The error outputs are ignored, and any
      // exception is swallowed, leaving only the entries added before it.
      var res = new Dictionary<string, string>();
      try
      {
        // ModelLink
        string Param_ModelLink_Expr = GetParamValue(action, Param_ModelLink);
        if (!string.IsNullOrEmpty(Param_ModelLink_Expr))
        {
          string sres = Main.Compiler.Runtime.EvalAsString(Param_ModelLink_Expr, silent: false, out string error);
          res.Add("ModelLink", sres);
        }

        // ModelConf
        string Param_ModelConf_Expr = GetParamValue(action, Param_ModelConf);
        if (!string.IsNullOrEmpty(Param_ModelConf_Expr))
        {
          string sres = Main.Compiler.Runtime.EvalAsString(Param_ModelConf_Expr, silent: false, out string error);
          res.Add("ModelConf", sres);
        }

        // Pos
        string Param_OrigX_Expr = GetParamValue(action, Param_OrigX);
        string Param_OrigY_Expr = GetParamValue(action, Param_OrigY);

        if (!string.IsNullOrEmpty(Param_OrigX_Expr) || !string.IsNullOrEmpty(Param_OrigY_Expr))
        {
          double ix = Main.Compiler.Runtime.EvalAsDouble(Param_OrigX_Expr, out string error);
          double iy = Main.Compiler.Runtime.EvalAsDouble(Param_OrigY_Expr, out error);
          // The pair is shown as "x,y" using the current culture's number format.
          res.Add("Origin", ix.ToString() + "," + iy.ToString());
        }

        // Crop
        string Param_CropLeft_Expr = GetParamValue(action, Param_CropLeft);
        string Param_CropRight_Expr = GetParamValue(action, Param_CropRight);
        string Param_CropTop_Expr = GetParamValue(action, Param_CropTop);
        string Param_CropBottom_Expr = GetParamValue(action, Param_CropBottom);
        if (!(string.IsNullOrEmpty(Param_CropLeft_Expr) && string.IsNullOrEmpty(Param_CropRight_Expr)
          && string.IsNullOrEmpty(Param_CropTop_Expr)) || !string.IsNullOrEmpty(Param_CropBottom_Expr))
        {
          double ix = Main.Compiler.Runtime.EvalAsDouble(Param_CropLeft_Expr, out string error);
          double iy = Main.Compiler.Runtime.EvalAsDouble(Param_CropRight_Expr, out error);
          double ic = Main.Compiler.Runtime.EvalAsDouble(Param_CropTop_Expr, out error);
          double ib = Main.Compiler.Runtime.EvalAsDouble(Param_CropBottom_Expr, out error);
          // This entry lists the raw expression texts. For example, CropLeft "5" with the others
          // empty gives "CL:5 CR: CT: CB:".
          res.Add("Crop", "CL:" + Param_CropLeft_Expr + " CR:" + Param_CropRight_Expr + " CT:" + Param_CropTop_Expr + " CB:" + Param_CropBottom_Expr);
        }

        // Scale
        string Param_Scale_Expr = GetParamValue(action, Param_Scale);
        if (!string.IsNullOrEmpty(Param_Scale_Expr))
        {
          double ix = Main.Compiler.Runtime.EvalAsDouble(Param_Scale_Expr, out string error);
          res.Add("Scale", ix.ToString());
        }

      }
      catch { }
      return res;
    }

    public CompilerResult CheckAction(ModelInfo model, ModelAction action)
    {
      var res = CompilerResult.Fail("ViewConfig", "Not Implemented", action.LinkID());
      return res;
    }

    public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
    {
      outWarnings = "";
      var res = CompilerResult.Ok();
      string error = "";
      // Failure messages built below use this localized prefix with the model name and view entry.
      string msg = LanguageManager.LNG2("runner_log_viewconfig_source", "SolidEdge ViewConfig[{0}]/VIEW={1}", model.Name, action.UserOrRefEntity);
      string filemon = action.RefEntity;

      // Returning here, before EnterScope, keeps the scope calls paired, because the finally that
      // leaves the scope only wraps the code after it.
      if (string.IsNullOrEmpty(filemon))
      {
        return CompilerResult.Fail("View name cannot be empty");
      }

      // Enter scope
      Main.Compiler.Runtime.EnterScope();

      try
      {
        // Options start from Default, and only the parameters and tags that are set overwrite
        // fields.
        var optViewConfig = SolidEdgeActions.ViewConfigOptions.Default;

        // Name of target view to config
        optViewConfig.ViewName = filemon;

        // Open target document
        bool ok;
        try
        {
          Hashtable viewData;
          // A failed open sets res to Fail without returning. The first set parameter below then
          // returns it through its res.Failed test.
          ok = SolidEdgeActions.OpenDraftAndGetViewData(Main.SEApp, model.File, optViewConfig.ViewName, out viewData, out error);
          if (!ok) { res = CompilerResult.Fail(msg, error); }
          // The view data is registered and the watcher refreshed before any parameter expression
          // is evaluated.
          Main.Compiler.AddViewVarType(viewData);
          Main.Compiler.UpdateVarWatcher();
        }
        catch (Exception ex)
        {
          throw ex;
        }

        // Get config parameters

        // ModelLink
        string Param_ModelLink_Expr = GetParamValue(action, Param_ModelLink);
        // Each parameter follows the same steps: evaluate only if set, and on an error return Fail
        // at once, leaving the rest unevaluated. The outer finally still leaves the scope.
        if (!string.IsNullOrEmpty(Param_ModelLink_Expr))
        {
          optViewConfig.ModelLink = Main.Compiler.Runtime.EvalAsString(Param_ModelLink_Expr, silent: false, out error);
          if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
          if (res.Failed) return res;
        }

        // ModelConf
        string Param_ModelConf_Expr = GetParamValue(action, Param_ModelConf);
        if (!string.IsNullOrEmpty(Param_ModelConf_Expr))
        {
          optViewConfig.ModelConf = Main.Compiler.Runtime.EvalAsString(Param_ModelConf_Expr, silent: false, out error);
          if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
          if (res.Failed) return res;
        }

        // OrigX
        string Param_OrigX_Expr = GetParamValue(action, Param_OrigX);
        // OrigX and OrigY are handled separately, so setting only one leaves the other at its
        // Default value.
        if (!string.IsNullOrEmpty(Param_OrigX_Expr))
        {
          double ix = Main.Compiler.Runtime.EvalAsDouble(Param_OrigX_Expr, out error);
          if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
          if (res.Failed) return res;

          optViewConfig.OrigX = ix;
        }

        // OrigY
        string Param_OrigY_Expr = GetParamValue(action, Param_OrigY);
        if (!string.IsNullOrEmpty(Param_OrigY_Expr))
        {
          double iy = Main.Compiler.Runtime.EvalAsDouble(Param_OrigY_Expr, out error);
          if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
          if (res.Failed) return res;

          optViewConfig.OrigY = iy;
        }

        // CropLeft
        string Param_CropLeft_Expr = GetParamValue(action, Param_CropLeft);
        if (!string.IsNullOrEmpty(Param_CropLeft_Expr))
        {
          double ix = Main.Compiler.Runtime.EvalAsDouble(Param_CropLeft_Expr, out error);
          if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
          if (res.Failed) return res;

          optViewConfig.CropLeft = ix;
        }

        // CropRight
        string Param_CropRight_Expr = GetParamValue(action, Param_CropRight);
        if (!string.IsNullOrEmpty(Param_CropRight_Expr))
        {
          double ix = Main.Compiler.Runtime.EvalAsDouble(Param_CropRight_Expr, out error);
          if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
          if (res.Failed) return res;

          optViewConfig.CropRight = ix;
        }

        // CropTop
        string Param_CropTop_Expr = GetParamValue(action, Param_CropTop);
        if (!string.IsNullOrEmpty(Param_CropTop_Expr))
        {
          double ix = Main.Compiler.Runtime.EvalAsDouble(Param_CropTop_Expr, out error);
          if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
          if (res.Failed) return res;

          optViewConfig.CropTop = ix;
        }

        // CropBottom
        string Param_CropBottom_Expr = GetParamValue(action, Param_CropBottom);
        if (!string.IsNullOrEmpty(Param_CropBottom_Expr))
        {
          double ix = Main.Compiler.Runtime.EvalAsDouble(Param_CropBottom_Expr, out error);
          if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
          if (res.Failed) return res;

          optViewConfig.CropBottom = ix;
        }

        // Scale
        string Param_Scale_Expr = GetParamValue(action, Param_Scale);
        if (!string.IsNullOrEmpty(Param_Scale_Expr))
        {
          // Scale is assigned before the error check, but an error returns at once, so the value
          // is never used.
          optViewConfig.Scale = Main.Compiler.Runtime.EvalAsDouble(Param_Scale_Expr, out error);
          if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
          if (res.Failed) return res;
        }

        // Handle extra tags
        if (action.HasExtraTag(Tag_AUTOSCALE)) optViewConfig.Autoscale = true;
        if (action.HasExtraTag(Tag_DELETEVIEW)) optViewConfig.DeleteView = true;
        if (action.HasExtraTag(Tag_UNCROP)) optViewConfig.Uncrop = true;

        // If we disabled user interaction somewhere else, enable it for execution
        bool disUserInteraction = SolidEdgeUtil.IsUserInteractionDisabled(Main.SEApp);
        // The current state is recorded so the finally block below can disable interaction again,
        // leaving the host as it was found.
        if (disUserInteraction) SolidEdgeUtil.EnableUserInteraction(Main.SEApp);

        try
        {
          // Execute view config on target model
          ok = SolidEdgeActions.ViewConfig(Main.SEApp, model.File, optViewConfig, out error);
          // On failure res is set but execution goes on, so the update flag and the log entry
          // below are written in both cases, with the outcome carried in res.
          if (!ok) { res = CompilerResult.Fail(msg, error); }
        }
        catch (Exception ex)
        {
          throw ex;
        }
        finally
        {
          // Runs even when ViewConfig throws, so interaction is restored before the exception
          // reaches the outer finally.
          if (disUserInteraction) SolidEdgeUtil.DisableUserInteraction(Main.SEApp);
        }

        // Log
        UpdateLog(CommonStrings.True);
        // This flag is set whenever the code reaches this point, including when ViewConfig
        // reported a failure.
        model.ModelUpdated = true;

        // Set log
        log.Add(model.Name, ShortName.ToUpper(), action.UserOrRefEntity, "Config", true);

        // Return
        return res;
      }
      finally
      {
        // Leave scope
        Main.Compiler.Runtime.LeaveScope();
      }
    }
  }
}
