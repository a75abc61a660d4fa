/*
 * Turns a stored model reference into live Solid Edge handles, reports the status of an
 * ExpressRunner as JSON, and provides helpers for rule actions and tag strings. GetModelOccurrence
 * picks a path from the model's reference key. The main-assembly marker comes first, then drawing
 * models, then whatever the context resolves from the base64 key. If the key resolves to nothing,
 * it falls back to a suppressed-component lookup and then a name-based lookup. ActionInfoUtil
 * sends nearly every query to the IRuleAction returned by ActionManager.Get and supplies a
 * placeholder, default or empty result when no action is registered for the type. TagsUtil pulls
 * bracketed values and function arguments out of action tag strings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Json = Newtonsoft.Json;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using static GardeFen.DesignConfigAddin.SolidEdgeUtil;
using SolidEdge.Framework.Interop;
using SolidEdge.Assembly.Interop;
using GardeFen.Managers;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Actions;
using GardeFen.VisualBasic.Utility;
using GardeFen.DesignConfigAddin.Engine;
using static GardeFen.VisualBasic.Utility.StringsUtil;

namespace GardeFen.DesignConfigAddin
{
    public static class ModelOccExt
    {
        /// <summary>
        /// Builds a ModelOccurrence whose filled fields depend on the path taken. The main
        /// assembly, a drawing, a suppressed component, a located occurrence, an assembly document,
        /// an occurrence or a sub-occurrence each fill a different mix of occ, subocc, sedoc,
        /// supcomp and the flags. It returns null when the key resolves to nothing and neither
        /// lookup finds the model, or when the key resolves to an object of another type. The
        /// checks run in a fixed order: the main-assembly marker and drawing models are handled
        /// before any key resolution.
        /// </summary>
        public static ModelOccurrence GetModelOccurrence(this ModelInfo model, SolidEdgeContext context)
        {
            ModelOccurrence mdlOcc = new ModelOccurrence();
            mdlOcc.context = context;
            mdlOcc.RefKey = model.Refkey;
            mdlOcc.SrcFile = model.File;
            mdlOcc.DocName = model.Name;

            // Both tests are case-insensitive substring checks. Only when both hold (a ".asm"
            // document name with an "_asm" field reference) does the code skip the nested-assembly
            // re-lookup in the occurrence and sub-occurrence branches.
            bool isTempPart = StringsUtil.Contains(model.FieldRef, "_asm", true);
            bool isAsmDoc = StringsUtil.Contains(model.Name, ".asm", true);

            // The marker key stands for the top assembly itself. The context's own occurrence and
            // document are returned, and isAssembly is left false.
            if (mdlOcc.RefKey == "$MAINOCCKEY$")
            {
                mdlOcc.occ = context.asmOcc;
                mdlOcc.sedoc = (SolidEdgeDocument)context.asmDoc;
                return mdlOcc; // AssemblyDocument
            }

            // get item linked to refkey
            if (model.IsDrawingModel())
            {
                mdlOcc.isDrawing = true;
                bool wasOpen;
                // Drawings are only located, not resolved through the reference key. If no
                // document comes back, sedoc is null and SrcFile keeps the path stored in the
                // model. The wasOpen result is not used.
                mdlOcc.sedoc = context.seApp.GetDocumentFromFile(mdlOcc.SrcFile, SolidEdgeUtil.OpenModeEnum.LocateOnly, out wasOpen);
                mdlOcc.SrcFile = mdlOcc.sedoc?.FullName ?? mdlOcc.SrcFile;
                return mdlOcc; // DrawingDocument
            }

            // The result is expected to be the assembly document, an Occurrence or a
            // SubOccurrence, or null when the key matches nothing in the open assembly.
            var docOfRef = context.GetAsmOrOccOrSuboccFromBase64Key(model.Refkey);

            if (docOfRef == null)
            {
                // When the key matches nothing, a suppressed component with this name and field
                // reference is tried first. It has no live occurrence, so occ is set to null, and
                // the document and file come from the suppressed component.
                mdlOcc.supcomp = context.asmDoc.GetSuppressedComponent(model.Name, model.FieldRef);
                if (mdlOcc.supcomp != null)
                {
#pragma warning disable CS8629
                    mdlOcc.isSuppressed = true;
                    mdlOcc.sedoc = mdlOcc.supcomp.OccurrenceDocument as SolidEdgeDocument;
                    mdlOcc.SrcFile = mdlOcc.supcomp.OccurrenceFileName;
                    mdlOcc.isAssembly = SolidEdgeUtil.IsAssemblyDocument(mdlOcc.sedoc);
                    mdlOcc.occ = null;
                    return mdlOcc; // SuppressedComponentDocument
                }
                else if (context.asmDoc.LocateOccurrence(mdlOcc.DocName, true, out mdlOcc.occ, out mdlOcc.subocc))
                {
                    mdlOcc.sedoc = SolidEdgeUtil.GetOccurrenceDocument(mdlOcc.occ, mdlOcc.subocc);
                    mdlOcc.SrcFile = mdlOcc.sedoc?.FullName ?? mdlOcc.SrcFile;
                    return mdlOcc; // LocatedDocument
                }
#pragma warning restore CS8629
                return null;
            }
            // The key pointed at the top assembly document. Only sedoc is set and occ stays null.
            if (docOfRef is AssemblyDocument)
            {
                mdlOcc.isAssembly = true;
#pragma warning disable CS8629
                mdlOcc.sedoc = docOfRef as SolidEdgeDocument;
#pragma warning restore CS8629
                return mdlOcc; // AssemblyDocument
            }
            if (docOfRef is Occurrence)
            {
                mdlOcc.occ = docOfRef as Occurrence;
                mdlOcc.isAssembly = mdlOcc.occ.IsAssembly();
                // An assembly occurrence whose own key differs from the stored key is treated as a
                // container, and the model is searched for inside that subassembly. The search
                // tries a suppressed component first and then a name lookup. If neither matches,
                // control falls through to the plain occurrence path below.
                if (mdlOcc.isAssembly && !(isAsmDoc && isTempPart))
                {
                    string RefKey = mdlOcc.occ.GetBase64RefKey();
                    if (RefKey != mdlOcc.RefKey)
                    {
                        // The cast to AssemblyDocument relies on isAssembly having been true for
                        // this occurrence.
                        mdlOcc.supcomp = ((AssemblyDocument)mdlOcc.occ.OccurrenceDocument).GetSuppressedComponent(model.Name, model.FieldRef);
                        if (mdlOcc.supcomp != null)
                        {
#pragma warning disable CS8629
                            mdlOcc.isSuppressed = true;
                            mdlOcc.sedoc = mdlOcc.supcomp.OccurrenceDocument as SolidEdgeDocument;
                            mdlOcc.SrcFile = mdlOcc.supcomp.OccurrenceFileName;
                            mdlOcc.isAssembly = SolidEdgeUtil.IsAssemblyDocument(mdlOcc.sedoc);
#pragma warning restore CS8629
                            mdlOcc.occ = null;
                            return mdlOcc; // SuppressedComponentDocument
                        }

                        // This call uses false where the top-level lookup used true. It also
                        // overwrites occ and subocc through its out arguments whatever it returns.
                        if (((AssemblyDocument)mdlOcc.occ.OccurrenceDocument).LocateOccurrence(mdlOcc.DocName, false, out mdlOcc.occ, out mdlOcc.subocc))
                        {
                            mdlOcc.sedoc = (SolidEdge.Framework.Interop.SolidEdgeDocument)mdlOcc.occ.OccurrenceDocument;
                            mdlOcc.SrcFile = mdlOcc.sedoc?.FullName ?? mdlOcc.SrcFile;
                            return mdlOcc; // LocatedDocument
                        }
                    }
                }
                mdlOcc.sedoc = (SolidEdge.Framework.Interop.SolidEdgeDocument)mdlOcc.occ.OccurrenceDocument;
                mdlOcc.SrcFile = mdlOcc.occ.OccurrenceFileName;
                return mdlOcc; // OccurrenceDocument
            }
            if (docOfRef is SubOccurrence)
            {
                // This branch follows the occurrence branch but only checks for a suppressed
                // component inside the subassembly. It never does a name lookup there.
                mdlOcc.subocc = docOfRef as SubOccurrence;
                mdlOcc.isAssembly = mdlOcc.subocc.IsAssembly();
#pragma warning disable CS8629
                if (mdlOcc.isAssembly && !(isAsmDoc && isTempPart))
                {
                    string RefKey = mdlOcc.subocc.GetBase64RefKey();
                    {
                        if (RefKey != mdlOcc.RefKey)
                        {
                            mdlOcc.supcomp = ((AssemblyDocument)mdlOcc.subocc.SubOccurrenceDocument).GetSuppressedComponent(model.Name, model.FieldRef);
                            if (mdlOcc.supcomp != null)
                            {
                                mdlOcc.isSuppressed = true;
                                mdlOcc.sedoc = mdlOcc.supcomp.OccurrenceDocument as SolidEdgeDocument;
                                mdlOcc.SrcFile = mdlOcc.supcomp.OccurrenceFileName;
                                mdlOcc.isAssembly = SolidEdgeUtil.IsAssemblyDocument(mdlOcc.sedoc);
                                mdlOcc.subocc = null;
                                return mdlOcc; // SuppressedComponentDocument
                            }
                        }
                    }
                }
#pragma warning restore CS8629
                // occ is filled from the sub-occurrence, so callers can get an Occurrence whether
                // the key named an occurrence or a sub-occurrence.
                mdlOcc.occ = mdlOcc.subocc.ThisAsOccurrence;
                mdlOcc.sedoc = mdlOcc.subocc.SubOccurrenceDocument;
                mdlOcc.SrcFile = mdlOcc.subocc.SubOccurrenceFileName;
                return mdlOcc; // SubOccurrenceDocument
            }
            return null;
        }
    }
    /// <summary>
    /// Holds the result of GetModelOccurrence. For suppressed components, supcomp and sedoc are set
    /// and occ or subocc is nulled. Drawings set only sedoc and isDrawing.
    /// </summary>
    public class ModelOccurrence
    {
        public string RefKey;
        public string SrcFile;
        public string DocName;
        public SolidEdgeUtil.SolidEdgeContext context;
        public Occurrence? occ = null;
        public SubOccurrence? subocc = null;
        public SolidEdgeDocument? sedoc = null;
        public SuppressComponent? supcomp = null;
        public bool isSuppressed;
        public bool isAssembly;
        public bool isDrawing;
        /// <summary>
        /// Prefers the direct occurrence and otherwise uses the sub-occurrence's occurrence view.
        /// It returns null for suppressed, drawing and plain assembly-document results, where
        /// neither occ nor subocc is set.
        /// </summary>
        public Occurrence? ThisAsOccurrence()
        {
            if (occ != null)
                return occ;
            if (subocc != null)
                return subocc.ThisAsOccurrence;
            return null;
        }
        /// <summary>
        /// Returns the first handle present, checked in this order: document, then sub-occurrence,
        /// then occurrence.
        /// </summary>
        public object? DocRef()
        {
            if (sedoc != null)
                return sedoc;
            if (subocc != null)
                return subocc;
            if (occ != null)
                return occ;
            return null;
        }
    }
    /// <summary>
    /// Serializable snapshot of one ExpressRunner run. The live runner and log carry JsonIgnore and
    /// stay out of the JSON. State, Progress, LastError and File are written.
    /// </summary>
    public class RunnerState : IDisposable
    {
        public enum ERunnerState { unstarted, running, failed, completed }
        /// <summary>
        /// State is computed on every read and is never stored. Reading it also rewrites LastError.
        /// A failed run copies the exception text, or LastErrors when there is no exception, and a
        /// successful run clears it. LastError therefore only reflects the runner after State has
        /// been read. A runner that is not running and is neither failed nor successful is still
        /// reported as running.
        /// </summary>
        [JsonConverter(typeof(StringEnumConverter))]
        public ERunnerState State 
        { 
            get 
            { 
                if (Runner == null) return ERunnerState.unstarted;
                else if (Runner.IsRunning) return ERunnerState.running;
                else if (Runner.IsAbortOrFail)
                {
                    if (Runner.LastException != null)
                    {
                        LastError = Runner.LastException.ToString();
                    }
                    else
                    {
                        LastError = Runner.LastErrors.ToString();
                    }
                    return ERunnerState.failed; 
                }
                else if (Runner.IsSuccess) 
                { 
                    LastError = ""; 
                    return ERunnerState.completed; 
                }
                else return ERunnerState.running; 
            } 
        }
        public ProgressState Progress = new ProgressState();
        public string LastError = "";
        [JsonIgnore] public LogManager ActiveLog = null;
        [JsonIgnore] public ExpressRunner Runner = null;
        public string? File
        {
            get;
            set;
        }

        /// <summary>
        /// Replaces the whole progress object with the one passed in rather than copying its
        /// fields.
        /// </summary>
        public void UpdateProgress(ProgressState pState)
        {
            Progress = pState;
        }
        /// <summary>
        /// Requires ActiveLog to have been set. The text is dereferenced without a null check.
        /// </summary>
        public string GetLogText()
        {
            return ActiveLog.ToStringWithTimestamps();
        }

        private bool disposedValue;
        /// <summary>
        /// Standard dispose pattern that only drops references. Runner and ActiveLog have no
        /// Dispose call made on them. disposedValue turns a second call into a no-op.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    Progress = null;
                    ActiveLog = null;
                    Runner = null;
                }
                disposedValue = true;
            }
        }
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
    // PROGRESS
    public class ProgressState
    {
        public string Caption { get; set; }
        public string Message { get; set; }
        public double Percentage { get; set; }
    }

    // ACTIONS MANAGER
    public static class ActionInfoUtil
    {
        /// <summary>
        /// Falls back to the enum name in angle brackets, for example "&lt;placepart&gt;", when no
        /// action is registered for the type.
        /// </summary>
        public static string GetActionShortName(ActionManager Actions, ModelAction.EActionType actionType)
        {
            return Actions.Get(actionType)?.ShortName ?? string.Format("<{0}>", actionType);
        }
        public static string GetActionMenuName(ActionManager Actions, ModelAction.EActionType actionType)
        {
            return Actions.Get(actionType)?.MenuName ?? string.Format("<{0}>", actionType);
        }
        /// <summary>
        /// A custom expression editor supplies its own text first. A blank expression gives an
        /// empty string when the action allows it. Otherwise a blank expression gives the
        /// missing-expression placeholder, and a non-blank one is returned unchanged.
        /// </summary>
        public static string GetActionExpressionAspectGetter(ActionManager Actions, ModelAction mdlAction)
        {
            IRuleAction? ra = Actions.Get(mdlAction.Type);
            if (ra != null)
            {
                if (ra.HasCustomExprEditor)
                    return ra.ExpressionAspectGetter(mdlAction);
                if (string.IsNullOrWhiteSpace(mdlAction.Expression) && ra.ExpressionCanBeEmpty(mdlAction))
                    return string.Empty;
            }
            if (string.IsNullOrWhiteSpace(mdlAction.Expression))
                return CommonStrings.Missing_Expression_PlaceHolder;
            return mdlAction.Expression;
        }
        /// <summary>
        /// Returns null when no action is registered for the type.
        /// </summary>
        public static string? GetActionRefEntityAspectGetter(ActionManager Actions, ModelAction mdlAction)
        {
            return Actions.Get(mdlAction.Type)?.RefEntityAspectGetter(mdlAction);
        }
        /// <summary>
        /// An unregistered type maps to the "MISSING" icon key before the conditioned variant is
        /// resolved.
        /// </summary>
        public static string GetActionIconKey(ImageList ImageList, ActionManager Actions, ModelAction.EActionType actionType, bool Conditioned)
        {
            string key = Actions.Get(actionType)?.IconKey ?? "MISSING";
            return GetActionIconKey(ImageList, key, Conditioned);
        }
        /// <summary>
        /// Conditioned icons are built lazily. The first request overlays the conditioned marker on
        /// the base image and stores the result under icoKey + "_COND", for example
        /// "placepart_COND". Later requests find that key and reuse the cached image. An
        /// unconditioned request returns the base key unchanged.
        /// </summary>
        public static string GetActionIconKey(ImageList ImageList, string icoKey, bool Conditioned)
        {
            if (Conditioned)
            {
                string conKey = icoKey + "_COND";
                if (ImageList.Images.Keys.Contains(conKey))
                    return conKey;
                else
                {
                    var orgImage = ImageList.Images[icoKey];
                    var condImgOverlay = Properties.Resources.Overlay_Conditioned.ToBitmap();
                    var img = GraphicUtil.OverlayImages(orgImage, condImgOverlay);
                    ImageList.Images.Add(conKey, img);
                    return conKey;
                }
            }
            else
                return icoKey;
        }
        public static string GetShortDescription(ActionManager Actions, ModelAction mdlAction)
        {
            return GetShortDescription(Actions, mdlAction, null, null);
        }
        public static string GetShortDescription(ActionManager Actions, ModelAction mdlAction, string? refEntityOverride, string? exprOverride)
        {
            // Removes an empty bracket pair together with its leading space from the description
            // text. An unregistered type gives an empty string.
            string rv = Actions.Get(mdlAction.Type)?.ShortDescription(mdlAction, refEntityOverride, exprOverride) ?? string.Empty;
            rv = rv.Replace(" []", "");
            return rv;
        }
        /// <summary>
        /// The type must first be licensed for the tier. Tier 1 or above then allows everything.
        /// Below that, an action with no tag is allowed. A tag containing one of the type's listed
        /// markers is refused and that marker is reported through the out argument. For example, at
        /// tier 0 a modelremove action tagged "(SUPPRESSION)" returns false with "(SUPPRESSION)".
        /// The marker match is case-sensitive.
        /// </summary>
        public static bool IsActionLicensed(ActionManager Actions, ModelAction mdlAction, int tierLevel0Based, out string priviledgedFeatureTag)
        {
            priviledgedFeatureTag = "";
            bool _Pro = tierLevel0Based >= 1;
            bool _Plus = tierLevel0Based >= 2;
            if (!IsActionLicensed(Actions, mdlAction.Type, tierLevel0Based))
                return false;
            else if (_Pro)
                return true;
            else if (string.IsNullOrEmpty(mdlAction.Tag))
                return true;
            List<string> Check = new List<string>();
            switch (mdlAction.Type)
            {
                case ModelAction.EActionType.modelremove:
                    Check.Add("(VISIBILITY)");
                    Check.Add("(SUPPRESSION)");
                    break;
                case ModelAction.EActionType.modelreplace:
                    Check.Add("(ALLINSTANCES)");
                    break;
                case ModelAction.EActionType.modelsaveas:
                    Check.Add("(RENAMEDRAFT)");
                    Check.Add("(EXPORTFORMATS)");
                    break;
            }
            foreach (string check in Check)
            {
                if (mdlAction.Tag.Contains(check))
                {
                    priviledgedFeatureTag = check;
                    return false;
                }
            }
            return true;
        }
        public static bool IsActionLicensed(ActionManager Actions, ModelAction.EActionType actionType, int tierLevel0Based)
        {
            // An unregistered action type is treated as unlicensed.
            return Actions.Get(actionType)?.IsActionLicensed(tierLevel0Based) ?? false;
        }
        /// <summary>
        /// A null model always refuses. An unregistered action type allows by default.
        /// </summary>
        public static bool IsActionAllowed(ActionManager Actions, ModelAction mdlAction, ModelInfo? model, int tierLevel0Based)
        {
            if (model == null) return false; // no context, no go
            return Actions.Get(mdlAction.Type)?.IsActionEnabled(model, tierLevel0Based) ?? true; // nothing specified, wide open
        }

        /// <summary>
        /// Steps the action's stored version towards the registered ActionVersion one version at a
        /// time. It returns true if at least one step was applied. For a placepart action with no
        /// version and ActionVersion "1", the first pass quotes the two coordinate-system
        /// parameters and sets Version to "1". The second pass then matches and returns true. Each
        /// pass either returns or moves the version forward, so the loop ends.
        /// </summary>
        public static bool UpgradeAction(ActionManager Actions, ModelAction mdlAction)
        {
            if (mdlAction == null)
                return false;
            IRuleAction ra = Actions.Get(mdlAction.Type);
            if (ra == null)
                return false;
            string actionVer = ra.ActionVersion;
            if (string.IsNullOrEmpty(actionVer))
                return false;
            bool rv = false;
            while (true)
            {
                string aiVer = mdlAction.Version ?? string.Empty;
                if (aiVer.SafeEqual(actionVer))
                    return rv; // version reached
                switch (mdlAction.Type)
                {
                    //
                    // Upgrade overrides
                    //
                    case ModelAction.EActionType.placepart:
                        PlacePartAction PAction = (PlacePartAction)ra;
                        switch (aiVer)
                        {
                            // Upgrading from no version quotes the origin and mate
                            // coordinate-system parameter values. Empty parameters are left as
                            // they are.
                            case "":
                                {
                                    string p = PAction.GetParamValue(mdlAction, PlacePartAction.Param_OrigCSys);
                                    if (!string.IsNullOrEmpty(p))
                                    {
                                        p = SafeUtil.AddQuote(p);
                                        PAction.SetParamValue(mdlAction, PlacePartAction.Param_OrigCSys, p);
                                    }
                                    p = PAction.GetParamValue(mdlAction, PlacePartAction.Param_MateCSys);
                                    if (!string.IsNullOrEmpty(p))
                                    {
                                        p = SafeUtil.AddQuote(p);
                                        PAction.SetParamValue(mdlAction, PlacePartAction.Param_MateCSys, p);
                                    }
                                }
                                mdlAction.Version = "1";
                                rv = true;
                                break;
                            default:
                                // A stored version with no upgrade step stops the loop and returns
                                // whatever earlier steps achieved.
                                return rv; // version not supported by system
                        }
                        break;
                    default:
                        return rv; // no upgrades for this action type
                }
            }
        }
        //
        // Grouping, Loops and Runnables
        //
        public static bool IsStartGroupAction(ModelAction mdlAction)
        {
            if (mdlAction == null)
                return false;
            switch (mdlAction.Type)
            {
                case ModelAction.EActionType.codegroup:
                case ModelAction.EActionType.codeloop:
                    return true;
            }
            return false;
        }
        /// <summary>
        /// Group ends and loop-next actions close any open group or loop, so kinds are not matched
        /// in pairs.
        /// </summary>
        public static bool IsEndGroupAction(ModelAction mdlAction)
        {
            if (mdlAction == null)
                return false;
            switch (mdlAction.Type)
            {
                case ModelAction.EActionType.codegroupend:
                case ModelAction.EActionType.codeloopnext:
                    return true;
            }
            return false;
        }
        public static bool IsDrawingAction(ModelAction mdlAction)
        {
            if (mdlAction == null)
                return false;
            switch (mdlAction.Type)
            {
                case ModelAction.EActionType.draftupdate:
                case ModelAction.EActionType.viewconfig:
                    return true;
            }
            return false;
        }
        /// <summary>
        /// Skips ahead to the start action and then collects it and everything after it, tracking
        /// nesting depth. Collection stops after the end action that brings depth back to zero. For
        /// A, G1, B, G2, C, E2, E1, D with start G1, the result is G1, B, G2, C, E2, E1. If the
        /// start is not a group opener, the result holds only the start. If the group never closes,
        /// collection runs to the end of the list.
        /// </summary>
        public static List<ModelAction> GetGroupActions(List<ModelAction> mdlOrderedActions, ModelAction mdlStartGroupAction)
        {
            int depth = 0;
            var tmp = new List<ModelAction>();
            foreach (ModelAction mdlAction in mdlOrderedActions)
            {
                if (depth == 0 && mdlAction != mdlStartGroupAction)
                    continue; // wait until we reach the provided start
                else if (ActionInfoUtil.IsStartGroupAction(mdlAction))
                {
                    depth++;
                    tmp.Add(mdlAction);
                }
                else if (ActionInfoUtil.IsEndGroupAction(mdlAction))
                {
                    depth--;
                    tmp.Add(mdlAction);
                    if (depth == 0)
                        break;
                }
                else
                tmp.Add(mdlAction);
            }
            return tmp;
        }
        /// <summary>
        /// Returns the next action after the passed one that is neither deferred nor suppressed
        /// </summary>
        public static ModelAction? NextRunnableAction(ModelAction? mdlAction, List<ModelAction> mdlOrderedActions)
        {
            if (mdlAction == null)
                return null;
            int i = mdlOrderedActions.IndexOf(mdlAction);
            if (i < 0)
                return null;
            if (i >= mdlOrderedActions.Count - 1)
                return null;
            var ea = mdlOrderedActions[i + 1];
            while (ea != null && (ea.Deferred || ea.Suppressed))
            {
                i++;
                if (i >= mdlOrderedActions.Count - 1)
                    return null;
                ea = mdlOrderedActions[i + 1];
            }
            return ea;
        }

        //
        // TAGS HANDLER
        //
        public class TagDescriptor
        {
            public string TagName;
            public string Description;
            public bool Enabled;
            /// <summary>
            /// Tags made with this overload are enabled by default.
            /// </summary>
            public static TagDescriptor Create(string tag, string desc)
            {
                return Create(tag, desc, true);
            }
            public static TagDescriptor Create(string tag, string desc, bool enabled)
            {
                var rv = new TagDescriptor();
                rv.TagName = tag;
                rv.Description = desc;
                rv.Enabled = enabled;
                return rv;
            }
        }
        /// <summary>
        /// Returns an empty list, never null, when no action is registered for the type.
        /// </summary>
        public static List<TagDescriptor> GetActionExtraTags(ActionManager Actions, ModelInfo model, ModelAction action, int tierLevel0Based)
        {
            return Actions.Get(action.Type)?.GetActionExtraTags(model, action, tierLevel0Based) ?? new List<ActionInfoUtil.TagDescriptor>();
        }
        /// <summary>
        /// Case-insensitive substring test, so a tag matches anywhere inside the action's tag text.
        /// </summary>
        public static bool HasExtraTag(ModelAction mdlAction, string tag)
        {
            if (string.IsNullOrEmpty(mdlAction.Tag)) return false;
            return mdlAction.Tag.ToUpperInvariant().Contains(tag.ToUpperInvariant());
        }
    }
    internal static class TagsUtil
    {
        /// <summary>
        /// Substring test after upper-casing both strings with the current culture. Empty or null
        /// input on either side gives false.
        /// </summary>
        public static bool IsTagInString(this string str, string tag)
        {
            if (string.IsNullOrEmpty(str))
                return false;
            if (string.IsNullOrEmpty(tag))
                return false;
            if (str.ToUpper().IndexOf(tag.ToUpper()) >= 0)
                return true;
            return false;
        }
        /// <summary>
        /// Returns null when the tag is absent, unbalanced or has an unknown opening delimiter. A
        /// tag that is found but has nothing inside gives an empty string.
        /// </summary>
        public static string DecodeTagInString(this string str, string tag)
        {
            string value = "";
            if (DecodeTagInString(str, tag, ref value))
                return value;
            return null;
        }
        /// <summary>
        /// The tag's first character must be one of ( { [ &lt;, and it sets which closing character
        /// ends the value. Scanning starts after the tag with depth 1, so nested pairs are kept.
        /// For "abc(COUNT:3)def" and tag "(COUNT:", the tag is found at index 3 and the scan starts
        /// at 10. It stops at the ")" at 11, giving Substring(10, 1), which is "3". Only the first
        /// case-insensitive match of the tag is read.
        /// </summary>
        public static bool DecodeTagInString(this string str, string tag, ref string value)
        {
            if (string.IsNullOrEmpty(str))
                return false;
            if (string.IsNullOrEmpty(tag))
                return false;

            int iStart = str.IndexOf(tag, StringComparison.OrdinalIgnoreCase);
            if (iStart < 0)
                return false; // tag not found

            char sopen = tag[0];
            char sclose;
            switch (sopen)
            {
                case '(': sclose = ')'; break;
                case '{': sclose = '}'; break;
                case '[': sclose = ']'; break;
                case '<': sclose = '>'; break;
                default: return false; // unknown close scope delimiter.
            }

            int cDepth = 1;
            int iList;
            iList = iStart + tag.Length;
            for (; iList < str.Length; iList++)
            {
                if (str[iList] == sopen)
                    cDepth++;
                if (str[iList] == sclose)
                    cDepth--;
                if (cDepth == 0)
                    break;
            }
            if (cDepth != 0)
                return false; // error syntax error, unballanced got to end without reaching zero
            value = str.Substring(iStart + tag.Length, iList - iStart - tag.Length);
            return true;
        }
        /// <summary>
        /// Gives -1 when the tag is missing, empty or not an integer, so a stored value of -1
        /// cannot be told apart from failure. "(COUNT:3)" with tag "(COUNT:" gives 3.
        /// </summary>
        public static int DegodeTagInString_Int(this string str, string tag)
        {
            string value = DecodeTagInString(str, tag);
            if (string.IsNullOrEmpty(value))
                return -1;
            int iValue;
            if (int.TryParse(value, out iValue))
            {
                return iValue;
            }
            return -1;
        }
        /// <summary>
        /// Takes the text between the first "func(" and the last ")" anywhere in the string. For
        /// example, "SUM(a,b)" with func "SUM" gives "a,b". Nested parentheses are not counted
        /// here, and the match for func is case-sensitive.
        /// </summary>
        public static bool DecodeFuncArgsInString(this string str, string func, ref string value)
        {
            if (string.IsNullOrEmpty(str))
                return false; // general not check

            int iStart = str.IndexOf(func + "(");
            if (iStart < 0)
                return false; // opening not found
            iStart += func.Length + 1;
            int iEnd = str.LastIndexOf(")");
            if (iEnd < 0)
                return false; // closing not found
            value = str.Substring(iStart, iEnd - iStart);
            return true;
        }
    }
}
