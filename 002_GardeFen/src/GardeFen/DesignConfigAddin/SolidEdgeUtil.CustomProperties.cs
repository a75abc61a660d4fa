/*
 * Reads, writes and deletes Solid Edge document properties, and collects variable lists from
 * files, documents and occurrences. Document-level methods follow one chain: doc.Properties, then
 * the "Custom" or "ProjectInformation" set, then a single Property. The COM objects met along the
 * way are released in a finally block. Occurrence and sub-occurrence values go through their
 * string indexers, and sub-occurrences fall back to ThisAsOccurrence. Most methods swallow COM
 * exceptions and report failure as false, an empty string or null.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using SolidEdge.Framework.Interop;
using SolidEdge.Assembly.Interop;
using SolidEdge.Draft.Interop;
using System.Runtime.InteropServices;

using System.Windows.Forms;
using GardeFen.VisualBasic.Utility;

namespace GardeFen.DesignConfigAddin
{
    public partial class SolidEdgeUtil
    {
        //Overload Propname retrieval function
        public static bool HasCustomProperty(this Occurrence occ, String propname)
        {
            // A null occurrence, or an empty property name, counts as "no property", so these
            // guards return false before any COM object is touched.
            if (occ == null)
                return false;
            else
            {
                if (string.IsNullOrEmpty(propname))
                {
                    return false;
                }
                else
                {
                    String propValue = string.Empty;
                    // The flag is a local constant set to true, so the lookup block always runs;
                    // if it were false, propValue would stay empty and the method would return
                    // false.
                    var USE_FILE_OPEN = true;

                    if(USE_FILE_OPEN)
                    {
                        // Goes through the occurrence's underlying document, so the property found
                        // is the one stored in the part or assembly file that the occurrence
                        // points to.
                        SolidEdgeDocument doc = (SolidEdgeDocument)occ.OccurrenceDocument;
                        if (doc == null)
                            return false;
                        PropertySets propsets = (PropertySets)doc.Properties;
                        if (propsets == null || propsets.Count == 0)
                            return false;
                        SolidEdge.Framework.Interop.Properties props = propsets.Item("Custom") as SolidEdge.Framework.Interop.Properties;
                        if (props == null || props.Count == 0)
                            return false;
                        Property prop = null;

                        try
                        {
                            // Solid Edge reports a missing name by throwing rather than returning
                            // null; the empty catch below keeps propValue empty, so a missing
                            // property ends in false.
                            prop = (Property)props.Item(propname);
                            if (prop == null)
                                return false; //custom property not found
                            else
                                propValue = GetPropValue(prop);
                        }
                        catch { }
                        finally { InteropUtility.SafeReleaseComObject(ref prop); InteropUtility.SafeReleaseComObject(ref props); InteropUtility.SafeReleaseComObject(ref propsets); }
                    }

                    // Returns true only for a non-empty value, so a property that exists but holds
                    // an empty string also reports false.
                    return propValue.Length > 0;
                }
            }
        }

        /// <summary>
        /// Unlike the occurrence overload, this one does not check the set counts first; a missing
        /// "Custom" set or name surfaces as an exception inside the try, and the method returns
        /// false.
        /// </summary>
        [DebuggerHidden]
        public static bool HasCustomProperty(this SolidEdgeDocument doc, String propname)
        {
            if (doc == null)
                return false;

            PropertySets propsets = (PropertySets)doc.Properties;
            SolidEdge.Framework.Interop.Properties props = propsets.Item("Custom") as SolidEdge.Framework.Interop.Properties;
            Property prop = null;
            string propval = string.Empty;

            //get custom user's property
            try
            {
                prop = (Property)props.Item(propname);
                if (prop == null)
                    return false; //custom property not found
                else
                    propval = GetPropValue(prop);
            }
            catch { }
            finally { InteropUtility.SafeReleaseComObject(ref prop); InteropUtility.SafeReleaseComObject(ref props); InteropUtility.SafeReleaseComObject(ref propsets); }

            return propval.Length > 0;
        }

        #region Get and Set Occurrence Property Values
        /// <summary>
        /// Takes an untyped object so one call can serve both SubOccurrence and Occurrence. The
        /// order is: sub-occurrence indexer, then its ThisAsOccurrence, then the Occurrence
        /// indexer. "" is returned for null input or when every attempt throws, so callers cannot
        /// tell a failure from a genuinely empty value.
        /// </summary>
        [DebuggerHidden]
        public static string GetOccurrenceProperty(
            Object genericocc,
            string propname)
        {
            if (genericocc == null)
                return "";

            SubOccurrence subocc = genericocc as SubOccurrence;
            if (subocc != null)
            {
                //try get through legacy method
                try { return subocc[propname]; } catch { }

                //try to get using this method as odd situations arise with './[SubOccurrenceName>thisasoccurrence' 
                //in certain circumstances subOcc gets to refer to the z00 subocc object and no longer refers to the 
                //assembly or other real component. A memeber error on the 'thisasoccurrence' member fails in these
                //situations.
                try { return subocc.ThisAsOccurrence[propname]; } catch { }
            }
            Occurrence occ = genericocc as Occurrence;
            if (occ != null)
            {
                try { return occ[propname]; } catch { }
            }
            return "";
        }

        [DebuggerHidden]
        public static bool SetOccurrenceProperty(Occurrence occ, string propname, string propvalue)
        {
            if (occ == null)
                return false;
            // Success means only that the indexer setter did not throw; nothing here saves the
            // owning document.
            try { occ[propname] = propvalue; return true; } catch { }
            return false;
        }
        [DebuggerHidden]
        public static bool SetOccurrenceProperty(SubOccurrence subocc, string propname, string propvalue)
        {
            if (subocc == null)
                return false;
            // The direct sub-occurrence indexer is tried first; only when it throws does the
            // ThisAsOccurrence path below get a chance.
            try { subocc[propname] = propvalue; return true; } catch { }

            //try to set using this method as odd situations arise with './[SubOccurrenceName>thisasoccurrence' 
            //in certain circumstances subOcc gets to refer to the z00 subocc object and no longer refers to the 
            //assembly or other real component. A memeber error on the 'thisasoccurrence' member fails in these
            //situations.
            try { subocc.ThisAsOccurrence[propname] = propvalue; return true; }
            catch { }
            return false;

        }
        #endregion

        #region Setting Document Custom Property Values

        /// <summary>
        /// Upserts a custom property: a failed lookup leaves prop null and the name is added with
        /// the value, otherwise the existing Value is overwritten through late binding. Any failure
        /// is swallowed, so the caller gets no signal either way.
        /// </summary>
        public static void SetCustomProperty(this SolidEdgeDocument doc, string propname, string propvalue)
        {
            if (doc == null)
                return;

            PropertySets propsets = (PropertySets)doc.Properties;
            SolidEdge.Framework.Interop.Properties props = propsets.Item("Custom") as SolidEdge.Framework.Interop.Properties;
            Property prop = null;

            try
            {
                try { prop = (Property)props.Item(propname); }
                catch { }

                if (prop == null)
                    props.Add(propname, propvalue);
                else
                    LateBindingUtil.SetProperty<string>(prop, "Value", propvalue);
                // Save persists the change to the custom set; without it the new value would not
                // be stored with the document.
                props.Save();
            }
            catch { }
            finally { InteropUtility.SafeReleaseComObject(ref prop); InteropUtility.SafeReleaseComObject(ref props); InteropUtility.SafeReleaseComObject(ref propsets); }
        }


        /// <summary>
        /// Deleting a name that is not present is a no-op; it returns before Save, and the finally
        /// block still releases the COM objects.
        /// </summary>
        public static void DelCustomProperty(this SolidEdgeDocument doc, string propname)
        {
            if (doc == null)
                return;

            PropertySets propsets = (PropertySets)doc.Properties;
            SolidEdge.Framework.Interop.Properties props = propsets.Item("Custom") as SolidEdge.Framework.Interop.Properties;
            Property prop = null;

            try
            {
                try { prop = (Property)props.Item(propname); }
                catch { }

                if (prop == null)
                    return;
                prop.Delete();
                props.Save();
            }
            catch { }
            finally { InteropUtility.SafeReleaseComObject(ref prop); InteropUtility.SafeReleaseComObject(ref props); InteropUtility.SafeReleaseComObject(ref propsets); }

        }

        #endregion

        #region Get DocNum, Rev, Prj from SE Docs

        /// <summary>
        /// Reads document number, revision and project straight from a file on disk through the
        /// property automation library, creating its property-set object by class id, so no Solid
        /// Edge document has to be opened. It returns false for a missing file, a missing
        /// "ProjectInformation" set or any exception.
        /// </summary>
        public static bool GetDocNumRevPrjFromSEFile
            (string seFile, ref string DocNum, ref string DocRev, ref string DocPrj)
        {
            if (!File.Exists(seFile))
                return false;

            SolidEdge.PropAuto.Interop.PropertySets propsets = null;
            SolidEdge.PropAuto.Interop.IJProperties props = null;

            try
            {
                propsets = (SolidEdge.PropAuto.Interop.PropertySets)SolidEdgeHost.Activation.CreateInstance(
                      new Guid("AED8FE60-3129-11D1-BC83-0800360E1E02"));
                ((SolidEdge.PropAuto.Interop.IJPropertySets)propsets).Open(seFile, true);
                props = propsets["ProjectInformation"];
                if (props == null)
                    return false;

                // IDs 2, 3 and 4 are read into DocNum, DocRev and DocPrj in that order. A null
                // Value yields null, not "". If a later read throws, the earlier ref values stay
                // assigned even though the method returns false.
                DocNum = (string)props.get_PropertyByID(2).Value?.ToString();
                DocRev = (string)props.get_PropertyByID(3).Value?.ToString();
                DocPrj = (string)props.get_PropertyByID(4).Value?.ToString();
                
                return true;
            }
            catch { return false; }
            finally { 
                if (props!=null) Marshal.ReleaseComObject(props);
                if (propsets!=null) Marshal.ReleaseComObject(propsets);
            }
        }
        /// <summary>
        /// Same three fields as GetDocNumRevPrjFromSEFile, but taken from a document reference that
        /// ToSolidEdgeDocument converts. Values are routed through GetPropValue rather than
        /// Value.ToString.
        /// </summary>
        public static bool GetDocNumRevPrjFromSEDocRef
            (Object DocRef, ref string DocNum, ref string DocRev, ref string DocPrj)
        {
            PropertySets propsets = null;
            SolidEdge.Framework.Interop.Properties props = null;

            try
            {
                SolidEdgeDocument doc = ToSolidEdgeDocument(DocRef);
                if (doc == null)
                    return false;
                propsets = (PropertySets)doc.Properties;
                props  = (SolidEdge.Framework.Interop.Properties)propsets.Item("ProjectInformation");

                DocNum = GetPropValue(props.PropertyByID(2));
                DocRev = GetPropValue(props.PropertyByID(3));
                DocPrj = GetPropValue(props.PropertyByID(4));

                return true;
            }
            catch { }
            finally
            {
                // Release is guarded by IsComObject, so a reference that is not a runtime-callable
                // wrapper is never passed to ReleaseComObject.
                if (props != null && System.Runtime.InteropServices.Marshal.IsComObject(props)) System.Runtime.InteropServices.Marshal.ReleaseComObject(props);
                if (propsets != null && System.Runtime.InteropServices.Marshal.IsComObject(propsets)) System.Runtime.InteropServices.Marshal.ReleaseComObject(propsets);
            }
            return false;
        }

        #endregion

        #region Get Variables from Docs
        /// <summary>
        /// Records the active document before GetDocumentFromFile may open seFile. Activation is
        /// restored only when this call opened the file, so an already-open file does not change
        /// the user's active window. Returns null when no document is obtained.
        /// </summary>
        public static List<VariableItem> GetVariables
            (SolidEdge.Framework.Interop.Application seApp, string seFile, E_VarSelectorType varSelType, OpenModeEnum openMode = OpenModeEnum.LoadUnactivatedIfMissing)
        {
            bool OpenedSEDoc = false;
            SolidEdgeDocument actDoc = (SolidEdgeDocument)seApp.ActiveDocument;
            try
            {
                SolidEdgeDocument doc =  GetDocumentFromFile(seApp, seFile, openMode, out OpenedSEDoc);
                if (doc != null)
                {
                    return GetVariables(doc, varSelType);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                if ((actDoc != null) && (OpenedSEDoc))
                {
                    actDoc.Activate();
                }
            }
            return null;
        }

        /// <summary>
        /// Dispatches on runtime type, testing Occurrence before SolidEdgeDocument. Null gives
        /// null, and any other type throws ArgumentException.
        /// </summary>
        public static List<VariableItem> GetVariables(Object genericDoc, E_VarSelectorType varSelType)
        {
            if (genericDoc == null)
                return null;

            Occurrence occ = genericDoc as Occurrence;
            if(occ != null) 
            {
                if (occ != null) 
                    return GetVariables(occ, varSelType);
            }
            SolidEdgeDocument seDoc = genericDoc as SolidEdgeDocument;
            if(seDoc != null) 
            {
                if (seDoc != null) 
                    return GetVariables(seDoc, varSelType);
            }
            // should never reach this point but adding pedantic exception back in to 
            // assist with debugging if any other weird assertions happen.
            throw new System.ArgumentException("GetVariables: Invalid genericdoc passed.");

        }

        public static List<VariableItem> GetVariables(Occurrence occ, E_VarSelectorType varSelType)
        {
            if (occ == null)
                return null;

            // Internal components yield an empty list rather than null, so callers can tell "valid
            // occurrence with no variables to read" from the null returned for a missing
            // occurrence.
            if (occ.IsInternalComponent)
                return new List<VariableItem>();

            // Variables are read from the occurrence's own document, using the same path as a
            // directly supplied document.
            SolidEdgeDocument doc = (SolidEdgeDocument)occ.OccurrenceDocument;
            return GetVariables(doc, varSelType);
        }
        #endregion Get Variables

    }
}
