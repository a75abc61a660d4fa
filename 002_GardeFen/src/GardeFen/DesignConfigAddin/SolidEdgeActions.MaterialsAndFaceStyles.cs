/*
 * Reads and changes materials, sheet-metal gages, physical properties, face styles and drawing
 * links on Solid Edge documents. Most methods take a base64 reference key, resolve it through
 * SolidEdgeUtil against a SolidEdgeContext, and catch their own exceptions. They report problems
 * through out strings and return false, null or -1 instead. GetMass, GetVolume and GetArea all
 * delegate to GetPhysicalProperties, which switches DelayCompute off for the duration of the call
 * and restores it in its finally block. SetMaterialName calls GetMaterialLibrary both to choose a
 * library for internal components and to word its error message. DraftRelink works on a file path
 * through its own Revision Manager application, which it quits on every exit path.
 */
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using SolidEdge.Part.Interop;
using SolidEdge.RevisionManager.Interop;
using static GardeFen.DesignConfigAddin.SolidEdgeUtil;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace GardeFen.DesignConfigAddin
{
    partial class SolidEdgeActions
    {
        /// <summary>
        /// Replaces one link of sourceFile with newLink through a Revision Manager application
        /// started for this call alone. An empty oldLink selects the first link the dictionary
        /// enumerates; otherwise the link is matched with PathUtil.IsSameFileName. It returns false
        /// with a warning when the file has no links or no match. It returns true without saving
        /// when the link already points at newLink. On an exception it returns false with a message
        /// in errors. A successful replacement also returns a message in warnings, not in errors.
        /// </summary>
        public static bool DraftRelink(string sourceFile, string oldLink, string newLink, out string warnings, out string errors)
        {
            warnings = "";
            errors = "";
            string sFileName = Path.GetFileName(sourceFile);
            string sOldLinkFileName = Path.GetFileName(oldLink);
            string sNewLinkFileName = Path.GetFileName(newLink);

            SolidEdge.RevisionManager.Interop.Application seRevApp = new SolidEdge.RevisionManager.Interop.Application();
            try
            {
                // Keys are full link paths compared case-insensitively. Two links whose paths
                // differ only in case would make Add throw, and the catch turns that into an
                // error.
                Dictionary<string, Document> docLinks = new Dictionary<string, Document>(StringComparer.InvariantCultureIgnoreCase);
                var doc = (Document)seRevApp.Open(sourceFile);
                // Indexing the IDocAuto view with Type.Missing yields the documents linked from
                // the opened file; each one is stored under its FullName.
                foreach (Document item in ((IDocAuto)doc)[Type.Missing])
                {
                    docLinks.Add(item.FullName, item);
                }
                if (docLinks.Count == 0)
                {
                    warnings = "File '" + sFileName + "' appear not to have any valid link to replace.";
                    return false;
                }
                Document seLinkToReplace = null;
                string pathLinkToReplace = string.Empty;
                // Scans the link paths and stops at the first hit. When oldLink is empty the first
                // key examined wins at once, so the result depends on the dictionary's enumeration
                // order.
                foreach (var item in docLinks.Keys)
                {
                    if (string.IsNullOrEmpty(oldLink))
                    {
                        seLinkToReplace = docLinks[item];
                        pathLinkToReplace = item;
                        break;
                    }
                    if (PathUtil.IsSameFileName(item, oldLink))
                    {
                        seLinkToReplace = docLinks[item];
                        pathLinkToReplace = item;
                        break;
                    }
                }
                if (seLinkToReplace == null)
                {
                    warnings = "File '" + sFileName + "' appear not to contain link '" + sOldLinkFileName + "' to replace.";
                    return false;
                }
                // The reported old name is taken from the matched path rather than from oldLink.
                // That way the message names the real link even when oldLink was empty or spelled
                // differently.
                sOldLinkFileName = PathUtil.GetFileName(pathLinkToReplace);
                // IsSameFilePath compares the full paths, not only the names. A link with the same
                // file name in another folder is therefore still relinked.
                if (GardeFen.VisualBasic.Utility.VBNetUtility.IsSameFilePath(pathLinkToReplace, newLink))
                {
                    // already at newLink, same name/path, nothing to change, not an error
                    return true;
                }
                // SetPath retargets the chosen link, and SaveAllLinks on the opened document then
                // writes the links. Both calls are needed for the change to be stored.
                seLinkToReplace.SetPath(newLink);
                doc.SaveAllLinks();
                if (string.IsNullOrEmpty(oldLink))
                    warnings = "First link replaced for '" + sFileName + "': " + sOldLinkFileName + " --> " + sNewLinkFileName;
                else
                    warnings = "Link replaced for '" + sFileName + "': " + sOldLinkFileName + " --> " + sNewLinkFileName;
                return true;
            }
            catch (Exception e)
            {
                errors = "DraftRelink: " + e.Message;
                return false;
            }
            finally
            {
                // Runs on every exit, including the early returns and the catch, so the Revision
                // Manager application is always quit.
                if (seRevApp != null)
                    seRevApp.Quit();
            }
        }

        /// <summary>
        /// Returns the current material name of the document behind refKey, as reported by the
        /// application's material table. For an internal component it returns null and leaves
        /// outError empty, so a caller can tell "not applicable" from a failure by checking
        /// outError. An unresolved key returns null with an Unknown_Refkey message.
        /// </summary>
        public static string GetMaterialName(SolidEdgeContext context, string refKey, out string outError)
        {
            outError = "";
            SolidEdgeDocument seDocument = null;
            try
            {
                // Internal components are checked first because they have no document of their own
                // to pass to GetCurrentMaterialName.
                InternalComponent seIntComp = SolidEdgeUtil.GetInternalComponentFromBase64Key(context, refKey);
                if (seIntComp != null)
                {
                    return null;
                }
                seDocument = SolidEdgeUtil.GetDocumentFromBase64Key(context, refKey);
                if (seDocument == null)
                {
                    outError = "GetMaterialName: " + ActionStrings.Unknown_Refkey;
                    return null;
                }
                MatTable seMatTable = context.seApp.GetMaterialTable();
                string sOutMatName;
                seMatTable.GetCurrentMaterialName(seDocument, out sOutMatName);
                return sOutMatName;
            }
            catch (Exception e)
            {
                outError = e.Message;
                return null;
            }
            finally
            {
            }
        }

        /// <summary>
        /// Returns the mass from GetPhysicalProperties, or -1 when that call fails. The reason is
        /// in outError, which stays empty when the key is an internal component.
        /// </summary>
        public static double GetMass(SolidEdgeContext context, string refKey, out string outError)
        {
            double dMass, dVol, dArea;
            if (GetPhysicalProperties(context, refKey, out dMass, out dVol, out dArea, out outError))
                return dMass;
            return -1;
        }

        /// <summary>
        /// Same pattern as GetMass but returns the volume, or -1 on failure.
        /// </summary>
        public static double GetVolume(SolidEdgeContext context, string refKey, out string outError)
        {
            double dMass, dVol, dArea;
            if (GetPhysicalProperties(context, refKey, out dMass, out dVol, out dArea, out outError))
                return dVol;
            return -1;
        }

        /// <summary>
        /// Same pattern as GetMass but returns the surface area, or -1 on failure.
        /// </summary>
        public static double GetArea(SolidEdgeContext context, string refKey, out string outError)
        {
            double dMass, dVol, dArea;
            if (GetPhysicalProperties(context, refKey, out dMass, out dVol, out dArea, out outError))
                return dArea;
            return -1;
        }

        /// <summary>
        /// Fills mass, volume and area for the assembly, part, sheet-metal or weldment document
        /// behind refKey. All three stay 0 and the method returns false on failure. Assemblies are
        /// updated if stale and then read. The three part-like types either read model values, read
        /// user-entered values, or compute values from the document's density and accuracy,
        /// depending on PhysicalPropertiesStatus. An internal component returns false with an empty
        /// outError. Any other document type throws, and the catch turns that into outError.
        /// </summary>
        public static bool GetPhysicalProperties(SolidEdgeContext context, string refKey,
            out double dMass, out double dVolume, out double dArea, out string outError)
        {
            bool bResult = false;
            bool? bOldDelayCompute = null;
            dMass = 0;
            dVolume = 0;
            dArea = 0;
            outError = "";
            SolidEdgeDocument seDocument = null;
            Model seModel = null;
            try
            {
                InternalComponent seIntComp = SolidEdgeUtil.GetInternalComponentFromBase64Key(context, refKey);
                if (seIntComp != null)
                {
                    return false;
                }
                seDocument = SolidEdgeUtil.GetDocumentFromBase64Key(context, refKey);
                if (seDocument == null)
                {
                    outError = "GetPhysicalProperties: " + ActionStrings.Unknown_Refkey;
                    return false;
                }
                // The COM calls below need arrays of these sizes for the centers, centroids,
                // moments and axes. Only mass, volume and area leave this method; the rest is
                // scratch.
                object vtDensity = null, vtAccuracy = null;
                double dDensity = 0, dAccuracy = 0;
                int nFlags = 0;
                double dCenterMass = 0;
                Array vtCenterMass = Array.CreateInstance(typeof(double), 3);
                Array vtCenterVol = Array.CreateInstance(typeof(double), 3);
                Array vtCenterArea = Array.CreateInstance(typeof(double), 3);
                Array vtCentroids = Array.CreateInstance(typeof(double), 6);
                Array vtMMomentsofInertia = Array.CreateInstance(typeof(double), 3);
                Array vtPMomentsofInertia = Array.CreateInstance(typeof(double), 9);
                Array vtAxesofGyration = Array.CreateInstance(typeof(double), 3);
                Array vtPrincipalAxes = Array.CreateInstance(typeof(double), 3);
                Array vtMainAxes = Array.CreateInstance(typeof(double), 3);
                Array vtEndAxes = Array.CreateInstance(typeof(double), 3);

                // Saves DelayCompute and turns it off so the property reads and computations below
                // run immediately. The finally block puts the saved value back.
                bOldDelayCompute = context.seApp.DelayCompute;
                context.seApp.DelayCompute = false;

                switch (seDocument.Type)
                {
                    case DocumentTypeConstants.igAssemblyDocument:
                        AssemblyDocument seAssemDoc = SolidEdgeUtil.AsAssemblyDocument(seDocument);
                        // A stale assembly is updated first. If Update throws, the method returns
                        // a localized error instead of reading outdated values.
                        if (!seAssemDoc.PhysicalProperties.IsUpToDate)
                        {
                            try
                            {
                                seAssemDoc.PhysicalProperties.Update();
                            }
                            catch (Exception)
                            {
                                outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_err_update_phyprops", "Cannott update physical properties.");
                                return false;
                            }
                        }
                        bool bAssemblyIsEmpty = false;
                        bool bPropsAreCurrent;
                        // The empty-assembly flag is read but not used; only bPropsAreCurrent
                        // decides whether the values returned here are accepted.
                        seAssemDoc.PhysicalProperties.GetAssemblyPhysicalProperties(out dMass, out dVolume, out dArea,
                            vtCenterMass, vtCenterVol, vtCentroids,
                            vtMMomentsofInertia, vtPMomentsofInertia, vtEndAxes, vtAxesofGyration, vtPrincipalAxes,
                            out bAssemblyIsEmpty, out bPropsAreCurrent);
                        if (!bPropsAreCurrent)
                        {
                            outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_not_upToDate_phyprops", "Physical properties not updated");
                            return false;
                        }
                        bResult = true;
                        break;
                    // The density and accuracy read from the part's global parameters are the
                    // inputs for ComputePhysicalProperties in the None case. The (double) casts
                    // throw if a value is not a boxed double, and the outer catch reports that.
                    case DocumentTypeConstants.igPartDocument:
                        PartDocument sePartDoc = SolidEdgeUtil.AsPartDocument(seDocument);
                        sePartDoc.GetGlobalParameter(PartGlobalConstants.sePartGlobalDensity, out vtDensity);
                        dDensity = (double)vtDensity;
                        sePartDoc.GetGlobalParameter(PartGlobalConstants.sePartGlobalAccuracyForDensity, out vtAccuracy);
                        dAccuracy = (double)vtAccuracy;
                        // Only the first model is used. A null result is reported as a part
                        // without a base model.
                        seModel = sePartDoc.Models.Item(1);
                        if (seModel == null)
                        {
                            outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_no_base_model", "Part does not contain any base model, cannot compute physical properties.");
                            return false;
                        }
                        // There is no default branch here. A status other than Model, User or None
                        // leaves bResult false with an empty outError.
                        switch (sePartDoc.PhysicalPropertiesStatus)
                        {
                            case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_Model:
                                // seModel.GetPhysicalProperties is fast too; PhysicalProperties is only useful when loading a file 
                                seModel.GetPhysicalProperties(out nFlags,
                                    out dDensity, out dAccuracy, out dVolume, out dArea, out dMass, vtCenterMass, vtCenterVol,
                                    vtCentroids, vtMMomentsofInertia, vtPMomentsofInertia, vtEndAxes, out dCenterMass);
                                if (nFlags == 0)
                                {
                                    goto case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_None;
                                }
                                if (nFlags != 1)
                                {
                                    outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_need_recalc_phyprops", "Physical properties need a recomputation, cannot read from part.");
                                    return false;
                                }
                                bResult = true;
                                break;
                            case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_User:
                                // User status means the values were entered by hand, so they are
                                // read as stored, without any flag check.
                                sePartDoc.GetUserPhysicalProperties(out dVolume, out dArea, out dMass,
                                    out vtCenterMass, out vtCenterVol, out vtCentroids,
                                    out vtMMomentsofInertia, out vtPMomentsofInertia, out vtEndAxes);
                                bResult = true;
                                break;
                            case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_None:
                                // Computes the values from the density and accuracy. Any nFlags
                                // other than 1 is reported as the part having no physical
                                // properties.
                                seModel.ComputePhysicalProperties(dDensity, dAccuracy,
                                    out dVolume, out dArea, out dMass,
                                    vtCenterMass, vtCenterVol,
                                    vtCentroids, vtMMomentsofInertia, vtPMomentsofInertia, vtEndAxes,
                                    out dCenterMass, out nFlags);
                                if (nFlags != 1)
                                {
                                    outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_no_phyprops", "This part does not have physical properties defined.");
                                    return false;
                                }
                                bResult = true;
                                break;
                        }
                        break;
                    // Sheet metal follows the part branch exactly, using the sheet-metal global
                    // constants for density and accuracy.
                    case DocumentTypeConstants.igSheetMetalDocument:
                        SheetMetalDocument seSheetMetalDoc = SolidEdgeUtil.AsSheetMetalDocument(seDocument);
                        seSheetMetalDoc.GetGlobalParameter(SheetMetalGlobalConstants.seSheetMetalGlobalDensity, out vtDensity);
                        dDensity = (double)vtDensity;
                        seSheetMetalDoc.GetGlobalParameter(SheetMetalGlobalConstants.seSheetMetalGlobalAccuracyForDensity, out vtAccuracy);
                        dAccuracy = (double)vtAccuracy;
                        seModel = seSheetMetalDoc.Models.Item(1);
                        if (seModel == null)
                        {
                            outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_no_base_model", "Part does not contain any base model, cannot compute physical properties.");
                            return false;
                        }
                        switch (seSheetMetalDoc.PhysicalPropertiesStatus)
                        {
                            case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_Model:
                                // seModel.GetPhysicalProperties is fast too; PhysicalProperties is only useful when loading a file 
                                seModel.GetPhysicalProperties(out nFlags,
                                    out dDensity, out dAccuracy, out dVolume, out dArea, out dMass, vtCenterMass, vtCenterVol,
                                    vtCentroids, vtMMomentsofInertia, vtPMomentsofInertia, vtEndAxes, out dCenterMass);
                                if (nFlags == 0)
                                {
                                    goto case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_None;
                                }
                                if (nFlags != 1)
                                {
                                    outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_need_recalc_phyprops", "Physical properties need a recomputation, cannot read from part.");
                                    return false;
                                }
                                bResult = true;
                                break;
                            case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_User:
                                seSheetMetalDoc.GetUserPhysicalProperties(out dVolume, out dArea, out dMass,
                                    out vtCenterMass, out vtCenterVol, out vtCentroids,
                                    out vtMMomentsofInertia, out vtPMomentsofInertia, out vtEndAxes);
                                bResult = true;
                                break;
                            case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_None:
                                seModel.ComputePhysicalProperties(dDensity, dAccuracy,
                                    out dVolume, out dArea, out dMass,
                                    vtCenterMass, vtCenterVol,
                                    vtCentroids, vtMMomentsofInertia, vtPMomentsofInertia, vtEndAxes,
                                    out dCenterMass, out nFlags);
                                if (nFlags != 1)
                                {
                                    outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_no_phyprops", "This part does not have physical properties defined.");
                                    return false;
                                }
                                bResult = true;
                                break;
                        }
                        break;
                    // Weldments read their geometry from the first WeldmentModel instead of
                    // Models. Their model read returns no density or accuracy, so a jump to the
                    // None case computes with the global parameter values.
                    case DocumentTypeConstants.igWeldmentDocument:
                        WeldmentDocument seWeldDoc = SolidEdgeUtil.AsWeldmentDocument(seDocument);
                        seWeldDoc.GetGlobalParameter(WeldmentGlobalConstants.seWeldmentGlobalDensity, out vtDensity);
                        dDensity = (double)vtDensity;
                        seWeldDoc.GetGlobalParameter(WeldmentGlobalConstants.seWeldmentGlobalAccuracyForDensity, out vtAccuracy);
                        dAccuracy = (double)vtAccuracy;

                        // Get a pointer to the WeldmentModel
                        WeldmentModel oWeldmentModel = seWeldDoc.WeldmentModels.Item(1);
                        if (oWeldmentModel == null)
                        {
                            outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_no_base_model", "Part does not contain any base model, cannot compute physical properties.");
                            return false;
                        }
                        switch (seWeldDoc.PhysicalPropertiesStatus)
                        {
                            case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_Model:
                                // seModel.GetPhysicalProperties is fast too; PhysicalProperties is only useful when loading a file 
                                oWeldmentModel.GetPhysicalProperties(out nFlags,
                                    out dVolume, out dArea, out dMass, vtCenterMass, vtCenterVol,
                                    vtCentroids, vtMMomentsofInertia, vtPMomentsofInertia, vtEndAxes, out dCenterMass);
                                if (nFlags == 0)
                                {
                                    goto case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_None;
                                }
                                if (nFlags != 1)
                                {
                                    outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_need_recalc_phyprops", "Physical properties need a recomputation, cannot read from part.");
                                    return false;
                                }
                                bResult = true;
                                break;
                            case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_User:
                                seWeldDoc.GetUserPhysicalProperties(out dVolume, out dArea, out dMass,
                                    out vtCenterMass, out vtCenterVol, out vtCentroids,
                                    out vtMMomentsofInertia, out vtPMomentsofInertia, out vtEndAxes);
                                bResult = true;
                                break;
                            case PhysicalPropertiesStatusConstants.sePhysicalPropertiesStatus_None:
                                // The weldment computation takes an extra gap argument, which is
                                // passed as 0 here.
                                double rxWeldmentGap = 0;
                                oWeldmentModel.ComputePhysicalProperties(dDensity, dAccuracy, rxWeldmentGap,
                                    out dVolume, out dArea, out dMass,
                                    vtCenterMass, vtCenterVol, vtCentroids,
                                    vtMMomentsofInertia, vtPMomentsofInertia, vtEndAxes,
                                    out dCenterMass, out nFlags);
                                if (nFlags != 1)
                                {
                                    outError = "GetPhysicalProperties: " + GardeFen.Managers.LanguageManager.LNG("actions_no_phyprops", "This part does not have physical properties defined.");
                                    return false;
                                }
                                bResult = true;
                                break;
                        }
                        break;
                    default:
                        // Unsupported types such as drafts raise an exception that names the
                        // document type. The catch below converts it into outError.
                        throw new ApplicationException("GetPhysicalProperties: " + string.Format(GardeFen.Managers.LanguageManager.LNG("actions_not_implemented_env", "Not implemented yet for this environment: {0}"), seDocument.Type.ToString()));
                }
            }
            catch (Exception ex)
            {
                // Every exception thrown inside the try ends here, including the explicit throw
                // for unsupported types and bad casts. The method then returns false with the
                // exception text in outError.
                outError = ex.Message;
                bResult = false;
            }
            finally
            {
                if (bOldDelayCompute != null)
                    context.seApp.DelayCompute = (bool)bOldDelayCompute;
            }
            return bResult;
        }

        /// <summary>
        /// Returns the Style of the occurrence that refKey resolves to. When the key yields no
        /// occurrence, the method returns null with an Unknown_Refkey error, even if a document was
        /// found.
        /// </summary>
        public static string GetFaceStyleName(SolidEdgeContext context, string refKey, out string outError)
        {
            outError = "";
            SolidEdgeDocument seDocument = null;
            Occurrence occ = null;
            try
            {
                seDocument = SolidEdgeUtil.GetDocumentAndOccFromBase64Key(context, refKey, out occ);
                if (occ == null)
                {
                    outError = "GetFaceStyleName: " + ActionStrings.Unknown_Refkey;
                    return null;
                }
                return occ.Style;
            }
            catch (Exception ex)
            {
                outError = ex.Message;
                return null;
            }
            finally
            {
            }
        }


        /// <summary>
        /// Applies a material or, when SetGage is true, a sheet-metal gage to the document,
        /// occurrence document, sub-occurrence document or internal component behind refKey. An
        /// empty material returns true without resolving the key. In gage mode the material string
        /// names the gage table and gage, and it is checked against the gage Excel file before
        /// being applied. Failures set outError and return false. The material table is released as
        /// a COM object on every path.
        /// </summary>
        public static bool SetMaterialName(SolidEdgeContext context, string refKey, string material, bool SetGage, out string outError)
        {
            outError = "";

            MatTable matTable = null;
            try
            {
                object objectToApplyMaterial = null;
                // Returns before the key is resolved, so an empty material also succeeds when
                // refKey is invalid.
                if (string.IsNullOrEmpty(material))
                {
                    return true; // attempt to do nothing does nothing on purpose
                }
                // The key may resolve to a document, an Occurrence or a SubOccurrence. For
                // occurrences, the material goes to the internal component when there is one,
                // otherwise to the referenced document.
                object moObj = SolidEdgeUtil.GetAsmOrOccOrSuboccFromBase64Key(context, refKey);
                if (moObj == null)
                {
                    outError = "SetMaterialName: " + ActionStrings.Unknown_Refkey;
                    return false;
                }
                if (moObj is SolidEdgeDocument)
                {
                    objectToApplyMaterial = moObj;
                }
                else
                {
                    Occurrence occ = moObj as Occurrence;
                    if (occ != null)
                    {
                        if (occ.IsInternalComponent)
                            objectToApplyMaterial = occ.InternalComponent;
                        else
                            objectToApplyMaterial = occ.OccurrenceDocument;
                    }
                    else
                    {
                        SubOccurrence subOcc = moObj as SubOccurrence;
                        if (subOcc != null)
                        {
                            if (subOcc.IsInternalComponent)
                                objectToApplyMaterial = subOcc.InternalComponent;
                            else
                                objectToApplyMaterial = subOcc.SubOccurrenceDocument;
                        }
                    }
                }
                // Reached with null when the resolved object is none of the three handled types.
                if (objectToApplyMaterial == null)
                {
                    outError = "SetMaterialName: " + ActionStrings.Unknown_Refkey;
                    return false;
                }
                material = material.Trim();
                matTable = context.seApp.GetMaterialTable();
                // The resolved target becomes the table's active document before gage information
                // is read or a material is applied.
                matTable.SetActiveDocument(objectToApplyMaterial);
                string gage_gageName = "";
                string gage_gagePath = "";
                string gage_Table = "";
                string gage_TableName = "";
                bool isGageTable = false;
                string gage_materialName = "";
                if (SetGage)
                {
                    try
                    {
                        string gageName, gageFilePath, MTLGageTableName, DOCGageTableName;
                        int iMTLUsingExcel, iDOCUsingExcel, iCountBendRadiusVal, iCountBendAngleVals, iCountNFVals;
                        GardeFen.BaseAddin.SolidEdgeAddIn.LogDebug("Calling: GetPSMGaugeInfoForDoc(doc, out gageName, out gagePath,out iMTLUsingExcel, out MTLGageTableName, out iDOCUsingExcel, out DOCGageTableName,out iCountBendRadiusVal, out iCountBendAngleVals, out iCountNFVals)", 2);
                        // Reads the target's current gage name, gage file path and gage table.
                        // Failures are only logged, so gage mode can still continue with empty
                        // values. When DebugLevel is above 1 the exception is rethrown, and the
                        // outer catch reports it.
                        matTable.GetPSMGaugeInfoForDoc(objectToApplyMaterial, out gageName, out gageFilePath,
                            out iMTLUsingExcel, out MTLGageTableName, out iDOCUsingExcel, out DOCGageTableName,
                            out iCountBendRadiusVal, out iCountBendAngleVals, out iCountNFVals);
                        gage_gageName = gageName;
                        gage_Table = DOCGageTableName;
                        isGageTable = (iDOCUsingExcel == 1) ? true : false;
                        gage_gagePath = gageFilePath;
                        GardeFen.BaseAddin.SolidEdgeAddIn.LogDebug("Result: GetPSMGaugeInfoForDoc() --> gageName=" + gage_gageName + " gageTable=" + gage_Table, 2);
                    }
                    catch (Exception ex)
                    {
                        if (GardeFen.BaseAddin.SolidEdgeAddIn.DebugLevel > 1)
                        {
                            GardeFen.BaseAddin.SolidEdgeAddIn.LogDebug(ex);
                            throw;
                        }
                        SystemUtil.Debug(ex.Message);
                    }
                    // SafeUtil.Split with the separator set "\\/|" yields the table name first and
                    // the gage name second. If the string cannot be split, the whole string is
                    // taken as the gage name and the target's current gage table is used. Without
                    // a current table this is an error.
                    if (!SafeUtil.Split(material, "\\/|", out gage_TableName, out gage_materialName))
                    {
                        if (string.IsNullOrEmpty(gage_Table))
                        {
                            outError = "SetMaterialName: Gage must be specified in the format: <GageTableName>/<GageName>";
                            return false;
                        }
                        gage_TableName = gage_Table;
                        gage_materialName = material;
                    }
                    // When both the table and the gage equal the current ones, the method returns
                    // true before touching the gage file.
                    if (SafeUtil.IsSameString(gage_Table, gage_TableName) && SafeUtil.IsSameString(gage_gageName, gage_materialName))
                    {
                        return true; // same gage table and gage, nothing to change
                    }
                    // The gage file comes from the target first and falls back to the material
                    // table's default. It must be non-empty and must exist on disk before
                    // validation.
                    string gageFile = gage_gagePath;
                    if (string.IsNullOrEmpty(gageFile))
                    {
                        matTable.GetDefaultGageFileName(out gageFile);
                    }
                    if (string.IsNullOrEmpty(gageFile))
                    {
                        outError = "SetMaterialName: Material Table is not associated to any Gage Excel File";
                        return false;
                    }
                    if (!File.Exists(gageFile))
                    {
                        outError = "SetMaterialName: Gage Excel File not found: " + gageFile;
                        return false;
                    }
                    // PerformGageDataValidation confirms that the table and gage exist in the
                    // file. This catches a wrong name before any apply call is made.
                    if (!matTable.PerformGageDataValidation(gageFile, gage_TableName, gage_materialName))
                    {
                        outError = "SetMaterialName: Gage specified do not exist: " + gage_TableName + "/" + gage_materialName;
                        return false;
                    }
                }
                try
                {
                    // Internal components belong to context.asmDoc, so they are passed as a
                    // one-element array to the assembly-level apply methods. Documents use the
                    // document-level calls.
                    InternalComponent refComp = objectToApplyMaterial as InternalComponent;
                    if (refComp != null)
                    {
                        // The library is looked up before applying and may be null when no library
                        // lists the material.
                        string materialLibrary = GetMaterialLibrary(matTable, material);
                        Array arrComp = Array.CreateInstance(typeof(InternalComponent), 1);
                        arrComp.SetValue(refComp, 0);
                        if (SetGage)
                        {
                            matTable.ApplyGageFromGageTableToInternalComponents(context.asmDoc, 1, ref arrComp, gage_materialName, gage_TableName);
                        }
                        else
                        {
                            matTable.ApplyMaterialToInternalComponents(context.asmDoc, 1, ref arrComp, material, materialLibrary);
                        }
                    }
                    else
                    {
                        if (SetGage)
                        {
                            matTable.ApplyGageFromGageTableToDoc(objectToApplyMaterial, gage_materialName, gage_TableName);
                        }
                        else
                        {
                            matTable.ApplyMaterial(objectToApplyMaterial, material);
                        }
                    }
                    return true;
                }
                catch (Exception ex)
                {
                    // Any apply exception becomes a message. For materials, a second library
                    // lookup decides between "exists but cannot be applied" and "not found".
                    if (SetGage)
                    {
                        outError = "SetMaterialName: Cannot apply gage [" + material + "] to document: " + ex.Message;
                    }
                    else
                    {
                        bool exists = GetMaterialLibrary(matTable, material) != null;
                        if (exists)
                        {
                            outError = "SetMaterialName: " + string.Format(GardeFen.Managers.LanguageManager.LNG("actions_cant_apply_mat", "Material [{0}] exists but cannot be applied. Please try again."), material);
                        }
                        else
                        {
                            outError = "SetMaterialName: " + string.Format(GardeFen.Managers.LanguageManager.LNG("actions_mat_not_found", "Material [{0}] not found."), material);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                outError = ex.Message;
            }
            finally
            {
                // Releases the material table on every exit. Paths that reach here without
                // returning true fall through to return false.
                if (matTable != null)
                    Marshal.ReleaseComObject(matTable);
            }
            return false;
        }
        /// <summary>
        /// Gets the material library of the requested material or null if does not exist
        /// </summary>       
        private static string GetMaterialLibrary(MatTable matTable, string material)
        {
            string result = null;
            matTable.GetMaterialLibraryList(out object outVar, out int _);
            if (outVar == null)
                return null;
            string[] libraries = ((object[])outVar).Cast<string>().ToArray();
            foreach (string library in libraries)
            {
                matTable.GetMaterialListFromLibrary(library, out int _, out object outVarMaterialList);
                if (outVarMaterialList == null)
                {
                    continue;
                }
                string[] materialList = ((object[])outVarMaterialList).Cast<string>().ToArray();
                if (materialList.Contains(material, StringComparer.OrdinalIgnoreCase))
                {
                    result = library;
                    break;
                }
            }
            return result;
        }       

        /// <summary>
        /// Sets the face style of a part occurrence or sub-occurrence behind refKey. An empty style
        /// returns true without resolving the key. A subassembly is rejected. If the direct
        /// assignment throws and the parent assembly defines the style, the style is copied into
        /// the topmost assembly that is not in-place activated and the assignment is tried once
        /// more. Returns false with outError when the style still is not applied.
        /// </summary>
        public static bool SetFaceStyle(SolidEdgeContext context, string refKey, string facestyle, out string outError, out string outWarning)
        {
            outError = "";
            outWarning = "";
            object occObj = null;
            try
            {
                if (string.IsNullOrEmpty(facestyle))
                {
                    return true;
                }
                facestyle = facestyle.Trim();
                occObj = SolidEdgeUtil.GetOccOrSuboccFromBase64Key(context, refKey);
                if (occObj == null)
                {
                    outError = "SetFaceStyle: " + ActionStrings.Unknown_Refkey;
                    return false;
                }
                bool bApplied = false;
                // Occurrences and sub-occurrences are checked separately, and bApplied from either
                // branch decides the result at the end.
                if (SolidEdgeUtil.IsOccurrence(occObj))
                {
                    Occurrence occ = occObj as Occurrence;
                    if (occ.Subassembly)
                    {
                        outError = "SetFaceStyle: " + GardeFen.Managers.LanguageManager.LNG("actions_model_cant_be_asm", "Model can not be an assembly.");
                        return false;
                    }
                    try
                    {
                        // An exception here is swallowed on purpose; it only leaves bApplied false
                        // so the copy-and-retry path below runs.
                        occ.Style = facestyle;
                        bApplied = true;
                    }
                    catch { }
                    // maybe style applies to container assembly --> copy stylesheet in topmost assembly
                    if (!bApplied)
                    {
                        // The copy is attempted only when the parent assembly actually defines the
                        // style. outWarning is set before the retry, so it remains even if the
                        // second assignment also fails and an error is returned.
                        AssemblyDocument seAssemDoc = SolidEdgeUtil.GetParentAssemblyFromOcc(occ);
                        if (seAssemDoc != null)
                        {
                            if (SolidEdgeUtil.FaceStyleExist((SolidEdgeDocument)seAssemDoc, facestyle))
                            {
                                AssemblyDocument seTopmost = SolidEdgeUtil.GetFirstNotInPlaceActivatedAssembly(context.seApp);
                                if (seTopmost != null)
                                {
                                    CopyFaceStyle((SolidEdgeDocument)seAssemDoc, (SolidEdgeDocument)seTopmost, facestyle);
                                    outWarning = "FaceStyle '" + facestyle + "' has been copied to topmost assembly to apply style to part instance.";
                                    try
                                    {
                                        occ.Style = facestyle;
                                        bApplied = true;
                                    }
                                    catch { }
                                }
                            }
                        }
                    }
                }
                // Mirrors the occurrence branch for a SubOccurrence, with the same subassembly
                // check, swallowed first attempt, and copy-to-topmost retry.
                if (SolidEdgeUtil.IsSubOccurrence(occObj))
                {
                    SubOccurrence subOcc = occObj as SubOccurrence;
                    if (subOcc.Subassembly)
                    {
                        outError = "SetFaceStyle: " + GardeFen.Managers.LanguageManager.LNG("actions_model_cant_be_asm", "Model can not be an assembly.");
                        return false;
                    }
                    try
                    {
                        subOcc.Style = facestyle;
                        bApplied = true;
                    }
                    catch { }
                    // maybe style applies to container assembly --> copy stylesheet in topmost assembly
                    if (!bApplied)
                    {
                        AssemblyDocument seAssemDoc = SolidEdgeUtil.GetParentAssemblyFromOcc(subOcc);
                        if (seAssemDoc != null)
                        {
                            if (SolidEdgeUtil.FaceStyleExist((SolidEdgeDocument)seAssemDoc, facestyle))
                            {
                                AssemblyDocument seTopmost = SolidEdgeUtil.GetFirstNotInPlaceActivatedAssembly(context.seApp);
                                if (seTopmost != null)
                                {
                                    CopyFaceStyle((SolidEdgeDocument)seAssemDoc, (SolidEdgeDocument)seTopmost, facestyle);
                                    outWarning = "FaceStyle '" + facestyle + "' has been copied to topmost assembly to apply style to part instance.";
                                    try
                                    {
                                        subOcc.Style = facestyle;
                                        bApplied = true;
                                    }
                                    catch { }
                                }
                            }
                        }
                    }
                }
                // Reached when neither branch applied the style. This includes an object that is
                // neither an occurrence nor a sub-occurrence.
                if (!bApplied)
                {
                    outError = "SetFaceStyle: " + string.Format(GardeFen.Managers.LanguageManager.LNG("actions_cant_apply_style", "Cannot apply this style: {0}"), facestyle);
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
            }
        }
    }
}
