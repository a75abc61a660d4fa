/*
 * Reads and writes Solid Edge document properties three ways: by file path through a standalone
 * property-storage COM object, on assembly occurrences through their occurrence indexers, and on
 * an open document's ProjectInformation set. SetPropertyValueByFile first looks for the file among
 * open documents and hands the work to SetPropertyValueByDoc. It opens the file's property sets
 * itself only when no open document is found, and it uses SplitPropClass to turn a reference into
 * a set name and a property name. The occurrence methods load the parent assembly's custom
 * occurrence properties before using the indexers. COM objects are released with
 * Marshal.ReleaseComObject in finally blocks or before returning.
 */
using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin
{
    internal partial class SolidEdgeActions
    {
        /// <summary>
        /// Returns true once one property has been written. On false, outError carries a message.
        /// When the file is not open, outError holds the exception text if any COM call or value
        /// parse throws.
        /// </summary>
        public static bool SetPropertyValueByFile(SolidEdge.Framework.Interop.Application seApp, string seFile, string propName, string propValue, out string outError)
        {
            SolidEdge.Framework.Interop.SolidEdgeDocument doc;
            string propClass;
            SolidEdge.PropAuto.Interop.PropertySets propSets;
            bool wasAlreadyOpen;
            // LocateOnly only looks for a document that is already open. When one is found, the
            // write goes through the open document instead of the file on disk, so the two never
            // compete for the same file.
            doc = SolidEdgeUtil.GetDocumentFromFile(seApp, seFile, SolidEdgeUtil.OpenModeEnum.LocateOnly, out wasAlreadyOpen);
            if (doc != null)
            {
                return SetPropertyValueByDoc(doc, propName, propValue, out outError);
            }
            // This is the first point where outError is assigned on the file path. Each return
            // below either keeps it empty or replaces it.
            outError = "";
            if (!File.Exists(seFile))
            {
                outError = "SetPropertyValue: File not found: " + seFile;
                return false;
            }
            if (string.IsNullOrEmpty(propName))
            {
                outError = "SetPropertyValue: " + LanguageManager.LNG("actions_missing_prop_name", "Missing property name.");
                return false;
            }
            // Custom is the default set. A reference that SplitPropClass cannot split leaves
            // propClass as "Custom" and propName as the whole reference, so a bare name is treated
            // as a custom property.
            propClass = "Custom";
            SplitPropClass(propName, ref propClass, ref propName);
            // The property-sets COM object is created by class id, so it works on the file without
            // a running document. Everything after this point must close and release it, which the
            // catch and finally blocks below do.
            propSets = (SolidEdge.PropAuto.Interop.PropertySets)SolidEdgeHost.Activation.CreateInstance(new Guid("AED8FE60-3129-11D1-BC83-0800360E1E02"));
            try
            {
                ((SolidEdge.PropAuto.Interop.IJPropertySets)propSets).Open(seFile, false);
                // Each property set in the file is visited in turn. Only the set whose name equals
                // propClass is handled, and every matching branch returns from inside the loop.
                foreach (SolidEdge.PropAuto.Interop.IJProperties prop in propSets)
                {
                    string prpClass = prop.Name;
                    // string.Compare here is case-sensitive, so a reference whose set part reads
                    // "projectinformation" skips a set named "ProjectInformation". The lowercase
                    // switch below only matters after that exact match.
                    if (string.Compare(prpClass, propClass) != 0) continue;
                    switch (prpClass.ToLowerInvariant())
                    {
                        case "summaryinformation":
                            switch (propName.ToLowerInvariant())
                            {
                                case "author":
                                    {
                                        // Each named property maps to a fixed numeric ID within
                                        // its set; for example, "author" writes ID 4 and "title"
                                        // writes ID 2. Save is called on the set, and then the
                                        // return passes through the finally block.
                                        prop.get_PropertyByID(4).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                                case "title":
                                    {
                                        prop.get_PropertyByID(2).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                                case "subject":
                                    {
                                        prop.get_PropertyByID(3).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                                case "comments":
                                    {
                                        prop.get_PropertyByID(6).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                                case "keywords":
                                    {
                                        prop.get_PropertyByID(5).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                            }

                            // When the set is known but the name is not listed, control leaves the
                            // switch. The set is released, the loop goes on, and the call ends
                            // with the unknown-propset message.
                            break;
                        case "documentsummaryinformation":
                            switch (propName.ToLowerInvariant())
                            {
                                case "category":
                                    {
                                        prop.get_PropertyByID(2).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                                case "company":
                                    {
                                        prop.get_PropertyByID(15).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                            }

                            break;
                        case "extendedsummaryinformation":
                            switch (propName.ToLowerInvariant())
                            {
                                case "username":
                                    {
                                        prop.get_PropertyByID(8).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                                case "status":
                                    {
                                        // Status is stored as an integer. A value such as "3" is
                                        // accepted, while text such as "draft" makes int.Parse
                                        // throw, which the outer catch turns into outError.
                                        prop.get_PropertyByID(7).Value = int.Parse(propValue);
                                        prop.Save();
                                        return true;
                                    }
                            }

                            break;
                        case "projectinformation":
                            switch (propName.ToLowerInvariant())
                            {
                                case "documentnumber":
                                    {
                                        prop.get_PropertyByID(2).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                                case "revision":
                                    {
                                        prop.get_PropertyByID(3).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                                case "projectname":
                                    {
                                        prop.get_PropertyByID(4).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                            }

                            break;
                        case "mechanicalmodeling":
                            switch (propName.ToLowerInvariant())
                            {
                                case "material":
                                    {
                                        prop.get_PropertyByID(3).Value = propValue;
                                        prop.Save();
                                        return true;
                                    }
                            }

                            break;
                        case "custom":
                            {
                                SolidEdge.PropAuto.Interop.IJProperty propg;
                                propg = null;
                                try
                                {
                                    // Any exception from the indexer lookup is swallowed, so a
                                    // missing name leaves propg null instead of failing the call.
                                    propg = (SolidEdge.PropAuto.Interop.IJProperty)prop[propName];
                                }
                                catch
                                {
                                }
                                if (propg == null)
                                {
                                    // A custom property that does not exist yet is created with
                                    // the raw string. No type conversion happens on this path.
                                    prop.Add(propName, propValue);
                                    prop.Save();
                                    return true;
                                }
                                // The existing property's data type decides how the string is
                                // converted, so a custom property keeps its type when it is
                                // overwritten.
                                PropertyItem.EPropertyDataType dataType = SolidEdgeUtil.GetPropertyType(propg);
                                switch (dataType)
                                {
                                    case PropertyItem.EPropertyDataType.numeric:
                                        // Commas become dots before the invariant-culture parse,
                                        // so "12,5" and "12.5" both store 12.5.
                                        propg.Value = double.Parse(propValue.Replace(",", "."), CultureInfo.InvariantCulture);
                                        prop.Save();
                                        return true;
                                    case PropertyItem.EPropertyDataType.boolean:
                                        // bool.Parse accepts "true" or "False" in any letter case,
                                        // but not "1" or "yes". Those throw and end in the catch.
                                        propg.Value = bool.Parse(propValue);
                                        prop.Save();
                                        return true;
                                    case PropertyItem.EPropertyDataType.date:
                                        // Dates are parsed with the invariant culture, so the
                                        // input should follow that format, for example
                                        // "03/15/2024" or "2024-03-15".
                                        propg.Value = DateTime.Parse(propValue, CultureInfo.InvariantCulture);
                                        prop.Save();
                                        return true;
                                    default:
                                        propg.Value = propValue;
                                        prop.Save();
                                        return true;
                                }
                            }

                        default:
                            {
                                break;
                            }
                    }

                    // This release is reached only for sets that were skipped or had an unlisted
                    // name. Matched sets return before this line.
                    Marshal.ReleaseComObject(prop);
                }

                // The sets are closed without Save and propSets is nulled when nothing matched.
                // This way the finally block does not save or close them a second time.
                propSets.Close();
                Marshal.ReleaseComObject(propSets);
                propSets = null;
                outError = "SetPropertyValue: " + string.Format(LanguageManager.LNG("actions_unknown_propset", "Unknown propset '{0}' for document '{1}'"), propClass, seFile);
                return false;
            }
            catch (Exception ex)
            {
                // The exception text becomes the error, and this path returns false.
                outError = ex.Message;
                if (propSets != null)
                {
                    try
                    {
                        // Close may itself fail after an error, so its exception is ignored.
                        // Release and nulling still run, which keeps the finally block from
                        // touching the object again.
                        propSets.Close();
                    }
                    catch
                    {
                    }
                    Marshal.ReleaseComObject(propSets);
                    propSets = null;
                }
                return false;
            }
            finally
            {
                // This runs on every early return from a match. The file is
                // saved, closed and released here, which is what commits a prop.Save() made above.
                if (propSets != null)
                {
                    propSets.Save();
                    propSets.Close();
                    Marshal.ReleaseComObject(propSets);
                }
            }
        }

        /// <summary>
        /// Writes a property on an occurrence. A sub-occurrence takes priority over the top-level
        /// occurrence.
        /// </summary>
        public static bool SetOccurrencePropertyValue(ModelOccurrence mOcc, string propName, string propValue, out string outError)
        {
            outError = "";
            // A null occurrence returns false while outError stays empty, so callers cannot tell
            // this case apart by the message.
            if (mOcc == null) return false;
            var parentDoc = SolidEdgeUtil.GetParentAssemblyFromOcc(mOcc.ThisAsOccurrence());
            if (parentDoc != null)
            {
                // The parent assembly's custom occurrence properties are loaded before the indexer
                // is used. Without a parent document, the write goes ahead without this step.
                parentDoc.AssemblyProperties.LoadCustomOccurrenceProperties();
            }
            try
            {
                try
                {
                    // If writing through the sub-occurrence throws, the exception is dropped and
                    // the write falls through to the top-level occurrence.
                    if (mOcc.subocc != null)
                    {
                        mOcc.subocc[propName] = propValue;
                        return true;
                    }
                }
                catch
                {
                }
                if (mOcc.occ != null)
                {
                    mOcc.occ[propName] = propValue;
                    return true;
                }
                // This is reached when neither object exists, or when the sub-occurrence write
                // failed and there is no top-level occurrence.
                outError = "Cannot retrieve object to set occurrence property " + propName + "=" + propValue;
                return false;
            }
            catch
            {
                // Only exceptions from the top-level occurrence write reach this handler, because
                // the sub-occurrence attempt has its own catch.
                outError = "Can't set occurrence property " + propName + "=" + propValue;
                return false;
            }
        }

        /// <summary>
        /// Reads a property using the same lookup order as SetOccurrencePropertyValue. An empty
        /// string comes back both for failures and for a property whose value is empty, so outError
        /// tells the two apart.
        /// </summary>
        public static string GetOccurrencePropertyValue(ModelOccurrence mOcc, string propName, out string outError)
        {
            outError = "";
            if (mOcc == null) return "";
            var parentDoc = SolidEdgeUtil.GetParentAssemblyFromOcc(mOcc.ThisAsOccurrence());
            if (parentDoc != null)
            {
                parentDoc.AssemblyProperties.LoadCustomOccurrenceProperties();
            }
            try
            {
                try
                {
                    if (mOcc.subocc != null)
                    {
                        // A failing read on the sub-occurrence is ignored, and the top-level
                        // occurrence is tried next.
                        return mOcc.subocc[propName];
                    }
                }
                catch
                {
                }
                if (mOcc.occ != null)
                {
                    return mOcc.occ[propName];
                }
                // This is reached when no occurrence object is available to read from.
                outError = "Cannot retrieve object to get occurrence property " + propName;
                return "";
            }
            catch
            {
                outError = "Can't get occurrence property " + propName;
                return "";
            }
        }

        /// <summary>
        /// Splits a reference at the PropSplitClasses separator into a set name and a property
        /// name. When the split does not happen, both ref arguments keep the values they came in
        /// with and the method returns false.
        /// </summary>
        public static bool SplitPropClass(string propReference, ref string propClass, ref string propName)
        {
            // For a null or empty reference, the caller's defaults are left untouched.
            if (string.IsNullOrEmpty(propReference)) return false;
            if (propReference.SafeContains(PropSplitClasses))
            {
                // Any trailing slashes are trimmed from the set part, so a set name ending in "/"
                // still matches by name in the loop above.
                propClass = propReference.SafeLeft(PropSplitClasses, true).TrimEnd("/".ToCharArray());
                propName = propReference.SafeRight(PropSplitClasses, false);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Writes up to three values into the ProjectInformation set of an open document. A null
        /// argument is skipped, but an empty string is written and clears the value.
        /// </summary>
        public static bool SetDocumentProperties(SolidEdge.Framework.Interop.SolidEdgeDocument doc, string PartNumber, string Revision = null, string ProjectName = null)
        {
            SolidEdge.Framework.Interop.PropertySets propertySets = null;
            SolidEdge.Framework.Interop.Properties projInfoProperties = null;
            SolidEdge.Framework.Interop.Property projInfoProperty = null;
            try
            {
                // This check sits inside the try so that the finally block still runs. At this
                // point every COM reference is still null, so nothing gets released.
                if (doc == null) return false;
                String docName = doc.Name;
                propertySets = (SolidEdge.Framework.Interop.PropertySets)doc.Properties;
                // The set is looked up by name. A null result returns false, and nothing is
                // written.
                projInfoProperties = (SolidEdge.Framework.Interop.Properties)propertySets.Item("ProjectInformation");
                if (projInfoProperties == null) return false;
                // Modify properties
                if (PartNumber != null)
                {
                    // projInfoProperty is reused for each write, so after the last non-null
                    // argument it holds the most recently fetched property.
                    projInfoProperty = projInfoProperties.PropertyByID((Int32)SolidEdge.PropAuto.Interop.PropertyIDs.igSumInfoTitle);
                    projInfoProperty.Value = PartNumber;
                }
                if (Revision != null)
                {
                    projInfoProperty = projInfoProperties.PropertyByID((Int32)SolidEdge.PropAuto.Interop.PropertyIDs.igSumInfoSubject);
                    projInfoProperty.Value = Revision;
                }
                if (ProjectName != null)
                {
                    projInfoProperty = projInfoProperties.PropertyByID((Int32)SolidEdge.PropAuto.Interop.PropertyIDs.igSumInfoAuthor);
                    projInfoProperty.Value = ProjectName;
                }
                // True means each requested value was assigned without an exception.
                return true;
            }
            catch
            {
            }
            finally
            {
                // References are released from the innermost to the outermost, on both the success
                // path and the failure path.
                if (projInfoProperty != null) Marshal.ReleaseComObject(projInfoProperty);
                if (projInfoProperties != null) Marshal.ReleaseComObject(projInfoProperties);
                if (propertySets != null) Marshal.ReleaseComObject(propertySets);
            }
            // Any exception from the COM calls above is swallowed and reported only as false.
            return false;
        }

        /// <summary>
        /// Reads the same three ProjectInformation values that SetDocumentProperties writes,
        /// passing each one through SolidEdgeUtil.GetPropValue.
        /// </summary>
        public static bool GetDocumentProperties(SolidEdge.Framework.Interop.SolidEdgeDocument doc, out string PartNumber, out string Revision, out string ProjectName)
        {
            SolidEdge.Framework.Interop.PropertySets propertySets = null;
            SolidEdge.Framework.Interop.Properties projInfoProperties = null;
            // The outputs start empty, so a caller that gets false still has defined strings.
            PartNumber = String.Empty;
            Revision = String.Empty;
            ProjectName = String.Empty;
            try
            {
                if (doc == null) return false;
                String docName = doc.Name;
                propertySets = (SolidEdge.Framework.Interop.PropertySets)doc.Properties;
                projInfoProperties = (SolidEdge.Framework.Interop.Properties)propertySets.Item("ProjectInformation");
                // A missing ProjectInformation set returns false and leaves all three outputs
                // empty.
                if (projInfoProperties == null) return false;
                // Read properties
                PartNumber = SolidEdgeUtil.GetPropValue(projInfoProperties.PropertyByID((Int32)SolidEdge.PropAuto.Interop.PropertyIDs.igSumInfoTitle));
                // The outputs are assigned in order, so an exception partway through keeps the
                // values already read, and the method still returns false.
                Revision = SolidEdgeUtil.GetPropValue(projInfoProperties.PropertyByID((Int32)SolidEdge.PropAuto.Interop.PropertyIDs.igSumInfoSubject));
                ProjectName = SolidEdgeUtil.GetPropValue(projInfoProperties.PropertyByID((Int32)SolidEdge.PropAuto.Interop.PropertyIDs.igSumInfoAuthor));
                return true;
            }
            catch
            {
            }
            finally
            {
                // Both references are released here whether the reads succeed or throw.
                if (projInfoProperties != null) Marshal.ReleaseComObject(projInfoProperties);
                if (propertySets != null) Marshal.ReleaseComObject(propertySets);
            }
            return false;
        }
    }
}
