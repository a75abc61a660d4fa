/*
 * Replaces a component occurrence in a Solid Edge assembly with another model, chosen by a
 * reference string whose kind is decided by RuleUtil.GetReferenceTypeByRef: expression, FOA
 * member, ALT, resource or file. CheckAction validates the reference at design time. ExecuteAction
 * dispatches at run time to one Action_ModelReplace_By* method per kind. The By_EXP path evaluates
 * its expression to a string, classifies that string, and re-dispatches to one of the other
 * methods with a cloned action. The FOA, ALT, RES and FILE methods first evaluate the action's
 * Expression as a boolean condition and do nothing when it is false; ALT, RES and FILE also honour
 * the "(ALLINSTANCES)" extra tag.
 */
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.Managers;
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Windows.Forms;

using SolidEdge.Framework.Interop;
using SolidEdge.Assembly.Interop;

using static GardeFen.Managers.LanguageManager;


namespace GardeFen.DesignConfigAddin.Actions
{
    /// <summary>
    /// Implements the IRuleAction hooks used by the rule editor grid (RefEntity and Expression
    /// cells, tooltips, tags) and by the rule runner (CheckAction, ExecuteAction).
    /// </summary>
    public class ModelReplaceAction : BaseAction, IRuleAction
    {
        public ModelReplaceAction(MyEdgeBarControl main) : base(main)
        {
        }
        public ModelAction.EActionType ActionEnumType { get => ModelAction.EActionType.modelreplace; }

        public ModelAction.EActionCat ActionCategory { get => ModelAction.EActionCat.CatModeling; }

        public string ActionVersion { get => String.Empty; }

        public string ShortName { get => LNG("action_replace", "REPLACE"); }
        public string MenuName { get => LNG("action_replace_name", "Replace Model"); }
        public string IconKey { get => "COMP-REPLACE"; }

        public string HelpID { get => "2058"; }

        public bool HasCustomExprEditor { get => false; }

        public bool CanBeDeferred { get => true; }
        public bool CanBeConditioned { get => true; }

        public string ShortDescription(ModelAction action, string refEntityOverride = null, string exprOverride = null)
        {
            return MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
        }

        public bool IsActionLicensed(int tierLevel0Based)
        {
            // Tier indexes start at 0, so the action is licensed from the second tier up: tier 0
            // gives false, tier 1 or higher gives true.
            bool isOk = tierLevel0Based >= 1;

            return isOk;
        }

        public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
        {
            // The licence check runs first, so an unlicensed tier disables the action whatever the
            // model is.
            if (!IsActionLicensed(tierLevel0Based)) return false;

            // MODELs
            if (model.IsMainAssemblyRefKey()) return false;

            // Internal components and drawing models cannot be targets, and neither can the main
            // assembly checked above.
            if (model.IsInternalComponent()) return false;
            if (model.IsDrawingModel()) return false;

            return true;
        }

        public bool BeforeNewRuleAction(ModelAction action)
        {
            return true;
        }

        public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            List<ActionInfoUtil.TagDescriptor> list = new List<ActionInfoUtil.TagDescriptor>();

            // option to replace global instances of a model with same name...
            bool isOk = tierLevel0Based >= 1;
            // The tag is always listed, but with the same tier threshold as licensing, so at tier
            // 0 it is shown as unavailable rather than hidden.
            string tag = LNG("tag_modelreplace_allinstances", "Globally replace all instance(s) from the main assembly");
            // The "(ALLINSTANCES)" key must match the HasExtraTag checks in the ALT, RES and FILE
            // methods; renaming it on one side silently disables the option.
            list.Add(ActionInfoUtil.TagDescriptor.Create("(ALLINSTANCES)", tag, isOk));

            return list;
        }

        // RefEntity part of the action.
        public string RefEntityAspectGetter(ModelAction action)
        {
            // A non-blank UserEntity takes precedence over RefEntity; when both are blank, the
            // missing-model placeholder is shown instead of an empty cell.
            var refEntity = !string.IsNullOrWhiteSpace(action.UserEntity)
                ? action.UserEntity
                : action.RefEntity;

            if (string.IsNullOrWhiteSpace(refEntity))
            {
                return CommonStrings.Missing_Model_PlaceHolder;
            }

            return refEntity;
        }

        public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
        {
            // The editor is a text box whose button shows this action type's icon; the button
            // click is handled by RefEntityButtonClickEvent.
            Control control = new TextBoxWithButton()
            {
                Text = entityText,
                ButtonImage = Main.ImageList.Images[ActionInfoUtil.GetActionIconKey(Main.ImageList, Main.Actions, action.Type, false)],
            };

            return control;
        }

        public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
        {
            // no need to do anything from here, the RefEntity/UserEntity are set..
            return true;
        }

        public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
        {
            // Browsing, property-map configuration and accessories are hidden when the model is
            // the main assembly, while the pipe category is always offered.
            bool showBrowse = !model.IsMainAssemblyRefKey();
            bool showPropMapCfg = !model.IsMainAssemblyRefKey();
            bool showPipeCat = true;
            bool showAccessories = !model.IsMainAssemblyRefKey();

            // The result of the shared model selection dialog is returned unchanged, so whether
            // the edit counts is decided there.
            return Main.Actions.SelectModel(control, Main, model,
                    showBrowse,
                    showPropMapCfg,
                    showPipeCat,
                    showAccessories);
        }

        public bool ExpressionCanBeEmpty(ModelAction action)
        {
            // Returning false makes the expression mandatory: it holds the source path for By_Exp
            // references and the run condition for every other kind.
            return false;
        }

        public string ExpressionAspectGetter(ModelAction action)
        {
            return action.Expression;
        }

        public Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText)
        {
            // Returning null creates no custom expression control, consistent with
            // HasCustomExprEditor being false.
            return null;
        }

        public bool ExpressionButtonClickEvent(Control control, ModelInfo model, ModelAction action)
        {
            return false;
        }

        public bool ExpressionAfterCellEdit(Control control, ModelAction action, ref string exprNewText)
        {
            return true;
        }

        public string ExpressionTooltip(ModelAction action, bool debug)
        {
            // Outside debug mode the tooltip is just the raw expression text; in debug mode it
            // shows the evaluated parameters.
            if (!debug) return action.Expression;

            return MakeParamsTooltip(action, PreviewActionParams(action));
        }

        Dictionary<string, string> PreviewActionParams(ModelAction action)
        {
            // Evaluates the expression as a string for preview. Any exception is swallowed, so the
            // dictionary may come back empty. For non-expression references the value shown is the
            // condition's string result.
            Dictionary<string, string> infos = new Dictionary<string, string>();

            try
            {
                string val, expr;
                // The out argument receives the evaluator's error text; it is not read here, and
                // only a thrown exception prevents the "ReplaceWith" entry.
                val = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out expr);
                infos.Add("ReplaceWith", val);
            }
            catch
            {

            }

            return infos;
        }

        public CompilerResult CheckAction(ModelInfo model, ModelAction action)
        {
            string msg = "Unknown replace type.";
            string msgE = "Replace with empty not allowed.";

            msg = LNG("runner_log_mdl_replace_unknown", msg);
            msgE = LNG("runner_log_mdl_replace_empty", msgE);

            SolidEdgeDocument doc = null;
            Occurrence OccUnused = null;
            // The occurrence returned here is needed below: its file folder is used to resolve
            // relative paths, and its alternates list is used for By_ALT.
            doc = SolidEdgeUtil.GetDocumentAndOccFromBase64Key(Main.KeyContext, model.Refkey, out OccUnused);

            var type = RuleUtil.GetReferenceTypeByRef(action.RefEntity);

            string resolvedPath = "";

            // The main assembly folder and the occurrence folder are the two bases against which
            // relative ALT and file references are resolved.
            string mainpath = Path.GetDirectoryName(Main.AsmDoc.FullName);
            string docpath = Path.GetDirectoryName(OccUnused.OccurrenceFileName);

            switch (type)
            {
                case RuleUtil.E_ReferenceType.By_Exp:

                    // For By_Exp the Expression holds the replacement path, so it is checked as a
                    // string expression and returned at once, skipping the boolean check at the
                    // end.
                    return Main.Compiler.CheckExpression(action.Expression, "string", true);

                case RuleUtil.E_ReferenceType.By_FOA:
                    // FOA references carry a leading '!', stripped before a case-insensitive match
                    // against the document's FOA members.
                    string name = action.RefEntity.TrimStart(new char[] { '!' });
                    List<string> foas = SolidEdgeUtil.GetFOAMembers(doc);

                    if (!foas.Contains(name, StringComparer.OrdinalIgnoreCase))
                    {
                        return CompilerResult.Fail("ModelReplace",
                            string.Format(CommonStrings.NotFound_Foa, action.RefEntityUI()),
                            null);
                    }
                    break;


                case RuleUtil.E_ReferenceType.By_ALT:
                    // ALT references carry a leading '#'. A name that is not a listed alternate of
                    // the occurrence may still be a file path, so it is resolved relative to the
                    // two folders and accepted if that file exists.
                    string atlname = action.RefEntity.TrimStart(new char[] { '#' });
                    List<string> alts = SolidEdgeUtil.GetAlternates(OccUnused, true);
                    if (!alts.Contains(atlname, StringComparer.OrdinalIgnoreCase))
                    {
                        // is relative?
                        PathUtil.FileResolve(mainpath, docpath, atlname, out resolvedPath);
                        if (!File.Exists(resolvedPath))
                        {
                            return CompilerResult.Fail("ModelReplace",
                                string.Format(CommonStrings.NotFound_Alternate, action.RefEntityUI()),
                                null);
                        }
                    }
                    break;


                case RuleUtil.E_ReferenceType.By_RES:
                    // Resources are looked up by the full RefEntity string, with no prefix
                    // stripped.
                    FileResourceItem resFile = Main.Data.FindResourceFile(action.RefEntity);
                    if (resFile == null)
                    {
                        return CompilerResult.Fail("ModelReplace",
                            string.Format(CommonStrings.NotFound_Resource, action.RefEntityUI()),
                            null);
                    }
                    break;

                case RuleUtil.E_ReferenceType.By_File:
                    // Success is judged by File.Exists on resolvedPath, not by FileResolve's
                    // return value.
                    PathUtil.FileResolve(mainpath, docpath, action.RefEntity, out resolvedPath);
                    if (!File.Exists(resolvedPath))
                    {
                        return CompilerResult.Fail("ModelReplace",
                            string.Format(CommonStrings.NotFound_ReplaceFile, action.RefEntityUI()),
                            null);
                    }
                    break;

                case RuleUtil.E_ReferenceType.By_Unknown:
                    return CompilerResult.Fail("ModelReplace", msg, null);

                case RuleUtil.E_ReferenceType.By_Empty:
                    return CompilerResult.Fail("ModelReplace", msgE, null); ;

            }

            // Every reference kind that passed its check above falls through to here, where the
            // Expression is compiled as the boolean run condition.
            return Main.Compiler.CheckExpression(action.Expression, "boolean");
        }

        // methods
        public CompilerResult ExecuteAction(ModelInfo model, ModelAction action,
            ModelRunContext runContext,
            LogManager log,
            Action<string> UpdateLog,
            out string outWarnings)
        {
            // No warnings are produced by any branch; the out value is always empty.
            outWarnings = "";

            string LOG_MDL_REPLACE_SOURCE = "ModelReplace[{0}]/SOURCE={1}";
            string LOG_MDL_REPLACE_EMPTY = "Replace with empty not allowed.";
            string LOG_MDL_REPLACE_UNKNOWN_TYPE = "Unknown replace entity type: {0}";
            string LOG_MDL_REPLACE_NOT_IMPL = "Unimplemented replace type: {0}";

            LOG_MDL_REPLACE_SOURCE = LNG("runner_log_mdl_replace_source", LOG_MDL_REPLACE_SOURCE);
            LOG_MDL_REPLACE_EMPTY = LNG("runner_log_mdl_replace_empty", LOG_MDL_REPLACE_EMPTY);
            LOG_MDL_REPLACE_UNKNOWN_TYPE = LNG("runner_log_mdl_replace_unk_entity", LOG_MDL_REPLACE_UNKNOWN_TYPE);
            LOG_MDL_REPLACE_NOT_IMPL = LNG("runner_log_mdl_replace_notimpl", LOG_MDL_REPLACE_NOT_IMPL);


            CompilerResult result = CompilerResult.Ok();

            // Used as the failure context. With the default template, model "Part1" and reference
            // "#A2" give "ModelReplace[Part1]/SOURCE=#A2".
            string logPath = String.Format(LOG_MDL_REPLACE_SOURCE, model.Name, action.RefEntity);

            var type = RuleUtil.GetReferenceTypeByRef(action.RefEntity);

            // Empty and unknown references are rejected before the switch. The default branch then
            // only catches enum values this action has no implementation for.
            if (type == RuleUtil.E_ReferenceType.By_Empty) return CompilerResult.Fail(logPath, LOG_MDL_REPLACE_EMPTY);
            if (type == RuleUtil.E_ReferenceType.By_Unknown) return CompilerResult.Fail(logPath, string.Format(LOG_MDL_REPLACE_UNKNOWN_TYPE, action.RefEntity));

            switch (type)
            {
                case RuleUtil.E_ReferenceType.By_Exp:
                    result = Action_ModelReplace_ByEXP(model, action, log, UpdateLog);
                    break;

                case RuleUtil.E_ReferenceType.By_FOA:
                    result = Action_ModelReplace_ByFOA(model, action, log, UpdateLog);
                    break;

                case RuleUtil.E_ReferenceType.By_ALT:
                    result = Action_ModelReplace_ByALT(model, action, log, UpdateLog);
                    break;

                case RuleUtil.E_ReferenceType.By_RES:
                    result = Action_ModelReplace_ByRES(model, action, log, UpdateLog);
                    break;

                case RuleUtil.E_ReferenceType.By_File:
                    result = Action_ModelReplace_ByFILE(model, action, log, UpdateLog);
                    break;

                default:
                    result = CompilerResult.Fail(logPath, String.Format(LOG_MDL_REPLACE_NOT_IMPL, type.ToString()));
                    break;
            }

            return result;
        }

        // actions impl---

        /// <summary>
        /// ACTION: MODEL/REPLACE/EXP replace using an expression type path (full, relative, renamed, dynamic...)
        /// </summary>
        CompilerResult Action_ModelReplace_ByEXP(ModelInfo model, ModelAction action, LogManager log, Action<string> UpdateLog)
        {
            string LOG_MDL_REPLACE_ACTION = "ModelReplace/EXP[{0}]";
            string LOG_MDL_REPLACE_EXP_ERR = "Cannot parse BY_EXP reference file: {0}";
            string LOG_MDL_REPLACE_EXP_TITLE = "Model Rename BY_EXP";

            LOG_MDL_REPLACE_ACTION = LNG("runner_log_mdl_replace_byexp", LOG_MDL_REPLACE_ACTION);
            LOG_MDL_REPLACE_EXP_ERR = LNG("runner_log_cantparse_byexp", LOG_MDL_REPLACE_EXP_ERR);            
            LOG_MDL_REPLACE_EXP_TITLE = LNG("runner_log_mdl_rename_byexp", LOG_MDL_REPLACE_EXP_TITLE);

            CompilerResult result = CompilerResult.Ok();

            string logPath = String.Format(LOG_MDL_REPLACE_ACTION, model.Name);

            // 1. evaluate, then
            // 2. solve the type of path with current file path

            string refEntity;
            string err;
            // Here the Expression is the replacement path itself, not a condition, so it is
            // evaluated as a string; any error text fails the action before classification.
            refEntity = Main.Compiler.Runtime.EvalAsString(action.Expression, false, out err);

            if (!String.IsNullOrEmpty(err))
            {
                result = CompilerResult.Fail(logPath, err);
            }

            if (result.Failed) return result;

            string curramName = PathUtil.GetFileName(model.File);
            var type = RuleUtil.GetReferenceTypeByRef(refEntity);

            // use the current model's extension if none is given
            if (type == RuleUtil.E_ReferenceType.By_Unknown && string.IsNullOrEmpty(PathUtil.GetFileExt(refEntity)))
            {
                refEntity = PathUtil.ChangeExt(refEntity, PathUtil.GetFileExt(curramName));
                type = RuleUtil.GetReferenceTypeByRef(refEntity);
            }

            // prepare a new model action to avoid a lot of duplicated code...
            ModelAction newAction = DataModelExt.Clone(action);
            // The evaluated path replaces the reference, and the condition is forced to "true" so
            // the delegated method's EvalAsBool check always lets the replacement run.
            newAction.RefEntity = refEntity;
            newAction.Expression = "true"; // expression ignored by reusing this void property;

            // There is no By_Exp case, so an expression that evaluates to another expression
            // reference, or to something still unknown or empty, fails with the cannot-parse
            // message.
            switch (type)
            {
                case RuleUtil.E_ReferenceType.By_FOA:
                    result = Action_ModelReplace_ByFOA(model, newAction, log, UpdateLog);
                    break;

                case RuleUtil.E_ReferenceType.By_ALT:
                    result = Action_ModelReplace_ByALT(model, newAction, log, UpdateLog);
                    break;

                case RuleUtil.E_ReferenceType.By_RES:
                    result = Action_ModelReplace_ByRES(model, newAction, log, UpdateLog);
                    break;

                case RuleUtil.E_ReferenceType.By_File:
                    result = Action_ModelReplace_ByFILE(model, newAction, log, UpdateLog);
                    break;

                default:
                    result = CompilerResult.Fail(logPath, String.Format(LOG_MDL_REPLACE_EXP_ERR, refEntity));
                    break;
            }

            // This log entry is written for every evaluation that got past the error check, even
            // when the delegated replacement failed.
            log.Add(model.Name, LOG_MDL_REPLACE_EXP_TITLE, model.ShortFileName(), refEntity, true);

            return result;
        }


        /// <summary>
        /// ACTION: MODEL/REPLACE/FOA replace by FOA name
        /// </summary>
        CompilerResult Action_ModelReplace_ByFOA(ModelInfo model, ModelAction action, LogManager log, Action<string> UpdateLog)
        {
            string LOG_MDL_REPLACE_ACTION = "ModelReplace/FOA[{0}]";
            LOG_MDL_REPLACE_ACTION = LNG("runner_log_mdl_replace_foa", LOG_MDL_REPLACE_ACTION);

            CompilerResult result = CompilerResult.Ok();

            string logPath = String.Format(LOG_MDL_REPLACE_ACTION, model.Name);

            bool isTrue;
                        
            string err;
            // The Expression is the run condition. An evaluation error fails the action, while a
            // false result returns the still-Ok result without replacing anything.
            isTrue = Main.Compiler.Runtime.EvalAsBool(action.Expression, out err);

            if (!String.IsNullOrEmpty(err))
            {
                result = CompilerResult.Fail(logPath, err);
            }

            if (result.Failed) return result;

            if (!isTrue) return result;

            // The log receives "True" to record that the condition held, before the replacement is
            // attempted.
            UpdateLog.Invoke(CommonStrings.True);

            // The reference is passed as stored, including its '!' prefix; unlike ALT, RES and
            // FILE, this path does not consult the "(ALLINSTANCES)" tag.
            bool isOk = SolidEdgeActions.ReplaceModel_FOA(Main.KeyContext, model.Refkey, model.Name, action.RefEntity, out err);

            if (!isOk)
            {
                result = CompilerResult.Fail(logPath, err);
            }

            if (result.Failed) return result;

            return result;
        }


        /// <summary>
        /// ACTION: MODEL/REPLACE/ALT replace with ALT [name] (global) across the tree
        /// </summary>
        CompilerResult Action_ModelReplace_ByALT(ModelInfo model, ModelAction action, LogManager log, Action<string> UpdateLog)
        {
            string LOG_MDL_REPLACE_ACTION = "ModelReplace/ALT[{0}]";
            LOG_MDL_REPLACE_ACTION = LNG("runner_log_mdl_replace_alt", LOG_MDL_REPLACE_ACTION);

            CompilerResult result = CompilerResult.Ok();

            string logPath = String.Format(LOG_MDL_REPLACE_ACTION, model.Name);

            bool isTrue;

            string err;
            isTrue = Main.Compiler.Runtime.EvalAsBool(action.Expression, out err);

            if (!String.IsNullOrEmpty(err))
            {
                result = CompilerResult.Fail(logPath, err);
            }

            if (result.Failed) return result;

            if (!isTrue) return result;

            UpdateLog.Invoke(CommonStrings.True);

            // Options start from the defaults; only ReplaceAllInstances is changed, and only when
            // the extra tag is present.
            SolidEdgeActions.ReplaceModelOptions options = SolidEdgeActions.ReplaceModelOptions.Default;

            if (action.HasExtraTag("(ALLINSTANCES)"))
            {
                options.ReplaceAllInstances = true;
            }

            // Unlike the RES and FILE paths, the model key is passed by value here, so the model's
            // Refkey is not updated by this call.
            bool isOk = SolidEdgeActions.ReplaceModel_ALT(Main.KeyContext, model.Refkey, action.RefEntity, options, out err);

            if (!isOk)
            {
                result = CompilerResult.Fail(logPath, err);
            }

            if (result.Failed) return result;

            return result;
        }


        /// <summary>
        /// ACTION: MODEL/REPLACE/RES replace with RESOURCE [name]
        /// </summary>
        CompilerResult Action_ModelReplace_ByRES(ModelInfo model, ModelAction action, LogManager log, Action<string> UpdateLog)
        {
            string LOG_MDL_REPLACE_ACTION = "ModelReplace/RES[{0}]";
            string LOG_MDL_REPLACE_CANT_FIND_RESFILE = "Cannot find resource file: {0}";
            LOG_MDL_REPLACE_ACTION = LNG("runner_log_mdl_replace_res", LOG_MDL_REPLACE_ACTION);
            LOG_MDL_REPLACE_CANT_FIND_RESFILE = LNG("runner_log_cant_find_res", LOG_MDL_REPLACE_CANT_FIND_RESFILE);

            CompilerResult result = CompilerResult.Ok();

            string logPath = String.Format(LOG_MDL_REPLACE_ACTION, model.Name);

            bool isTrue;

            string err;
            isTrue = Main.Compiler.Runtime.EvalAsBool(action.Expression, out err);

            if (!String.IsNullOrEmpty(err))
            {
                result = CompilerResult.Fail(logPath, err);
            }

            if (result.Failed) return result;

            if (!isTrue) return result;

            UpdateLog.Invoke(CommonStrings.True);

            // The resource is looked up again at run time, because it may have been removed after
            // CheckAction ran.
            FileResourceItem resFile = Main.Data.FindResourceFile(action.RefEntity);

            if (resFile == null) return CompilerResult.Fail(logPath, String.Format(LOG_MDL_REPLACE_CANT_FIND_RESFILE, action.RefEntity));

            // The resource is written into the model's own folder under the resource's name, and
            // that saved file is what replaces the occurrence.
            string filename = Path.Combine(model.ModelFolder(), resFile.Name);
            resFile.SaveAs(filename, true);

            SolidEdgeActions.ReplaceModelOptions options = SolidEdgeActions.ReplaceModelOptions.Default;

            if (action.HasExtraTag("(ALLINSTANCES)"))
            {
                options.ReplaceAllInstances = true;
            }

            // Refkey is passed by ref, so the helper can update the model's stored key after the
            // occurrence is replaced.
            bool isOk = SolidEdgeActions.ReplaceModel_FILE(Main.KeyContext, ref model.Refkey, filename, options, out err);

            if (!isOk)
            {
                result = CompilerResult.Fail(logPath, err);
            }

            return result;
        }


        /// <summary>
        /// ACTION: MODEL/REPLACE/FILE explicit file or as relative path to current folder
        /// </summary>
        CompilerResult Action_ModelReplace_ByFILE(ModelInfo model, ModelAction action, LogManager log, Action<string> UpdateLog)
        {
            string LOG_MDL_REPLACE_ACTION = "ModelReplace/FILE[{0}]";
            string LOG_MDL_REPLACE_CANT_FIND_FILE = "Cannot locate file: {0}";
            LOG_MDL_REPLACE_ACTION = LNG("runner_log_mdl_replace_file", LOG_MDL_REPLACE_ACTION);
            LOG_MDL_REPLACE_CANT_FIND_FILE = LNG("runner_log_cant_locate_file", LOG_MDL_REPLACE_CANT_FIND_FILE);

            CompilerResult result = CompilerResult.Ok();

            string logPath = String.Format(LOG_MDL_REPLACE_ACTION, model.Name);

            bool isTrue;
            
            string err;
            isTrue = Main.Compiler.Runtime.EvalAsBool(action.Expression, out err);

            if (!String.IsNullOrEmpty(err))
            {
                result = CompilerResult.Fail(logPath, err);
            }

            if (result.Failed) return result;

            if (!isTrue) return result;

            // Relative paths are resolved against the main assembly path first and the model's
            // folder second. Here FileResolve's return value decides success, unlike CheckAction,
            // which tests File.Exists.
            string filename = action.RefEntity;

            bool isOk;
            string resolved;
            isOk = PathUtil.FileResolve(Main.AsmPath, model.ModelFolder(), filename, out resolved);
            if (!isOk)
            {
                result = CompilerResult.Fail(logPath, string.Format(LOG_MDL_REPLACE_CANT_FIND_FILE, filename));
                return result;
            }

            // Logs the resolved full path rather than "True", so the run log shows which file was
            // actually used.
            UpdateLog.Invoke(resolved);

            SolidEdgeActions.ReplaceModelOptions options = SolidEdgeActions.ReplaceModelOptions.Default;

            if (action.HasExtraTag("(ALLINSTANCES)"))
            {
                options.ReplaceAllInstances = true;
            }

            // As in the RES path, the model key is passed by ref so it can follow the replaced
            // occurrence.
            isOk = SolidEdgeActions.ReplaceModel_FILE(Main.KeyContext, ref model.Refkey, resolved, options, out err);

            if (!isOk)
            {
                result = CompilerResult.Fail(logPath, err);
            }

            return result;
        }
    }
}
