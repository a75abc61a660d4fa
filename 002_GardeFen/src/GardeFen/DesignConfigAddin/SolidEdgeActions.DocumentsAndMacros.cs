/*
 * Static helpers that act on a running Solid Edge session, mostly through a
 * SolidEdgeUtil.SolidEdgeContext, whose asmDoc and seApp members the context-based methods use.
 * They cover copying face styles, reading occurrence origins and bounding boxes, mapping an open
 * strategy to open and switch behaviour, activating documents, toggling display and interaction
 * flags, building selections, closing open files and running a VBScript macro as a child process.
 * Most methods report failure through an out string outError that is set to "" first and filled
 * only on failure, often alongside a false or zero-filled return. The option structs near the top
 * carry the settings of the other actions in this class, each with a Default starting value.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.Managers;
using SolidEdge.Assembly.Interop;
using SolidEdge.Draft.Interop;
using SolidEdge.Framework.Interop;
using SolidEdge.Part.Interop;
using SolidEdge.Constants;
using System.Diagnostics;
using System.Web;
using System.Text;
using System.Windows;
using DesignConfigResources;

namespace GardeFen.DesignConfigAddin
{
    internal partial class SolidEdgeActions
    {

        /// <summary>
        /// Options for renaming a model, including whether the rename targets a part copy and which
        /// old part-copy reference it replaces.
        /// </summary>
        public struct RenameModelOptions
        {
            public bool RenameIntoPartCopy;
            public string OldPartCopyRef;

            /// <summary>
            /// Differs from default(RenameModelOptions) only in that OldPartCopyRef is an empty
            /// string, not null.
            /// </summary>
            public static RenameModelOptions Default
            {
                get
                {
                    return new RenameModelOptions
                    {
                        RenameIntoPartCopy = false,
                        OldPartCopyRef = string.Empty
                    };
                }
            }
        }
        /// <summary>
        /// Options for replacing a model: scope (all instances, parent copy parts) and part-copy
        /// handling with the old part-copy file.
        /// </summary>
        public struct ReplaceModelOptions
        {
            public bool ReplaceAllInstances;
            public bool ReplaceParentCopyParts;
            public bool ReplaceIntoPartCopy;
            public string OldPartCopyFile;

            /// <summary>
            /// Every flag starts false and OldPartCopyFile starts as an empty string, not null, so
            /// callers can use string methods on it without a null check.
            /// </summary>
            public static ReplaceModelOptions Default
            {
                get
                {
                    return new ReplaceModelOptions
                    {
                        ReplaceAllInstances = false,
                        ReplaceParentCopyParts = false,
                        ReplaceIntoPartCopy = false,
                        OldPartCopyFile = string.Empty
                    };
                }
            }
        }
        /// <summary>
        /// Options for removing a model: invisible or suppressed modes, a flag value, wildcard
        /// matching and the original part name.
        /// </summary>
        public struct RemoveModelOptions
        {
            public bool MakeInvisibleMode;
            public bool MakeSuppressedMode;
            public bool FlagValue;
            public bool UseWillcards;
            public string OriginalPartName;
            /// <summary>
            /// Same as default(RemoveModelOptions) except OriginalPartName is "" instead of null.
            /// </summary>
            public static RemoveModelOptions Default
            {
                get
                {
                    return new RemoveModelOptions
                    {
                        MakeInvisibleMode = false,
                        MakeSuppressedMode = false,
                        FlagValue = false,
                        UseWillcards = false,
                        OriginalPartName = "",
                    };
                }
            }
        }
        /// <summary>
        /// Options for placing a part: repositioning, mating by coordinate systems, rollback on
        /// failure and the part, coordinate-system and model names involved.
        /// </summary>
        public struct PlacePartOptions
        {
            public bool Reposition;
            public bool UseCSysMate;
            public bool RollbackOnFail;
            public bool Adjustable;
            public string OrigPart;
            public string OrigCSys;
            public string MateCSys;
            public string ModelName;
            public string LastPlacedModelKey;
            /// <summary>
            /// The empty initializer leaves every bool false and every string null, so this is
            /// identical to default(PlacePartOptions).
            /// </summary>
            public static PlacePartOptions Default
            {
                get
                {
                    return new PlacePartOptions { };
                }
            }
        }
        /// <summary>
        /// Options for updating a draft: how views are scaled, whether the draft is saved on close,
        /// and how it is opened.
        /// </summary>
        public struct DraftUpdateOptions
        {
            public enum E_ViewMode
            {
                Default,
                AutoScale
            }
            /// <summary>
            /// Starts at Default, the first enum member, when the struct is created with no
            /// initializer.
            /// </summary>
            public E_ViewMode ViewMode;
            public bool CloseWithSave;
            /// <summary>
            /// Private backing field behind the OpenStrategy property; because the struct has no
            /// explicit initializer in Default, it holds whichever E_OpenStrategy member has the
            /// value zero.
            /// </summary>
            private E_OpenStrategy _openStrategy;
            public E_OpenStrategy OpenStrategy { get => _openStrategy; set => _openStrategy = value; }
            public static DraftUpdateOptions Default
            {
                get
                {
                    return new DraftUpdateOptions { };
                }
            }
        }
        /// <summary>
        /// Settings for one drawing view; the nullable doubles let null mean "not given", which is
        /// distinct from an explicit 0.
        /// </summary>
        public struct ViewConfigOptions
        {
            public string ViewName;
            public double? OrigX;
            public double? OrigY;
            public double? CropLeft;
            public double? CropRight;
            public double? CropTop;
            public double? CropBottom;
            public double? Scale;
            public string ModelLink;
            public string ModelConf;
            public bool Autoscale;
            public bool DeleteView;
            public bool Uncrop;
            private E_OpenStrategy _openStrategy;
            public E_OpenStrategy OpenStrategy { get => _openStrategy; set => _openStrategy = value; }
            /// <summary>
            /// Unlike DraftUpdateOptions.Default, this sets OpenStrategy explicitly to
            /// OpenActivate; every other member stays at its zero, null or false value.
            /// </summary>
            public static ViewConfigOptions Default
            {
                get
                {
                    return new ViewConfigOptions { OpenStrategy = E_OpenStrategy.OpenActivate };
                }
            }
        }

        /// <summary>
        /// Creates a face style named stylename in targetDoc and copies its rendering properties
        /// from the same-named style in sourceDoc. Returns false without changing anything when the
        /// source style is missing, when the target already has that style (an existing style is
        /// never overwritten), or when the target is not a part, sheet-metal or assembly document,
        /// for example a draft.
        /// </summary>
        public static bool CopyFaceStyle(SolidEdgeDocument sourceDoc, SolidEdgeDocument targetDoc, string stylename)
        {
            SolidEdge.Framework.Interop.FaceStyle sourceface = SolidEdgeUtil.GetFaceStyle(sourceDoc, stylename);
            // Nothing to copy from, so stop before creating anything in the target.
            if (sourceface == null) return false;

            SolidEdge.Framework.Interop.FaceStyle targetface = SolidEdgeUtil.GetFaceStyle(targetDoc, stylename);
            // A style of that name already exists in the target; it is left untouched and reported
            // as false.
            if (targetface != null) return false;

            SolidEdge.Framework.Interop.FaceStyles targetFaces = null;

            // only docs have faces

            PartDocument Part = targetDoc as PartDocument;
            // Only one of these three casts can succeed, so targetFaces ends up as the collection
            // of whichever document type matched.
            if (Part != null)
            {
                targetFaces = Part.FaceStyles as SolidEdge.Framework.Interop.FaceStyles;
            }

            SheetMetalDocument SM = targetDoc as SheetMetalDocument;
            if (SM != null)
            {
                targetFaces = SM.FaceStyles as SolidEdge.Framework.Interop.FaceStyles;
            }

            AssemblyDocument Asm = targetDoc as AssemblyDocument;
            if (Asm != null)
            {
                targetFaces = Asm.FaceStyles as SolidEdge.Framework.Interop.FaceStyles;
            }

            if (targetFaces == null) return false;

            // The empty second argument adds a style with no parent style; the properties are then
            // filled in one by one below.
            targetface = targetFaces.Add(stylename, "");

            if (targetface == null) return false;

            targetface.AmbientBlue = sourceface.AmbientBlue;
            targetface.AmbientGreen = sourceface.AmbientGreen;
            targetface.AmbientRed = sourceface.AmbientRed;
            targetface.DiffuseBlue = sourceface.DiffuseBlue;
            targetface.DiffuseGreen = sourceface.DiffuseGreen;
            targetface.DiffuseRed = sourceface.DiffuseRed;
            targetface.EmissionBlue = sourceface.EmissionBlue;
            targetface.EmissionGreen = sourceface.EmissionGreen;
            targetface.EmissionRed = sourceface.EmissionRed;
            targetface.SpecularBlue = sourceface.SpecularBlue;
            targetface.SpecularGreen = sourceface.SpecularGreen;
            targetface.SpecularRed = sourceface.SpecularRed;
            targetface.AcceptsShadows = sourceface.AcceptsShadows;
            targetface.CastsShadows = sourceface.CastsShadows;
            targetface.Flags = sourceface.Flags;
            targetface.LineWidth = sourceface.LineWidth;
            // Assigning Material can throw; the exception is swallowed so the remaining properties
            // are still copied.
            try { targetface.Material = sourceface.Material; } catch { }
            targetface.Opacity = sourceface.Opacity;
            targetface.PointSize = sourceface.PointSize;
            targetface.PointSizeSpace = sourceface.PointSizeSpace;
            targetface.Reflectivity = sourceface.Reflectivity;
            targetface.Refraction = sourceface.Refraction;
            targetface.RenderModeType = sourceface.RenderModeType;
            targetface.ShaderType = sourceface.ShaderType;
            targetface.Shininess = sourceface.Shininess;
            targetface.SkyboxAltitude = sourceface.SkyboxAltitude;
            targetface.SkyboxAzimuth = sourceface.SkyboxAzimuth;
            targetface.SkyboxConeAngle = sourceface.SkyboxConeAngle;
            targetface.SkyboxRoll = sourceface.SkyboxRoll;
            // Like Material, a failing SkyboxType assignment is ignored so the copy continues.
            try { targetface.SkyboxType = sourceface.SkyboxType; } catch { }
            targetface.StipplePattern = sourceface.StipplePattern;
            targetface.StippleScale = sourceface.StippleScale;
            targetface.BumpmapFileName = sourceface.BumpmapFileName;
            targetface.BumpmapHeight = sourceface.BumpmapHeight;
            targetface.BumpmapInvert = sourceface.BumpmapInvert;
            targetface.BumpmapMirrorX = sourceface.BumpmapMirrorX;
            targetface.BumpmapMirrorY = sourceface.BumpmapMirrorY;
            targetface.BumpmapOffsetX = sourceface.BumpmapOffsetX;
            targetface.BumpmapOffsetY = sourceface.BumpmapOffsetY;
            targetface.BumpmapRotation = sourceface.BumpmapRotation;
            targetface.BumpmapScaleX = sourceface.BumpmapScaleX;
            targetface.BumpmapScaleY = sourceface.BumpmapScaleY;
            targetface.BumpmapUnits = sourceface.BumpmapUnits;
            targetface.TextureFileName = sourceface.TextureFileName;
            targetface.TextureOffsetX = sourceface.TextureOffsetX;
            targetface.TextureOffsetY = sourceface.TextureOffsetY;
            targetface.TextureMirrorX = sourceface.TextureMirrorX;
            targetface.TextureMirrorY = sourceface.TextureMirrorY;
            targetface.TextureTransparent = sourceface.TextureTransparent;
            targetface.TextureTransparentColorBlue = sourceface.TextureTransparentColorBlue;
            targetface.TextureTransparentColorGreen = sourceface.TextureTransparentColorGreen;
            targetface.TextureTransparentColorRed = sourceface.TextureTransparentColorRed;
            targetface.TextureUnits = sourceface.TextureUnits;
            targetface.TextureWeight = sourceface.TextureWeight;
            targetface.WidthSpace = sourceface.WidthSpace;
            targetface.WireframeColorBlue = sourceface.WireframeColorBlue;
            targetface.WireframeColorGreen = sourceface.WireframeColorGreen;
            targetface.WireframeColorRed = sourceface.WireframeColorRed;
            return true;
        }

        /// <summary>
        /// Returns the origin of the occurrence named by refKey as a three-element array scaled by
        /// 1000. If the key resolves to the main document rather than an occurrence, the array
        /// keeps its zero values, so the result is 0,0,0 with no error.
        /// </summary>
        public static double[] GetOrigin(SolidEdgeUtil.SolidEdgeContext context, string refKey, out string outError)
        {
            outError = "";
            double[] Rslt = new double[3];
            object occ_dyn = null;
            try
            {
                // prepare object
                occ_dyn = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(context, refKey, "");
                // An unknown key returns the zero array together with an error message.
                if (occ_dyn == null)
                {
                    outError = "GetOrigin: " + ActionStrings.Unknown_Refkey;
                    return Rslt;
                }

                // execute action
                if (SolidEdgeUtil.IsOccurrence(occ_dyn))
                {
                    Occurrence occ = SolidEdgeUtil.AsOccurrence(occ_dyn);
                    occ.GetOrigin(out Rslt[0], out Rslt[1], out Rslt[2]);
                }

                // post setting
                Rslt[0] = Rslt[0] * 1000;
                // Each coordinate is multiplied by 1000, for example 0.125 becomes 125; the
                // bounding-box methods below return their values without this scaling.
                Rslt[1] = Rslt[1] * 1000;
                Rslt[2] = Rslt[2] * 1000;
            }
            catch (Exception ex)
            {
                // Any exception from the lookup or the API call ends up in outError, and whatever
                // was filled into Rslt before the throw is still returned.
                outError = ex.Message;
            }
            finally
            {
            }

            return Rslt;
        }

        /// <summary>
        /// Width along X from GetBBox, whose array is laid out as x1,y1,z1,x2,y2,z2; for [0]=0.1
        /// and [3]=0.4 this gives 0.3. Math.Abs keeps the size positive whichever corner is larger.
        /// Returns 0 whenever GetBBox set an error.
        /// </summary>
        public static double GetBBoxSizeX(SolidEdgeUtil.SolidEdgeContext context, string refKey, out string outError)
        {
            double[] BBox = GetBBox(context, refKey, out outError);
            if (!string.IsNullOrEmpty(outError)) return 0;

            return Math.Abs(BBox[3] - BBox[0]);
        }
        /// <summary>
        /// Height along Y from indices 4 and 1 of the GetBBox array; returns 0 on error.
        /// </summary>
        public static double GetBBoxSizeY(SolidEdgeUtil.SolidEdgeContext context, string refKey, out string outError)
        {
            double[] BBox = GetBBox(context, refKey, out outError);
            if (!string.IsNullOrEmpty(outError)) return 0;

            return Math.Abs(BBox[4] - BBox[1]);
        }
        /// <summary>
        /// Depth along Z from indices 5 and 2 of the GetBBox array; returns 0 on error.
        /// </summary>
        public static double GetBBoxSizeZ(SolidEdgeUtil.SolidEdgeContext context, string refKey, out string outError)
        {
            double[] BBox = GetBBox(context, refKey, out outError);
            if (!string.IsNullOrEmpty(outError)) return 0;

            return Math.Abs(BBox[5] - BBox[2]);
        }
        /// <summary>
        /// Bounding box of the object named by refKey: an occurrence uses its own Range, anything
        /// else is passed to the document overload, which accepts assemblies only.
        /// </summary>
        public static double[] GetBBox(SolidEdgeUtil.SolidEdgeContext context, string refKey, out string outError)
        {
            outError = "";
            double[] Rslt = new double[6];
            object occ_dyn = null;
            try
            {
                // prepare object
                occ_dyn = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(context, refKey, "");
                if (occ_dyn == null)
                {
                    outError = "GetBBox: " + ActionStrings.Unknown_Refkey;
                    return Rslt;
                }

                // execute action
                if (SolidEdgeUtil.IsOccurrence(occ_dyn))
                {
                    Occurrence occ = SolidEdgeUtil.AsOccurrence(occ_dyn);
                    occ.Range(out Rslt[0], out Rslt[1], out Rslt[2], out Rslt[3], out Rslt[4], out Rslt[5]);
                    return Rslt;
                }

                // The resolved object is not an occurrence, so it is treated as a document; a
                // non-assembly document leaves Rslt at zeros with an error set by the overload.
                Rslt = GetBBox(occ_dyn as SolidEdgeDocument, out outError);
            }
            catch (Exception ex)
            {
                outError = ex.Message;
            }
            finally
            {
            }

            return Rslt;
        }
        /// <summary>
        /// Assembly range only; for any other document type the six values stay zero and outError
        /// explains that only assemblies are allowed.
        /// </summary>
        public static double[] GetBBox(SolidEdgeDocument seDoc, out string outError)
        {
            outError = "";
            double[] Rslt = new double[6];

            AssemblyDocument asmDoc = SolidEdgeUtil.AsAssemblyDocument(seDoc);
            if (asmDoc != null)
            {
                asmDoc.Range(out Rslt[0], out Rslt[1], out Rslt[2], out Rslt[3], out Rslt[4], out Rslt[5]);
                return Rslt;
            }

            outError = "GetBBox: " + LanguageManager.LNG("actions_onlyasm_allowed", "Only allowed for assemblies");
            return Rslt;
        }

        /// <summary>
        /// Every strategy except OpenNoActivate requires switching to the opened document.
        /// </summary>
        private static Boolean GetMustSwitchForOpenStrategy(E_OpenStrategy OpenStrategy)
        {
            return OpenStrategy != E_OpenStrategy.OpenNoActivate;
        }
        /// <summary>
        /// Only OpenAutoSwitchBack asks for a return to the previous document afterwards.
        /// </summary>
        private static Boolean GetMustSwitchBackForOpenStrategy(E_OpenStrategy OpenStrategy)
        {
            return OpenStrategy == E_OpenStrategy.OpenAutoSwitchBack;
        }
        /// <summary>
        /// Only OpenNoActivate loads missing documents unactivated; OpenActivate,
        /// OpenAutoSwitchBack and any other value load them visible.
        /// </summary>
        private static SolidEdgeUtil.OpenModeEnum GetOpenModeForOpenStrategy(E_OpenStrategy OpenStrategy)
        {
            switch (OpenStrategy)
            {
                case E_OpenStrategy.OpenActivate:
                    return SolidEdgeUtil.OpenModeEnum.LoadVisibleIfMissing;
                case E_OpenStrategy.OpenNoActivate:
                    return SolidEdgeUtil.OpenModeEnum.LoadUnactivatedIfMissing;
                case E_OpenStrategy.OpenAutoSwitchBack:
                    return SolidEdgeUtil.OpenModeEnum.LoadVisibleIfMissing; // restore context
                default:
                    return SolidEdgeUtil.OpenModeEnum.LoadVisibleIfMissing;
            }
        }

        /// <summary>
        /// The typed overloads ignore null and forward to the SolidEdgeDocument overload, which
        /// does the activation.
        /// </summary>
        public static void SwitchToDoc(DraftDocument dftDoc)
        {
            if (dftDoc == null) return;

            SwitchToDoc(dftDoc as SolidEdgeDocument);
        }
        public static void SwitchToDoc(AssemblyDocument asmDoc)
        {
            if (asmDoc == null) return;

            SwitchToDoc(asmDoc as SolidEdgeDocument);
        }
        /// <summary>
        /// Activates the document behind the occurrence, not the assembly that contains it.
        /// </summary>
        public static void SwitchToDoc(Occurrence asmOcc)
        {
            if (asmOcc == null) return;

            SwitchToDoc((SolidEdgeDocument)asmOcc.OccurrenceDocument);
        }
        /// <summary>
        /// Activates doc and swallows any exception, so a failed activation leaves the current
        /// document active without reporting an error.
        /// </summary>
        public static void SwitchToDoc(SolidEdgeDocument doc)
        {
            if (doc == null) return;

            try
            {
                doc.Activate();

                if (doc.Type == DocumentTypeConstants.igDraftDocument)
                {
                }
            }
            catch { }
        }

        /// <summary>
        /// Returns the application's active document, or null when OnlyIfAssembly is set and that
        /// document is not an assembly.
        /// </summary>
        public static SolidEdgeDocument GetActiveDocument(SolidEdge.Framework.Interop.Application seApp, bool OnlyIfAssembly)
        {
            SolidEdgeDocument doc = (SolidEdgeDocument)seApp.ActiveDocument;
            if (OnlyIfAssembly && !SolidEdgeUtil.IsAssembly(doc)) return null;

            return doc;
        }
        /// <summary>
        /// Runs the isometric view command and then zoom-to-fit, in that order so the fit applies
        /// to the new orientation; always returns true with an empty outError.
        /// </summary>
        public static Boolean SetIsoView(SolidEdge.Framework.Interop.Application seApp, out string outError)
        {
            outError = "";
            seApp.StartCommand(SolidEdgeCommandConstants.SeViewIso);
            seApp.StartCommand(SolidEdgeCommandConstants.SeViewZoomToFit);

            return true;
        }

        /// <summary>
        /// Turning delayed compute off also switches screen updating back on; turning it on leaves
        /// ScreenUpdating as it is.
        /// </summary>
        public static void SetDelayUpdate(SolidEdge.Framework.Interop.Application seApp, bool activate)
        {
            if (activate)
            {
                seApp.DelayCompute = true;
            }
            else
            {
                seApp.DelayCompute = false;
                seApp.ScreenUpdating = true;
            }
        }
        /// <summary>
        /// activate = true hides construction aids in the assembly (coordinate systems, reference
        /// planes, layouts, constructions and per-occurrence display flags); activate = false shows
        /// them again. Each property is written only when it currently equals activate, so values
        /// already in the wanted state are not set again.
        /// </summary>
        public static Boolean SetDeclutter(SolidEdge.Framework.Interop.Application seApp, AssemblyDocument asmDoc, bool activate, out string outError)
        {
            outError = "";
            if (asmDoc == null)
            {
                outError = "SetDeclutter: " + LanguageManager.LNG("actions_null_doc", "Document is null.");
                return false;
            }

            if (asmDoc.CoordinateSystems.Visible == activate) asmDoc.CoordinateSystems.Visible = !activate;
            // The collection-level flag and each coordinate system's own Visible flag are both
            // set, so individually shown systems are hidden too.
            foreach (CoordinateSystem CSys in asmDoc.CoordinateSystems) if (CSys.Visible == activate) CSys.Visible = !activate;
            // The delete-all visibility command runs only when hiding, there being no matching
            // restore step.
            if (activate) seApp.StartCommand(SolidEdgeCommandConstants.SeToolsVisibilityDeleteAll);
            if (asmDoc.AsmRefPlanes.Visible == activate) asmDoc.AsmRefPlanes.Visible = !activate;
            if (asmDoc.Layouts.Visible == activate) asmDoc.Layouts.Visible = !activate;
            // Reading or writing Constructions.Visible may throw; the exception is ignored so the
            // remaining steps still run.
            try { if (asmDoc.Constructions.Visible == activate) asmDoc.Constructions.Visible = !activate; } catch { }
            foreach (Layout lay in asmDoc.Layouts)
            {
                if (lay.RefPlane.Visible == activate) lay.RefPlane.Visible = !activate;
                if (lay.ShowSketchColors == activate) lay.ShowSketchColors = !activate;
            }
            // Each occurrence property sits in its own try so one failing property does not stop
            // the others on that occurrence or later occurrences.
            foreach (Occurrence Occ in asmDoc.Occurrences)
            {
                try { if (Occ.DisplayConstrCurves == activate) Occ.DisplayConstrCurves = !activate; } catch { }
                try { if (Occ.DisplayConstructions == activate) Occ.DisplayConstructions = !activate; } catch { }
                try { if (Occ.DisplayCoordinateSystems == activate) Occ.DisplayCoordinateSystems = !activate; } catch { }
                try { if (Occ.DisplayReferenceAxes == activate) Occ.DisplayReferenceAxes = !activate; } catch { }
                try { if (Occ.DisplayReferencePlanes == activate) Occ.DisplayReferencePlanes = !activate; } catch { }
                try { if (Occ.DisplaySketches == activate) Occ.DisplaySketches = !activate; } catch { }
                try { if (Occ.CoordinateSystemsVisible == activate) Occ.CoordinateSystemsVisible = !activate; } catch { }
                try { if (Occ.ReferencePlanesVisible == activate) Occ.ReferencePlanesVisible = !activate; } catch { }
                try { if (Occ.SketchesVisible = !activate) Occ.SketchesVisible = !activate; } catch { }
            }
            // The Pathfinder is rebuilt only after hiding, so its tree reflects the new state.
            if (activate) asmDoc.UpdatePathfinder(AssemblyPathfinderUpdateConstants.seRebuild);

            // Switching ScreenUpdating on and straight back to its saved value refreshes the
            // display while leaving the caller's setting as it was.
            Boolean currVis = seApp.ScreenUpdating;
            seApp.ScreenUpdating = true;
            seApp.ScreenUpdating = currVis;
            return true;
        }

        /// <summary>
        /// Sets the application's Interactive flag to the value of enabled.
        /// </summary>
        public static void SetUserInteraction(SolidEdge.Framework.Interop.Application seApp, bool enabled)
        {
            if (enabled)
            {
                seApp.Interactive = true;
            }
            else
            {
                seApp.Interactive = false;
            }
        }
        /// <summary>
        /// Calls EnableUpdate before and after updating the assembly model; any error from
        /// UpdateModel is discarded.
        /// </summary>
        public static void ScreenUpdate(AssemblyDocument asmDoc)
        {
            SolidEdgeUtil.EnableUpdate(asmDoc.Application);
            string outError;
            UpdateModel((SolidEdgeDocument)asmDoc, out outError);
            SolidEdgeUtil.EnableUpdate(asmDoc.Application);
        }
        /// <summary>
        /// Builds the selection from selSpec: a leading "+" keeps the current selection and adds to
        /// it, otherwise the active select set is cleared first. After that, "NOTHING" (any case)
        /// stops with an empty selection, "KEY:" followed by a base64 key selects that occurrence
        /// or sub-occurrence, and any other text is looked up as an occurrence name. For example
        /// "+KEY:k1" keeps the current selection and adds the object for key "k1".
        /// </summary>
        public static Boolean SetSelection(SolidEdgeUtil.SolidEdgeContext context, string selSpec, out string outError)
        {
            outError = "";
            if (context.asmDoc == null)
            {
                outError = "SetSelection: " + LanguageManager.LNG("actions_null_doc", "Document is null.");
                return false;
            }

            object occ_dyn = null;
            // An empty spec returns true before the selection is cleared, so the current selection
            // stays as it is.
            if (string.IsNullOrEmpty(selSpec)) return true;
            if (selSpec.StartsWith("+")) selSpec = selSpec.Substring(1); else context.seApp.ActiveSelectSet.RemoveAll();
            // Checked after the "+" is stripped and the select set cleared, so "NOTHING" leaves an
            // empty selection and "+NOTHING" leaves it unchanged.
            if (selSpec.ToUpper() == "NOTHING") return true;
            if (selSpec.StartsWith("KEY:"))
            {
                // Substring(4) drops the "KEY:" prefix and passes only the key to the lookup.
                occ_dyn = SolidEdgeUtil.GetAsmOrOccOrSuboccFromBase64Key(context, selSpec.Substring(4));
                if (occ_dyn == null)
                {
                    outError = "SetSelection: Occurrence key to select not found.";
                    return false;
                }
            }
            else
            {
                occ_dyn = SolidEdgeUtil.LocateOccOrSubOcc(context.asmDoc, selSpec, true);
                if (occ_dyn == null)
                {
                    outError = "SetSelection: Occurrence not found: " + selSpec;
                    return false;
                }
            }

            // Display is suspended while adding and resumed then refreshed below, so the selection
            // is drawn once; every path from here reaches ResumeDisplay because each Add is
            // wrapped in try.
            context.asmDoc.SelectSet.SuspendDisplay();
            bool success = false;

            if (!success && occ_dyn is Occurrence)
            {
                try { context.asmDoc.SelectSet.Add(occ_dyn); success = true; } catch { }
            }
            // A sub-occurrence is added through a reference created from it rather than directly.
            if (!success && occ_dyn is SubOccurrence)
            {
                try
                {
                    SubOccurrence subOcc = (SubOccurrence)occ_dyn;
                    SolidEdge.Framework.Interop.Reference reference = SolidEdgeUtil.CreateReference(subOcc);
                    context.asmDoc.SelectSet.Add(reference);
                    success = true;
                }
                catch { }
            }
            try { context.asmDoc.SelectSet.Add(occ_dyn); success = true; } catch { }

            context.asmDoc.SelectSet.ResumeDisplay();
            context.asmDoc.SelectSet.RefreshDisplay();

            if (!success)
            {
                outError = "Unable to select model.";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Closes every open document whose file name, with the model part stripped, matches
        /// fileSpec with wildcards, skipping the context assembly itself. "DRAFTS" is an alias for
        /// "*.dft", for example closing all open drafts while the assembly stays open.
        /// </summary>
        public static Boolean CloseFiles(SolidEdgeUtil.SolidEdgeContext context, string fileSpec, bool SaveChanges, out string outError)
        {
            outError = "";
            if (context.asmDoc == null)
            {
                outError = "CloseFiles: " + LanguageManager.LNG("actions_null_doc", "Document is null.");
                return false;
            }

            if (fileSpec == "DRAFTS") fileSpec = "*.dft";
            string curFname = SolidEdgeUtil.StripModelFromFilename(Path.GetFileName(context.asmDoc.FullName));

            // Matches are collected first and closed in a second loop, so documents are not closed
            // while the application's Documents collection is being enumerated.
            Dictionary<String, SolidEdgeDocument> files = new Dictionary<String, SolidEdgeDocument>();
            foreach (SolidEdgeDocument doc in context.seApp.Documents)
            {
                string docFname = SolidEdgeUtil.StripModelFromFilename(Path.GetFileName(doc.FullName));
                if (SafeUtil.IsSameString(curFname, docFname)) continue;
                if (SafeUtil.IsSameStringWithWillcard(docFname, fileSpec)) files.Add(docFname, doc);
            }
            foreach (string filename in files.Keys)
            {
                SolidEdgeDocument doc = files[filename];
                if (doc == null) continue;
                // The first failing close stops the loop and returns false naming that file;
                // documents closed before it stay closed.
                try { doc.Close(SaveChanges); } catch { outError = "Cannot close document: " + filename; return false; }
            }

            return true;
        }
        /// <summary>
        /// Compares full paths after stripping the model part from both sides and closes only the
        /// first matching document. Returns true when it closes, false when the close throws or
        /// when no open document matches.
        /// </summary>
        public static Boolean CloseFileByName(SolidEdge.Framework.Interop.Application seApp, string fileName, bool SaveChanges)
        {
            fileName = SolidEdgeUtil.StripModelFromFilename(fileName);
            foreach (SolidEdgeDocument doc in seApp.Documents)
            {
                string docFname = SolidEdgeUtil.StripModelFromFilename(doc.FullName);
                if (PathUtil.IsSameFileName(fileName, docFname))
                {
                    try { doc.Close(SaveChanges); return true; } catch { return false; }
                }
            }

            return false;
        }

        /// <summary>
        /// Picks the runner from the macro file's extension, compared exactly with "vbs" and "dll";
        /// any other extension returns false with an error and runs nothing.
        /// </summary>
        public static Boolean RunMacro(SolidEdgeUtil.SolidEdgeContext context, string refKey, string macroFile, Dictionary<string, string> Input, out string outMessage, out string outError)
        {
            outMessage = "";
            outError = "";

            string macroExt = PathUtil.GetFileExt(macroFile, true);
            switch (macroExt)
            {
                case "vbs":
                    return RunMacro_VBS(context, refKey, macroFile, Input, out outMessage, out outError);
                case "dll":
                    return RunMacro_DLL(context, refKey, macroFile, Input, out outMessage, out outError);
                default:
                    outError = "Invalid file extension, can execute only: '.vbs' and '.dll' files.";
                    return false;
            }
        }
        public static Boolean RunMacro_DLL(SolidEdgeUtil.SolidEdgeContext context, string refKey, string macroFile, Dictionary<string, string> Input, out string outMessage, out string outError)
        {
            outMessage = "";
            outError = "Running DLL macro is unsupported yet (Under construction).";
            return false;
        }
        /// <summary>
        /// Runs a VBScript through cscript with two quoted arguments: the full path of the document
        /// named by refKey, and Input encoded as key=value pairs joined by "&amp;". The script's
        /// standard output becomes outMessage and a non-zero exit code makes the call return false.
        /// </summary>
        public static Boolean RunMacro_VBS(SolidEdgeUtil.SolidEdgeContext context, string refKey, string macroFile, Dictionary<string, string> Input, out string outMessage, out string outError)
        {
            outMessage = "";
            outError = "";

            SolidEdgeDocument seDoc = SolidEdgeUtil.GetDocumentFromBase64Key(context, refKey, "");
            if (seDoc == null)
            {
                outError = "RunMacro_VBS: " + ActionStrings.Unknown_Refkey;
                return false;
            }

            string sourceFile = seDoc.FullName;
            string workingDir = Path.GetDirectoryName(macroFile);
            // When macroFile has no folder part, the script is looked up in the folder of the
            // context assembly.
            if (String.IsNullOrEmpty(workingDir))
            {
                workingDir = PathUtil.QualifyPath(Path.GetDirectoryName(context.asmDoc.FullName));
            }

            string vbsFile = Path.GetFileName(macroFile);
            if (!File.Exists(Path.Combine(workingDir, vbsFile)))
            {
                outError = "RunMacro_VBS: " + ActionStrings.Unknown_Filesrc;
                return false;
            }

            // Only values are URL-encoded, keys are used as given; for example {w: "10 mm", h:
            // "5"} becomes w=10+mm&h=5.
            string jsonIn = String.Join("&", Input.Select(kvp => String.Format("{0}={1}", kvp.Key, HttpUtility.UrlEncode(kvp.Value.ToString()))));
            string vbsOptions = string.Format("\"{0}\" \"{1}\"", sourceFile, jsonIn);

            using (Process p = new Process())
            {
                p.StartInfo.FileName = "cscript";
                p.StartInfo.WorkingDirectory = workingDir;
                // "//Nologo" stops cscript printing its banner, so the captured output holds only
                // what the script writes.
                p.StartInfo.Arguments = "//Nologo \"" + vbsFile + "\" " + vbsOptions;
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                p.StartInfo.RedirectStandardError = true;
                p.StartInfo.RedirectStandardOutput = true;
                // Encoding.Default decodes the output with the system ANSI code page; FixEncoding
                // below then replaces a fixed set of character pairs.
                p.StartInfo.StandardOutputEncoding = Encoding.Default;
                p.StartInfo.StandardErrorEncoding = Encoding.Default;
                p.StartInfo.CreateNoWindow = true;
                p.StartInfo.UseShellExecute = false;
                p.Start();
                // Both output streams are drained while the process runs, so a script that writes
                // a lot of text does not block on a full pipe.
                System.Threading.Tasks.Task<string> errTask = p.StandardError.ReadToEndAsync();
                string sOutput = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                System.Threading.Thread.Sleep(100); // short delay to let error capture complete
                string sError = errTask.Result;

                // outMessage is filled on success as well as on failure, so callers can read the
                // script's output either way.
                outMessage = FixEncoding(sOutput);
                if (p.ExitCode != 0)
                {
                    // The working directory is removed from the error text so messages do not
                    // carry the full local path.
                    outError = FixEncoding(sError.Replace(workingDir, ""));
                    // When the script wrote nothing to standard error, its standard output is
                    // reported as the error and outMessage is cleared, so the text is not returned
                    // twice.
                    if (string.IsNullOrEmpty(outError))
                    {
                        outError = outMessage;
                        outMessage = "";
                    }
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Replaces each listed two-character sequence with the single accented letter given next
        /// to it, then trims leading and trailing carriage returns and line feeds.
        /// </summary>
        private static string FixEncoding(string str)
        {
            str = str.Replace("Çÿ", "à");
            str = str.Replace("Çù", "è");
            str = str.Replace("Çª", "ì");
            str = str.Replace("Çý", "ò");
            str = str.Replace("Çû", "ù");
            str = str.Replace("Ç¸", "é");
            return str.Trim("\r\n".ToCharArray());
        }

        /// <summary>
        /// Shared static default units, millimeters for length and degrees for angle; being public
        /// and not readonly, a change here affects every caller in the process.
        /// </summary>
        public static GardeFen.DesignConfigAddin.Models.SE_UOM_Length lUnitDef = GardeFen.DesignConfigAddin.Models.SE_UOM_Length.Millimeters;
        public static GardeFen.DesignConfigAddin.Models.SE_UOM_Angle aUnitDef = GardeFen.DesignConfigAddin.Models.SE_UOM_Angle.Degrees;

        ///////////////////////////////////////////////////////////////////////////////////////////
        // :DRV_VIEW:
        ///////////////////////////////////////////////////////////////////////////////////////////
        internal partial class CachedDrawingView
        {
            /// <summary>
            /// The Solid Edge view and its sheet, cached together with the view's computed corner
            /// points, ranges, crop values and scale.
            /// </summary>
            public DrawingView view;
            public Sheet sheet;
            public System.Windows.Point ViewOrigin;
            public System.Windows.Point CenterCorner;
            public System.Windows.Point UpRightCorner;
            public System.Windows.Point UpLeftCorner;
            public System.Windows.Point DnRightCorner;
            public System.Windows.Point DnLeftCorner;
            public System.Windows.Rect ViewRange;
            public System.Windows.Rect SheetRange;
            /// <summary>
            /// Stored alongside SheetRange as a separate rectangle.
            /// </summary>
            public System.Windows.Rect InfSheetRange;
            public string Name;
            public string ModelLink;
            public double Width;
            public double Height;
            public double CropRight;
            public double CropLeft;
            public double CropTop;
            public double CropBottom;
            public double ScaleFactor;
            /// <summary>
            /// LinkedView and LockedView hold the view's state as read when the cache entry was
            /// filled.
            /// </summary>
            public bool LinkedView;
            public bool LockedView;
            /// <summary>
            /// A constant, so it is the same for every cached view.
            /// </summary>
            public const double BorderGap = 0.0006;
        }

        /// <summary>
        /// Property path prefixes, each ending with "/"; both "Occurrence/" and "Occ/" are listed,
        /// and since the array is public and static its elements can be changed by any caller.
        /// </summary>
        public static string[] PropSplitClasses = new string[] { "Information/", "Custom/", "Modeling/", "Occurrence/", "Occ/" };
    }
}
