/*
 * Saves, exports and renames Solid Edge documents and assembly occurrences on behalf of business
 * rules. SaveAsByFile starts from a file path, opening the document if needed, while SaveAs starts
 * from a base64 key and name that resolve to a document or an occurrence. Both then take one of
 * three routes: Pack&Go for assemblies, a plain Save when the target is the document's own path,
 * or SaveDocAs for everything else. SaveDocAs either writes a native copy, after which
 * RenameAndRelinkDraftFiles and ReplaceLink copy and repoint the matching draft, or exports to
 * another format, using SaveFlatPattern for sheet metal DXF. Application-wide settings such as
 * DelayCompute, DisplayAlerts, the AutoCAD config file, the active document and the event lock are
 * changed along the way and put back in finally blocks.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;

using GardeFen.BaseAddIn;

using SolidEdge.Framework.Interop;
using SolidEdge.Constant.Interop;
using SolidEdge.Assembly.Interop;
using SolidEdge.Draft.Interop;
using Part = SolidEdge.Part.Interop;
using SE_RevMgr = SolidEdge.RevisionManager.Interop;
using System.Runtime.InteropServices;
using System.Reflection;


namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// This class provides SolidEdge SaveAs and other relevant commands with file utility functions.
    /// Written for DesignConfig Addin.
    /// </summary>
    partial class SolidEdgeActions
    {
        /// <summary>
        /// Function that saves file to target directory - only used in BizRules.
        /// </summary>
        /// <param name="context">SolidEdgeContext as input.</param>
        /// <param name="sourcefile">source file name.</param>
        /// <param name="newFileName">target full path new file name.</param>
        /// <param name="options">SaveAsOptions</param>
        /// <param name="outWarnings">out string &amp; warnings.</param>
        /// <param name="outError">out string & error.</param>
        /// <returns>true if success.</returns>
        public static bool SaveAsByFile(SolidEdgeUtil.SolidEdgeContext context, string sourcefile, string newFileName, SolidEdgeActions.SaveAsOptions options, out string outWarnings, out string outError)
        {
            // Resolves the source by file path and routes it to Pack&Go, an in-place Save or
            // SaveDocAs; both out strings start empty so every early return leaves defined values
            // for the caller to test.
            outError = "";
            outWarnings = "";
            bool overallResult = false;
            SolidEdgeDocument srcDoc = null;
            bool srcDocLoaded = false;
            // DelayCompute is saved here and forced off for the whole operation; the finally block
            // restores the caller's value on every exit path, including the early returns and
            // thrown exceptions.
            bool savedDelayCompute = context.seApp.DelayCompute;
            context.seApp.DelayCompute = false;
            try{
                // A null or empty target is rejected before any file system or document work is
                // done.
                if (string.IsNullOrEmpty(newFileName)) {
                    outError = "SaveAs: " + GardeFen.Managers.LanguageManager.LNG("actions_missing_filename", "Missing file name.");
                    return false;
                }
                // For "C:\out\a.par", GetDirectoryName gives "C:\out" and GetFileName gives
                // "a.par"; the Pack&Go call needs the two parts separately.
                string targetDir = Path.GetDirectoryName(newFileName);
                string newName = Path.GetFileName(newFileName);
                // CreateDirectory also creates missing parent folders; if newFileName has no
                // folder part, targetDir is empty and CreateDirectory throws, which the catch
                // below turns into outError.
                if (!Directory.Exists(targetDir)) {
                    Directory.CreateDirectory(targetDir);
                }
                // srcDocLoaded reports whether this call opened the document; only in that case
                // does the finally block close it, so documents the user already had open stay
                // open.
                srcDoc = SolidEdgeUtil.GetDocumentFromFile(context.seApp, sourcefile, SolidEdgeUtil.OpenModeEnum.LoadVisibleIfMissing, out srcDocLoaded);
                if (srcDoc == null) {
                    outError = "SaveAs: " + ActionStrings.Unknown_Filesrc;
                    return false;
                }
                // DoIdle lets the application finish pending work before events are locked and the
                // save begins.
                context.seApp.DoIdle();
                context.seApp.ScreenUpdating = true;
                // Events stay locked until the finally block, which calls LockEvents(false) on
                // every path, the Pack&Go returns included.
                context.LockEvents(true);
                // option - Pack & Go for assemblies
                if (options.PackAndGo)
                {
                    // Pack&Go is allowed only for assembly documents and only to a path different
                    // from the open assembly's own file.
                    if (!SolidEdgeUtil.IsAssemblyDocument(srcDoc)) {
                        outError = "Only assembly documents can be saved using Pack&Go.";
                        return false;
                    }
                    if (PathUtil.IsSameFileFullPath(srcDoc.FullName, newFileName)) {
                        outError = GardeFen.Managers.LanguageManager.LNG("formPackAndGo_export_samefile", "Cannot Pack&Go on the same assembly filename.");
                        return false;
                    }
                    // The result of AssemblySaveAs is not used; success is judged only by whether
                    // the target file exists afterwards.
                    SolidEdgeUtil.AssemblySaveAs(SolidEdgeUtil.AsAssemblyDocument(srcDoc), targetDir, newName, true);
                    if (!File.Exists(newFileName)) {
                        outError = "Pack&Go: " + GardeFen.Managers.LanguageManager.LNG("formPackAndGo_export_fail", "Assembly export to target folder failed!");
                        return false;
                    }
                    return true;
                }
                // check if it's a simple "Save" - same filename that is open
                if (PathUtil.IsSameFileFullPath(srcDoc.FullName, newFileName)) {
                    srcDoc.Save();
                    overallResult = true;
                } else {
                    // target is a different file from source, save as and sync part numbers
                    //-----------------------------
                    overallResult = SaveDocAs(srcDoc, newFileName, options.SaveAsCopy, options.RenameDraftFiles, options.SuppressWarnings, options.AllowExportFormats, options.SyncPartNum, options.seACadIniPath, out outWarnings, out outError);
                    //-----------------------------
                }
                // DoIdle and Thread.Yield run only after a successful Save or SaveDocAs call,
                // before the finally block releases events.
                context.seApp.DoIdle();
                context.seApp.ScreenUpdating = true;
                Thread.Yield();
            } catch (Exception exc) {
                // Any exception from the file system or the COM calls becomes outError and a false
                // result; the finally block still runs.
                outError = exc.Message;
                return false;
            } finally {
                // Closes without saving, since the first argument is false, and only a document
                // that this method opened itself.
                if (srcDocLoaded && srcDoc != null) {
                    srcDoc.Close(false, Type.Missing, Type.Missing);
                }
                context.LockEvents(false);
                context.seApp.DelayCompute = savedDelayCompute;
            }
            // overallResult is true only when Save ran or SaveDocAs reported success.
            return overallResult;
        }

        /// <summary>
        /// SaveAs variation with key & name.
        /// </summary>
        /// <param name="context">SolidEdgeContext as input.</param>
        /// <param name="refKey">as key to target.</param>
        /// <param name="refName">as name to target.</param>
        /// <param name="newFileName">target full path new file name.</param>
        /// <param name="options">SaveAsOptions</param>
        /// <param name="outWarnings">out string &amp; warnings.</param>
        /// <param name="outError">out string & error.</param>
        /// <returns>true if success.</returns>
        public static bool SaveAs(SolidEdgeUtil.SolidEdgeContext context, string refKey, string refName, string newFileName, SolidEdgeActions.SaveAsOptions options, out string outWarnings, out string outError)
        {
            // Resolves the source from a key and name, which can yield an occurrence or a main
            // document, and updates it if dirty; it then takes the same Pack&Go, Save or SaveDocAs
            // routes as SaveAsByFile but never opens or closes documents itself.
            outError = "";
            outWarnings = "";
            bool overallResult = false;
            SolidEdgeDocument srcDoc = null;
            Occurrence refOccr = null;
            object mainDocOrOccurrence = null;
            bool savedDelayCompute = context.seApp.DelayCompute;
            context.seApp.DelayCompute = false;
            try{
                if (string.IsNullOrEmpty(newFileName)) {
                    outError = "SaveAs: " + GardeFen.Managers.LanguageManager.LNG("actions_missing_filename", "Missing file name.");
                    return false;
                }
                string targetDir = Path.GetDirectoryName(newFileName);
                string newName = Path.GetFileName(newFileName);
                if (!Directory.Exists(targetDir)) {
                    Directory.CreateDirectory(targetDir);
                }
                // support for items defined in the task tree - prop based rules, iterators
                mainDocOrOccurrence = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(context, refKey, refName);
                // Null means the key and name pair did not resolve to any object in the current
                // context.
                if (mainDocOrOccurrence == null) {
                    outError = "SaveAs: " + ActionStrings.Unknown_Refkey;
                    return false;
                }
                //  model links, drawing views, nx cutting tool
                refOccr = mainDocOrOccurrence as Occurrence;
                // For an occurrence, the document it references is what gets saved, so the
                // occurrence's own file is written and not the containing assembly.
                if (refOccr != null) {
                    srcDoc = (SolidEdgeDocument)refOccr.OccurrenceDocument;
                // doc type argument
                } else {
                    // Any object that is neither an Occurrence nor a SolidEdgeDocument leaves
                    // srcDoc null and ends in the Unknown_Refkey error below.
                    SolidEdgeDocument mainDoc = mainDocOrOccurrence as SolidEdgeDocument;
                    if (mainDoc != null) {
                        srcDoc = mainDoc;
                    }
                }
                if (srcDoc == null) {
                    outError = "SaveAs: " + ActionStrings.Unknown_Refkey;
                    return false;
                }
                // always update if document is modified
                if (srcDoc.Dirty) {
                    // A dirty document gets update-on-save set and its model updated first; if
                    // UpdateModel fails, its error text is returned before events are locked.
                    SetUpdateOnFileSave(srcDoc);
                    if (!UpdateModel(srcDoc, out outError)) return false;
                }
                if (refOccr != null) {
                    try {
                        // Failures from MakeWritable are ignored, so the save is still attempted;
                        // a real write failure then reaches the outer catch.
                        refOccr.MakeWritable();
                    } catch { /* ignore */ }
                }
                // Unlike SaveAsByFile, events are locked only after the reference is resolved and
                // the model is updated.
                context.LockEvents(true);
                // option - Pack & Go for assemblies
                if (options.PackAndGo) {
                    if (!SolidEdgeUtil.IsAssemblyDocument(srcDoc)) {
                        outError = "Only assembly documents can be saved using Pack&Go.";
                        return false;
                    }
                    if (PathUtil.IsSameFileFullPath(srcDoc.FullName, newFileName)) {
                        outError = GardeFen.Managers.LanguageManager.LNG("formPackAndGo_export_samefile", "Cannot Pack&Go on the same assembly filename.");
                        return false;
                    }
                    SolidEdgeUtil.AssemblySaveAs(SolidEdgeUtil.AsAssemblyDocument(srcDoc), targetDir, newName, true);
                    if (!File.Exists(newFileName)) {
                        outError = "Pack&Go: " + GardeFen.Managers.LanguageManager.LNG("formPackAndGo_export_fail", "Assembly export to target folder failed!");
                        return false;
                    }
                    return true;
                }
                // check if it's a simple "Save" - same filename that is open
                if (string.Compare(srcDoc.FullName, newFileName, StringComparison.InvariantCultureIgnoreCase) == 0) {
                    // sync part number before save
                    if (options.SyncPartNum) {
                        // With SyncPartNum, the properties are set from PathUtil.GetFileBase of
                        // the target before saving; a failure only adds a warning and the save
                        // still happens. The same-path test above is a case-insensitive string
                        // compare, not PathUtil.IsSameFileFullPath.
                        string newPartNumber = PathUtil.GetFileBase(newFileName);
                        if (!SetDocumentProperties(srcDoc, newPartNumber)) {
                            outWarnings += "\n>> Save: Cannot update document properties.";
                        }
                    }
                    srcDoc.Save();
                    overallResult = true;
                } else {
                    // target is a different file from source, save as and sync part numbers
                    //-----------------------------
                    overallResult = SaveDocAs(srcDoc, newFileName, options.SaveAsCopy, options.RenameDraftFiles, options.SuppressWarnings, options.AllowExportFormats, options.SyncPartNum, options.seACadIniPath, out outWarnings, out outError);
                    //-----------------------------
                }
            } catch (Exception exc) {
                outError = exc.Message;
                return false;
            } finally {
                // Restores DelayCompute and unlocks events on every exit, including the Pack&Go
                // returns and caught exceptions.
                context.seApp.DelayCompute = savedDelayCompute;
                context.LockEvents(false);
            }
            return overallResult;
        }

        /// <summary>
        /// This function saves an SolidEdgeDocument document.
        /// </summary>
        /// <param name="doc">SolidEdgeDocument model to save</param>
        /// <param name="newFileName">target file name</param>
        /// <returns>true if save succeeded.</returns>
        static bool SaveDocAs(SolidEdgeDocument doc, string newFileName, bool SaveAsCopy, bool RenameDraftFiles, bool SuppressWarnings, bool AllowExportFormats, bool SyncPartNum, string seAcadIniPath, out string warnings, out string errors)
        {
            // Writes doc to newFileName natively when both extensions match, or as an export
            // chosen by the target extension; each application setting it changes (DisplayAlerts,
            // AutoCAD config file, active document) is recorded in these locals and restored only
            // when it was changed.
            Application appSE = null;
            // Nullable so the finally block can tell a value that was never changed (null) from a
            // saved false.
            bool? oldConfDisplayAlerts = null;
            SolidEdgeDocument userDoc = null;
            // Stays empty unless the AutoCAD config file is swapped; empty tells the finally block
            // there is nothing to restore.
            string srcAutoCadConfigFile = "";
            warnings = "";
            errors = "";
            try {
                if (doc == null) return false;
                string docFile = doc.FullName;
                //should be same file name, but we still save as diff file
                if (string.Compare(docFile, newFileName, true) == 0) return true;
                // Both extensions come from PathUtil.GetFileExt with the same flags, and the
                // switch below matches values such as ".pdf" and ".dxf".
                string docEx = PathUtil.GetFileExt(docFile, true, true); //ext of open doc
                string newFileNameEx = PathUtil.GetFileExt(newFileName, true, true); // get extension
                appSE = doc.Application;
                // With SuppressWarnings, DisplayAlerts is turned off so application prompts do not
                // block the save.
                if (SuppressWarnings) {
                    oldConfDisplayAlerts = appSE.DisplayAlerts;
                    appSE.DisplayAlerts = false;
                }
                // An existing target is deleted first; if deletion fails, only a warning is kept
                // and the save is still attempted, and it may then throw into the outer catch.
                if (File.Exists(newFileName)) {
                    try {
                        File.Delete(newFileName);
                    } catch (Exception exc) {
                        warnings = "SaveAs Warning: " + exc.Message;
                    }
                }
                // For part, sheet metal model, weldment document, isogen
                string docSerialNumber, docProjectPartNumber;
                // Matching extensions, such as "a.par" to "b.par", mean a native save; on this
                // route the part number can follow the new name and the associated draft can be
                // relinked.
                if (docEx == newFileNameEx) {
                    string docPartNumberForSaveAsCopy = string.Empty;
                    if (SyncPartNum) {
                        // For SaveAsCopy the current part number is read first, because the open
                        // document stays on its old file after SaveCopyAs and must get its old
                        // number back.
                        if (SaveAsCopy) {
                            GetDocumentProperties(doc, out docPartNumberForSaveAsCopy, out docSerialNumber, out docProjectPartNumber);
                        }
                        string newPartNumber = PathUtil.GetFileBase(newFileName);
                        if (!SetDocumentProperties(doc, newPartNumber)) {
                            warnings += "\n>> SaveAs: Cannot update document properties.";
                        }
                    }
                    if (SaveAsCopy) {
                        // SaveCopyAs writes the new file while the open document stays on docFile;
                        // the SaveAs branch passes true for its last two arguments.
                        doc.SaveCopyAs(newFileName);
                    } else {
                        doc.SaveAs(newFileName, Missing.Value, Missing.Value, Missing.Value,
                                    Missing.Value, Missing.Value, Missing.Value, true, true);
                    }
                    FileUtil.EnsureWritable(newFileName);
                    // After a copy, the open document gets its earlier part number back, so only
                    // the written file keeps the new one; an empty stored number skips this step.
                    if (SyncPartNum & SaveAsCopy && !string.IsNullOrEmpty(docPartNumberForSaveAsCopy)) {
                        SetDocumentProperties(doc, docPartNumberForSaveAsCopy);
                    }
                    // Relinking is given docFile, the path read before saving, because after
                    // SaveAs the document's FullName can be the new file.
                    if (RenameDraftFiles) {
                        // RenameAndRelinkDraftFiles assigns both out strings, so any property
                        // warning collected above is replaced by its results.
                        bool relinkResult = RenameAndRelinkDraftFiles(appSE, docFile, newFileName, true, out warnings, out errors);
                        if (!relinkResult) {
                            // A relink failure never fails the save, because the method still
                            // returns true; the error is appended to warnings only when both
                            // strings are non-empty.
                            if (!string.IsNullOrEmpty(errors) && !string.IsNullOrEmpty(warnings)) {
                                warnings += "\n>> FAIL: " + errors;
                            }
                        }
                    }
                    return true;
                } else if (!AllowExportFormats) {
                    errors = "SaveAs: " + GardeFen.Managers.LanguageManager.LNG("actions_extfmt_disabled", "Extra formats disabled for SaveAs operation");
                    return false;
                } else {
                    // An AutoCAD ini path that exists on disk temporarily replaces the
                    // application's AutoCadConfigFile, and the old value is kept for the finally
                    // block.
                    if (!string.IsNullOrEmpty(seAcadIniPath) && File.Exists(seAcadIniPath)) {
                        srcAutoCadConfigFile = appSE.Documents.AutoCadConfigFile;
                        appSE.Documents.AutoCadConfigFile = seAcadIniPath;
                    }
                    // supported only "dxf" option for SaveAs event with diff file extension
                    // <file_name>.psm.dxf vs <file_name>.dft.dxf
                    // c:\path\mypart.psm.dxf , c:\path\mydrawing.dft.dxf
                    switch(newFileNameEx)
                    {
                        // For the four model types, pdfBlockEnabled is true and is passed as the
                        // third SaveAs argument; for any other type, such as a draft, the global
                        // draft PDF settings are first set to individual sheet sizes and all
                        // sheets.
                        case ".pdf":
                            bool pdfBlockEnabled = false;
                            switch(doc.Type){
                                case DocumentTypeConstants.igPartDocument:
                                case DocumentTypeConstants.igAssemblyDocument:
                                case DocumentTypeConstants.igSheetMetalDocument:
                                case DocumentTypeConstants.igWeldmentDocument:
                                    pdfBlockEnabled = true; break;
                            }
                            if (!pdfBlockEnabled) {
                                appSE.SetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalDraftSaveAsPDFUseIndividualSheetSizes, true);
                                appSE.SetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalDraftSaveAsPDFSheetOptions, DraftSaveAsPDFSheetOptionsConstants.seDraftSaveAsPDFSheetOptionsConstantsAllSheets);
                            }
                            // A draft is first saved directly; if that throws and another document
                            // is active, the draft is activated, the user's document is kept in
                            // userDoc for the finally block, and the SaveAs below tries once more.
                            if (doc.Type == DocumentTypeConstants.igDraftDocument) {
                                try {
                                    doc.SaveAs(newFileName, Missing.Value, Missing.Value, Missing.Value,
                                        Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
                                    return true; 
                                } catch {
                                    if (!SolidEdgeUtil.IsSameDocByName((SolidEdgeDocument)appSE.ActiveDocument, doc)) {
                                        userDoc = appSE.ActiveDocument as SolidEdgeDocument;
                                        doc.Activate();
                                        appSE.DoIdle();
                                    }
                                }
                            }
                            doc.SaveAs(newFileName, Missing.Value, pdfBlockEnabled, Missing.Value,
                                        Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
                            return true;
                        // DXF is routed by source extension: sheet metal exports its flat pattern
                        // through SaveFlatPattern, a draft is written with SaveCopyAs, and any
                        // other source gives an error.
                        case ".dxf":
                            switch(docEx)
                            {
                                case ".psm":
                                    return SaveFlatPattern(SolidEdgeUtil.AsSheetMetalDocument(doc), newFileName, out errors);
                                case ".dft":
                                    doc.SaveCopyAs(newFileName);
                                    return true;
                                default:
                                    errors = string.Format("SaveAs: Saving of file format {0} to DXF is not supported yet", docEx);
                                    return false;
                            }
                        // JT export covers only the four model document types, each cast to its
                        // own document interface before SaveAsJT is called; drafts and other types
                        // fall through to the error below.
                        case ".jt":
                            switch (doc.Type){
                                case DocumentTypeConstants.igPartDocument:
                                    SolidEdgeUtil.AsPartDocument(doc).SaveAsJT(newFileName, Missing.Value,
                                        1, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                        Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, 1, 1, 1, Missing.Value, 1);
                                    return true;
                                case DocumentTypeConstants.igAssemblyDocument:
                                    SolidEdgeUtil.AsAssemblyDocument(doc).SaveAsJT(newFileName, Missing.Value,
                                        1, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                        Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, 1, 1, 1, Missing.Value, 1);
                                    return true;
                                case DocumentTypeConstants.igSheetMetalDocument:
                                    SolidEdgeUtil.AsSheetMetalDocument(doc).SaveAsJT(newFileName, Missing.Value,
                                        1, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                        Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, 1, 1, 1, Missing.Value, 1);
                                    return true;
                                case DocumentTypeConstants.igWeldmentDocument:
                                    SolidEdgeUtil.AsWeldmentDocument(doc).SaveAsJT(newFileName, Missing.Value,
                                        1, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value,
                                        Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, 1, 1, 1, Missing.Value, 1);
                                    return true;
                            }
                            errors = string.Format("SaveAs: Cannot save the file format {0} to {1}", docEx, newFileNameEx);
                            return false;
                        // All five image extensions share one route: a new window is opened on the
                        // model, set to smooth VHL rendering and fitted, the image is written with
                        // SaveAsImage, and the window is closed again.
                        case ".jpg":
                        case ".png":
                        case ".gif":
                        case ".bmp":
                        case ".tif":
                            switch (doc.Type) {
                                case DocumentTypeConstants.igPartDocument:
                                case DocumentTypeConstants.igAssemblyDocument:
                                case DocumentTypeConstants.igSheetMetalDocument:
                                case DocumentTypeConstants.igWeldmentDocument:
                                    appSE.DoIdle();
                                    object wnd = doc.NewWindow(Type.Missing, Type.Missing);
                                    Window window = wnd as Window;
                                    window.WindowState = 2;
                                    ((SolidEdge.Framework.Interop.View)window.View).RenderModeType = SeRenderModeType.seRenderModeSmoothVHL;
                                    ((SolidEdge.Framework.Interop.View)window.View).Fit();
                                    Thread.Sleep(100);
                                    ((SolidEdge.Framework.Interop.View)window.View).SaveAsImage(newFileName, Missing.Value, Missing.Value,
                                        Missing.Value, Missing.Value, Missing.Value,
                                        default(SeImageQualityType), false);
                                    // Alerts are turned off here even when SuppressWarnings is
                                    // false, so closing the temporary window raises no prompt. The
                                    // old value is kept first if not already kept, and the finally
                                    // block restores it.
                                    if (!oldConfDisplayAlerts.HasValue) oldConfDisplayAlerts = appSE.DisplayAlerts;
                                    appSE.DisplayAlerts = false;
                                    window.Close(false, Type.Missing, Type.Missing);
                                    appSE.DoIdle();
                                    Thread.Sleep(100);
                                return true;
                            }
                            // Drafts and any other non-model types get this error instead of an
                            // image.
                            errors = string.Format("SaveAs: Cannot save the file format {0} to {1}", docEx, newFileNameEx);
                            return false;
                        // PLMXML is handed to the document whatever its type, with an empty second
                        // argument.
                        case ".plmxml":
                            doc.SaveAsPLMXML(newFileName, string.Empty);
                            return true;
                        // DWG is allowed only for drafts; model documents get an error rather than
                        // being converted.
                        case ".dwg":
                            if (doc.Type != DocumentTypeConstants.igDraftDocument) {
                                errors = "SaveAs: Only draft documents can be saved as DWG format.";
                                return false;
                            }
                            DraftDocument drDoc = SolidEdgeUtil.AsDraftDocument(doc);
                            drDoc.SaveAs(newFileName, Missing.Value,
                                Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value);
                            return true;
                        // Any other target extension, for example ".stp", goes to SaveCopyAs
                        // unchanged; if the application rejects it, the exception text becomes
                        // errors.
                        default:
                            doc.SaveCopyAs(newFileName);
                            return true;
                    }
                }
            } catch (Exception exc) {
                errors = exc.Message;
                return false;
            } finally {
                // The finally block reactivates the user's document, then restores the AutoCAD
                // config file and DisplayAlerts, each only if it was changed above.
                if (userDoc != null) userDoc.Activate();
                if (appSE != null && !string.IsNullOrEmpty(srcAutoCadConfigFile)) appSE.Documents.AutoCadConfigFile = srcAutoCadConfigFile;
                if (appSE != null && oldConfDisplayAlerts.HasValue) appSE.DisplayAlerts = (bool)oldConfDisplayAlerts;
            }
        }

        /// <summary>
        /// Function that handles saveas for draft documents.
        /// </summary>
        /// <param name="appSE">The Solid Edge Application instance.</param>
        /// <param name="sourceFile">source draft file.</param>
        /// <param name="targetFile">target draft file.</param>
        /// <param name="UpdateDrawing">if true performs a drawing update.</param>
        /// <param name="warnings">warnings out</param>
        /// <param name="errors">errors out</param>
        /// <returns>true for success.</returns>
        static bool RenameAndRelinkDraftFiles(Application appSE, string sourceFile, string targetFile, bool UpdateDrawing, out string warnings, out string errors)
        {
            // Finds a draft next to the source model with the same base name, copies it next to
            // the target under the target's base name, repoints its model link with ReplaceLink,
            // and optionally updates the copy with DraftUpdate.
            warnings = "";
            errors = "";
            string sourceDir = Path.GetDirectoryName(sourceFile);
            string targetDir = Path.GetDirectoryName(targetFile);
            // Both model files must already exist; SaveDocAs calls this only after the target has
            // been written.
            if (!File.Exists(sourceFile)) {
                errors = "Cannot find source file: " + sourceFile;
                return false;
            }
            if (!File.Exists(targetFile)) {
                errors = "Cannot find target file: " + targetFile;
                return false;
            }
            // Source "C:\a\Bracket.par" and target "D:\b\Bracket-02.par" give "C:\a\Bracket.dft"
            // and "D:\b\Bracket-02.dft".
            string sourceDraftFile = Path.Combine(sourceDir, Path.GetFileNameWithoutExtension(sourceFile) + ".dft");
            string targetDraftFile = Path.Combine(targetDir, Path.GetFileNameWithoutExtension(targetFile) + ".dft");
            // A missing draft returns false with only a warning and no error, so SaveDocAs appends
            // no failure text.
            if (!File.Exists(sourceDraftFile)) {
                warnings = GardeFen.Managers.LanguageManager.LNG("actions_draft_not_found", "No associated draft files found for rename/relink.");
                return false;
            }
            // An existing target draft is reused, not overwritten, so its own links are the ones
            // that get repointed.
            if (!File.Exists(targetDraftFile)) File.Copy(sourceDraftFile, targetDraftFile);
            FileUtil.EnsureWritable(targetDraftFile);
            // A single pair maps the old model path to the new one; ReplaceLink can handle any
            // number of pairs.
            List<Tuple<string, string>> linkTable = new List<Tuple<string, string>>();
            linkTable.Add(new Tuple<string, string>(sourceFile, targetFile));
            // ReplaceLink returns false both on an error and when it found no link to replace, and
            // either case skips the update.
            bool replaceLinkResult = ReplaceLink(targetDraftFile, linkTable, out warnings, out errors);
            if (!replaceLinkResult) return false; // errors
            if (UpdateDrawing) {
                // Default options are used except CloseWithSave; DraftUpdate's message replaces
                // errors, while warnings keep ReplaceLink's text.
                DraftUpdateOptions options = DraftUpdateOptions.Default;
                options.CloseWithSave = true;
                bool draftUpdateResult = DraftUpdate(appSE, targetDraftFile, options, out errors);
                if (!draftUpdateResult) return false; // errors 
            }
            return true;
        }
        /// <summary>
        /// Function that replaces link to part doc in draft file. We replace this link also in associated draft, not just doc
        /// </summary>
        /// <param name="sourceFile">source draft file</param>
        /// <param name="linkTable">link table for replacement </param>
        /// <param name="warnings">out warnings</param>
        /// <param name="errors">out errors</param>
        /// <returns>true for success.</returns>
        static bool ReplaceLink(string sourceFile, List<Tuple<string, string>> linkTable, out string warnings, out string errors)
        {
            // Opens sourceFile in a separate revision manager instance and walks its linked
            // documents; each link whose file name matches a linkTable source is set to that
            // pair's target path. Links are saved only when one was changed, and the return value
            // means at least one link was replaced.
            warnings = "";
            errors = "";
            string filename = Path.GetFileName(sourceFile);

            // Keys are bare file names compared case-insensitively, so a link to "BRACKET.par" in
            // any folder matches "C:\a\Bracket.par"; two table entries with the same file name
            // would make Add throw.
            Dictionary<string, Tuple<string, string>> linkDict = new Dictionary<string, Tuple<string, string>>(StringComparer.InvariantCultureIgnoreCase);
            linkTable.ForEach(tuple => linkDict.Add(Path.GetFileName(tuple.Item1), tuple));
            bool foundLink = false;
            string fileFrom = "";
            string fileTo = "";
            bool brokenFilesFound = false;
            string fileWithIssues = "";
            // The revision manager instance is created outside the try, and once the try is
            // entered the finally block quits it.
            SE_RevMgr.Application appRev = (SE_RevMgr.Application)SolidEdgeHost.Activation.CreateInstance(new Guid("DF778D19-0AA4-11d1-BC6E-0800360E1E02"));
            try {
                SE_RevMgr.Document docRev = appRev.Open(sourceFile);
                // The DocAuto result is enumerated and each item is cast to a revision manager
                // Document, whose FullName is the linked file's path.
                IEnumerable arrRev = (IEnumerable)docRev.DocAuto[Missing.Value];
                foreach (var item in arrRev) {
                    SE_RevMgr.Document docRevItem = (SE_RevMgr.Document)item;
                    string docFile = docRevItem.FullName;
                    string docFilename = Path.GetFileName(docFile);
                    // On a match, SetPath points the link at the full target path; fileFrom and
                    // fileTo keep only the last match's names for the warning text.
                    if (linkDict.ContainsKey(docFilename)) {
                        Tuple<string, string> tuple = linkDict[docFilename];
                        string currentLinkFile = tuple.Item2;
                        fileFrom = docFilename;
                        fileTo = Path.GetFileName(currentLinkFile);
                        docRevItem.SetPath(currentLinkFile);
                        foundLink = true;
                    }
                    // Links that are not already a table target are checked on disk, and a missing
                    // file is reported as a broken link only when no link was replaced.
                    if (!linkTable.Any(tuple => PathUtil.IsSameFileName(docFilename, tuple.Item2))) {
                        brokenFilesFound = !File.Exists(docFile);
                        if (brokenFilesFound) {
                            fileWithIssues = docFile;
                        }
                    }
                }
                // SaveAllLinks runs only after at least one replacement, so a draft with no
                // matching link is not rewritten.
                if (foundLink) {
                    docRev.SaveAllLinks();
                    warnings = "Link renamed for '" + filename + "': " + fileFrom + " --> " + fileTo;
                } else {
                    if(brokenFilesFound) warnings = "File '" + filename + "' appear to have broken links, please inspect using Design Manager.";
                }
                return foundLink;
            } catch (Exception exc) {
                errors = "ReplaceLink: " + exc.Message;
                return false;
            } finally {
                // this will not close associated documents
                if (appRev != null) appRev.Quit();
            }
        }

        /// <summary>
        /// Manage a SheetMetal flat pattern export - only dxf format is currently supported.
        /// </summary>
        /// <param name="shm">SheetMetalDocument shm</param>
        /// <param name="newFileName">new dxf file name to save</param>
        /// <param name="errors">error out</param>
        /// <returns>true if success.</returns>
        static bool SaveFlatPattern(Part.SheetMetalDocument shm, string newFileName, out string errors)
        {
            // Exports a sheet metal flat pattern to DXF: it refreshes the first flat pattern model
            // if it is out of date, calls SaveAsFlatDXFEx with retries, and releases the COM
            // objects it took.
            bool overallResult = false;
            Part.FlatPatternModels flatPatternModels = null;
            Part.FlatPatternModel flatPatternModel = null;
            errors = "";
            try{
                if (shm == null) {
                    errors = "SaveFlatPattern: No sheetmetal document found";
                    return false;
                }
                flatPatternModels = shm.FlatPatternModels;
                // A document with no flat pattern model gets an error before any DXF call; the
                // finally block still runs on this return.
                if (flatPatternModels == null || flatPatternModels.Count == 0) {
                    errors = "SaveFlatPattern: " + GardeFen.Managers.LanguageManager.LNG("actions_no_flat_pattern", "No flat pattern");
                    return false;
                }
                try {
                    // The collection is 1-based, so Item(1) is the first flat pattern; errors from
                    // reading or updating it are ignored and the export is still tried.
                    flatPatternModel = flatPatternModels.Item(1);
                    if (flatPatternModel != null && !flatPatternModel.IsUpToDate) {
                        flatPatternModel.Update();
                    }
                } catch (Exception) {
                }
                // repeat until document is idle
                int retry = 5;
                // With retry = 5, the export is tried up to six times: each failure while retry is
                // above zero decrements it and loops, and the sixth failure returns the message
                // with its stack trace.
                while (true){
                    shm.Application.DoIdle();
                    SolidEdgeUtil.WaitForIdle(shm.Application);
                    // Every attempt first runs DoIdle, waits for idle and pauses 50 ms.
                    System.Threading.Thread.Sleep(50);
                    try {
                        shm.Models.SaveAsFlatDXFEx(newFileName, null, null, null, true);
                        break;
                    } catch (Exception cexc) {
                        if (retry > 0) { retry--; continue; }
                        errors = "SaveFlatPattern: " + cexc.Message + "\n\rStackTrace: " + cexc.StackTrace;
                        return false;
                    }
                }
                overallResult = true;
            } finally {
                // Releases the flat pattern COM references on every path; shm itself belongs to
                // the caller and is not released here.
                if (flatPatternModel != null) Marshal.ReleaseComObject(flatPatternModel);
                if (flatPatternModels != null) Marshal.ReleaseComObject(flatPatternModels);
            }
            // overallResult becomes true only after the loop exits through a successful export;
            // exceptions outside the inner try are not caught here and reach the caller's catch.
            return overallResult;
        }

        #region ops
        /// <summary>
        /// Solid Edge Action - Code to use in server model script: 
        /// if (ControlAction_RenameOccurrence("12345","12345",`abcde`) == false){ setFeatureParameter(paramName + ".rename", errorMessage); }
        /// </summary>
        /// <param name="context">SolidEdgeContext as input.</param>
        /// <param name="refKey">as key to target</param>
        /// <param name="refName">as name to target</param>
        /// <param name="newOccName">target occurrence instance name</param>
        /// <param name="outError">out error</param>
        /// <returns>true if an occurrence was renamed.</returns>
        public static bool RenameOccurrence(SolidEdgeUtil.SolidEdgeContext context, string refKey, string refName, string newOccName, out string outError)
        {
            // Resolves the key and name, then renames only when the result is an assembly
            // occurrence; if it resolves to a main document, the result is false with no error
            // text.
            bool overallResult = false;
            outError = "";
            object refOccr = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(context, refKey, refName);
            if (refOccr == null) {
                outError = "RenameOccurrence: " + GardeFen.Managers.LanguageManager.LNG("actions_unknown_refkey", "Unknown reference key");
                return false;
            }
            Occurrence occur = refOccr as Occurrence;
            if (occur != null) {
                // An internal component gets the new name after PathUtil.StripOccurrenceNumber has
                // been applied to it.
                if (occur.IsInternalComponent) {
                    occur.InternalComponent.Name = PathUtil.StripOccurrenceNumber(newOccName);
                } else {
                    // A regular occurrence is compared by names with occurrence numbers stripped
                    // from both sides and is set to newOccName unchanged only when those differ; a
                    // matching base name leaves it as it is but still returns true.
                    if (PathUtil.StripOccurrenceNumber(occur.Name) != PathUtil.StripOccurrenceNumber(newOccName)) {
                        occur.Name = newOccName;
                    }
                }
                overallResult = true;
            }
            return overallResult;
        }
        #endregion
    }
}
