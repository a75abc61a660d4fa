/*
 * Builds a draft (.dft) document from the current model using a quick-sheet template the user
 * picks. In the editor, a combo lists the add-in's stored .dft resources followed by the templates
 * the host application reports, and a new action starts with an output expression built from the
 * model's file with a dft extension. At run time ExecuteAction first copies a stored resource
 * template to a uniquely named temp file when needed. It then evaluates the expression into an
 * absolute .dft path and turns the three extra tags into creation options. The temp copy is
 * deleted in the finally block on every path.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Actions
{
  public class QuickSheetAction : BaseAction, IRuleAction
  {
    #region Const

    /// <summary>
    /// Extra-tag keys. ExecuteAction tests for them with HasExtraTag and GetActionExtraTags offers
    /// them in the editor, so both places must use the same strings.
    /// </summary>
    public static readonly string Tag_RETRIEVEDIMS = "(RETRIEVEDIMS)";
    public static readonly string Tag_ARRANGEDIMS = "(ARRANGEDIMS)";
    public static readonly string Tag_AUTOSCALEVIEWS = "(AUTOSCALE)";

    #endregion // Const

    public QuickSheetAction(MyEdgeBarControl main) : base(main)
    { }

    public ModelAction.EActionType ActionEnumType { get => ModelAction.EActionType.quicksheet; }
    public ModelAction.EActionCat ActionCategory { get => ModelAction.EActionCat.CatDrafting; }
    public string ActionVersion { get => string.Empty; }
    public string ShortName { get => LanguageManager.LNG("action_quicksheet", "QUICKSHEET"); }
    public string MenuName { get => LanguageManager.LNG("action_quicksheet_name", "Quick Sheet"); }
    public string IconKey { get => "QUICK-SHEET"; }
    public string HelpID { get => "2069"; }
    public bool HasCustomExprEditor { get => false; }
    public bool CanBeDeferred { get => true; }
    public bool CanBeConditioned { get => true; }

    public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
    {
      return MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
    }

    public bool IsActionLicensed(int tierLevel0Based)
    {
      // Tier levels are zero-based, so the action needs tier 1 or higher; tier 0 is refused.
      bool res = (tierLevel0Based >= 1);
      return res;
    }

    public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
    {
      if (!IsActionLicensed(tierLevel0Based)) return false;
      // Offered only for models that are neither internal components nor drawings, because the
      // action reads a model in order to produce a draft from it.
      if (model.IsInternalComponent()) return false;
      return !model.IsDrawingModel();
    }

    public bool BeforeNewRuleAction(ModelAction action)
    {
      // New actions get a default output expression, while RefEntity stays empty, so CheckAction
      // fails until a template is chosen.
      action.Expression = "ChangeExt(Me.File,\"dft\")";
      action.RefEntity = "";
      return true;
    }

    public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
    {
      var res = new List<ActionInfoUtil.TagDescriptor>();
      // All three tags are enabled from tier 1 upward.
      bool isTier1 = (tierLevel0Based >= 1);
      bool isTier2 = (tierLevel0Based >= 2);

      res.Add(ActionInfoUtil.TagDescriptor.Create(Tag_RETRIEVEDIMS, LanguageManager.LNG("tag_quicksheet_retrievedims", "Retrieve all dimensions from drawing views"), isTier1));
      res.Add(ActionInfoUtil.TagDescriptor.Create(Tag_ARRANGEDIMS, LanguageManager.LNG("tag_quicksheet_arrangedims", "Arrange all retrieved dimensions to closest stack"), isTier1));
      res.Add(ActionInfoUtil.TagDescriptor.Create(Tag_AUTOSCALEVIEWS, LanguageManager.LNG("tag_draftupdate_autoscale", "Approximate scale factor to best standard value D:N fitting contents"), isTier1));

      return res;
    }

    public string RefEntityAspectGetter(ModelAction action)
    {
      // A non-blank user entity takes priority over RefEntity for display.
      string res = !string.IsNullOrWhiteSpace(action.UserEntity) ? action.UserEntity : action.RefEntity;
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
      FillComboWithQuickSheetTemplates(combo, model);

      // The saved template is only selected when there is one and the list is non-empty.
      if (!string.IsNullOrWhiteSpace(action.RefEntity) && combo.Items.Count > 0)
      {
        UIUtil.SelectComboValue(combo, action.RefEntity);
      }
      return res;
    }

    public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
    {
      // Not used because we use combo edit
      return false;
    }

    public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
    {
      // Force combo edit value transfer
      var combo = (ComboBox)control;
      object selitem = combo.SelectedItem;
      if (selitem != null)
      {
        // Copies the chosen template text back into entityText. With nothing selected, entityText
        // is left as it was. The result is true in both cases.
        entityText = (string)selitem;
      }
      return true;
    }

    /// Fill quick list
    private void FillComboWithQuickSheetTemplates(ComboBox combo, ModelInfo model)
    {
      try
      {
        combo.Items.Clear();

        if (combo == null) return;
        if (model == null) return;

        var templates = new List<string>();
        // QST from nodedata
        Main.Data.Resources.Where(res => res.IsSolidEdgeResource() && res.FileExtension() == "dft").ToList().ForEach(res =>
        {
          templates.Add(res.FileMoniker());
        });

        // Host-reported templates are appended after the stored resources, so resources appear
        // first in the combo.
        templates.AddRange(SolidEdgeUtil.GetQuickSheetTemplates(Main.SEApp));
        UIUtil.FillComboWithStrings(combo, templates);
      }
      catch (Exception ex)
      {
        // Errors are shown in a dialog and not propagated, so the combo can be left empty or
        // partly filled.
        UIUtil.ShowExceptionDialog(Main, ex);
      }
    }

    public bool ExpressionCanBeEmpty(ModelAction action)
    {
      return false;
    }

    public string ExpressionTooltip(ModelAction action, bool debug)
    {
      if (!debug) return action.Expression;
      return MakeParamsTooltip(action, PreviewActionParams(action));
    }

    private Dictionary<string, string> PreviewActionParams(ModelAction action)
    {
      var res = new Dictionary<string, string>();
      try
      {
        // The evaluation error text is ignored. Any exception is swallowed, so the tooltip shows
        // only the entries added before the failure.
        string nres = Main.Compiler.Runtime.EvalAsString(action.Expression, silent: false, out string error);
        res.Add("QuickSheet", action.RefEntity);
        res.Add("DraftFile", nres);
      }
      catch { }
      return res;
    }

    public CompilerResult CheckAction(ModelInfo model, ModelAction action)
    {
      // If we have a memory or embedded resource name
      string RefUpper = (action.RefEntity ?? "").ToUpperInvariant();

      // Only a null or empty template fails here. Otherwise the outcome comes from type-checking
      // the expression as a string.
      if (string.IsNullOrEmpty(RefUpper))
      {
        return CompilerResult.Fail("QuickSheet", LanguageManager.LNG("action_quicksheet_tplmand","Template is mandatory"), action.LinkID(model));
      }

      return Main.Compiler.CheckExpression(action.Expression, "string");
    }

    public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
    {
      var resMissFile = "Cannot find resource file: {0}";

      outWarnings = "";
      string msgdef = "SolidEdge QuickSheet[{0}]/QST={1}";
      // The English default is replaced by its localized form before any message is formatted.
      resMissFile = LanguageManager.LNG("runner_log_cant_find_res", resMissFile);

      var res = CompilerResult.Ok();
      string error = "";
      bool passOk;

      string msg = string.Format(msgdef, model.Name, action.RefEntity);

      string refent = action.RefEntity;
      string outent = action.Expression;
      string targetDft = string.Empty;
      string tempOpenFile = string.Empty;
      SolidEdgeActions.QuickSheetOptions optionsQS = SolidEdgeActions.QuickSheetOptions.Default;

      // The options start from Default, and these three flags are then overwritten from the
      // action's tags.
      optionsQS.RetrieveDims = action.HasExtraTag(Tag_RETRIEVEDIMS);
      optionsQS.ArrangeDims = action.HasExtraTag(Tag_ARRANGEDIMS);
      optionsQS.AutoscaleViews = action.HasExtraTag(Tag_AUTOSCALEVIEWS);

      try
      {
        // Check if we have a resource file
        if (Main.Data.IsResourceFileMoniker(refent))
        {
          FileResourceItem resd = Main.Data.FindResourceFile(refent);
          // An unknown resource moniker fails before any temp file is written.
          if (resd == null) return CompilerResult.Fail(msg, string.Format(resMissFile, refent));

          // Save the file in temporary folder
          string resfile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + "_" + resd.Name);
          // The temp name puts a 32-hex-digit GUID in front of the resource name so copies do not
          // collide. Recording it in tempOpenFile is what lets the finally block delete it.
          resd.SaveAs(resfile, true);

          // Switch it to refent
          refent = resfile;
          tempOpenFile = resfile;
        }

        // Evaluate expression to get target dft
        string outfile = Main.Compiler.Runtime.EvalAsString(outent, silent: false, out error);
        // An evaluation error fails the action. An empty result returns Ok without creating
        // anything, and that early return also skips the log lines at the end.
        if (!string.IsNullOrEmpty(error)) { res = CompilerResult.Fail(msg, error); }
        if (res.Failed) return res;
        if (string.IsNullOrEmpty(outfile)) return res;

        // Check filename is absolute
        if (!PathUtil.IsFullPath(outfile))
        {
          // Relative targets are resolved against Main.AsmPath, e.g. "Out\A.dft" becomes
          // AsmPath\Out\A.dft.
          outfile = Path.Combine(Main.AsmPath, outfile);
        }

        // Get file name only
        targetDft = Path.GetFileName(outfile);

        // Check filename for extension
        if (Path.GetExtension(targetDft).ToLower() != ".dft")
        {
          // The comparison is case-insensitive, so "A.DFT" passes. Only the last extension counts,
          // so "A.dft.bak" fails.
          return CompilerResult.Fail(LanguageManager.LNG("action_quicksheet_dftmiss", "Missing .dft extension in target draft filename."));
        }

        string modfname = Main.ResolveFile(model.File);
        // The template path (or its temp copy), the resolved model file and the target path go to
        // the host call. On failure its error text becomes the result message.
        passOk = SolidEdgeActions.CreateQuickSheet(Main.SEApp, refent, modfname, outfile, optionsQS, out error);

        if (!passOk)
        {
          res = CompilerResult.Fail(msg, error);
        }
      }
      catch (Exception ex)
      {
        throw ex;
      }
      finally
      {
        // Need to clean temp copy
        if (!string.IsNullOrEmpty(tempOpenFile) && File.Exists(tempOpenFile))
        {
          // Runs after success, failure or an exception, so a temp template copy never outlives
          // the call.
          File.Delete(tempOpenFile);
        }
      }

      // Log
      UpdateLog(CommonStrings.True);

      // Set log
      log.Add(model.Name, ShortName.ToUpper(), refent, targetDft, true);

      // Return
      return res;
    }
  }
}
