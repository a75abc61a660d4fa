/*
 * A rule action that renames a model: its expression is evaluated to a new file name, and the
 * model is renamed along one of several paths depending on what it is. The main assembly is
 * renamed in place, or, if that throws, saved under the new name. A copy-part reference is renamed
 * through RenameModel. An ordinary component is saved as a copy, swapped in for the old file in
 * its occurrences, and, with the draft tag, has its draft entry renamed. Afterwards the occurrence
 * name and the stored model name, file and relative path are updated. Three extra tags adjust this
 * behaviour.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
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
  public class ModelRenameAction : BaseAction, IRuleAction
  {
    /// <summary>
    /// Checked with ActionInfoUtil.HasExtraTag during execution; SINGLEOCC narrows the model
    /// replacement to the context occurrence instead of all instances.
    /// </summary>
    public static readonly string Tag_SINGLEOCC = "(SINGLEOCC)";
    /// <summary>
    /// Sets RenameDraftFiles in both save-as paths; for ordinary components it also triggers the
    /// draft entry rename after replacement.
    /// </summary>
    public static readonly string Tag_RENAMEDRAFT = "(RENAMEDRAFT)";
    /// <summary>
    /// Sets SyncPartNum on the save-as options in both save-as paths.
    /// </summary>
    public static readonly string Tag_SYNCPARTNUM = "(SYNCPARTNUM)";

    public ModelRenameAction(MyEdgeBarControl main) : base(main) { }

    public ModelAction.EActionType ActionEnumType { get => ModelAction.EActionType.modelrename; }
    public ModelAction.EActionCat ActionCategory { get => ModelAction.EActionCat.CatModeling; }
    public string ActionVersion { get => string.Empty; }
    public string ShortName { get => LanguageManager.LNG("action_rename", "RENAME"); }
    public string MenuName { get => LanguageManager.LNG("action_rename_name", "Rename Model"); }
    public string IconKey { get => "COMP-RENAME"; }
    public string HelpID { get => "2057"; }
    public bool HasCustomExprEditor { get => false; }
    public bool CanBeDeferred { get => true; }
    public bool CanBeConditioned { get => true; }

    public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
    {
      return MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
    }
    public bool IsActionLicensed(int tierLevel0Based)
    {
      // Only tier index 1 and above qualify, so the lowest tier (0) cannot rename.
      bool rc = tierLevel0Based >= 1;  // license required
      return rc;
    }

    public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
    {
      if (!IsActionLicensed(tierLevel0Based))
        return false;
      // Internal components and drawing models are excluded even when the tier is licensed.
      if (model.IsInternalComponent())
        return false;
      if (model.IsDrawingModel())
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
      // The tags are always listed, but they are editable only from tier 1 upward, the same
      // threshold as IsActionLicensed.
      bool canEditTag = tierLevel0Based >= 1;
      string tip1 = LanguageManager.LNG("tag_modelrename_singleocc", "Rename only this single occurrence");
      string tip2 = LanguageManager.LNG("tag_modelsaveas_renamedft", "Rename/Relink associated draft file");
      string tip3 = LanguageManager.LNG("tag_modelsaveas_syncpartnum", "Syncronize part number with new name");

      tagDescriptors.Add(ActionInfoUtil.TagDescriptor.Create(Tag_SINGLEOCC, tip1, canEditTag));

      // The draft tag is offered only for models that are neither drawings nor internal
      // components.
      if (!model.IsDrawingModel() && !model.IsInternalComponent())
        tagDescriptors.Add(ActionInfoUtil.TagDescriptor.Create(Tag_RENAMEDRAFT, tip2, canEditTag));

      tagDescriptors.Add(ActionInfoUtil.TagDescriptor.Create(Tag_SYNCPARTNUM, tip3, canEditTag));

      return tagDescriptors;
    }

    public string RefEntityAspectGetter(ModelAction action)
    {
      // UserEntity takes precedence over RefEntity. If both are blank, SELF is shown, which is the
      // same token the combo inserts and the one ExecuteAction treats as "rename the model
      // itself".
      string value = !String.IsNullOrWhiteSpace(action.UserEntity) ? action.UserEntity : action.RefEntity;
      if (String.IsNullOrWhiteSpace(value))
      {
        return "SELF";
      }
      return value;
    }

    public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
    {
      // A drop-down list with no free text, filled with the copy parts of the model's document
      // plus SELF.
      Control inputControl = new ComboBox();
      ComboBox combo = (ComboBox)inputControl;
      UIUtil.FixWindow11Combo(combo);
      combo.DropDownStyle = ComboBoxStyle.DropDownList;

      FillComboWithCopyParts(combo, model);

      // Preselects the stored reference only when the combo has items; after a failed fill the
      // list is empty and nothing is selected.
      if (!String.IsNullOrWhiteSpace(action.RefEntity))
      {
        if (combo.Items.Count > 0)
          UIUtil.SelectComboValue<string>(combo, action.RefEntity);
      }

      return inputControl;
    }

    public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
    {
      return false;
    }

    public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
    {
      ComboBox combo = (ComboBox)control;
      // With no selection, entityText keeps its incoming value; true is returned either way.
      object sel = combo.SelectedItem;
      if (sel != null)
      {
        entityText = UIUtil.GetComboSelectedValue<string>(combo);
      }
      return true;
    }
    private void FillComboWithCopyParts(ComboBox combo, ModelInfo model)
    {
      try
      {
        combo.Items.Clear();

        if (combo == null || model == null) return;
        List<string> values = new List<string>();
        List<string> labels = new List<string>();

        // Resolves the live document from the model's base64 reference key and reads its copy
        // parts. Each key becomes a stored value, and its label adds the file name of the mapped
        // path: key CP1 with value C:\parts\bolt.par gives "CP1 (bolt.par)".
        SolidEdgeDocument sourceDoc = SolidEdgeUtil.GetDocumentFromBase64Key(Main.KeyContext, model.Refkey, "");
        Dictionary<string, string> copyParts = SolidEdgeUtil.GetCopyParts(sourceDoc);

        foreach (string key in copyParts.Keys)
        {
          values.Add(key);
          labels.Add($"{key} ({Path.GetFileName(copyParts[key])})");
        }
        UIUtil.FillComboWithLabeledValues(combo, labels, values);
        // SELF is inserted at index 0 after the copy parts, so it is always the first choice. With
        // no copy parts it is the only item and is selected automatically.
        UIUtil.InsertToCombo<string>(combo, "SELF", "SELF", 0);

        if (combo.Items.Count == 1)
          combo.SelectedIndex = 0;
      }
      catch (Exception ex)
      {
        // Lookup failures are shown to the user instead of propagating, leaving the combo empty or
        // partly filled.
        UIUtil.ShowExceptionDialog(Main, ex);
      }
    }

    public bool ExpressionCanBeEmpty(ModelAction action)
    {
      // A rename needs a target name, so an empty expression is rejected.
      return false;
    }
    public string ExpressionTooltip(ModelAction action, bool debug)
    {
      if (!debug)
        return action.Expression;

      // In debug mode the tooltip shows the evaluated name under RenameAs instead of the raw
      // expression.
      return MakeParamsTooltip(action, PreviewActionParams(action));
    }
    private Dictionary<string, string> PreviewActionParams(ModelAction action)
    {
      Dictionary<string, string> paramsDict = new Dictionary<string, string>();
      try
      {
        string parResult, parError;
        // parError is ignored and exceptions are swallowed, so a failing evaluation gives at most
        // an incomplete preview rather than an error.
        parResult = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out parError);
        paramsDict.Add("RenameAs", parResult);
      }
      catch { }
      return paramsDict;
    }
    public CompilerResult CheckAction(ModelInfo model, ModelAction action)
    {
      // Only the expression is compile-checked, as a string; RefEntity is not validated here.
      return Main.Compiler.CheckExpression(action.Expression, "string", true);
    }
    public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
    {
      // Default English texts, passed to LanguageManager.LNG as fallbacks for the localized ones.
      // The source pattern receives the model name and the reference.
      string actionLogSource = @"ModelRename[{0}]/NAME={1}";
      string nonBlankName = "Rename rule produced an empty filename";
      string actionLogName = "Model Rename";

      actionLogSource = LanguageManager.LNG("runner_log_mdl_rename_source", actionLogSource);
      nonBlankName = LanguageManager.LNG("runner_log_mdl_rename_null_filename", nonBlankName);
      actionLogName = LanguageManager.LNG("runner_log_mdl_rename", actionLogName);

      CompilerResult rc = CompilerResult.Ok();

      string sourceDesc = string.Format(actionLogSource, model.Name, action.RefEntity);
      outWarnings = "";

      string parResult, parError;
      // Any reported evaluation error ends the action before any document is touched.
      parResult = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out parError);
      if (!string.IsNullOrEmpty(parError))
        rc = CompilerResult.Fail(sourceDesc, parError);

      if (rc.Failed)
        return rc;

      // An empty result is rejected, so no document is ever renamed to an empty file name.
      if (string.IsNullOrEmpty(parResult))
        return CompilerResult.Fail(sourceDesc, nonBlankName);

      string oldModelName = model.Name;
      string oldFileName = model.File;
      // Taken before any extension is added; this base name drives both the new file name and the
      // new occurrence name.
      string newNameNoExtension = Path.GetFileNameWithoutExtension(parResult);
      string modelExtension = Path.GetExtension(oldFileName);
      // A bare name inherits the old file's extension: old C:\job\Base.par with result Bracket
      // gives Bracket.par, which is then passed through StripModelFromFilename.
      if (!Path.HasExtension(parResult))
      {
        parResult += modelExtension;
        parResult = SolidEdgeUtil.StripModelFromFilename(parResult);
      }

      // For the main assembly, setting the document name directly is tried first, and success ends
      // the action. If it throws, the warning is kept and execution continues into the save-as
      // path below.
      if (model.IsMainAssemblyRefKey())
      {
        try
        {
          Main.AsmDoc.Name = parResult;
          model.SetModelName(parResult);
          rc = CompilerResult.Ok();
          return rc;
        }
        catch
        {
          outWarnings = "ModelRename: cannot rename main assembly, use SaveAs instead.";
        }
      }

      bool docChanged = true;
      // Occurrence number and extension are stripped from the old name so that only its base is
      // substituted. For example, with stripped base Base and new base Bracket, every "Base" in
      // the old model name becomes "Bracket" and the rest is kept.
      string oldNameNoOccNumber = Path.GetFileNameWithoutExtension(PathUtil.StripOccurrenceNumber(oldModelName));
      string newModelName = oldModelName.Replace(oldNameNoOccNumber, newNameNoExtension);
      string newFileName;
      // A full path in the result is used as is. Otherwise the new base name is placed in the old
      // file's folder with the old extension, so any extension typed in a relative result is
      // replaced.
      if (PathUtil.IsFullPath(parResult))
      {
        newFileName = parResult;
      }
      else
      {
        newFileName = Path.Combine(Path.GetDirectoryName(oldFileName), newNameNoExtension + Path.GetExtension(oldFileName));
      }

      UpdateLog(parResult);

      // Renaming to the same file is logged as skipped and returns success without touching any
      // document.
      if (PathUtil.IsSameFileName(oldFileName, newFileName))
      {
        log.Add(model.Name, actionLogName, model.ShortFileName(), parResult + " (SKIPPED)", true);
        rc = CompilerResult.Ok();
        return rc;
      }

      // Reached only after the direct rename above threw. The assembly is then saved under the new
      // name in place, not as a copy, with warnings suppressed.
      if (model.IsMainAssemblyRefKey())
      {
        // Model is the main assembly in the new method file context
        var opts = SolidEdgeActions.SaveAsOptions.Default;
        opts.SaveAsCopy = false;
        opts.SuppressWarnings = true;
        if (ActionInfoUtil.HasExtraTag(action, Tag_RENAMEDRAFT))
        {
          opts.RenameDraftFiles = true;
        }
        if (ActionInfoUtil.HasExtraTag(action, Tag_SYNCPARTNUM))
        {
          opts.SyncPartNum = true;
        }

        docChanged = SolidEdgeActions.SaveAs(Main.KeyContext, model.Refkey, model.Name, newFileName, opts, out outWarnings, out parError);
        if (!docChanged)
        {
          rc = CompilerResult.Fail(sourceDesc, parError);
        }
        if (rc.Failed)
        {
          return rc;
        }
      }
      else
      {
        // A RefEntity other than SELF names a copy part, which is renamed through RenameModel. The
        // action then returns straight away, skipping the occurrence rename and the metadata
        // update at the end.
        if (!string.IsNullOrEmpty(action.RefEntity) && action.RefEntity != "SELF")
        {
          var opts = SolidEdgeActions.RenameModelOptions.Default;
          opts.RenameIntoPartCopy = true;
          opts.OldPartCopyRef = action.RefEntity;

          docChanged = SolidEdgeActions.RenameModel(Main.KeyContext, model.Refkey, newFileName, opts, out parError);
          if (!docChanged)
          {
            rc = CompilerResult.Fail(sourceDesc, parError);
          }
          if (rc.Failed)
          {
            return rc;
          }
          log.Add(model.Name, actionLogName, $"{model.ShortFileName()}/{action.RefEntity}", parResult.ToString(), true);
          rc = CompilerResult.Ok();
          return rc;
        }

        // An ordinary component is saved as a copy under the new name, and that copy is then
        // swapped in for the old model.
        if (!model.IsInternalComponent())
        {
          var opts = SolidEdgeActions.SaveAsOptions.Default;
          opts.SaveAsCopy = true;
          if (ActionInfoUtil.HasExtraTag(action, Tag_RENAMEDRAFT))
          {
            opts.RenameDraftFiles = true;
          }
          if (ActionInfoUtil.HasExtraTag(action, Tag_SYNCPARTNUM))
          {
            opts.SyncPartNum = true;
          }

          docChanged = SolidEdgeActions.SaveAs(Main.KeyContext, model.Refkey, model.Name, newFileName, opts, out outWarnings, out parError);
          if (!docChanged)
          {
            rc = CompilerResult.Fail(sourceDesc, parError);
          }
          if (rc.Failed)
          {
            return rc;
          }
          // By default every instance and the parent copy parts are switched to the new file.
          var opts2 = SolidEdgeActions.ReplaceModelOptions.Default;
          opts2.ReplaceAllInstances = true;
          opts2.ReplaceParentCopyParts = true;
          if (ActionInfoUtil.HasExtraTag(action, Tag_SINGLEOCC))
          {
            // Replace only the context oocurrence
            opts2.ReplaceAllInstances = false;
          }

          // Now replace the old model with the new model
          docChanged = SolidEdgeActions.ReplaceModel_FILE(Main.KeyContext, ref model.Refkey, newFileName, opts2, out parError);
          // ReplaceModel_FILE receives model.Refkey by reference and can rewrite it, so the steps
          // below use the key as the replace left it.
          if (!docChanged)
          {
            rc = CompilerResult.Fail(sourceDesc, parError);
          }
          if (rc.Failed)
          {
            return rc;
          }
          // The draft entry in the data model is renamed and re-resolved against the assembly path
          // only if .dft files exist at both the old and new paths. For example, C:\p\A.par to
          // C:\p\B.par checks for both A.dft and B.dft.
          if (opts.RenameDraftFiles)
          {
            string oldName = Path.ChangeExtension(oldFileName, "dft");
            string newName = Path.ChangeExtension(newFileName, "dft");
            if (File.Exists(oldName) && File.Exists(newName))
            {
              ModelInfo draftModel = Main.Data.RenameDraftModel(oldName, newName);
              if (draftModel != null)
              {
                draftModel.CheckAndResolveFile(Main.AsmPath);
              }
            }
          }
        }

        // For the main occurrence, the cached context occurrence is cleared instead of renaming an
        // occurrence.
        if (model.IsMainOccurrenceRefKey())
        {
          Main.KeyContext.asmOcc = null;
        }
        else if (!model.IsMainAssemblyRefKey())
        {
          // Rename the element that references the model in the current context
          if (SolidEdgeUtil.IsBase64RefKeyValid(Main.KeyContext, model.Refkey))
          {
            // The occurrence is renamed to newModelName only when the reference key still
            // resolves. An invalid key skips this silently and the metadata is still updated.
            docChanged = SolidEdgeActions.RenameOccurrence(Main.KeyContext, model.Refkey, model.Name, newModelName, out parError);
            if (!docChanged)
            {
              rc = CompilerResult.Fail(sourceDesc, parError);
            }
            if (rc.Failed)
            {
              return rc;
            }
          }
        }
      }
      // We can now update the metadata of the original reference!
      model.SetModelName(newModelName);
      // Name, file and relative path are stored only after every document step has succeeded, so
      // any earlier failure leaves the metadata pointing at the old file.
      model.SetModelFile(newFileName);
      model.UpdateRelativePath(Main.AsmPath);
      // Logged after the metadata update, so the entry shows the new name and file.
      log.Add(model.Name, actionLogName, model.ShortFileName(), parResult.ToString(), true);

      // rc is still Ok here, because every failing step returned early.
      return rc;
    }
  }
}
