/*
 * Builds the SAVEAS rule action, which saves the current model under a path computed from a string
 * expression. ExecuteAction evaluates the expression and completes the path: it adds the model's
 * extension when missing and resolves relative paths against the model folder. It then maps the
 * extra tags onto SaveAsOptions. A dat target saves parameter data through Main.SaveCurrentDatFile
 * and stops there. Drawings are saved by file path with an optional embedded seacad.ini, and other
 * models by key. After a real rename with RENAMEDRAFT, a matching draft file is renamed in the
 * data and its file links resolved again. There is no reference entity, so the RefEntity editor
 * hooks return empty or null.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.Managers;
using GardeFen.DesignConfigAddin.Controls;

namespace GardeFen.DesignConfigAddin.Actions
{
    public class ModelSaveAsAction : BaseAction, IRuleAction
    {
        public ModelSaveAsAction(MyEdgeBarControl main) : base(main) { }

        #region RuleAction interface implementation

        public ModelAction.EActionType ActionEnumType => ModelAction.EActionType.modelsaveas;
        public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatModeling;
        public string ActionVersion => String.Empty;
        public string ShortName => LanguageManager.LNG("action_saveas", "SAVEAS");
        public string MenuName => LanguageManager.LNG("action_saveas_name", "SaveAs Model");
        public string IconKey => "SAVE";
        public string HelpID => "2059";
        public bool HasCustomExprEditor => false;
        public bool CanBeDeferred => true;
        public bool CanBeConditioned => true;

        public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
          => MakeShortDescription(ShortName + " [{0}] --> {1}", action, refEntityOverride, exprOverride);

        /// <summary>
        /// The action needs tier index 1 or higher.
        /// </summary>
        public bool IsActionLicensed(int tierLevel0Based) => (tierLevel0Based >= 1);

        public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
        {
            if (!IsActionLicensed(tierLevel0Based)) return false; // Not licensed for this tier
            // Internal components are rejected, but drawing models are allowed, unlike several
            // other actions.
            if (model.IsInternalComponent()) return false; // Cannot target model data of part file itself

            return true;

        }

        public bool BeforeNewRuleAction(ModelAction action)
          => true; // Noting to do, RefEntity should be selected from the list

        #region Custom tags for the action
        /// <summary>
        /// Each tag string must match what ExecuteAction checks with HasExtraTag; changing only one
        /// side disables that option.
        /// </summary>
        public static readonly string Tag_ASCOPY = "(ASCOPY)";
        public static readonly string Tag_NOWARNINGS = "(NOWARNINGS)";
        public static readonly string Tag_RENAMEDRAFT = "(RENAMEDRAFT)";
        public static readonly string Tag_PACKANDGO = "(PACKANDGO)";
        public static readonly string Tag_SYNCPARTNUM = "(SYNCPARTNUM)";

        #endregion

        public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            List<ActionInfoUtil.TagDescriptor> tags = new List<ActionInfoUtil.TagDescriptor>();
            bool enabled = (tierLevel0Based >= 1);

            string tagAsCopy = LanguageManager.LNG("tag_modelsaveas_ascopy", "Force 'Save as copy' for Solid Edge files");
            string tagNowarn = LanguageManager.LNG("tag_modelsaveas_nowarn", "Suppress warning dialogs on file save");
            string tagDft = LanguageManager.LNG("tag_modelsaveas_renamedft", "Rename/Relink associated draft file");
            string tagPack = LanguageManager.LNG("tag_modelsaveas_packandgo", "Save the whole assembly into a folder");
            string tagPartNum = LanguageManager.LNG("tag_modelsaveas_syncpartnum", "Syncronize part number with new name");

            var panTag = ActionInfoUtil.TagDescriptor.Create(Tag_ASCOPY, tagAsCopy);
            var dlgTag = ActionInfoUtil.TagDescriptor.Create(Tag_NOWARNINGS, tagNowarn);

            tags.Add(panTag);
            tags.Add(dlgTag);


            // RENAMEDRAFT is offered only for non-drawing, non-internal models, and PACKANDGO only
            // for assemblies; the other tags are offered for every model.
            if (!model.IsDrawingModel() && !model.IsInternalComponent())
            {
                var draftTag = ActionInfoUtil.TagDescriptor.Create(Tag_RENAMEDRAFT, tagDft, enabled);
                tags.Add(draftTag);
            }

            if (model.IsAssemblyModel())
            {
                var pkgTag = ActionInfoUtil.TagDescriptor.Create(Tag_PACKANDGO, tagPack, enabled);
                tags.Add(pkgTag);
            }

            var partNumTag = ActionInfoUtil.TagDescriptor.Create(Tag_SYNCPARTNUM, tagPartNum, enabled);
            tags.Add(partNumTag);
            return tags;
        }

        /// <summary>
        /// The target comes only from the expression, so the reference entity column shows nothing
        /// and has no editor.
        /// </summary>
        public string RefEntityAspectGetter(ModelAction action)
        {
            // This method is not used for savea action
            return "";
        }

        public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
        {
            // This method is not used for savea action
            return null;
        }

        public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
        {
            // This method is not used for savea action
            return false;
        }

        public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
        {
            return false; // Event not handled
        }
        #endregion
        #region Custom/Expression RuleAction interface methods

        /// <summary>
        /// The target path expression is always required.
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
            // The preview shows the raw evaluated string, before ExecuteAction adds the extension
            // or the model folder, so it can differ from the final path.
            Dictionary<string, string> paramList = new Dictionary<string, string>();

            try
            {
                // Calculate value of formatting
                string calcTarget = Main.Compiler.Runtime.EvalAsString(action.Expression, silent: false, out string finishError);
                paramList.Add("SaveAs", calcTarget);
            }
            catch { }

            return paramList;
        }

        /// <summary>
        /// Performs semantic check on the current action configuration
        /// </summary>
        public CompilerResult CheckAction(ModelInfo model, ModelAction action)
        {
            // The semantic check is based on the expression validation
            return Main.Compiler.CheckExpression(action.Expression, "string", true);
        }

        /// <summary>
        /// Executes the action on the model.
        /// </summary> 
        public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, GardeFen.Managers.LogManager log,
            Action<string> UpdateLog, out string outWarnings)
        {
            // The format has a single placeholder; "<exp>" is appended and later replaced by the
            // target file name once the path is known.
            string sourceFormat = "SaveAs[{0}]/TARGET=";
            string logFormat = "SaveAs";
            sourceFormat = LanguageManager.LNG("runner_log_saveas_source", sourceFormat);
            logFormat = LanguageManager.LNG("runner_log_saveas", logFormat);

            CompilerResult res = CompilerResult.Ok();

            string source = string.Format(sourceFormat, model.Name) + "<exp>";

            // Prepare for write to log
            outWarnings = "";

            // Calculate target save as path
            string fileToSave = Main.Compiler.Runtime.EvalAsString(action.Expression, silent: false, out string finishError);
            // A non-empty error string marks the evaluation as failed, even if a path string was
            // returned.
            if (!string.IsNullOrEmpty(finishError))
            {
                res = CompilerResult.Fail(source, finishError);
            }
            if (res.Failed)
                return res;

            // Add default file extension if missing
            string extension = Path.GetExtension(model.File);
            // The extension is added only when the target has none: model "C:\M\Base.par" with
            // expression "Copy01" gives "Copy01.par". An explicit extension such as ".dat" or a
            // different model type is kept and decides the save branch below.
            if (!Path.HasExtension(fileToSave))
            {
                fileToSave += extension;
                fileToSave = SolidEdgeUtil.StripModelFromFilename(fileToSave);
            }

            // Normalize path
            if (!fileToSave.StartsWith("\\"))
            {
                // Two consecutive backslash characters are collapsed into one, except when the
                // path starts with a backslash, which leaves network paths untouched.
                fileToSave = fileToSave.Replace("\\\\", "\\");
            }

            // Failure messages show only the file name of the target, not its full path.
            source = source.Replace("<exp>", Path.GetFileName(fileToSave));

            // Add full path
            if (!PathUtil.IsFullPath(fileToSave))
            {
                // A relative target is placed in the model's folder: "Copy01.par" for a model in
                // "C:\M" becomes "C:\M\Copy01.par".
                fileToSave = Path.Combine(model.ModelFolder(), fileToSave);
            }

            // The fully resolved path is what gets reported.
            UpdateLog(fileToSave);

            // Prepare saveas options
            var options = SolidEdgeActions.SaveAsOptions.Default;

            if (action.HasExtraTag(Tag_ASCOPY))
            {
                options.SaveAsCopy = true;
            }
            if (action.HasExtraTag(Tag_NOWARNINGS))
            {
                options.SuppressWarnings = true;
            }
            if (action.HasExtraTag(Tag_RENAMEDRAFT))
            {
                options.RenameDraftFiles = true;
            }
            if (action.HasExtraTag(Tag_PACKANDGO))
            {
                options.PackAndGo = true;
            }
            if (action.HasExtraTag(Tag_SYNCPARTNUM))
            {
                options.SyncPartNum = true;
            }

            // Export formats are allowed for every save, whatever tags are set.
            options.AllowExportFormats = true;

            // The extra method of saving Dat model parameters
            switch (PathUtil.GetFileExt(fileToSave, true))
            {
                // A dat target saves the current parameter data instead of the model and returns
                // immediately, so the other tag options have no effect.
                case "dat":

                    // Extra method of save (parameter model)
                    if (!Main.SaveCurrentDatFile(fileToSave, out string saveError)) // Current data
                        return CompilerResult.Fail(source, saveError);

                    log.Add(model.Name, logFormat, "PARAMS", fileToSave.ToString(), true);
                    return CompilerResult.Ok();
            }

            
            bool foundSaveAs;

            // Special case for drawing files
            if (model.IsDrawingModel())
            {
                // Provide an INI file from the embedded resources, if present
                FileResourceItem frItem = Main.Data.FindResourceFile("seacad.ini");
                // The seacad.ini stored in the embedded resources is copied into the temp folder,
                // and its path is handed to the save options; without it, the save runs with no
                // such path set.
                if (frItem != null)
                {
                    string iniPath = Path.Combine(Path.GetTempPath(), "seacad.ini");   // Copy to temp folder
                    frItem.SaveAs(iniPath, true);

                    options.seACadIniPath = iniPath;
                    log.Add("SaveAs: Using seacad.ini from embedded resources.");
                }

                // Drawing saves always suppress warnings, even without NOWARNINGS, and work from
                // the file path rather than the model key.
                options.SuppressWarnings = true;
                foundSaveAs = SolidEdgeActions.SaveAsByFile(Main.KeyContext, model.File, fileToSave, options, out outWarnings, out finishError);
            }
            else
            {
                // Non-drawing models are saved through their Refkey and name.
                foundSaveAs = SolidEdgeActions.SaveAs(Main.KeyContext, model.Refkey, model.Name, fileToSave, options, out outWarnings, out finishError);
            }



            // Evaluation
            if (!foundSaveAs)
            {
                res = CompilerResult.Fail(source, finishError);
            }
            if (res.Failed)
                return res;

            // The success is logged before the optional draft relink, so a relink that does
            // nothing does not affect the result.
            log.Add(model.Name, logFormat, "", fileToSave.ToString(), true);

            // Rename/Relink draft file referenced (only for actual rename)
            if (options.RenameDraftFiles && !options.SaveAsCopy)
            {
                // The relink runs only for a real rename and needs both "C:\M\Base.dft" and the
                // new "C:\M\Copy01.dft" to exist; otherwise it is skipped silently.
                string dftFile = Path.ChangeExtension(model.File, "dft");
                string dftNewFile = Path.ChangeExtension(fileToSave, "dft");
                if (File.Exists(dftFile) && File.Exists(dftNewFile))
                {
                    ModelInfo newDraft = Main.Data.RenameDraftModel(dftFile, dftNewFile);
                    if (newDraft != null)
                    {
                        // When the rename returns a draft model, its file references are resolved
                        // again against the assembly path.
                        newDraft.CheckAndResolveFile(Main.AsmPath);
                    }
                }
            }
            return res;
        }
        #endregion
    }
}
