/*
 * Opens Solid Edge draft and assembly documents through COM interop and edits them: sheet
 * backgrounds, drawing-view source, configuration, origin, crop and scale, layer visibility,
 * Quicksheet drafts, assembly configurations and alternate-position members. Public entry points
 * report failure as a false return with a message in outError. File-based entry points first
 * remember the active document, load the draft by path, and may activate it depending on the open
 * strategy. Their finally blocks may switch back to the remembered document and release the
 * draft's COM reference. FindView wraps a matching view in a CachedDrawingView, which
 * ViewConfigByDoc and ViewUpdate then use for cached geometry and the auto-scale loops.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using GardeFen.VisualBasic.Utility;
using SolidEdge.Framework.Interop;
using SolidEdge.Constants; // refs to SEAPI interfaces and constants

namespace GardeFen.DesignConfigAddin
{

    internal partial class SolidEdgeActions
    {
        /// <summary>
        /// Command identifier handed to seApp.StartCommand when ViewConfigOptions.Uncrop is set;
        /// the view is selected just before, so the command acts on that view.
        /// </summary>
        private const int UncropViewCommand = 57082;

        //------------------------------------------------------------
        public static bool DraftSheetBackground(SolidEdge.Framework.Interop.Application seApp, string file,
                                                string background, DraftUpdateOptions options, out string outError)
        {
            // Applies the named background sheet to the active sheet of the draft at path file.
            // The open strategy decides how the file is loaded, whether it is activated and
            // whether the previous document is reactivated afterwards.
            outError = "";
            bool changedDocVisibility = false;
            SolidEdgeDocument fromDoc = null;
            SolidEdge.Draft.Interop.DraftDocument thisDoc = null;

            try
            {
                fromDoc = (SolidEdgeDocument)seApp.ActiveDocument;

                SolidEdgeUtil.OpenModeEnum openMode = GetOpenModeForOpenStrategy(options.OpenStrategy);
                // A missing file is caught here so that control falls through to the null check
                // below and the method returns false instead of throwing.
                try { thisDoc = SolidEdgeUtil.GetDraftDocumentFromFile(seApp, file, openMode, out changedDocVisibility); }
                catch (System.IO.FileNotFoundException) { outError = "File not found: " + file; }
                if (thisDoc == null)
                {
                    outError = "Cannot load draft file: " + file;
                    return false;
                }
                // Activation and the switch-back in finally both come from the same OpenStrategy
                // value, so the two stay paired.
                if (GetMustSwitchForOpenStrategy(options.OpenStrategy))
                    SwitchToDoc(thisDoc);

                seApp.ScreenUpdating = true;
                SolidEdge.Draft.Interop.Sheet sheet = thisDoc.ActiveSheet;
                // SwitchBackground fills outError itself, so its message is passed through
                // unchanged on failure.
                if (!SwitchBackground(sheet, background, options, out outError))
                    return false;

                seApp.DelayCompute = false;

                // The draft is closed and saved only when loading reported a visibility change and
                // the caller asked for CloseWithSave; otherwise it stays open unsaved.
                if (changedDocVisibility && options.CloseWithSave)
                {
                    thisDoc.Close(true);
                }

                return true;
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {
                // Runs on every exit path, including the early returns above. The COM reference is
                // released even after Close(true) has run.
                if (fromDoc != null)
                    if (GetMustSwitchBackForOpenStrategy(options.OpenStrategy))
                        SwitchToDoc(fromDoc);
                if (thisDoc != null)
                    Marshal.ReleaseComObject(thisDoc);
            }
        }
        //------------------------------------------------------------
        public static bool DraftViewHighlight(SolidEdge.Framework.Interop.Application seApp, string file, string viewRef, out string outError)
        {
            // Loads the draft visibly if needed, locates the view and returns true as soon as the
            // view is found; activation and selection happen later on a background task.
            outError = "";
            bool changedDocVisibility = false;

            try
            {
                SolidEdge.Draft.Interop.DraftDocument dftDoc = null;
                try { dftDoc = SolidEdgeUtil.GetDraftDocumentFromFile(seApp, file, SolidEdgeUtil.OpenModeEnum.LoadVisibleIfMissing, out changedDocVisibility); }
                catch (System.IO.FileNotFoundException) { outError = "File not found: " + file; }
                if (dftDoc == null)
                {
                    outError = "Cannot load draft file: " + file;
                    return false;
                }

                CachedDrawingView thisCView = FindView(dftDoc, viewRef);

                if (thisCView == null)
                {
                    outError = "View not found: " + viewRef;
                    return false;
                }
                // The 500 ms pause, the document switch and Select run on a thread-pool task after
                // this method has already returned true. An exception thrown inside the task never
                // reaches outError or the catch below.
                Task.Run(() =>
                {
                    Thread.Sleep(500);
                    SwitchToDoc(dftDoc);
                    thisCView.view.Select();
                });
                return true;
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
        }
        //------------------------------------------------------------
        public static bool OpenDraftAndGetViewData(SolidEdge.Framework.Interop.Application seApp, string file, string view, out Hashtable cview, out string outError)
        {
            // The result table is created before anything can fail, so callers always get a
            // non-null table. It is empty or partly filled when false is returned.
            outError = "";
            cview = HashTableUtility.CaseInsensitiveHashTable();
            SolidEdge.Draft.Interop.DraftDocument dftDoc = null;
            try
            {
                try
                {
                    bool changedDocVisibility = false;
                    // LoadUnactivatedIfMissing reads the view data without activating the draft;
                    // the finally block releases the reference but never closes the document.
                    dftDoc = SolidEdgeUtil.GetDraftDocumentFromFile(seApp, file, SolidEdgeUtil.OpenModeEnum.LoadUnactivatedIfMissing, out changedDocVisibility);
                }
                catch (System.IO.FileNotFoundException) { outError = "File not found: " + file; }
                if (dftDoc == null)
                {
                    outError = "Cannot load draft file: " + file;
                    return false;
                }

                // The view string may use the "Name/Description" form that FindView accepts.
                var cv = FindView(dftDoc, view);
                if (cv == null)
                {
                    outError = "ViewConfig: Cannot find view: " + view;
                    return false;
                }

                // UNIT Length
                cview.Add("OrigX", Length_Db_To_Unit(cv.ViewOrigin.X));
                cview.Add("OrigY", Length_Db_To_Unit(cv.ViewOrigin.Y));
                cview.Add("Name", cv.Name);
                cview.Add("ModelLink", cv.ModelLink);

                // Like the origin, the crop offsets are converted from database length to user
                // units; each key is added once, so Hashtable.Add cannot hit a duplicate.
                cview.Add("CropLeft", Length_Db_To_Unit(cv.CropLeft));
                cview.Add("CropRight", Length_Db_To_Unit(cv.CropRight));
                cview.Add("CropTop", Length_Db_To_Unit(cv.CropTop));
                cview.Add("CropBottom", Length_Db_To_Unit(cv.CropBottom));

                // NORMAL Length
                cview.Add("Scale", Math.Round(cv.ScaleFactor, 8));

                // Scale is stored rounded to 8 decimals and not unit-converted, since a scale
                // factor is a plain ratio.
                return true;
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {
                if (dftDoc != null)
                    Marshal.ReleaseComObject(dftDoc);
            }

        }
        //------------------------------------------------------------------
        public static bool ViewConfig(SolidEdge.Framework.Interop.Application seApp, string file, ViewConfigOptions options, out string outError)
        {
            // File-based wrapper around ViewConfigByDoc that adds loading, optional activation,
            // switch-back and COM release; it neither saves nor closes the draft.
            outError = "";
            bool changedDocVisibility = false;
            SolidEdgeDocument fromDoc = null;
            SolidEdge.Draft.Interop.DraftDocument dftDoc = null;

            try
            {
                fromDoc = (SolidEdgeDocument)seApp.ActiveDocument;

                SolidEdgeUtil.OpenModeEnum openMode = GetOpenModeForOpenStrategy(options.OpenStrategy);
                try { dftDoc = SolidEdgeUtil.GetDraftDocumentFromFile(seApp, file, openMode, out changedDocVisibility); }
                catch (System.IO.FileNotFoundException) { outError = "File not found: " + file; }
                if (dftDoc == null)
                {
                    outError = "Cannot load draft file: " + file;
                    return false;
                }
                if (GetMustSwitchForOpenStrategy(options.OpenStrategy))
                    SwitchToDoc(dftDoc);

                // process view ------
                bool state = ViewConfigByDoc(seApp, dftDoc, options, out outError);
                return state;
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {
                if (fromDoc != null)
                    if (GetMustSwitchBackForOpenStrategy(options.OpenStrategy))
                        SwitchToDoc(fromDoc);
                if (dftDoc != null)
                    Marshal.ReleaseComObject(dftDoc);
            }
        }
        //------------------------------------------------------------
        public static bool ViewConfigByDoc(SolidEdge.Framework.Interop.Application seApp, SolidEdge.Draft.Interop.DraftDocument dftDoc, ViewConfigOptions options, out string outError)
        {
            // Applies every requested change to one named view in a fixed order: delete (which
            // ends the method), model source, configuration, origin, uncrop, crop sides, scale,
            // auto-scale, then a refresh of dimensions and property text.
            outError = "";
            // The caller's DelayCompute value is captured so that finally can restore it on
            // success, early return or exception.
            var DelayCompute = seApp.DelayCompute;
            try
            {
                seApp.ScreenUpdating = true;
                seApp.DelayCompute = false; // !!! When DelayCompute = TRUE, range rebuild is erroneous
                // ---- Draft View ---------------------------v
                if (string.IsNullOrEmpty(options.ViewName))
                {
                    // An empty name is rejected here because FindView would otherwise throw or
                    // search with an empty name.
                    outError = "ViewConfig: No view name specified.";
                    return false;
                }

                // Cache the view
                CachedDrawingView cv = FindView(dftDoc, options.ViewName);

                if (cv == null)
                {
                    outError = "ViewConfig: Cannot find view: " + options.ViewName;
                    return false;
                }

                SolidEdge.Draft.Interop.DrawingView dview = cv.view;
                SolidEdge.Draft.Interop.Sheet sheet = cv.sheet;

                // DELETE

                if (options.DeleteView)
                {
                    // Deletion returns at once, so no other option and no refresh step runs for a
                    // deleted view.
                    dview.Delete();
                    return true;
                }

                SolidEdge.Draft.Interop.ModelLink datasrc = dview.ModelLink;

                //{CHANGE} ModelSource
                if (!string.IsNullOrEmpty(options.ModelLink))
                {
                    // A ModelConf starting with "#" names a sub-model for ChangeSource, for
                    // example "#Sub1" passes "Sub1". Such a ModelConf is not assigned as
                    // Configuration below.
                    if (!string.IsNullOrEmpty(options.ModelConf) && options.ModelConf.StartsWith("#"))
                    {
                        string refSubModel = options.ModelConf.Substring(1);
                        // The text after '#' is passed as the second ChangeSource argument; for
                        // example ModelConf "#Sub1" passes "Sub1".
                        datasrc.ChangeSource(options.ModelLink, refSubModel);
                    }
                    else
                    {
                        // Type.Missing leaves the optional second COM argument unspecified.
                        datasrc.ChangeSource(options.ModelLink, Type.Missing);

                        // changesource only will not update values!!!
                    }
                    // UpdateViews runs after either ChangeSource branch, so the view reflects the
                    // new source before the configuration and geometry steps below read or change
                    // it.
                    datasrc.UpdateViews();
                }

                // This is the complement of the '#' test above, so a given ModelConf is either a
                // sub-model name or a configuration name, never both. A configuration can also be
                // applied without any ModelLink change.
                if (!string.IsNullOrEmpty(options.ModelConf) && !options.ModelConf.StartsWith("#"))
                {
                    cv.view.Configuration = options.ModelConf.Trim();
                    cv.view.MatchConfiguration = true;
                    cv.view.ForceUpdate();  // => bExecuted = False
                }

                // Either coordinate may be given alone; the other keeps the value read from
                // GetOrigin. For example, with only OrigX set, X is converted from user units and
                // Y is written back unchanged.
                if (options.OrigX != null || options.OrigY != null)
                {
                    // Unit Change only applies to Length
                    double X, Y;
                    dview.GetOrigin(out X, out Y);
                    X = (options.OrigX != null ? Length_Unit_To_Db(options.OrigX.Value) : X);
                    Y = (options.OrigY != null ? Length_Unit_To_Db(options.OrigY.Value) : Y);
                    dview.SetOrigin(X, Y);
                }

                if (options.Uncrop)
                {
                    // Selection must come before StartCommand, because the command is not passed
                    // the view itself.
                    dview.Select();
                    seApp.StartCommand((SolidEdgeCommandConstants)UncropViewCommand);
                }

                // Each crop side is optional and independent; a given value is converted from user
                // units to database length, and a null one leaves that side as it is.
                if (options.CropLeft != null)
                {
                    dview.CropLeft = Length_Unit_To_Db(options.CropLeft.Value);
                }
                if (options.CropRight != null)
                {
                    dview.CropRight = Length_Unit_To_Db(options.CropRight.Value);
                }
                if (options.CropTop != null)
                {
                    dview.CropTop = Length_Unit_To_Db(options.CropTop.Value);
                }
                if (options.CropBottom != null)
                {
                    dview.CropBottom = Length_Unit_To_Db(options.CropBottom.Value);
                }

                if (options.Scale != null)
                {
                    // The factor is assigned as given, with no unit conversion and no snapping to
                    // a common scale.
                    dview.ScaleFactor = options.Scale.Value;
                }

                // Auto-scaling first refreshes the cached origin and range of the target view. It
                // then snapshots every view on the same sheet, including the target, and passes
                // the list to ViewUpdate in AutoScale mode.
                if (options.Autoscale)
                {
                    List<CachedDrawingView> OriginalDrawingViews = new List<CachedDrawingView>();
                    cv.UpdateViewOrigin();
                    cv.UpdateViewRange();
                    foreach (SolidEdge.Draft.Interop.DrawingView ev in sheet.DrawingViews)
                    {
                        OriginalDrawingViews.Add(new CachedDrawingView(ev));
                    }
                    var uoption = DraftUpdateOptions.Default;
                    uoption.ViewMode = DraftUpdateOptions.E_ViewMode.AutoScale;
                    if (!ViewUpdate(sheet, OriginalDrawingViews, cv, uoption, out outError))
                        return false;

                    // just move the view to center
                    foreach (CachedDrawingView ocv in OriginalDrawingViews)
                    {
                        // Each cached view is passed as its own reference, which recenters it on
                        // its own stored geometry.
                        ocv.CenterView(ocv);
                    }
                }

                // Alerts are switched off only around the tracker clears and the command started
                // between them; they are switched back on before the property and dimension
                // refresh calls.
                seApp.DisplayAlerts = false;
                dftDoc.ClearAllDimensionTrackerEntries();
                StartCommand(seApp, 57083);
                dftDoc.ClearAllDimensionTrackerEntries();
                seApp.DisplayAlerts = true;
                // The three refresh calls run last, after all geometry changes, so property text
                // and retrieved dimensions match the final view state.
                dftDoc.UpdatePropertyTextCacheAndDisplay();
                dftDoc.UpdatePropertyTextDisplay();
                dftDoc.UpdateRetrievedDimensionsAndAnnotations();
                // ---- Draft View ---------------------------^
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {
                // Puts back the DelayCompute value captured at entry, which was forced to false
                // while the view was edited.
                seApp.DelayCompute = DelayCompute;
            }
            return true;
        }

        /// <summary>
        /// Splits viewName at the first '/' into a name part and a description part; without a
        /// slash, both parts equal the whole string. For example, "Front/Detail A" matches a view
        /// whose indexer value equals "Front" or whose Description equals "Detail A". Sheets of the
        /// working section are walked in order, and for each view the name is tested before the
        /// description, so the first view that passes either test wins. Background sheets are not
        /// searched, a null viewName throws at Contains, and null is returned when nothing matches.
        /// </summary>
        private static CachedDrawingView FindView(SolidEdge.Draft.Interop.DraftDocument dftDoc, string viewName)
        {
            string viewName_1st = viewName;
            string viewName_2nd = viewName;
            if (viewName.Contains("/"))
            {
                viewName_1st = viewName.Substring(0, viewName.IndexOf("/"));
                viewName_2nd = viewName.Substring(viewName.IndexOf("/") + 1);
            }
            foreach (SolidEdge.Draft.Interop.Sheet sheet in dftDoc.Sections.WorkingSection.Sheets)
            {
                foreach (SolidEdge.Draft.Interop.DrawingView dview in sheet.DrawingViews)
                {
                    if (VBNetUtility.IsSameString(dview[Type.Missing], viewName_1st))
                    {
                        return new CachedDrawingView(dview);
                    }
                    if (VBNetUtility.IsSameString(dview.Description, viewName_2nd))
                    {
                        return new CachedDrawingView(dview);
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Both overloads round to 6 decimals with Math.Round's default midpoint-to-even rule.
        /// </summary>
        public static void Round(ref double d)
        {
            d = Math.Round(d, 6);
        }
        public static double Round(double d)
        {
            return Math.Round(d, 6);
        }

        //------------------------------------------------------------------
        public static bool ViewUpdate(SolidEdge.Draft.Interop.Sheet sheet, List<CachedDrawingView> OriginalDrawingViews, CachedDrawingView cview, DraftUpdateOptions options, out string outError)
        {

            // Updates a view and, in AutoScale mode, steps its scale until it fits the sheet. In
            // the shown code every exit returns true and outError stays empty.
            outError = "";
            sheet.Application.DoIdle();

            // REQUIRED for DEBUGGING. By default, when DebuggerAttached, Update & UserInt. are disabled
            if (System.Diagnostics.Debugger.IsAttached)
            {
                SolidEdgeUtil.EnableUpdate(sheet.Application);
                SolidEdgeUtil.EnableUserInteraction(sheet.Application);
            }

            SolidEdge.Draft.Interop.DrawingView dview = cview.view;
            // The area is taken from the cached view before any ForceUpdate, so it describes the
            // geometry prior to regeneration.
            double areaOrig = cview.ViewArea();

            if (!dview.IsUpToDate)
                dview.ForceUpdate();

            var CachedDView = new CachedDrawingView(dview);
            // always impose center. because when extend width, the ref pt. will move to LL corner by default
            CachedDView.CenterView(cview);
            double areaNew = CachedDView.ViewArea();
            // The change is relative to the old area: 100 before and 80 after gives 20, which is
            // under 30, so the method returns early unless the view now overflows the sheet. An
            // old area of 0 yields Infinity, or NaN when the new area is 0 too; both fail the < 30
            // test, so the update continues.
            double percentageArea = Math.Abs((areaOrig - areaNew) * 100 / areaOrig);


            // skip range update if area same. but this is not correct, because the viewrange is cached
            if (percentageArea < 30 & !CachedDView.IsOverflowSheetRange)
            {
                return true;
            }

            // --- Range Update --- X
            if (options.ViewMode == DraftUpdateOptions.E_ViewMode.AutoScale)
            {
                // limit to 10 iterations
                int loopCounter = 10;
                // The counter of 10 is shared by the enlarge loop, the reduce loop and the
                // linked-view loop together. If enlarging uses 7 steps, at most 3 remain for all
                // later reductions.
                if (CachedDView.IsOutsideSheet) return true; // safe guard for inifinite oscillation.
                // scale to the biggest view. // scale only match scale factor
                if (cview.LinkedView)
                {
                }
                else
                {
                    //800// Scale to fit// extend width
                    while (!(CachedDView.IsOverflowSheetRange) && loopCounter > 0)
                    {
                        // Only a view that is not linked is enlarged, one step at a time, until it
                        // first overflows the sheet range. The reduce loop below then shrinks it
                        // until it fits again.
                        loopCounter -= 1;
                        CachedDView.EnlargeScale(OriginalDrawingViews);
                    }
                }
                // Enlarge or Reduce to best fit
                while (CachedDView.IsOverflowSheetRange && loopCounter > 0)
                {
                    loopCounter -= 1;
                    CachedDView.ReduceScale(OriginalDrawingViews);
                }
                // rescale linked views to make them stay within range in the first check!!
                foreach (CachedDrawingView iCView in OriginalDrawingViews)
                {
                    // Only linked views from the snapshot are handled here; each is recentered on
                    // itself and reduced with no view list.
                    if (!iCView.LinkedView)
                        continue; // next
                    iCView.CenterView(iCView);
                    while (iCView.IsOverflowSheetRange && loopCounter > 0)
                    {
                        loopCounter -= 1;
                        iCView.ReduceScale(null);
                    }
                }
            }

            return true;
        }

        public static void ShowRect(SolidEdge.Draft.Interop.Sheet sheet, Rect rect)
        {
            // Five x,y pairs flattened into one array: the four corners plus the first corner
            // again, so the drawn line string is closed.
            Array points = new double[] {
                rect.X, rect.Y,
                rect.X + rect.Width, rect.Y,
                rect.X + rect.Width, rect.Y + rect.Height,
                rect.X, rect.Y + rect.Height,
                rect.X, rect.Y
            };
            sheet.LineStrings2d.AddByPoints(5, ref points);
        }

        public static void ShowPoint(SolidEdge.Draft.Interop.Sheet sheet, Point pt)
        {
            // Draws a small circle of radius 0.002 sheet units at the point as a visual marker;
            // the overload below does the same from raw coordinates.
            sheet.Circles2d.AddByCenterRadius(pt.X, pt.Y, 0.002);
        }
        public static void ShowPoint(SolidEdge.Draft.Interop.Sheet sheet, double OrigX, double OrigY)
        {
            sheet.Circles2d.AddByCenterRadius(OrigX, OrigY, 0.002);
        }
        //------------------------------------------------------------------
        public static bool LayerUpdate(SolidEdge.Draft.Interop.Sheet sheet, string layers, DraftUpdateOptions options, out string outError)
        {
            // Parses a list separated by ',' or ';', such as "+Dims;-Hidden", then shows the first
            // layer everywhere and hides the second everywhere. Empty entries are dropped, so an
            // empty string changes nothing and returns true. Processing stops at the first bad or
            // unknown entry, and layers handled before it stay changed.
            outError = "";

            bool found = true;
            var lyrspecs = layers.Split(",;".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
            foreach (string specitem in lyrspecs)
            {
                found = false;
                bool state;
                // The first character must be '+' or '-'; an entry with a leading space, such as "
                // +Dims", is rejected because only empty entries are removed by Split.
                switch (specitem[0])
                {
                    case '+':
                        state = true;
                        break;
                    case '-':
                        state = false;
                        break;
                    default:
                        outError = "Layer spec must be in the format '[+/-]<LayerName>,[+/-]....' First character must be +/- to Enable/Disable layer";
                        return false;
                }
                string lyrname = specitem.Substring(1).Trim();
                foreach (SolidEdge.Framework.Interop.Layer lyr in sheet.Layers)
                {
                    // string.Compare is case-sensitive here, so the layer name must match exactly
                    // in case after trimming; the first match is used.
                    if (string.Compare(lyr.Name, lyrname) == 0)
                    {
                        found = true;
                        if (state)
                        {
                            lyr.ShowEverywhere();
                        }
                        else
                        {
                            lyr.HideEverywhere();
                        }
                        break;
                    }
                }
                if (!found)
                {
                    outError = "Layer name not found: " + lyrname;
                    return false;
                }
            }
            return true;
        }
        //------------------------------------------------------------------
        public static bool SwitchBackground(SolidEdge.Draft.Interop.Sheet sheet, string background, DraftUpdateOptions options, out string outError)
        {
            outError = "";
            // The sheet's Parent is cast to a draft document so that its background section can be
            // searched for the named sheet.
            SolidEdge.Draft.Interop.DraftDocument dftDoc = (SolidEdge.Draft.Interop.DraftDocument)sheet.Parent;

            foreach (SolidEdge.Draft.Interop.Sheet dftSheet in dftDoc.Sections.BackgroundSection.Sheets)
            {
                // The first background sheet whose name matches is applied; it is also made
                // visible, and its size option is copied to the working sheet.
                if (SafeUtil.IsSameString(dftSheet.Name, background))
                {
                    sheet.Background = dftSheet;
                    sheet.BackgroundVisible = true;
                    sheet.SheetSetup.SheetSizeOption = dftSheet.SheetSetup.SheetSizeOption;
                    // Width and height are copied only for a custom size, since any other option
                    // already fixes the paper dimensions.
                    if (dftSheet.SheetSetup.SheetSizeOption == SolidEdge.Draft.Interop.PaperSizeConstants.igCustomSheetSize)
                    {
                        sheet.SheetSetup.SheetWidth = dftSheet.SheetSetup.SheetWidth;
                        sheet.SheetSetup.SheetHeight = dftSheet.SheetSetup.SheetHeight;
                    }
                    return true;
                }
            }

            outError = "Background Sheet not found: " + background;
            return false;
        }

        /// <summary>
        /// Each "a:b" entry of Const.Def_CommonScales is parsed into the ratio a/b, and the entry
        /// closest in logarithmic distance is returned, so closeness is measured by ratio rather
        /// than difference. For example, for 0.3 with candidates 1:2 and 1:5, the distances are |ln
        /// 0.3 − ln 0.5| ≈ 0.511 and |ln 0.3 − ln 0.2| ≈ 0.405, so 0.2 is chosen.
        /// </summary>
        private static double QuantizeScaleFactor(double scalefactor)
        {

            var ScaleFactors = new List<double>(Const.Def_CommonScales.Length);

            ListUtil.ToList(Const.Def_CommonScales).ForEach(sf =>
            {
                // An entry without a ':' or with non-integer parts throws from the index or from
                // int.Parse.
                int f1 = int.Parse(sf.Split(":".ToCharArray())[0]);
                int f2 = int.Parse(sf.Split(":".ToCharArray())[1]);
                double ff = (double)f1 / (double)f2;
                ScaleFactors.Add(ff);
            });

            double bestScaleFactor = 1;
            // The start value 1000 lets any finite distance replace the default of 1. An input of
            // 0 or less gives an infinite or NaN distance that never compares smaller, so 1 is
            // returned.
            double currDistance = 1000;

            ScaleFactors.ForEach(sf =>
            {
                var d = Math.Abs(Math.Log(scalefactor) - Math.Log(sf));
                // Strict less-than keeps the earlier entry when two candidates are equally close.
                if (d < currDistance)
                {
                    bestScaleFactor = sf; currDistance = d;
                }
            });

            return bestScaleFactor;
        }

        //------------------------------------------------------------------
        /// <summary>
        /// Draft is created based on template->populated.
        /// If outdraft is empty, the draft sheet is created but NOT SAVED
        /// </summary>
        public static bool CreateQuickSheet(SolidEdge.Framework.Interop.Application seApp, string template, string modelFile,
                                            string dftFile, QuickSheetOptions options, out string outError)
        {
            // Resolves the template, creates a new draft from it, populates its Quicksheet views
            // from modelFile, and updates the views, auto-scaling them when AutoscaleViews is set.
            // It then optionally retrieves and arranges dimensions and saves to dftFile when one
            // is given.
            outError = "";
            string resolvedTemplateFile = string.Empty;
            SolidEdgeDocument fromDoc = null;
            SolidEdge.Draft.Interop.DraftDocument intoDoc = null;
            try
            {
                fromDoc = (SolidEdgeDocument)seApp.ActiveDocument;

                // A path that exists is used directly. Otherwise the name is first resolved as a
                // Quicksheet template and then by document scope, and the method fails only if
                // both come back empty.
                if (!System.IO.File.Exists(template))
                {
                    // 20180928
                    if (string.IsNullOrEmpty(resolvedTemplateFile))
                    {
                        resolvedTemplateFile = SolidEdgeUtil.ResolveAsQuickSheetTemplate(seApp, template);
                    }
                    // 20180531
                    if (string.IsNullOrEmpty(resolvedTemplateFile))
                    {
                        resolvedTemplateFile = SolidEdgeUtil.ResolveAsDocumentScope(seApp, template);
                    }
                    if (string.IsNullOrEmpty(resolvedTemplateFile))
                    {
                        outError = "Cannot resolve template file: " + template;
                        return false;
                    }
                }
                else
                {
                    resolvedTemplateFile = template;
                }

                // hack to deal with security: Quicksheet maintains hard link to model
                string targetFileExt = null;
                if (!string.IsNullOrEmpty(dftFile))
                {
                    targetFileExt = PathUtil.GetFileExt(dftFile, true);
                    // "dft" is accepted, an empty extension gets ".dft" appended (for example
                    // "out\part" becomes "out\part.dft"), and any other extension fails before a
                    // document is created.
                    switch (targetFileExt)
                    {
                        case "dft":
                            break;
                        case "":
                            dftFile = dftFile + ".dft";
                            break;
                        default:
                            outError = "Target draft file extension invalid: " + targetFileExt;
                            return false;
                    }
                }

                string progId = "SolidEdge.DraftDocument";
                Documents eDocs = seApp.Documents;
                // Documents.Add with the draft ProgID opens a new document based on the resolved
                // template.
                SolidEdgeDocument eDoc = (SolidEdgeDocument)(eDocs.Add(progId, resolvedTemplateFile));
                intoDoc = SolidEdgeUtil.AsDraftDocument(eDoc);

                if (intoDoc == null)  //20180531
                {
                    outError = "Cannot create quicksheet draft document from template.";
                    return false;
                }
                // A template with no Quicksheet templates cannot be populated from the model, so
                // it is rejected here.
                if (intoDoc.QuicksheetTemplateCount == 0)
                {
                    outError = "The draft template specified is not a Quicksheet draft.";
                    return false;
                }
                intoDoc.PopulateQuicksheetTemplate(modelFile);

                var uoption = DraftUpdateOptions.Default;
                uoption.ViewMode = options.AutoscaleViews ? DraftUpdateOptions.E_ViewMode.AutoScale : DraftUpdateOptions.E_ViewMode.Default;

                // ---- Draft View ---------------------------v
                if (!DraftUpdateByDoc(seApp, intoDoc, uoption, out outError))
                    return false;
                // ---- Draft View ---------------------------^
                if (options.RetrieveDims)
                {
                    // Dimensions are retrieved on every view of every working sheet.
                    // RetrieveDimOnUpdate is then set so that later view updates retrieve them
                    // again.
                    foreach (SolidEdge.Draft.Interop.Sheet intoDocSheet in intoDoc.Sections.WorkingSection.Sheets)
                    {
                        foreach (SolidEdge.Draft.Interop.DrawingView iview in intoDocSheet.DrawingViews)
                        {
                            iview.RetrieveDimensions(true, null, true, true, true, true, true,
                                            false, false, false, false, true, false);

                            iview.RetrieveDimOnUpdate = true;

                            if (options.ArrangeDims)
                            {
                                // Annotations and dimensions connected to the view are added to
                                // the select set, which ArrangeDimensionsInSelectSet then arranges
                                // on the sheet.
                                iview.AddConnectedAnnotationsToSelectSet();
                                iview.AddConnectedDimensionsToSelectSet();
                                intoDocSheet.ArrangeDimensionsInSelectSet(1.0, false);
                            }
                        }
                    }
                }
                // SAVE to PARENT
                if (!string.IsNullOrEmpty(dftFile))
                {
                    try
                    {
                        // Any open document with the target name is closed without saving and any
                        // existing file is deleted, waiting for idle between steps. Failures in
                        // this cleanup are swallowed, so SaveAs below still runs, and if it
                        // throws, the outer catch returns false.
                        CloseFileByName(seApp, dftFile, false);
                        SolidEdgeUtil.WaitForIdle(seApp);
                        if (System.IO.File.Exists(dftFile))
                        {
                            System.IO.File.Delete(dftFile);
                        }
                        SolidEdgeUtil.WaitForIdle(seApp);
                    }
                    catch { }

                    intoDoc.SaveAs(dftFile);
                }
                return true;
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {
                // Unlike the strategy-based methods, this one always switches back to the document
                // that was active on entry.
                if (fromDoc != null)
                    SwitchToDoc(fromDoc);
                if (intoDoc != null)
                    Marshal.ReleaseComObject(intoDoc);
            }
        }

        //------------------------------------------------------------------
        public static bool SetConfigMembers(SolidEdge.Assembly.Interop.AssemblyDocument asm, string cfgMember, SetConfigMembersOptions options)
        {

            // Returns false at once for a missing assembly or an empty configuration name.
            if (asm == null) return false;
            if (string.IsNullOrEmpty(cfgMember)) return false;

            var cfgs = asm.Configurations;
            // 1. set to a member configuration
            if (!options.IndividualSwitch)
            {
                // The first configuration whose name matches is updated, applied and shown. If
                // none matches and CreateOrSave is set, a configuration with that name is added
                // and applied; otherwise false is returned.
                foreach (SolidEdge.Assembly.Interop.Configuration cfg in cfgs)
                {
                    if (VBNetUtility.IsSameString(cfg.Name, cfgMember))
                    {
                        cfg.Update();
                        cfg.Apply();
                        ScreenUpdate(asm);
                        return true;
                    }
                }
                if (options.CreateOrSave)
                {
                    ScreenUpdate(asm);
                    var newcfg = cfgs.Add(cfgMember);
                    newcfg.Apply();
                    return true;
                }
            }
            else
            {
                // AND for list
                // get members list
                // show desired members
                // use current setting as default
                List<string> ConfiguredNames = new List<string>();
                List<string> VisblOcc = new List<string>();
                List<string> HidOcc = new List<string>();
                // Occurrence visibility is recorded before any configuration is applied, so that
                // it can be merged with the configuration result afterwards.
                var occs = SolidEdgeUtil.GetOccurrences(asm);
                foreach (SolidEdge.Assembly.Interop.Occurrence io in occs)
                {
                    var occName = io.Name;
                    if (io.Visible)
                        VisblOcc.Add(occName);
                    else
                        HidOcc.Add(occName);
                }

                int i = 0; bool matched = false;
                foreach (SolidEdge.Assembly.Interop.Configuration cfg in cfgs)
                {
                    var thiscfgname = cfg.Name;
                    // Every configuration whose name passes IsSameStringAutoLike is applied, not
                    // just the first one. Their component lists are merged into ConfiguredNames
                    // without duplicates.
                    if (VBNetUtility.IsSameStringAutoLike(cfg.Name, cfgMember))
                    {
                        cfg.Apply(true);
                        System.Array compList2 = Array.CreateInstance(typeof(string), 0);
                        cfgs.GetConfigComponentList(thiscfgname, ref compList2);
                        foreach (string o in compList2)
                        {
                            if (ConfiguredNames.Contains(o)) continue; //10.30 multiple config
                            ConfiguredNames.Add(o);
                        }
                        matched = true;
                    }
                    i++;
                }

                // Example with A and B visible beforehand and a matched configuration listing B
                // and C. With SwitchValue, A and B end up visible and C keeps whatever state the
                // Apply calls left. Without it, A is visible while B and C are hidden. Name
                // lookups use List.Contains, which is case-sensitive.
                if(options.SwitchValue)
                {
                    // sync visi: previously visible occurrences are made visible again. Else do nothing
                    foreach (SolidEdge.Assembly.Interop.Occurrence o in occs)
                    {
                        var occName = o.Name;
                        if (VisblOcc.Contains(occName)) o.Visible = true;
                    }

                }
                else
                {
                    // sync visi: visible only if previously visible and not present in configured names.
                    foreach (SolidEdge.Assembly.Interop.Occurrence o in occs)
                    {
                        var occName = o.Name;
                        bool status = false;
                        if (VisblOcc.Contains(occName)) status = true;
                        if (ConfiguredNames.Contains(occName)) status = false;
                        o.Visible = status;
                    }
                }
                ScreenUpdate(asm);


                // In individual mode the result reports whether any configuration matched, even
                // though occurrence visibility was rewritten in either case.
                return matched;
            }
            return false;
        }

        /// <summary>
        /// Ensures an alternate-position member named altname exists, then copies the assembly's
        /// current driving variable values into it. Returns true only if at least one variable was
        /// written. ArgumentExceptions raised below propagate to the caller.
        /// </summary>
        public static bool AddAlternateAssembly(SolidEdge.Assembly.Interop.AssemblyDocument asm, string altname)
        {
            if (asm == null) return false;
            if (string.IsNullOrEmpty(altname)) return false;

            SolidEdge.Assembly.Interop.AssemblyFamilyMembers familyMembers = null;
            SolidEdge.Assembly.Interop.AssemblyFamilyMember entity = null;

            //NOTE families on lw drawings are screwed up. They seem to be on par with config.
            bool IsFileAlternatePosition = asm.IsFileAlternatePositionByDocument;
            bool IsFileFamily = asm.IsFileFamilyByDocument;

            try
            {
                // A failure to read AssemblyFamilyMembers is treated as no family table, which
                // leads to creating one below.
                familyMembers = asm.AssemblyFamilyMembers;
            }
            catch { }
            if (familyMembers == null)
            {
                // create a new member:
                // the first call to learn assembly file is convert to alternate assembly. Must be saved!!
                try
                {
                    // With no family table yet, the assembly is converted with a "Default" member
                    // and altname. Any failure is rethrown as an ArgumentException that requires
                    // the file to be saved first.
                    asm.CreateFamilyFile("Default", altname, true);
                }
                catch
                { throw new ArgumentException("Assembly file must be saved before converting to an alternate assembly"); }
                familyMembers = asm.AssemblyFamilyMembers;
                entity = familyMembers.Item(altname);
            }
            else
            {
                // An existing family table is accepted only if it is of the alternate-position
                // type; altname is looked up there and created when the lookup fails or returns
                // null.
                if (familyMembers.AlternateAssemblyType != SolidEdge.Assembly.Interop.AlternateAssemblyTypeConstants.seAlternateAssemblyType_AlternatePosition)
                {
                    throw new ArgumentException("This assembly family is not of alternate position type");
                }
                // get fmaily member
                try
                {
                    entity = familyMembers.Item(altname);
                }
                catch { }

                if (entity == null)
                    entity = familyMembers.NewMember(altname);
            }

            if (entity == null) return false;

            {
                familyMembers.GlobalEditMode = false;

                // identify the top level items.
                var sveDrivingVars = SolidEdgeUtil.GetVariables(asm, SolidEdgeUtil.E_VarSelectorType.DrivingOnly);

                int varsCount = familyMembers.VariableCount;

                bool anyvalueUpdated = false;

                // The table gets the driving variables only when it has none yet; an existing
                // variable list is kept as it is.
                if (varsCount == 0)
                {
                    sveDrivingVars.ForEach(v =>
                        {
                            // value becomes immutable in in altpos table. either a integer or a text.
                            object o = SolidEdgeUtil.GetVarOrDimObject(asm, v);
                            familyMembers.AddVariable(o);
                        });
                }

                varsCount = familyMembers.VariableCount;
                for (int i = 0; i < varsCount; i++)
                {
                    object thisFMVar = familyMembers[i];
                    string Name = SolidEdgeUtil.GetProperty_LateBinding(thisFMVar, "Name", string.Empty);
                    string SystemName = SolidEdgeUtil.GetProperty_LateBinding(thisFMVar, "SystemName", string.Empty);
                    // A table variable is matched to a driving variable when either its Name or
                    // its SystemName is equal. The first such driving variable supplies the value
                    // for this member.
                    var matcher = sveDrivingVars.FirstOrDefault(v => v.Name == Name || v.SystemName == SystemName);
                    if (matcher != null)
                    {
                        entity.SetVariableValue(thisFMVar, matcher.UValue);
                        anyvalueUpdated = true;
                    }
                }
                return anyvalueUpdated;
            }
        }
    }

}
