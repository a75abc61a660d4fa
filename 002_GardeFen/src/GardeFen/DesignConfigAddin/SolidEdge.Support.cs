/*
 * Removes, hides or suppresses named components under an assembly model, refreshes documents,
 * swaps family-of-assembly members, replaces occurrences with alternates or other files, and
 * retargets part-copy links, all through Solid Edge COM interop. Each public action returns a bool
 * and reports a failure through an out error string. Most of them turn exceptions into that string
 * instead of rethrowing. RemoveModel gathers matching occurrences first and then hands each to
 * RemoveOccurrence, which picks a hide, suppress or delete path from the options.
 * ReplaceModel_FILE can delegate to ReplacePartCopy, which hands assembly documents on to
 * ReplaceAssemblyCopy and edits part and sheet-metal copied parts itself.
 */
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using SolidEdge.Constants;
using SolidEdge.Part.Interop;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Markup;
using static GardeFen.DesignConfigAddin.SolidEdgeUtil;
using Point = System.Drawing.Point;
using Size = System.Drawing.Size;
using ToScalarFunc = System.Func<object, int>;   //cell
using ToRangeFunc = System.Func<object, int, double, object>; //new_val, startrow, ticks

namespace GardeFen.DesignConfigAddin
{
    partial class SolidEdgeActions
    {
        /// <summary>
        /// Acts on the model itself when refEntity is empty or "SELF", and otherwise on its child
        /// components whose names match refEntity. When no live child matches, it falls back to the
        /// owning assembly's suppressed components. Collected matches are processed only after the
        /// search ends, so removing one cannot disturb the list being scanned.
        /// </summary>
        public static bool RemoveModel(ModelOccurrence model, string refEntity, RemoveModelOptions options, out string outError)
        {
            outError = string.Empty;
            bool result = false;
            Occurrence occ = null;
            SubOccurrence subocc = null;
            List<Occurrence> childOccs = null; //w0$[000]:component
            try
            {
                // The "$MAINASMKEY$" key marks the top-level assembly, which has no occurrence of
                // its own, so occ and subocc stay null on that path.
                var key = model.RefKey;
                switch (key) {
                    case var s when s == "$MAINASMKEY$":
                        // The main assembly can only act on its children; targeting itself is
                        // rejected before anything is collected.
                        if (string.IsNullOrEmpty(refEntity) || refEntity == "SELF")
                        {
                            outError = "RemoveModel: " + LanguageManager.LNG("actions_cant_remove_self", "Cannot apply remove SELF to main assembly.");
                            return result;
                        }

                        // Candidates for the main assembly are its direct occurrences, read from
                        // the context's assembly document.
                        childOccs = SolidEdgeUtil.GetChildrenOccList(model.context.asmDoc);

                        break;
                    default:
                        // Support Suppressed Mode - call only on main asm
                        if (model.isSuppressed && options.MakeSuppressedMode && model.supcomp != null) {
                            if (options.FlagValue == true) {
                                return true;
                            } 
                            
                            model.supcomp.UnSuppress();
                            return true;
                        }

                        // For a submodel both handles come from the model; occ may still be null,
                        // which RemoveOccurrence later reports as an unknown reference.
                        subocc = model.subocc;
                        occ = model.occ;

                    break;
                }

                // Each tuple pairs an occurrence with the sub-occurrence it came from, or null for
                // a top-level occurrence; RemoveOccurrence prefers the sub-occurrence when it sets
                // visibility.
                List<Tuple<Occurrence, SubOccurrence>> occsToRemove = new List<Tuple<Occurrence, SubOccurrence>>();
                List <Tuple<Occurrence, SubOccurrence>> OccsToVisit = new List<Tuple<Occurrence, SubOccurrence>>();

                // Self removal queues the model's own occurrence directly, with no name search.
                if (string.IsNullOrEmpty(refEntity) || refEntity == "SELF")
                {
                    occsToRemove.Add(CreateOccurrenceTuple(occ, subocc));
                }
                else
                {
                    bool found = false;
                    // Without wildcards, leading asterisks are dropped before the exact
                    // comparison, so "*Bolt" is looked up as "Bolt".
                    if (!options.UseWillcards)
                        refEntity = refEntity.TrimStart("*".ToCharArray());


                    // For a submodel, candidates are its sub-occurrences, each converted to an
                    // occurrence; any that fails conversion is skipped without error.
                    if (key != "$MAINASMKEY$")
                    { 
                        var kil = SolidEdgeUtil.GetChildrenSubOccList(occ);
                        kil.ForEach(subocc =>
                        {
                            try
                            {
                                var childOcc = subocc.ThisAsOccurrence;
                                OccsToVisit.Add(CreateOccurrenceTuple(childOcc, subocc));
                            }
                            catch
                            {
                                // ignored
                            }
                        });
                        
                    }
                    else
                    {
                        // Top-level occurrences have no sub-occurrence, so they are paired with
                        // null.
                        childOccs.ForEach(occ =>
                        {
                            OccsToVisit.Add(CreateOccurrenceTuple(occ, null));
                        });
                    }

                    // An exact search stops at the first match, so only one component is queued; a
                    // wildcard search keeps going and queues every match.
                    foreach (var occItem in OccsToVisit)
                    {
                        bool isNameMatch = false;
                        Occurrence _occ = occItem.Item1;
                        SubOccurrence _subocc = occItem.Item2;

                        if (options.UseWillcards)
                        {
                            isNameMatch = StringsUtil.IsLike(_occ.Name, refEntity);
                        }
                        else
                        {
                            // The exact comparison ignores case, so "BOLT" matches an occurrence
                            // named "Bolt".
                            isNameMatch = string.Compare(_occ.Name, refEntity, true) == 0;
                        }

                        if (isNameMatch)
                        {
                            occsToRemove.Add(occItem);
                            found = true;
                            if(options.UseWillcards == false)
                            {
                                break;
                            }
                        }
                    }
                    // Suppressed components are not among the live children, so a name that
                    // matched nothing may belong to one of them; the search moves to the assembly
                    // that owns the children.
                    if (!found)
                    {
                        AssemblyDocument adoc = null;

                        // For a submodel the owning assembly is the document behind its
                        // occurrence; for the main key it is the context's assembly document. A
                        // null result skips the suppressed search and ends in the not-found error.
                        if (key != "$MAINASMKEY$")
                        {
                            adoc = SolidEdgeUtil.AsAssemblyDocument(occ.OccurrenceDocument);
                        }
                        else
                        {
                            adoc = model.context.asmDoc;
                        }

                        if (adoc != null)
                        {
                            // Every suppressed component type is requested; count gives how many
                            // entries of piComponents to read.
                            adoc.GetSuppressedComponents(AssemblyComponentTypeConstants.seAssemblyComponentTypeAll, out int count, out Array piComponents);
                            if (count > 0)
                            {
                                for (int ii = 0; ii < count; ii++)
                                {
                                    var sc = (SuppressComponent)piComponents.GetValue(ii);
                                    var isNameMatch = false;
                                    if (options.UseWillcards)
                                    {
                                        isNameMatch = StringsUtil.IsLike(sc.Name, refEntity);
                                    }
                                    else
                                    {
                                        isNameMatch = string.Compare(sc.Name, refEntity, true) == 0;
                                    }

                                    if (isNameMatch)
                                    {
                                        found = true;
                                        // Visibility cannot be set on a suppressed component, so
                                        // hide mode fails at once on the first such match.
                                        if (options.MakeInvisibleMode)
                                        {
                                            outError = "RemoveModel: " + LanguageManager.LNG("actions_cantshow_suppressed", "Cannot control visibility of a suppressed model");
                                            return false;
                                        }

                                        // With an exact name the request is already satisfied and
                                        // the method returns. With wildcards this match is skipped
                                        // and the loop continues.
                                        if (options.MakeSuppressedMode && options.FlagValue) // already suppressed
                                        {
                                            if (options.UseWillcards == false)
                                                return true;
                                            else
                                                continue;
                                        }

                                        // Any other mode on a suppressed match unsuppresses it.
                                        // With wildcards every matching suppressed component is
                                        // unsuppressed, and the live matches collected above are
                                        // then processed. In delete mode the component, live
                                        // again, is deleted with them.
                                        var scName = sc.Name;
                                        sc.UnSuppress();
                                        // Only delete mode can reach this check, since hide mode
                                        // returned above. The unsuppressed component is looked up
                                        // again by name in the owning assembly and queued with a
                                        // null sub-occurrence.
                                        if (!options.MakeSuppressedMode)
                                            occsToRemove.Add(CreateOccurrenceTuple(SolidEdgeUtil.LocateOccurrence(adoc, scName, false, out SubOccurrence _), null));

                                        // With an exact name, delete mode leaves the loop to
                                        // process the queue, while suppress mode (FlagValue false
                                        // here) is already done once UnSuppress returns.
                                        if(options.UseWillcards == false)
                                        {
                                            if (!options.MakeSuppressedMode)
                                                break;
                                            return true;
                                        }

                                    }
                                }
                            }
                        }
                    }

                    // Reached when neither the live children nor the suppressed components
                    // matched; the error names the searched text after any asterisks were trimmed.
                    if (!found)
                    {
                        outError = "RemoveModel: " + string.Format(LanguageManager.LNG("actions_cantfind_submodel", "Cannot find submodel: {0}"), refEntity);
                        return false;
                    }
                }

                // Every queued item is attempted even after a failure; the result is false if any
                // failed, and only the error of the last failure is reported.
                string lastError = null;
                bool lastResult = true;

                occsToRemove.ForEach(occItem =>
                {
                    bool currResult = RemoveOccurrence(model.context.seApp,occItem.Item1, occItem.Item2, options, out string currError);
                    if (!currResult)
                    {
                        lastError = currError;
                        lastResult = currResult;
                    }
                });

                if (!lastResult) {
                    outError = lastError;
                    return false;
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
                // Only the sub-occurrence taken from the model is released here; the lambda
                // parameter with the same name is a different variable, and occ is not released.
                if (subocc != null) Marshal.ReleaseComObject(subocc);
            }
        }

        private static Tuple<Occurrence, SubOccurrence> CreateOccurrenceTuple(Occurrence occ, SubOccurrence subocc)
        {
            return new Tuple<Occurrence, SubOccurrence>(occ, subocc);
        }

        /// <summary>
        /// Hide mode and suppress mode do not exclude each other, so with both set the visibility
        /// change runs first and then the suppression. Deletion happens only when neither mode is
        /// set.
        /// </summary>
        private static bool RemoveOccurrence(SolidEdge.Framework.Interop.Application seApp, Occurrence refOcc, SubOccurrence refSubOcc, RemoveModelOptions options, out string outError)
        {
            outError = "";
            // Occurrence may be set later on
            if (refOcc == null)
            {
                // A null occurrence arrives from a model without one or from a lookup after
                // unsuppression that found nothing.
                outError = "RemoveModel: " + ActionStrings.Unknown_Refkey;
                return false;
            }

            // Support for Make Invisible Mode...
            if (options.MakeInvisibleMode)
            {
                // The occurrence is activated and made writable before its visibility is set; a
                // MakeWritable failure is ignored and the method continues.
                refOcc.Activate = true;
                try
                {
                    refOcc.MakeWritable();
                }
                catch
                {
                    // ignored
                }

                // DoIdle and the two 50 ms pauses put space around the numeric command started
                // through the application.
                seApp.DoIdle();
                System.Threading.Thread.Sleep(50);
                seApp.StartCommand((SolidEdgeCommandConstants)33066);
                System.Threading.Thread.Sleep(50);

                bool currVis;
                // FlagValue true means hide. The nested sub-occurrence is changed when present,
                // otherwise the occurrence itself.
                if (refSubOcc != null)
                {
                    refSubOcc.Visible = !options.FlagValue;
                    currVis = refSubOcc.Visible;
                }
                else
                {
                    refOcc.Visible = !options.FlagValue;
                    currVis = refOcc.Visible;
                }
                // Visibility is read back after setting it. For example, hiding with FlagValue
                // true and reading Visible still true means the change did not take effect.
                if (currVis == options.FlagValue)
                {
                    outError = "RemoveModel: Failure attempting to change visibility of model.";
                    return false;
                }
            }

            // Support for Make Suppressed Mode...
            if (options.MakeSuppressedMode)
            {
                // A suppression variable is added when missing, and failures are ignored; the
                // following Get decides whether one is really present.
                if(refOcc.HasSuppressionVariable() == false)
                {
                    try
                    {
                        refOcc.AddSuppressionVariable();
                    }
                    catch
                    {
                        // ignored
                    }
                }

                // With a variable present, suppression is just its Suppress flag set to FlagValue,
                // and the method reports success without checking further.
                var v = refOcc.GetSuppressionVariable();
                if (v != null)
                {
                    v.Suppress = options.FlagValue;
                    return true;
                }
                else
                {
                    // Only some occurrences may be driven by suppression variables
                    if (refSubOcc != null) //submodel
                    {
                        // In this case need to get driving variables, to see which ones devide 
                        //  the value of the suppression variable...
                        var occName = refSubOcc.Name;
                        // Without a variable, only a submodel gets the fallback, which works on
                        // the parent assembly's suppressed components by name; a top-level
                        // occurrence goes straight to the missing-variable error.
                        var parentAsm = SolidEdgeUtil.GetParentAssembly(refSubOcc);
                        if (parentAsm != null)
                        {
                            // A non-null component means the occurrence is currently suppressed in
                            // the parent.
                            var result = SolidEdgeUtil.GetSuppressedComponent(parentAsm, occName, string.Empty);
                            SuppressComponent sc = result;
                            // Suppressing something already suppressed succeeds with no change;
                            // unsuppressing calls UnSuppress on the found component.
                            if (sc != null)
                            {
                                if (options.FlagValue)  // nothing to do!
                                    return true;

                                sc.UnSuppress();
                                return true;
                            }
                            else
                            {
                                // Suppressed, so don't really need to do anything
                                if (!options.FlagValue)
                                    return true;

                                // Not suppressed and asked to suppress: the live occurrence is
                                // looked up by name, and if none exists there is nothing to
                                // suppress, so the call succeeds.
                                Occurrence occ = SolidEdgeUtil.LocateOccurrence(parentAsm, occName, false, out SubOccurrence subocc);
                                if (occ == null)
                                    return true;

                                // Suppressing the occurrence yields a component, and a suppression
                                // variable is then attached to it.
                                parentAsm.SetSuppressComponent(occ, out sc);
                                if (sc != null)
                                {
                                    sc.AddSuppressionVariable();
                                    return true;
                                                         
                                }
                                
                                // When SetSuppressComponent yields nothing, the assembly's driving
                                // variables flagged as suppression variables that currently hold 0
                                // are tried one by one.
                                var driving_vars = SolidEdgeUtil.GetVariables(parentAsm, SolidEdgeUtil.E_VarSelectorType.DrivingOnly).Where(v => v.IsSuppress && v.UValue == 0).ToList();

                                // To find the Suppression Variable, need to execute twice. According to method in Solid Edge document
                                foreach (var item in driving_vars)
                                {
                                    if (!SetVariableValueByDoc((SolidEdgeDocument)parentAsm, item.Name, 1, out outError))
                                        return false;

                                    // Each candidate is set to 1 and the occurrence looked up
                                    // again. If it is gone, that variable suppresses it, and the
                                    // method returns with the variable left at 1. Otherwise the
                                    // variable is set back to 0 and the next one is tried.
                                    occ = SolidEdgeUtil.LocateOccurrence(parentAsm, occName, false, out subocc);
                                    if (occ == null)
                                        return true;

                                    if (!SetVariableValueByDoc((SolidEdgeDocument)parentAsm, item.Name, 0, out outError))
                                        return false;
                                }
                            }
                        }
                    }

                    // Reached for a top-level occurrence without a variable, a submodel with no
                    // parent assembly, or when no driving variable suppressed the occurrence.
                    outError = "RemoveModel: " + LanguageManager.LNG("actions_supvar_missing", "Missing suppression variable");
                    return false;
                }

            }

            // Default Mode: We are removing model from the assembly file...
            if (!options.MakeInvisibleMode && !options.MakeSuppressedMode)
            {
                // Delete mode removes the occurrence from its assembly; no error is produced here
                // when the call returns normally.
                refOcc.Delete();
            }

            // Success here also covers hide mode, whose visibility check passed.
            return true;
        }

        /// <summary>
        /// Apply update to the document found using the occurrence.RefKey. It's assumed the document is the assembly.
        /// </summary>
        /// <param name="context"></param>
        /// <param name="refKey"></param>
        /// <param name="outError"></param>
        /// <returns></returns>
        public static bool UpdateModel(SolidEdgeUtil.SolidEdgeContext context, string refKey, out string outError)
        {
            outError = "";
            SolidEdge.Framework.Interop.SolidEdgeDocument doc = null;
            try
            {
                // The document is resolved from the encoded reference key, and the work is done by
                // the document overload below.
                doc = SolidEdgeUtil.GetDocumentFromBase64Key(context, refKey, "");
                if (doc == null)
                {
                    outError = "UpdateModel: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                return UpdateModel(doc, out outError);
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return false;
            }
            finally
            {

            }
        }

        /// <summary>
        /// Screen updating and delayed compute are switched only when needed, and the finally block
        /// restores exactly what was changed, whether the update succeeds or throws.
        /// </summary>
        public static bool UpdateModel(SolidEdgeDocument doc, out string outError)
        {
            outError = "";
            bool updateScreen = false;
            bool updateCompute = false;
            Application app = null;
            try
            {
                if (doc == null)
                {
                    outError = "UpdateModel: " + LanguageManager.LNG("actions_null_doc", "Document is null.");
                    return false;
                }

                // The application is kept in a local so the finally block can still restore it
                // after a failure.
                app = doc.Application;
                if (!app.ScreenUpdating)
                {
                    updateScreen = true;
                    app.ScreenUpdating = true;
                }

                if (app.DelayCompute)
                {
                    updateCompute = true;
                    app.DelayCompute = false;
                }


                // Each supported document type is cast and recomputed in its own way; any other
                // type returns an error after the application settings are restored.
                switch (doc.Type)
                {
                    case DocumentTypeConstants.igAssemblyDocument:
                        var asmdoc = SolidEdgeUtil.AsAssemblyDocument(doc);
                        // UpdateAll runs first. The structure cache, pathfinder rebuild, model
                        // recompute and feature recompute each sit in their own try, so one
                        // failing step is only logged and the rest still run.
                        asmdoc.UpdateAll();
                        try
                        {
                            // The structure cache refresh draws on documents that are already
                            // open.
                            asmdoc.UpdateStructureCache(UpdateStructureCacheConstants.seUseOpenDocuments);
                            asmdoc.UpdatePathfinder(AssemblyPathfinderUpdateConstants.seRebuild);
                        }
                        catch (Exception ex1) { SystemUtil.Debug(ex1.Message); }

                        try
                        {
                            asmdoc.AssemblyModel?.Recompute();
                        }
                        catch (Exception ex2)
                        {
                            SystemUtil.Debug(ex2.Message);
                        }

                        try
                        {
                            asmdoc.AssemblyFeatures?.Recompute();
                        }
                        catch (Exception ex3)
                        {
                            SystemUtil.Debug(ex3.Message);
                        }

                        break;
                    case DocumentTypeConstants.igPartDocument:
                        // Part and sheet-metal documents are recomputed, then pushed to other open
                        // documents through inter-document update; a failure in that push is only
                        // logged.
                        var partdoc = SolidEdgeUtil.AsPartDocument(doc);
                        partdoc.Recompute();
                        try
                        {
                            partdoc.InterDocumentUpdate?.Update(InterDocumentUpdateMode.seAllOpenDocuments);
                        }
                        catch (Exception ex4)
                        {
                            SystemUtil.Debug(ex4.Message);
                        }

                        break;
                    case DocumentTypeConstants.igSheetMetalDocument:
                        var smdoc = SolidEdgeUtil.AsSheetMetalDocument(doc);
                        smdoc.Recompute();
                        try
                        {
                            smdoc.InterDocumentUpdate?.Update(InterDocumentUpdateMode.seAllOpenDocuments);
                        }
                        catch (Exception ex5)
                        {
                            SystemUtil.Debug(ex5.Message);
                        }

                        break;
                    case DocumentTypeConstants.igWeldmentDocument:
                        var wddoc = SolidEdgeUtil.AsWeldmentDocument(doc);
                        // Weldment documents only recompute; no inter-document update is attempted
                        // for them.
                        wddoc.Recompute();
                        break;
                    default:
                        outError = "UpdateModel: " + string.Format(LanguageManager.LNG("actions_unknown_doc_type", "Unknown document type: {0}"), doc.Type.ToString());
                        return false;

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
                // Restores the original state: delayed compute back on and screen updating back
                // off, each only if this call changed it.
                if (app != null)
                {
                    if (updateCompute)
                    {
                        app.DelayCompute = true;
                    }

                    if (updateScreen)
                    {
                        app.ScreenUpdating = false;
                    }
                }
            }
        }

        /// <summary>
        /// Readies a document for saving: assemblies are updated and their pathfinder refreshed,
        /// while part, sheet-metal and weldment documents get UpdateOnFileSave set. Other types are
        /// left alone, and any exception is only logged.
        /// </summary>
        private static void SetUpdateOnFileSave(SolidEdgeDocument doc)
        {
            try
            {
                switch (doc.Type)
                {
                    case DocumentTypeConstants.igAssemblyDocument:
                        AssemblyDocument asmdoc = SolidEdgeUtil.AsAssemblyDocument(doc);
                        asmdoc.UpdateAll();
                        // This uses the lighter update constant, whereas UpdateModel asks for a
                        // full rebuild.
                        asmdoc.UpdatePathfinder(AssemblyPathfinderUpdateConstants.seUpdate);
  
                        break;
                    case DocumentTypeConstants.igPartDocument:
                        PartDocument partdoc = SolidEdgeUtil.AsPartDocument(doc);
                        // A part is recomputed only when its geometry is marked dirty, before
                        // UpdateOnFileSave is set.
                        if (partdoc.IsGeometricVersionDirty)
                        {
                            partdoc.Recompute();
                        }

                        partdoc.UpdateOnFileSave = true;
                        break;
                    case DocumentTypeConstants.igSheetMetalDocument:
                        SheetMetalDocument smdoc = SolidEdgeUtil.AsSheetMetalDocument(doc);

                        smdoc.UpdateOnFileSave = true;

                        break;
                    case DocumentTypeConstants.igWeldmentDocument:
                        WeldmentDocument wddoc = SolidEdgeUtil.AsWeldmentDocument(doc);

                        wddoc.UpdateOnFileSave = true;

                        break;
                }

            }
            catch (Exception ex)
            {
                SystemUtil.Debug(ex.Message);
            }
        }

        /// <summary>
        /// Doc is either an Occurrence or an SolidEdgeDocument
        /// </summary>
        /// <param name="context"></param>
        /// <param name="refKey"></param>
        /// <param name="refName"></param>
        /// <param name="foaName"></param>
        /// <param name="outError"></param>
        /// <returns></returns>
        public static bool ReplaceModel_FOA(SolidEdgeUtil.SolidEdgeContext context, string refKey, string refName, string foaName, out string outError)
        {
            bool result = false;
            outError = "";
            Occurrence occ = null;
            AssemblyDocument asmdocfoa = null;
            AssemblyFamilyMembers asmFoaMembers = null;
            bool? prevDelayComp = null;
            try
            {
                // FOA values starting with ! mean the original design - skip the first character
                string targetName = foaName;
                // A leading "!" is removed from the member name, so "!Large" selects the member
                // "Large".
                if (targetName.StartsWith("!"))
                {
                    targetName = targetName.Substring(1);
                }

                // The key resolves either to an occurrence of a family member in the assembly, or
                // to a main document that holds the family members itself.
                var doc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(context, refKey, refName);
                if (doc == null)
                {
                    outError = "ReplaceModel: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                // An occurrence that is not a family-of-assembly member leaves result false and
                // sets the error, but does not return early.
                if (doc is Occurrence)
                {
                    occ = doc as Occurrence;
                    if (occ != null)
                    {
                        if (!occ.IsFamilyOfAssembly)
                        {
                            outError = "ReplaceModel: " + LanguageManager.LNG("actions_doc_not_foa", "Document is not a FOA.");
                        }
                        else
                        {
                            // The swap is skipped when the occurrence name already contains "!"
                            // followed by the target, which counts as already showing that member;
                            // result is true either way.
                            if (!occ.Name.Contains("!" + targetName))
                            {
                                // Delayed compute is saved and turned off only when a swap
                                // happens, so the finally block restores it only in that case.
                                prevDelayComp = context.seApp.DelayCompute;
                                context.seApp.DelayCompute = false;
                                occ.SwapFamilyMember(targetName);
                            }
                            result = true;
                        }
                    }
                }
                else if (doc is SolidEdgeDocument)
                {
                    asmdocfoa = doc as AssemblyDocument;
                    if (asmdocfoa != null)
                    {
                        // A document without family members, or with none at all, is rejected as
                        // not being a family of assemblies.
                        asmFoaMembers = asmdocfoa.AssemblyFamilyMembers;
                        if (asmFoaMembers == null || asmFoaMembers.Count == 0)
                        {
                            outError = "ReplaceModel: " + LanguageManager.LNG("actions_doc_not_foa", "Document is not a FOA.");
                            return false;
                        }

                        // The member is activated only when it differs from the active one,
                        // ignoring case.
                        if (string.Compare(asmFoaMembers.ActiveMember, targetName, StringComparison.InvariantCultureIgnoreCase) != 0)
                            asmFoaMembers.ActivateMember(targetName);

                        result = true;
                    }
                }
                else
                {
                    outError = "ReplaceModel: " + LanguageManager.LNG("actions_unknown_doc_refkey", "Document refkey is of unknown type.");
                }

            }
            catch (Exception ex)
            {
                outError = ex.Message;
            }
            finally
            {
                // The family-member collection is released in finally on every path, including
                // exceptions.
                if (prevDelayComp.HasValue)
                    context.seApp.DelayCompute = prevDelayComp.Value;
                if (asmFoaMembers != null) Marshal.ReleaseComObject(asmFoaMembers);
            }

            return result;
        }

        /// <summary>
        /// Replaces the referenced occurrence with one of its alternates.
        /// </summary>
        /// <param name="context"></param>
        /// <param name="refKey"></param>
        /// <param name="altName"></param>
        /// <param name="options"></param>
        /// <param name="outError"></param>
        /// <returns></returns>
        public static bool ReplaceModel_ALT(SolidEdgeUtil.SolidEdgeContext context, string refKey, string altName, ReplaceModelOptions options, out string outError)
        {
            bool result = false;
            outError = "";
            Occurrence occ = null;
            try
            {
                // Alternates values starting with # mean the original design - skip the first character
                string targetAlternateName = altName;
                // A leading "#" is removed, so "#Bracket.par" is looked up as "Bracket.par".
                if (targetAlternateName.StartsWith("#"))
                {
                    targetAlternateName = targetAlternateName.Substring(1);
                }

                // Alternates are read from the resolved occurrence; an unknown key fails before
                // any file is checked.
                occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(context, refKey);
                if (occ == null)
                {
                    outError = "ReplaceModel_ALT: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                // The supplied name may not match the stored path exactly, so the first alternate
                // with the same file name is used as the real path.
                var altlist = SolidEdgeUtil.GetAlternates(occ, false);

                //The actual filepath/name could be different from the one provided. Get the alternate from the list
                string alternateFilename = "";
                foreach (var altLi in altlist)
                {
                    if (PathUtil.IsSameFileName(altLi, targetAlternateName))
                    {
                        alternateFilename = altLi;
                        break;
                    }
                }

                //If not in our list - maybe this filename is valid - but not in the replace list (perhaps was created manually?)
                if (string.IsNullOrEmpty(alternateFilename))
                {
                    //Make sure it doesn't appear to be a full file path
                    string rootPath = Path.GetDirectoryName(context.asmDoc.FullName);
                    // When the name is not among the alternates, it is resolved against the main
                    // assembly's folder and the occurrence's folder.
                    string occPath = Path.GetDirectoryName(occ.OccurrenceFileName);
                    PathUtil.FileResolve(rootPath, occPath, targetAlternateName, out alternateFilename);
                }

                // Neither the alternates nor the folder resolution produced a path, so the
                // alternate cannot be found.
                if (string.IsNullOrEmpty(alternateFilename)) {
                    outError = "ReplaceModel_ALT: " + string.Format(LanguageManager.LNG("actions_cant_find_alt", "Cannot find alternate: {0}"), targetAlternateName);
                    return false;
                }

                // Final check on the file, asserting it's a valid path name
                if (!File.Exists(alternateFilename))
                {
                    // A resolved path must also exist on disk before Replace is called.
                    outError = "ReplaceModel_ALT: " + string.Format(LanguageManager.LNG("actions_alt_not_found", "Alternate not found: {0}"), alternateFilename);
                    return false;
                }


                // Actual Alternate Replace...
                occ.Replace(alternateFilename, options.ReplaceAllInstances);
                result = true;

            }
            catch (Exception ex)
            {
                outError = ex.Message;
            }
            finally
            {
            }

            return result;
        }

        /// <summary>
        /// Checks run in a fixed order before anything changes: the main assembly key, an empty
        /// replacement path, an unresolved key and a missing file each fail first. Then it routes
        /// by kind: part-copy retargeting, a no-op for an unchanged path, structural frames, copy
        /// occurrences, and last a plain Replace.
        /// </summary>
        public static bool ReplaceModel_FILE(SolidEdgeUtil.SolidEdgeContext context, ref string refKey, string replaceFile, ReplaceModelOptions options, out string outError)
        {
            outError = "";
            Occurrence occ = null;
            SubOccurrence subocc = null;
            string oldpath = null;

            try
            {
                // The main assembly has no occurrence that could be replaced.
                if (refKey == "$MAINASMKEY$")
                {
                    outError = "ReplaceModel_FILE: " + LanguageManager.LNG("actions_cant_replace_main_asm", "Can't replace main assembly.");
                    return false;
                }

                if (string.IsNullOrEmpty(replaceFile))
                {
                    outError = "ReplaceModel_FILE: " + LanguageManager.LNG("actions_missing_replacement", "Missing replacement file.");
                    return false;
                }

                // The key may resolve to an occurrence, to a sub-occurrence, or to both; only when
                // both are null is it unknown.
                SolidEdgeUtil.GetOccurrenceFromBase64Key(context, refKey, out occ, out subocc);
                if (occ == null && subocc == null)
                {
                    outError = "ReplaceModel_FILE: " + ActionStrings.Unknown_Refkey;
                    return false;
                }

                if (!File.Exists(replaceFile))
                {
                    outError = "ReplaceModel_FILE: " + string.Format(LanguageManager.LNG("actions_replace_not_found", "Replace file not found: {0}"), replaceFile);
                    return false;
                }

                // In part-copy mode the occurrence is not replaced. Instead the document behind it
                // has the copied part named by OldPartCopyFile retargeted to the new file, without
                // copying missing files.
                if (options.ReplaceIntoPartCopy)
                {
                    return ReplacePartCopy((SolidEdgeDocument)(occ ?? subocc.ThisAsOccurrence).OccurrenceDocument, options.OldPartCopyFile, replaceFile, false, out outError);
                }

                // --------------------------
                // INSIDE ASM: REPLACE
                // --------------------------
                oldpath = SolidEdgeUtil.GetFilenameFromOcc(occ, subocc);
                // Replacing a file with the same path, ignoring case, is treated as success with
                // no change.
                if (string.Compare(replaceFile, oldpath, true) == 0)
                {
                    return true;
                }

                // Later steps need an occurrence, so one reached only through a sub-occurrence is
                // converted here.
                if (occ == null)
                {
                    occ = subocc.ThisAsOccurrence;
                }

                // A structural frame item is changed by pointing its frame's global document at
                // the new file. If the parent assembly cannot be resolved, the item falls through
                // to the normal paths below.
                if (occ.IsStructuralFrameItem)
                {
                    var parentasm = SolidEdgeUtil.GetParentAsmFromBase64Key(context, refKey);
                    if (parentasm != null)
                    {
                        StructuralFrame structFrame = parentasm.StructuralFrames.GetStructuralFrameByOccurrence(occ);
                        structFrame.GlobalDocument = replaceFile;
                        // After a 100 ms pause the assembly select command and then the numeric
                        // command are started on the main assembly document.
                        System.Threading.Thread.Sleep(100);
                        StartCommand(context.asmDoc, (int)SolidEdge.Constant.Interop.SolidEdgeCommandConstants.seAssemblySelectCommand);
                        StartCommand(context.asmDoc, 10231);
                        return true;
                    }
                }

                // A copy occurrence is handled by saving it under the new file name rather than by
                // Replace.
                if (occ.IsCopy)
                {
                    return SaveAs(context, refKey, string.Empty, replaceFile, SaveAsOptions.Default, out _, out outError);
                }


                // All Parts Mode (CLONE) - need to replace pc1..3 on each parent as well
                if (options.ReplaceParentCopyParts)
                {
                    // The occurrence's current file name is captured before Replace so parent
                    // copies can find the links that point to it.
                    var old_fn_only = occ.OccurrenceFileName;
                    var parentOccs = SolidEdgeUtil.GetParentAsmOccurrencesFromBase64Key(context, refKey);
                    if (parentOccs != null)
                    {

                        // Each parent occurrence that is a copy has its matching copied-part link
                        // retargeted; the results are discarded, so a failure there does not stop
                        // the replace.
                        @parentOccs.Where(o => o.IsCopy).ToList()
                        .ForEach(o =>
                        {
                            _ = ReplacePartCopy((SolidEdgeDocument)o.OccurrenceDocument, old_fn_only, replaceFile, false, out _);
                        });

                    }
                }

                // ReplaceAllInstances decides whether every instance of the file in the assembly
                // is swapped or only this occurrence.
                occ.Replace(replaceFile, options.ReplaceAllInstances);

                return true;


            }
            catch (Exception ex)
            {
                outError = ex.Message;
            }
            finally
            {
            }
            return false;
        }




        /// <summary>
        /// REPLACE PART COPY (referred to as REPLACE ALL PART COPIES in the commands)
        /// Recurse through doc types until find the asmdoc -- that's where we do the action
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="OldPartCopyRef"></param>
        /// <param name="NewPartCopyFile"></param>
        /// <param name="copyIfMissing"></param>
        /// <param name="outError"></param>
        /// <returns></returns>
        public static bool ReplacePartCopy(SolidEdgeDocument doc, string OldPartCopyRef, string NewPartCopyFile, bool copyIfMissing, out string outError)
        {
            outError = "";
            // Part and sheet-metal documents are handled here; assemblies go to
            // ReplaceAssemblyCopy; any other type fails.
            switch (doc.Type)
            {
                default:
                    outError = "ReplacePartCopy: Cannot handle this document type.";
                    return false;
                case DocumentTypeConstants.igPartDocument:
                case DocumentTypeConstants.igSheetMetalDocument:
                    break;
                case DocumentTypeConstants.igAssemblyDocument:
                    return ReplaceAssemblyCopy(SolidEdgeUtil.AsAssemblyDocument(doc), OldPartCopyRef, NewPartCopyFile, copyIfMissing, out outError);
            }
            // cntr counts copied parts from 1 in enumeration order, so it can be compared with a
            // 1-based index.
            int cntr = 0;
            int copyIndex = 0;
            // attempt to parse part copy index...
            bool matched = int.TryParse(OldPartCopyRef, out copyIndex);
            // The reference may be a number or CP1 to CP5 in any case; "cp2" gives index 2, and
            // "3" gives 3 through TryParse. Any other text is matched against copied-part names
            // and file names. A number with no matching position, such as 0 or a value past the
            // count, ends in the cannot-find error.
            switch (OldPartCopyRef.ToUpperInvariant())
            {
                case "CP1":
                    matched = true;
                    copyIndex = 1;
                    break;
                case "CP2":
                    matched = true;
                    copyIndex = 2;
                    break;
                case "CP3":
                    matched = true;
                    copyIndex = 3;
                    break;
                case "CP4":
                    matched = true;
                    copyIndex = 4;
                    break;
                case "CP5":
                    matched = true;
                    copyIndex = 5;
                    break;
                default:
                    break;
            }

            // Only the document's first model is searched; a document without a model, or a model
            // without copied parts, counts as success with nothing changed.
            Model mod = SolidEdgeUtil.GetFirstModel(doc);
            if (mod == null)
                return true;

            // No PartCopies - stop here...
            if (null == mod.CopiedParts || mod.CopiedParts.Count == 0)
                return true;

            // The first copied part that matches is retargeted and the method returns, so at most
            // one link changes per call.
            foreach (CopiedPart pc in mod.CopiedParts)
            {
                cntr++;
                if (matched)
                {
                    if (cntr == copyIndex) //careful! ValueWithSpecs == 'CP1' for integer values 1..
                    {
                        // When requested, the current link file is copied to the new path before
                        // retargeting, without overwriting a file already there.
                        if (copyIfMissing)
                            PathUtil.CopyFileNoOverwrite(pc.FileName, NewPartCopyFile);

                        pc.FileName = NewPartCopyFile;
                        return true;
                    }
                }
                else if (VBNetUtility.IsSameString(pc.Name, OldPartCopyRef) || PathUtil.IsSameFileName(pc.FileName, OldPartCopyRef))
                {
                    // A name or file-name match gets the same optional copy and retargeting as an
                    // index match.
                    if (copyIfMissing)
                        PathUtil.CopyFileNoOverwrite(pc.FileName, NewPartCopyFile);

                    pc.FileName = NewPartCopyFile;
                    return true;
                }
            }

            // No copied part matched the reference, and the error repeats it as given.
            outError = "ReplacePartCopy: Cannot find referenced link: " + OldPartCopyRef;
            return false;
        }
    }
}
